Imports System.Text
Imports FenveTor.InnoCielo.Meridian
Imports FenveTor.InnoCielo.Meridian.Extensions
Imports FenveTor.InnoCielo.Meridian.Scripting
Imports FenveTor.InnoCielo.Meridian.Server
Module modFolder

    ''' <summary>
    ''' Collaboration settings resolved for a document. The getters return Object, so the Boolean
    ''' fields are converted on assignment, and a stored value that cannot convert to Boolean throws
    ''' there.
    ''' </summary>
    Public Class AllalioFolderProperties
        Public collabshares As String = String.Empty
        Public syncroles As Boolean = False
        Public allowrelease As Boolean = False
        Public autoenlistshares As Boolean = False
    End Class

    ''' <summary>
    ''' On the project branch only project is filled, and webportalsharename keeps its empty
    ''' default.
    ''' </summary>
    Public Class AllalioWebPrjProperties
        Public project As String = String.Empty
        Public webportalsharename As String = String.Empty
    End Class

    ''' <summary>
    ''' Full names of the property-set entries. The lookups below spell out the same strings as
    ''' literals, so renaming a property means changing both places.
    ''' </summary>
    Public Class AllalioFolderPropName
        Public Const shares As String = "ALLALIOFolderPropertySet.ALLALIOCollaboratingShares"
        Public Const syncroles As String = "ALLALIOFolderPropertySet.SynchronizeRoleAssignments"
        Public Const allowrelease As String = "ALLALIOFolderPropertySet.AllowReleaseAsMasterRevision"
        Public Const enlistshares As String = "ALLALIOFolderPropertySet.EnlistProjectSharesForProjectCopies"
        Public Const projectnumber As String = "ALLALIOFolderPropertySet.WebProject"
        Public Const webportalsharename As String = "ALLALIOFolderPropertySet.WebProjectSharename"
        Public Const foldersyncdate As String = "ALLALIOFolderPropertySet.WebProjectSyncDate"
    End Class

    ''' <summary>
    ''' Walks up the folder tree and stops at the first folder whose collaborating-shares value is
    ''' non-empty, or at the root. All four settings are then read from that one folder. For
    ''' example, if only the grandparent has shares set, every field comes from the grandparent. At
    ''' a root with no shares, the fields come from the root and collabshares stays empty.
    ''' </summary>
    Private Sub FolderAllalioProperties(ByVal ext As FenveTor.InnoCielo.Meridian.Extensions.IBCExtensionHost,
                                    ByVal folder As BCSFolder,
                                    ByRef value As modFolder.AllalioFolderProperties)
        ' Each folder on the way up is disposed, including the one the caller passed in, so
        ' callers must not use that folder afterwards.
        Using folder
            Dim v = GetFolderProperty(folder, "ALLALIOFolderPropertySet.ALLALIOCollaboratingShares")
            If String.IsNullOrEmpty(v) AndAlso folder.ParentFolder IsNot Nothing Then
                FolderAllalioProperties(ext, folder.ParentFolder, value)
            Else
                value.collabshares = v
                value.syncroles = GetFolderProperty(folder, "ALLALIOFolderPropertySet.SynchronizeRoleAssignments")
                value.allowrelease = GetFolderProperty(folder, "ALLALIOFolderPropertySet.AllowReleaseAsMasterRevision")
                value.autoenlistshares = GetFolderProperty(folder, "ALLALIOFolderPropertySet.EnlistProjectSharesForProjectCopies")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Same upward walk, and the stop test is still the collaborating-shares value. The web project
    ''' and share name are therefore read from the nearest folder that has shares set, or from the
    ''' root.
    ''' </summary>
    Private Sub FolderAllalioProperties(ByVal ext As FenveTor.InnoCielo.Meridian.Extensions.IBCExtensionHost,
                                    ByVal folder As BCSFolder,
                                    ByRef value As modFolder.AllalioWebPrjProperties)
        Using folder
            Dim v = GetFolderProperty(folder, "ALLALIOFolderPropertySet.ALLALIOCollaboratingShares")
            If String.IsNullOrEmpty(v) AndAlso folder.ParentFolder IsNot Nothing Then
                FolderAllalioProperties(ext, folder.ParentFolder, value)
            Else
                value.project = GetFolderProperty(folder, "ALLALIOFolderPropertySet.WebProject")
                value.webportalsharename = GetFolderProperty(folder, "ALLALIOFolderPropertySet.WebProjectSharename")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' A document in a project takes the project's own values with no walk. Otherwise the settings
    ''' are resolved through the folder chain, starting at the document's parent folder, which the
    ''' walk disposes.
    ''' </summary>
    Public Function GetParentFolderAllalioProperties(ByVal ext As FenveTor.InnoCielo.Meridian.Extensions.IBCExtensionHost) As AllalioFolderProperties
        Dim ret = New AllalioFolderProperties()
        If ext.ScriptObjects.Document.ParentProject IsNot Nothing Then
            Using prj = ext.ScriptObjects.Document.ParentProject
                ret.collabshares = GetProjectProperty(prj, "ALLALIOFolderPropertySet.ALLALIOCollaboratingShares")
                ret.syncroles = GetProjectProperty(prj, "ALLALIOFolderPropertySet.SynchronizeRoleAssignments")
                ret.allowrelease = GetProjectProperty(prj, "ALLALIOFolderPropertySet.AllowReleaseAsMasterRevision")
                ret.autoenlistshares = GetProjectProperty(prj, "ALLALIOFolderPropertySet.EnlistProjectSharesForProjectCopies")
            End Using
            Return ret
        Else
            Dim folder = ext.ScriptObjects.Document.ParentFolder
            FolderAllalioProperties(ext, folder, ret)
            Return ret
        End If
    End Function

    ''' <summary>
    ''' Makes the same project-or-folder choice as GetParentFolderAllalioProperties.
    ''' </summary>
    Public Function GetParentWebProjectProperties(ByVal ext As FenveTor.InnoCielo.Meridian.Extensions.IBCExtensionHost) As AllalioWebPrjProperties
        Dim ret = New AllalioWebPrjProperties()
        If ext.ScriptObjects.Document.ParentProject IsNot Nothing Then
            Using prj = ext.ScriptObjects.Document.ParentProject
                ret.project = GetProjectProperty(prj, "ALLALIOFolderPropertySet.WebProject")
            End Using
            Return ret
        Else
            Dim folder = ext.ScriptObjects.Document.ParentFolder
            FolderAllalioProperties(ext, folder, ret)
            Return ret
        End If
    End Function


    ''' <summary>
    ''' Looks up the name in the repository's list of defined folder properties, so callers can test
    ''' for a name before reading it.
    ''' </summary>
    Public Function IsFolderPropertyExist(ByVal ext As FenveTor.InnoCielo.Meridian.Extensions.IBCExtensionHost,
                                          ByVal propName As String) As Boolean
        Return ext.Repository.Environment.AllFolderProperties.Contains(propName)
    End Function

    ''' <summary>
    ''' An ArgumentException from the property indexer is rethrown as
    ''' ALLALIOPropertyNotDefinedException carrying the property name. Other exceptions pass through
    ''' unchanged.
    ''' </summary>
    Public Function GetProjectProperty(ByVal Project As Scripting.BCSProject, ByVal propName As String) As Object
        Try
            Return Project.Properties(propName)
        Catch ex As System.ArgumentException
            Throw New ALLALIOPropertyNotDefinedException(propName)
        End Try
    End Function

    Public Function GetFolderProperty(ByVal Folder As Scripting.BCSFolder, ByVal propName As String) As Object
        Try
            Return Folder.Properties(propName)
        Catch ex As System.ArgumentException
            Throw New ALLALIOPropertyNotDefinedException(propName)
        End Try
    End Function
    ''' <summary>
    ''' Reads from the host's current folder rather than a given one, with the same exception
    ''' translation.
    ''' </summary>
    Public Function GetFolderProperty(ByVal ext As FenveTor.InnoCielo.Meridian.Extensions.IBCExtensionHost,
                                   ByVal propName As String) As Object
        Try
            Return ext.ScriptObjects.Folder.Properties(propName)
        Catch ex As System.ArgumentException
            Throw New ALLALIOPropertyNotDefinedException(propName)
        End Try
    End Function

    ''' <summary>
    ''' Writes the current folder's collaborating-shares value directly, without the translation
    ''' that SetFolderProperty applies.
    ''' </summary>
    Public Sub SetFolderCollaboratingSharesAsString(ByVal ext As FenveTor.InnoCielo.Meridian.Extensions.IBCExtensionHost,
                                                    ByVal value As String)
        ext.ScriptObjects.Folder.Properties("ALLALIOFolderPropertySet.ALLALIOCollaboratingShares") = value
    End Sub

    Public Sub SetFolderProperty(ByVal Folder As Scripting.BCSFolder, ByVal propName As String, ByVal propValue As Object)
        Try
            Folder.Properties(propName) = propValue
        Catch ex As System.ArgumentException
            Throw New ALLALIOPropertyNotDefinedException(propName)
        End Try
    End Sub

    ''' <summary>
    ''' Queues a document for transfer to a remote share through the Transfers table, keyed by
    ''' document ID and target share. Returns False only when a matching row is already pending.
    ''' Otherwise it re-arms or creates the row and returns True.
    ''' </summary>
    Public Function AddTransfer(ByVal ext As FenveTor.InnoCielo.Meridian.Extensions.IBCExtensionHost,
                     ByVal ObjectID As String,
                     ByVal Name As String,
                     ByVal RemoteShare As String,
                     Optional ByVal Options As String = "") As Boolean
        ' Selects only the Pending column of matching rows. The result is two-dimensional, and its
        ' Length is zero when nothing matches.
        Dim res As Object(,) = ext.ScriptObjects.Vault.Table("Transfers").Select(
                       "[Pending]", "MainDocumentID=? AND TargetShare=?", Nothing, Nothing, Nothing, New Object() {ObjectID, RemoteShare})
        If res.Length > 0 Then
            ' Only the first match is examined. A finished row is reset: pending again, ownership,
            ' enlist and schedule flags cleared, action date set to server GMT, success cleared,
            ' and the new options stored.
            If Not CBool(res(0, 0)) Then
                ext.ScriptObjects.Vault.Table("Transfers").UpdateValues(
                               New String() {"MainDocumentID", "TargetShare"},
                               New Object() {ObjectID, RemoteShare},
                               New String() {"[Pending]", "TransferOwnership", "Enlist", "OnSchedule", "ActionDate", "Success", "Options"},
                               New Object() {True, False, False, False, ext.ScriptObjects.Vault.ServerTimeGMT, False, Options})
                Return True
            Else
                Return False
            End If
        End If
        ' With no row yet, one is added with an empty work package ID and the document name, using
        ' the same initial flags as the reset.
        ext.ScriptObjects.Vault.Table("Transfers").AddValues(
                               New String() {"MainDocumentID", "WorkPackageID", "TargetShare", "Pending", "OnSchedule", "TransferOwnership", "Enlist", "DocName", "ActionDate", "Success", "Options"},
                               New Object() {ObjectID, "", RemoteShare, True, False, False, False, Name, ext.ScriptObjects.Vault.ServerTimeGMT, False, Options})
        Return True
    End Function

    ''' <summary>
    ''' Builds the chain of folder types from root to path by resolving the path, prepending its
    ''' type, stripping the last segment and repeating. Projects give an asterisk plus their
    ''' definition name, and untyped folders give AMFolder. Each segment needs a leading backslash
    ''' so the length reaches exactly zero.
    ''' </summary>
    Public Function GetFolderTypesForPath(ByVal dr As Server.BCRepository, ByVal path As String) As String
        Dim rtn As String = ""

        Do
            Dim t As String
            Dim id As String = dr.PathToID(path)
            Dim folder As Server.BCFolder = CType(dr.GetFSObject(id), BCFolder)
            If TypeOf folder Is BCProject Then
                Dim prj = CType(folder, BCProject)
                t = "*" + prj.ProjectDefinition.Name
            ElseIf folder.FolderType IsNot Nothing Then
                t = folder.FolderTypeName
            Else
                t = "AMFolder"
            End If
            rtn = "\" + t + rtn
            ' Reversing, splitting and reversing back yields the last segment. For \A\B it is B,
            ' Left keeps 4 - 1 - 1 = 2 characters, leaving \A, and the result grows from \TB to
            ' \TA\TB.
            Dim removedFolder = Strings.StrReverse(Split(StrReverse(path), "\", , CompareMethod.Text)(0))
            path = Left(path, Len(path) - Len(removedFolder) - 1)
        Loop Until Len(path) = 0

        Return rtn
    End Function

    ''' <summary>
    ''' Issues a role-replication command for the folder to each share in the semicolon list. Empty
    ''' entries and this vault's own share (compared case-insensitively) are skipped. With
    ''' bCheckRoles True, nothing is sent when the folder has no role assignments.
    ''' </summary>
    Public Sub CreateReplicateRolesCommand(ByVal ext As IBCExtensionHost,
                                           ByVal shares As String,
                                           ByVal Folder As BCFolder,
                                           Optional ByVal bCheckRoles As Boolean = False)
        If (Not bCheckRoles OrElse Not String.IsNullOrEmpty(RolesToString(Folder))) Then
            Dim thisvaultsharename = GetThisVaultShareName(ext)
            Dim list = Split(shares, ";")
            For Each share In list
                If Not String.IsNullOrEmpty(share) AndAlso String.Compare(share, thisvaultsharename, True) <> 0 Then
                    Dim cmd = "REPLICATEROLEASSIGNMENTS """ + Folder.Path + """"
                    InitializeRemoteCommand(ext, cmd, Folder.Path, "", share)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Appends each assignment's role name and assignment name, with nothing between them, followed
    ''' by a semicolon. A folder without assignments gives an empty string.
    ''' </summary>
    Public Function RolesToString(ByVal folder As BCFolder) As String
        Dim s As New Text.StringBuilder
        Dim bcCollUserRoleAssignment As BCCollection(Of BCUserRoleAssignment) = folder.Enclosure.Assignments
        With bcCollUserRoleAssignment
            For i As Integer = 1 To .Count
                Dim bcUserRoleAssignment As BCUserRoleAssignment = .Item(i - 1)
                s.Append(bcUserRoleAssignment.UserRole.Name)
                s.Append(bcUserRoleAssignment.Name)
                s.Append(";")
            Next
        End With
        Return s.ToString
    End Function


End Module
