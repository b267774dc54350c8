' Shared helpers for extension code that acts on the current document: reading its custom
' properties, testing its state, clearing its transfer tables and scheduling an ownership transfer
' through a briefcase. Property reads go through GetDocumentProperty, which turns an undefined
' property into ALLALIOPropertyNotDefinedException. IsDisableSync absorbs that exception as False,
' while GetLockID and GetCollaboratingSharesAsString let it reach the caller.
' TransferOwnershipScheduled fills three Vault.Arguments entries, adds the document to a
' briefcase, then resets them, so those entries hold data only while the add runs.
Imports FenveTor.InnoCielo.Meridian.Client
Imports FenveTor.InnoCielo.Meridian.Extensions
Imports FenveTor.InnoCielo.Meridian.Scripting
Imports FenveTor.InnoCielo.Meridian.Server

Module modExtensionCommon

    Public Const ALLALIO_LOCK_PREFIX5 As String = "$ALLALIO\"
    Public Const ALLALIO_LOCK_TRANSFERPENDING As String = ":Transfer Pending"

    ''' <summary>
    ''' An undefined property surfaces as ALLALIOPropertyNotDefinedException carrying the property name,
    ''' instead of the raw ArgumentException.
    ''' </summary>
    Public Function GetDocumentProperty(ByVal ext As IBCExtensionHost, ByVal propName As String) As Object
        Try
            Return ext.ScriptObjects.Document.Properties(propName)
        Catch e As ArgumentException
            Throw New ALLALIOPropertyNotDefinedException(propName)
        End Try
    End Function

    ''' <summary>
    ''' Same conversion as the host overload, for a document object held directly.
    ''' </summary>
    Public Function GetDocumentProperty(ByVal document As BCSDocument, ByVal propName As String) As Object
        Try
            Return document.Properties(propName)
        Catch e As ArgumentException
            Throw New ALLALIOPropertyNotDefinedException(propName)
        End Try
    End Function

    Function IsAllalioDocument(ByVal ext As IBCExtensionHost)
        ' Reads Properties directly rather than through GetDocumentProperty, so an undefined
        ' property raises no ALLALIOPropertyNotDefinedException here; an empty or Nothing value
        ' counts as not an ALLALIO document.
        If String.IsNullOrEmpty(ext.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")) Then
            Return False
        Else
            Return True
        End If
    End Function

    ' Manual handling does not enter in transfer ownership logic
    Function IsDisableSync(ByVal ext As IBCExtensionHost) As Boolean
        Try
            ' Convert.ToBoolean gives False for Nothing and parses text such as "True"; an
            ' undefined property also yields False.
            Return Convert.ToBoolean(GetDocumentProperty(ext, "Custom.ALLALIODisableSync"))
        Catch e As ALLALIOPropertyNotDefinedException
            Return False
        End Try
    End Function

    Sub CleanTables(ByVal ext As IBCExtensionHost, Optional ByVal bCleanCommands As Boolean = False)
        ' The transfer tables are keyed by Document.ID and the commands table by GlobalID, and
        ' commands are cleaned only on request.
        tableTransfers.CleanTableTransfers(ext, ext.ScriptObjects.Document.ID)

        tableLastTransferDate.CleanTableLastTransferDate(ext, ext.ScriptObjects.Document.ID)

        If bCleanCommands Then
            tableAllalioCommands.CleanTableCommands(ext, ext.ScriptObjects.Document.GlobalID)
        End If
    End Sub


    Public Function Script_SharePointLocationManager(ByVal ext As IBCExtensionHost,
                                        ByVal ShareName As String) As Object
        Try
            Dim aparams(0) As Object
            aparams(0) = ShareName
            ' The share name is passed as the only argument of the WebPortalLocation script
            ' expression; a Nothing result is returned as Nothing.
            Dim wpl As Object = ext.ScriptObjects.EvaluateScriptExpression("WebPortalLocation", aparams)
            If Not wpl Is Nothing Then
                Return wpl
            End If
            Return Nothing
        Catch ex As Exception
            ' Any failure in the evaluation is replaced by this ApplicationException, without the
            ' original exception attached.
            Throw New ApplicationException(String.Format("Exception in WebPortalLocation"))
        End Try
    End Function

    Function IsInitialCopy(ByVal ext As IBCExtensionHost) As Boolean
        ' True only for a document with exactly one version that is also under revision.
        If CType(ext.CurrentObject, BCDocument).Versionable.VersionCount = 1 AndAlso ext.ScriptObjects.Document.IsUnderRevision Then
            Return True
        End If
        Return False
    End Function

    Function GetLockID(ByVal ext As IBCExtensionHost) As String
        Dim locked_by As String = ""

        ' Es un documento bloqueado?
        ' Will be Empty or the NT ID of the Work manager
        Dim document As BCDocument = CType(ext.CurrentObject, BCDocument)
        ' The document's own lock wins; Custom.ALLALIOTempLock is read only when the lock ID is empty.
        If document IsNot Nothing Then
            locked_by = document.LockID
        End If

        ' Si es un ALLALIO no bloqueado? el que esta transfiriendo ALLALIO_inProgress?
        If Len(locked_by) = 0 Then
            ' GetDocumentProperty throws ALLALIOPropertyNotDefinedException if this property is not
            ' defined in the vault.
            locked_by = WithNull(GetDocumentProperty(ext, "Custom.ALLALIOTempLock"))
        End If

        Return locked_by
    End Function

    Public Function GetCollaboratingSharesAsString(ByVal ext As IBCExtensionHost) As String
        Return SortDelimitedString(WithNull(GetDocumentProperty(ext, "Custom.ALLALIOCollaboratingShares")))
    End Function

    Public Function GetCurrentObjectID(ByVal ext As IBCExtensionHost) As String
        Dim Objeto As BCFSObject
        ' If CurrentObject is Nothing, Objeto is Nothing and reading ID throws
        ' NullReferenceException.
        Objeto = CType(ext.CurrentObject, BCDocument)
        GetCurrentObjectID = Objeto.ID
    End Function

    Sub TransferOwnershipScheduled(ByVal ext As IBCExtensionHost, ByVal TransferTo As String, ByVal WithRefs As Boolean,
                                   ByVal thisvault As String, ByVal Shares As String,
                                   ByVal bEnlist As Boolean)
        SetPendingLockID(ext, TransferTo, WithRefs, thisvault, Shares, bEnlist)
    End Sub

    Private Sub SetPendingLockID(ByVal ext As IBCExtensionHost, ByVal TransferTo As String,
                                 ByVal WithRefs As Boolean, ByVal ThisVaultShareName As String,
                                 ByVal Shares As String, ByVal bEnlist As Boolean)
        ' These arguments are set before AddDocument and reset to empty strings in Finally, so
        ' they hold values only while the add runs, whether or not it succeeds.
        ext.ScriptObjects.Vault.Arguments("CurrentTransfer") = New Object() {Shares, True, bEnlist,
                                                GetCurrentObjectID(ext), "", True}

        ext.ScriptObjects.Vault.Arguments("ALLALIOBriefcaseTag") = "$ALLALIO::LOCK"
        ext.ScriptObjects.Vault.Arguments("ALLALIOBriefcaseProp") = New [Object]() _
                                                {ThisVaultShareName, _
                                                TransferTo, _
                                                bEnlist, _
                                                True}
        Try
            Using bcase As New BCEdmBriefcase(ext.Repository, ext.Services, ThisVaultShareName)
                Dim addFlag As BriefcaseAddFlags = CType(66, BriefcaseAddFlags)
                If WithRefs Then
                    ' Flags start at 66; with references, 16, 4 and 8 are added, giving 94.
                    addFlag = CType(addFlag + 16 + 4 + 8, BriefcaseAddFlags)
                End If
                bcase.AddDocument(GetCurrentObjectID(ext), addFlag, TransferTo)
            End Using
        Catch ex As Exception
            ' The exception is shown and not rethrown, so the caller carries on just as it would
            ' after a successful add.
            MessageBox.Show("Exception in SetPendingLockID: " + ex.ToString)
        Finally
            ext.ScriptObjects.Vault.Arguments("ALLALIOBriefcaseTag") = ""
            ext.ScriptObjects.Vault.Arguments("ALLALIOBriefcaseProp") = ""
            ext.ScriptObjects.Vault.Arguments("CurrentTransfer") = ""
        End Try
    End Sub

    Public Function GetCurrentWorkAreaName(ByVal ext As IBCExtensionHost) As String
        ' Returns an empty string when no work package is current.
        If Not ext.Repository.CurrentWorkPackage Is Nothing Then
            GetCurrentWorkAreaName = ext.Repository.CurrentWorkPackage.Name
        Else
            GetCurrentWorkAreaName = ""
        End If
    End Function

    ''' <summary>
    ''' Wraps Str in QChr on both sides, using double quotes by default: Quote("a b") returns a b
    ''' enclosed in double quotes, and Quote("x", "'") returns 'x'.
    ''' </summary>
    Public Function Quote(Str As String, Optional ByVal QChr As String = Chr(34)) As String
        Return QChr + Str + QChr
    End Function

End Module
