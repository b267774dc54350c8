' Builds a "#"-delimited portal location string ("share#site#folder[#subfolder]" or
' "share#vault#workspace#folder") for a target share and merges it into the current document's
' Custom.ALLALIOSpInfo property. WorkWebPortal is the main path: it computes the string with
' WebPortalInfo, stores it on the document, then turns it into a GCFSP transfer option.
' CheckAndAppendWebPortalInfo instead takes a pending string from the vault argument and decides
' whether the document can accept it. The same string travels between the vault argument, the
' document property and the transfer options.
Imports FenveTor.InnoCielo.Meridian.Extensions
Imports FenveTor.InnoCielo.Meridian.Scripting
Imports FenveTor.InnoCielo.Meridian.Server

Module modWebPortal
    Private Const GCFWEBPORTALINFO_ARGUMENT As String = "ALLALIOSpInfo"
    Private Const GCFWEBPORTALINFO_TRANSFEROPTIONKEY As String = "GCFSP"
    ''' <summary>
    ''' Returns an empty string when no location applies or when the location manager returns fewer
    ''' than two or more than three array elements.
    ''' </summary>
    Public Function WebPortalInfo(ByVal ext As IBCExtensionHost, ByVal targetshare As String) As String
        Dim portalinfo As Object
        portalinfo = Script_SharePointLocationManager(ext, targetshare)
        If Not portalinfo Is Nothing AndAlso IsArray(portalinfo) Then
            ' Counts elements from the array's actual bounds, so the count is correct even if the
            ' array is not zero-based.
            Dim nargs As Integer = UBound(portalinfo) - LBound(portalinfo) + 1
            If nargs >= 2 Then
                Dim site As Object = portalinfo(0)
                Dim folder As Object = portalinfo(1)
                If nargs = 2 Then Return String.Format("{0}#{1}#{2}", targetshare, site, folder)
                If nargs = 3 Then
                    Dim subfolder As Object = portalinfo(2)
                    Return String.Format("{0}#{1}#{2}#{3}", targetshare, site, folder, subfolder)
                End If
            End If
            Return String.Empty

        ElseIf tableALLALIOShares.IsKronodocShare(ext, targetshare) Then
            Dim projectname As String = String.Empty
            projectname = modFolder.GetParentWebProjectProperties(ext).project
            If String.IsNullOrEmpty(projectname) Then Throw New ALLALIOProjectPortalException
            Dim project As WebProject.WebProjectDef = tableProjectWBS.GetProject(ext, projectname)
            If String.IsNullOrEmpty(project.Workspaceid) Then Throw New ALLALIOProjectPortalException(projectname)

            Dim vault As Object = tableALLALIOShares.GetShareParameter(ext, targetshare, "VaultName")
            Return String.Format("{0}#{1}#{2}#{3}", targetshare, vault, project.Workspaceid, project.Folderid)

        End If
        Return String.Empty
    End Function
    ''' <summary>
    ''' Walks up the folder chain until a non-empty property value is found or the root is reached;
    ''' each folder, including the parents passed in on recursion, is disposed when its level
    ''' finishes.
    ''' </summary>
    Private Sub getParentManagedFolderProperty(ByVal propertydef As String, ByVal folder As BCSFolder, ByRef value As String)
        Using folder
            value = GetFolderProperty(folder, propertydef)
            If String.IsNullOrEmpty(value) AndAlso Not folder.ParentFolder Is Nothing Then getParentManagedFolderProperty(propertydef, folder.ParentFolder, value)
        End Using
    End Sub

    Private Sub AppendWebInfoDocumentProp(ByVal ext As IBCExtensionHost, ByVal wpinfo As String)
        If Not String.IsNullOrEmpty(wpinfo) Then
            ' WithNull lets an unset property take part in the merge and comparison below.
            Dim docwpinfo As String = WithNull(GetDocumentProperty(ext, "Custom.ALLALIOSpInfo"))
            Dim newwpinfo As String = MergeDelimitedStrings1(wpinfo, docwpinfo)
            ' Skips the repository write when merging adds nothing, compared case-insensitively.
            If Not String.Equals(newwpinfo, docwpinfo, StringComparison.InvariantCultureIgnoreCase) Then
                SetPropertyValueObject(ext, "Custom.ALLALIOSpInfo", newwpinfo)
            End If
        End If
    End Sub
    '#################SetPropertyValueObject
    Private Sub SetPropertyValueObject(ByVal ext As IBCExtensionHost, ByVal propertydef As String, ByVal value As Object)
        ' Writes through a cloned repository and commits there, after the document handle has been
        ' released.
        Using repos As BCRepository = ext.Repository.Clone
            Using dest As BCDocument = repos.GetFSObject(ext.ScriptObjects.Document.ID)
                repos.SavePropertyValue(dest, propertydef, value)
            End Using
            repos.Commit()
        End Using

    End Sub
    Public Function WorkWebPortal(ByVal ext As IBCExtensionHost, ByVal targetshare As String, ByRef options As String) As String
        Dim wpinfo As String = WebPortalInfo(ext, targetshare)
        AppendWebInfoDocumentProp(ext, wpinfo)

        ' An empty wpinfo gives empty options, so callers can pass options on without checking.
        options = MakeWebTransferOptions(wpinfo)
        Return wpinfo
    End Function
    Public Function CheckAndAppendWebPortalInfo(ByVal ext As IBCExtensionHost, ByVal targetshare As String) As Boolean

        Dim SpInfoArgtmp As String = getVaultArgumentWebInfo(ext)

        If String.IsNullOrEmpty(SpInfoArgtmp) Then
            Return True
        End If

        ' The vault argument is pending location info; the document property holds what is already
        ' recorded.
        Dim SpInfoDoctmp As String = WithNull(GetDocumentProperty(ext.ScriptObjects.Document, "Custom.ALLALIOSpInfo"))

        If String.IsNullOrEmpty(SpInfoArgtmp) Then
            Return True
        Else
            ' Returns False only when the document already lists the same share with a different
            ' path; e.g. doc "S1#A#B" and argument "S1#X#Y" give False, while an unknown share
            ' "S2#…" is appended and gives True.
            If Not IsSpInfoAvailable(SpInfoDoctmp, SpInfoArgtmp) Then
                ' do not have a folder needed
                If IsShareAvailableInSpInfo(SpInfoDoctmp, SpInfoArgtmp) Then
                    'do not have a folder/subfolder needed
                    Return False
                Else
                    AppendWebInfoDocumentProp(ext, SpInfoArgtmp)
                End If
            End If
            Return True
        End If
    End Function
    Public Function MakeWebTransferOptions(ByVal wpinfo As String) As String
        If Not String.IsNullOrEmpty(wpinfo) Then
            ' For wpinfo "S1#A#B" this yields the key GCFSP, "=", then the value wrapped by Quote
            ' with a double-quote character.
            Return String.Format("{0}={1}", GCFWEBPORTALINFO_TRANSFEROPTIONKEY, Quote(wpinfo, """"))
        End If
        Return String.Empty

    End Function
    Public Function IsSpInfoAvailable(ByVal docWebInfo As String, ByVal NewShareWebPortalInfo As String) As Boolean
        ' Case-insensitive test that must end on a "#" boundary or a whole entry, so a recorded
        ' "S1#A#B#C" also counts as containing a pending "S1#A#B", but "S1#A#BX" does not.
        Dim pos As Integer = InStr(1, docWebInfo, NewShareWebPortalInfo, vbTextCompare)
        ' Example: doc "S1#A#B#C", new "S1#A#B" gives pos 1 and nextpos 7; the character there is
        ' "#", so True.
        Do While pos > 0
            Dim nextpos As Integer = pos + Len(NewShareWebPortalInfo)
            If nextpos > Len(docWebInfo) OrElse Mid(docWebInfo, nextpos, 1) = "#" Then Return True
            pos = InStr(pos + 1, docWebInfo, NewShareWebPortalInfo, vbTextCompare)
        Loop
        ' Falls back to asking whether merging the new entry would leave the recorded value
        ' unchanged.
        Return String.Equals(MergeDelimitedStrings1(NewShareWebPortalInfo, docWebInfo), docWebInfo, StringComparison.InvariantCultureIgnoreCase)
    End Function
    Public Function IsShareAvailableInSpInfo(ByVal docWebInfo As String, ByVal NewShareWebPortalInfo As String) As Boolean

        ' Only the share name, the first "#" segment, is compared; appending "#" keeps "S1" from
        ' matching "S10#…".
        Dim tmpStr As String = Split(NewShareWebPortalInfo, "#")(0)

        If InStr(1, docWebInfo, tmpStr & "#", vbTextCompare) > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Function getVaultArgumentWebInfo(ByVal ext As IBCExtensionHost) As String
        ' Reads the vault argument named by the ALLALIOSpInfo constant, the same key
        ' setVaultArgumentWebInfo writes.
        Return ext.ScriptObjects.Vault.Arguments(GCFWEBPORTALINFO_ARGUMENT)

    End Function
    Public Sub setVaultArgumentWebInfo(ByVal ext As IBCExtensionHost, ByVal wpinfo As String)          'Store the SP_info in Vault Argument

        ext.ScriptObjects.Vault.Arguments(GCFWEBPORTALINFO_ARGUMENT) = wpinfo

    End Sub

    Public Sub CheckDocumentOutOfProjectPortal(ByVal ext As IBCExtensionHost, ByVal TransferTo As String)
        Dim ops As String = String.Empty
        Dim opsgcf As String = String.Empty

        ' Only Kronodoc shares are handled; the returned info and options are discarded, so the
        ' visible effect is the update to the document property.
        If tableALLALIOShares.IsKronodocShare(ext, TransferTo) Then
            WorkWebPortal(ext, TransferTo, ops)
        End If

    End Sub

End Module
