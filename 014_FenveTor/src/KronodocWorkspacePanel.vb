' Links the current repository folder to a remote workspace and project folder, and drives the
' panel that shows and changes that link. ShowWorkspaceControls reads the folder's
' ALLALIOFolderPropertySet values and sets labels, buttons and the cached workspace id, start
' folder id and sync state. The button handlers use that state: selecting a workspace finds a
' share, gets remote credentials, registers the folder remotely and saves the link locally;
' syncing copies the remote folder tree into the repository; cleaning and toggling change the
' remote record and then refresh the panel. ShowWorkspaceControls must run before the sync or
' toggle buttons, because those read the fields it fills.
Option Explicit On

Imports FenveTor.InnoCielo.Meridian

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class KronodocWorkspacePanel

    ''' <summary>
    ''' Host that gives access to the current folder, user, repository and client; every member uses
    ''' it, so it must be set before anything else is called.
    ''' </summary>
    Public ExtensionHost As Extensions.IBCExtensionHost
    ''' <summary>
    ''' Mirrors cbAutoEnlist after ShowWorkspaceControls loads it from
    ''' EnlistProjectSharesForProjectCopies, so callers can read the choice without touching the
    ''' control.
    ''' </summary>
    Public EnlistProjectSharesCheked As Boolean  'enable or disable share enlistment
    ''' <summary>
    ''' Filled from the linked project by ShowWorkspaceControls and passed to FillFoldersTree when
    ''' syncing; it stays unset until a linked folder has been shown.
    ''' </summary>
    Private _wsid As String   ' workspace id
    ''' <summary>
    ''' Remote start folder id of the linked project; ShowWorkspaceControls sets it and the sync
    ''' handler uses it with _wsid.
    ''' </summary>
    Private _startprojectid As String  ' project id
    ''' <summary>
    ''' True when the linked project's Active value is above zero; btnDisableEnableSync_Click flips
    ''' it to decide whether to send status 0 or 1.
    ''' </summary>
    Private _projectstatus As Boolean

    'Method to check if the current folder is enlisted to kronodoc share
    Public Function IsEnlistedToKronodoc() As Boolean
        ' The property holds a ';'-separated share list, for example "A;B;", which splits into
        ' "A", "B" and an empty last entry.
        Dim shares() As String = Split(CStr(GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.ALLALIOCollaboratingShares")), ";")

        For Each kShare As String In shares
            ' Empty entries from trailing or doubled separators are skipped before the share
            ' lookup.
            If Not String.IsNullOrEmpty(kShare) AndAlso tableALLALIOShares.IsKronodocShare(ExtensionHost, kShare) Then
                Return True
            End If
        Next
        ' Also reached when the property is empty, since splitting it gives only empty entries.
        Return False
    End Function

    'display buttons
    Public Sub ShowWorkspaceControls()

        'enable/disable buttons based on user's privileges
        If ExtensionHost.ScriptObjects.User.HasPrivilege("EnlistVault") Then btnSelectWorkspaceFolder.Enabled = True


        'show folder info
        Dim idLine As Object = GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.WebProject")

        ' Both buttons start disabled here; ShowKronodocCommands runs further down and sets their
        ' final state from privilege and link state.
        btnSyncFolderStructureFromWorkspace.Enabled = False
        btnDisableEnableSync.Enabled = False

        ' A non-empty WebProject value means the folder is already linked to a remote project.
        If Not String.IsNullOrEmpty(CStr(idLine)) Then
            'something was already selected show it
            'Display and update controls based on the project info
            Dim project As WebProject.WebProjectDef
            ' The WebProject value is the project number, such as "FolderName-wsid-folderid",
            ' built when the link was saved.
            project = tableProjectWBS.GetProject(ExtensionHost, CStr(idLine))
            _wsid = project.Workspaceid
            _startprojectid = project.Folderid
            lbShareName.Text = CStr(GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.WebProjectSharename"))
            lbWorkSpace.Text = String.Format("{0} ({1})", project.Info, _wsid, _startprojectid)
            lbFolder.Text = String.Format("{0}", _startprojectid)
            ' Uses non-short-circuit And, so all three checks run; the buttons open only with both
            ' ids present and the EnlistVault privilege.
            If Not String.IsNullOrEmpty(_wsid) And Not String.IsNullOrEmpty(_startprojectid) And ExtensionHost.ScriptObjects.User.HasPrivilege("EnlistVault") Then
                btnSyncFolderStructureFromWorkspace.Enabled = True
                btnDisableEnableSync.Enabled = True
            End If
            ' Any Active value above zero counts as enabled; the button then offers the opposite
            ' action, and _projectstatus records the current state for the toggle handler.
            If project.Active > 0 Then
                lbSyncStatus.Text = My.Resources.ALLALIOCollaborationStatusResources.PP_Sync_Enabled
                btnDisableEnableSync.Text = My.Resources.ALLALIOCollaborationStatusResources.PP_Sync_Disable
                _projectstatus = True
            Else
                lbSyncStatus.Text = My.Resources.ALLALIOCollaborationStatusResources.PP_Sync_Disabled
                btnDisableEnableSync.Text = My.Resources.ALLALIOCollaborationStatusResources.PP_Sync_Enable
                _projectstatus = False
            End If
        Else
            'nothing was selected
            lbShareName.Text = String.Format("<{0}>", My.Resources.ALLALIOCollaborationStatusResources.PP_WS_NotSelected)
            ' Unlinked folders clear every label so nothing from a previously shown folder stays
            ' on screen.
            lbWorkSpace.Text = ""
            lbFolder.Text = ""
            lbSyncStatus.Text = ""
            btnDisableEnableSync.Text = "..."
        End If


        'show commands
        ShowKronodocCommands(Not String.IsNullOrEmpty(CStr(idLine)))


        'show workspace sync info
        ShowWorkspaceSyncDate()

        'show checkboxes
        cbUseTicketAuth.Enabled = True
        ' The ticket checkbox is hidden and forced on, matching UseTicket, which returns True.
        cbUseTicketAuth.Visible = False
        cbUseTicketAuth.Checked = True
        cbAutoEnlist.Checked = False
        ' Convert.ToBoolean turns the stored folder property into the checkbox state.
        If Convert.ToBoolean(GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.EnlistProjectSharesForProjectCopies")) Then cbAutoEnlist.Checked = True
        EnlistProjectSharesCheked = cbAutoEnlist.Checked

        HideControls()
    End Sub

    ''' <summary>
    ''' Turns a ';'-separated workspace record into "third (second)"; for example "x;42;Design"
    ''' gives "Design (42)", and fewer than three parts give an empty string.
    ''' </summary>
    Private Function formatWorkspaceString(ByVal wsinfo As String) As String
        Dim pieces() As String = wsinfo.Split(";"c)
        Dim returns As String

        ' Length > 2 makes sure index 2 exists.
        If (IsArray(pieces) And pieces.Length > 2) Then
            returns = String.Format("{0} ({1})", pieces(2), pieces(1))
        Else
            returns = String.Empty
        End If
        Return returns
    End Function

    ''' <summary>
    ''' Shows the last structure sync time, or a "not created" note when none is recorded.
    ''' </summary>
    Private Sub ShowWorkspaceSyncDate()
        Dim syncDate As Object = GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.WebProjectSyncDate")

        ' An OLE date of 0 is the marker written by CleanProject and CleanProjectSyncDate, so it
        ' counts as "never synced", just like a missing value.
        If syncDate IsNot Nothing AndAlso CDate(syncDate).ToOADate <> 0 Then
            lbWorkspaceSyncDate.Text = CDate(syncDate).ToLocalTime.ToString
        Else
            lbWorkspaceSyncDate.Text = String.Format("<{0}>", My.Resources.ALLALIOCollaborationStatusResources.PP_Structure_NotCreated)
        End If
    End Sub

    'display commands based on user privileges and current state
    Private Sub ShowKronodocCommands(ByVal InCollaboration As Boolean)
        ' Without EnlistVault every command is disabled, whatever the link state.
        If Not ExtensionHost.ScriptObjects.User.HasPrivilege("EnlistVault") Then
            btnSelectWorkspaceFolder.Enabled = False
            btnSyncFolderStructureFromWorkspace.Enabled = False
            btnClean.Enabled = False
            btnDisableEnableSync.Enabled = False
            Return
        End If
        ' A linked folder cannot be linked again, so selection is closed and sync, clean and
        ' toggle are opened; an unlinked folder gets the reverse.
        If InCollaboration = True Then
            btnSelectWorkspaceFolder.Enabled = False
            btnSyncFolderStructureFromWorkspace.Enabled = True
            btnClean.Enabled = True
            btnDisableEnableSync.Enabled = True
        Else
            btnSelectWorkspaceFolder.Enabled = True
            btnSyncFolderStructureFromWorkspace.Enabled = False
            btnClean.Enabled = False
            btnDisableEnableSync.Enabled = False
        End If
    End Sub

    Private Sub HideControls()

    End Sub

    ''' <summary>
    ''' Walks the whole link setup: resolve the share, get remote credentials, let the user pick a
    ''' workspace folder, check for conflicts, register and save the link, transfer contributions,
    ''' then refresh.
    ''' </summary>
    Private Sub btnSelectWorkspaceFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectWorkspaceFolder.Click

        ' Declared outside Try so Finally can dispose the form; it is still Nothing if an earlier
        ' step throws.
        Dim frmsel As frmSelectKronodocWorkspaceFolder
        Try
            ' We can add web projects only in a vault that is enlisted to kronodoc share.

            'check all vault shares for existing kronodoc sync sharename, so user dont have to manually enlist AllalioKronodocSharename share
            'repeated logins this way are preventable
            Dim guessGCFsharename As String = getKronodocAllalioShareName()
            ' No saved share name means the folder has never been linked, so enlistProjectFolder
            ' finds a share and enlists the folder in it, or throws.
            If String.IsNullOrEmpty(guessGCFsharename) Then
                guessGCFsharename = enlistProjectFolder()
            End If

            'get share details
            Dim gcfshare As tableALLALIOShares.ALLALIOShare = tableALLALIOShares.getShareDetails(ExtensionHost, guessGCFsharename)
            Dim kronoUser As String = String.Empty
            Dim kronoPassword As String = String.Empty
            ' Credentials come back through the ByRef arguments; if the service returns something
            ' other than a two-item array they stay empty.
            getKronodocUser(gcfshare.remoteAccessUrl, guessGCFsharename, gcfshare.user, gcfshare.password, kronoUser, kronoPassword)

            frmsel = New frmSelectKronodocWorkspaceFolder()
            Dim username As String = ExtensionHost.ScriptObjects.User.Name
            ' UseTicket returns True, so the form is filled through a KronodocWebService built
            ' from the share's site URL, the remote credentials and the current user name.
            If Not UseTicket() Then
                'when not using ticket, the URL from kronodoc share record will be used
                frmsel.SiteAddress = gcfshare.siteUrl
                frmsel.UseTicketAuthentication = Boolean.FalseString
                frmsel.FillWorkspaces(kronoUser, kronoPassword)
            Else   'using ticket.... The URL of the AllalioKronodocSharename share will be used
                Dim webservice As KronodocWebService = New KronodocWebService(gcfshare.siteUrl, kronoUser, kronoPassword, username)
                frmsel.FillWorkspaces(webservice)  'this call will use the remote credentials to get a ticket
            End If

            ' The trimmed local folder name is given to the form and also becomes the first part
            ' of the project number.
            Dim folderNameInMeridian As String = ExtensionHost.ScriptObjects.Folder.Name.Trim
            frmsel.projectFolderNameInMeridian = folderNameInMeridian
            frmsel.ShowDialog(Me)

            If frmsel.OK Then
                ' For example folder "P100", workspace "12" and folder "7" give project number
                ' "P100-12-7".
                Dim projectNumber As String = String.Format("{0}-{1}-{2}", folderNameInMeridian, frmsel.WorkSpaceID, frmsel.ProjectFolderID)

                'do some kind of validation if necessary to check if this folder is already selected elsewhere
                ValidateSelecteFolder(gcfshare.siteUrl, kronoUser, kronoPassword, frmsel.WorkSpaceID, frmsel.ProjectFolderID, frmsel.tvFolders, frmsel.FolderPathInKronodoc)

                'save this information in the repository
                Dim result As Boolean = SaveFolderData(gcfshare.siteUrl, guessGCFsharename, frmsel.WorkSpaceID, frmsel.ProjectFolderID, projectNumber, frmsel.WorkSpaceInfo, gcfshare.remoteAccessUrl, gcfshare.user, gcfshare.password)

                'this code will transfer the share contributions after enlistment of vault into kronodoc share
                InitiateFolderTransfer(ExtensionHost)

                ' A successful save clears the sync date so the panel shows the structure as not
                ' created until the next sync.
                If result Then
                    'remove last wbs sync date, so it will be created again
                    CleanProjectSyncDate()
                End If

                ' Reloads the panel so the new link, the sync state and the button states are
                ' shown.
                ShowWorkspaceControls()

            End If  'FRM selection 

        Catch ex As Exception
            MessageBoxShowError(ex.Message)
        Finally
            ' Runs on every path, including cancel and errors, so the dialog is always released.
            If frmsel IsNot Nothing Then frmsel.Dispose()
            frmsel = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Shows an error message under the shared panel caption with one OK button.
    ''' </summary>
    Private Sub MessageBoxShowError(ByVal message As String)
        MessageBox.Show(String.Format("{0}", message),
                         KdString.DialogCaption,
                                     MessageBoxButtons.OK,
                                     MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Collects the FullPath of every leaf node by depth-first recursion; nodes with children add
    ''' nothing themselves, because creating a leaf folder later also creates its parents.
    ''' </summary>
    Private Sub getnodepath(ByVal nodes As TreeNodeCollection, ByRef paths As List(Of String))
        For Each cnode As TreeNode In nodes
            If cnode.Nodes.Count <> 0 Then
                getnodepath(cnode.Nodes, paths)
            Else
                paths.Add(cnode.FullPath.Trim)
            End If
        Next cnode
    End Sub

    ''' <summary>
    ''' Throws ApplicationException when the chosen workspace and folder pair is already linked to a
    ''' different repository folder, which stops the save in the caller.
    ''' </summary>
    Private Function ValidateSelecteFolder(ByVal siteUrl As String, ByVal user As String, ByVal password As String,
                                           ByVal wsid As String, ByVal fldid As String, ByVal tv As TreeView, ByVal FolderPathInKronodoc As String) As Boolean
        Dim project As WebProject.WebProjectDef = tableProjectWBS.GetProject(ExtensionHost, wsid, fldid)
        If Not String.IsNullOrEmpty(project.ProjectName) Then
            ' The path comparison ignores case, so linking the same folder again is allowed even
            ' if its case differs.
            If Not String.Compare(ExtensionHost.ScriptObjects.Folder.Path, project.FolderPath, True).Equals(0) Then
                Throw New ApplicationException(String.Format(My.Resources.ALLALIOCollaborationStatusResources.The_selected_folder_is_already_shared, vbCrLf, project.ProjectName, project.FolderPath))
            End If
        End If

    End Function

    'saves workspace and project properties
    Private Function SaveFolderData(ByVal kronoUrl As String, ByVal kronoShare As String, ByVal wsid As String,
                                    ByVal fldid As String, ByVal projNumber As String, ByVal wsinfo As String,
                                    ByVal remoteAccessWsUrl As String, ByVal UserName As String, ByVal Password As String) As Boolean
        ' Builds the remote start-folder record from the current folder and the selected ids,
        ' registers it remotely, then stores the project number and share name on the local
        ' folder.
        Dim currentFolderPath As String = ExtensionHost.ScriptObjects.Folder.Path
        Dim startFolder As WebProject.WebProjectDef = New WebProject.WebProjectDef
        startFolder.Folderid = fldid
        startFolder.FolderPath = currentFolderPath
        startFolder.Info = wsinfo
        startFolder.ProjectName = projNumber
        startFolder.ShareName = tableThisVaultShareName.GetThisVaultShareName(ExtensionHost)
        startFolder.SiteUrl = kronoUrl
        startFolder.Workspaceid = wsid

        ' The remote record is added before the local properties are saved, so a remote failure
        ' throws before anything is written locally.
        Dim RemoteAccessProxy As RemoteAccessWebService = New RemoteAccessWebService(remoteAccessWsUrl, UserName, Password)
        RemoteAccessProxy.addStartFolder(startFolder)

        'save location for default web project
        'set web project default properties
        Using objRepo As Server.BCRepository = ExtensionHost.Repository.Clone
            ' Works on a cloned repository and commits once, so both properties are saved
            ' together.
            Using folder As Server.BCFolder = CType(objRepo.GetFSObject(ExtensionHost.ScriptObjects.Folder.ID), Server.BCFolder)
                'save project id
                objRepo.SavePropertyValue(folder, "ALLALIOFolderPropertySet.WebProject", projNumber)
                objRepo.SavePropertyValue(folder, "ALLALIOFolderPropertySet.WebProjectSharename", kronoShare)
            End Using
            objRepo.Commit()
        End Using

        ' Goto reloads the current folder in the client so the new property values are visible.
        ExtensionHost.ScriptObjects.Client.Goto(ExtensionHost.ScriptObjects.Folder.ID)
        ' Every path that completes returns True; failures reach the caller as exceptions.
        Return True
    End Function

    ''' <summary>
    ''' Sends the new sync status (0 or 1) for the project, together with this vault's share name,
    ''' to the remote access service of the folder's saved share.
    ''' </summary>
    Private Sub UpdateWebProjectStatus(ByVal projNumber As String, ByVal status As Integer)
        Dim guessGCFsharename As String = getKronodocAllalioShareName()

        'get share details
        Dim gcfshare As tableALLALIOShares.ALLALIOShare = tableALLALIOShares.getShareDetails(ExtensionHost, guessGCFsharename)

        ' Uses the share's own stored user and password rather than the remote credentials from
        ' getKronodocUser.
        Dim RemoteAccessProxy As RemoteAccessWebService = New RemoteAccessWebService(gcfshare.remoteAccessUrl, gcfshare.user, gcfshare.password)
        RemoteAccessProxy.updateStatusStartFolder(projNumber, tableThisVaultShareName.GetThisVaultShareName(ExtensionHost), status)

    End Sub

    ''' <summary>
    ''' Returns the share saved by SaveFolderData; it is empty for a folder that has never been
    ''' linked.
    ''' </summary>
    Private Function getKronodocAllalioShareName() As String
        Return CStr(GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.WebProjectSharename"))
    End Function

    ''' <summary>
    ''' Enlists the current folder in the first known collaborating share that IsKronodocShare
    ''' accepts and returns that share's name.
    ''' </summary>
    Private Function enlistProjectFolder() As String
        Dim kronodocAllalioShareName As String = ""
        Dim mult As String = tableALLALIOShares.GetAllKnownCollaboratingVaults(ExtensionHost)
        'attempt to detect kronodoc allalio share name
        If Not String.IsNullOrEmpty(mult) Then
            ' Entries are checked in list order, and the first match ends the loop.
            For Each sharename As String In Split(mult, ";")
                If Not String.IsNullOrEmpty(sharename) Then
                    If tableALLALIOShares.IsKronodocShare(ExtensionHost, sharename) Then
                        kronodocAllalioShareName = sharename
                        Exit For
                    End If
                End If
            Next
        End If
        ' Throws when no known vault qualifies, so nothing further is set up.
        If String.IsNullOrEmpty(kronodocAllalioShareName) Then
            Throw New ApplicationException(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Kronodoc_ALLALIO_share_not_defined))
        End If

        'add new kronodoc allalio share name 
        Dim thisVaultShareName As String = tableThisVaultShareName.GetThisVaultShareName(ExtensionHost)
        ' The folder's share list is rebuilt from the found share and this vault's share name
        ' through AppendToTheListOfShares, then sorted by SortDelimitedString.
        Dim newValue As String = SortDelimitedString(AppendToTheListOfShares(kronodocAllalioShareName, thisVaultShareName))
        Using sf As Scripting.BCSFolder = ExtensionHost.ScriptObjects.Folder
            sf.Properties("ALLALIOFolderPropertySet.ALLALIOCollaboratingShares") = newValue
            ' Project-copy enlistment starts off, and release as master revision is turned on at
            ' folder level.
            sf.Properties("ALLALIOFolderPropertySet.EnlistProjectSharesForProjectCopies") = False
            'default setting is true
            sf.Properties("ALLALIOFolderPropertySet.AllowReleaseAsMasterRevision") = True   'folder level setting
        End Using
        Return kronodocAllalioShareName
    End Function

    'calls remote securityservice to get credentials in kronodoc share
    Private Sub getKronodocUser(ByVal remoteAccessUrl As String, ByVal ShareName As String, ByVal user As String, ByVal password As String, ByRef user_krono As String, ByRef password_krono As String)
        ' The share name is the only parameter of the remote credential request.
        Dim params(0) As Object
        params(0) = ShareName 'parameter

        ' Calls the remote ALLALIORequesCredentials operation with the share's stored login.
        Dim result As Object = CallALLALIOWebService(remoteAccessUrl, user, password, "", "ALLALIORequesCredentials", params)

        If result IsNot Nothing Then
            ' A usable reply is exactly two items: user, then password.
            If IsArray(result) AndAlso result.length = 2 Then
                user_krono = CStr(result(0))
                password_krono = CStr(result(1))
                Exit Sub
            End If
        Else
            ' Only a Nothing reply raises this error; other unexpected replies leave the outputs
            ' unchanged.
            Throw New ApplicationException(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Failed_to_get_credentials))
        End If
    End Sub

    'fetches folder information from workspace and create folders under the current project
    Private Sub btnSyncFolderStructureFromWorkspace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSyncFolderStructureFromWorkspace.Click
        ' Copies the remote folder tree of the linked project into the current folder, then stamps
        ' the sync date.
        Try
            Dim guessGCFsharename As String = getKronodocAllalioShareName()
            ' A folder without a saved share has never been linked, so syncing stops here.
            If String.IsNullOrEmpty(guessGCFsharename) Then
                Throw New ApplicationException(String.Format("Please select web project first."))
            End If


            'get share details
            Dim gcfshare As tableALLALIOShares.ALLALIOShare = tableALLALIOShares.getShareDetails(ExtensionHost, guessGCFsharename)
            Dim kronoUser As String = String.Empty
            Dim kronoPassword As String = String.Empty
            ' Same credential path as folder selection; the remote login comes back through the
            ' ByRef outputs.
            getKronodocUser(gcfshare.remoteAccessUrl, guessGCFsharename, gcfshare.user, gcfshare.password, kronoUser, kronoPassword)

            Dim frmsel As frmSelectKronodocWorkspaceFolder = New frmSelectKronodocWorkspaceFolder


            ' The tree is filled for the cached _wsid and _startprojectid, which
            ' ShowWorkspaceControls must have set.
            If Not UseTicket() Then
                frmsel.SiteAddress = gcfshare.siteUrl
                frmsel.UseTicketAuthentication = Boolean.FalseString
                frmsel.FillFoldersTree(kronoUser, kronoPassword, _wsid, _startprojectid)
            Else 'use ticket
                Dim rUser As String = ExtensionHost.ScriptObjects.User.Name
                Dim kws As KronodocWebService = New KronodocWebService(gcfshare.siteUrl, kronoUser, kronoPassword, rUser)

                frmsel.FillFoldersTree(kws, _wsid, _startprojectid)
            End If

            ' The form is used only to load the tree and is never shown here.
            Dim tv As TreeView = frmsel.tvFolders

            Dim paths As List(Of String) = New List(Of String)
            ' Only leaf paths are gathered; their parents are created by CreateFolder.
            getnodepath(tv.Nodes, paths)
            ' The first root node's text is taken as the project root; an empty tree throws here
            ' and is reported by the Catch.
            Dim projectroot As String = tv.Nodes(0).Text.Trim
            'Process folder creation in meridian folders
            CreateFoldersMain(projectroot, paths)

            Using sf As Scripting.BCSFolder = ExtensionHost.ScriptObjects.Folder
                ' Server time, not local time, is stored as the sync date.
                SetFolderProperty(sf, "ALLALIOFolderPropertySet.WebProjectSyncDate", ExtensionHost.Repository.ServerTime)
            End Using
            ExtensionHost.ScriptObjects.Client.Goto(ExtensionHost.ScriptObjects.Folder.ID)

            ShowWorkspaceSyncDate()

        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.ALLALIOCollaborationStatusResources.An_error_occured_format, ex.Message), KdString.DialogCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Maps every tree path under the project root onto the current folder and creates it; for
    ''' example root "Root", path "Root\Docs\A" and current folder "\Prj" give "\Prj\Docs\A".
    ''' </summary>
    Private Sub CreateFoldersMain(ByVal PrjRoot As String, ByVal paths As List(Of String))
        Dim currentFolder As String = ExtensionHost.ScriptObjects.Folder.Path

        For Each path As String In paths
            ' Paths that do not start with the root text are skipped.
            If path.StartsWith(PrjRoot) Then
                'adjusting path
                Dim tmpPath As String = currentFolder & path.Substring(PrjRoot.Length)
                ' Invalid characters are replaced before the repository sees the path.
                Dim newPath As String = makeValidPath(tmpPath)
                CreateFolder(ExtensionHost.Repository, newPath)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Trims each '\'-separated part and replaces characters not allowed in file names with '_';
    ''' for example "\Prj\ A:B " becomes "\Prj\A_B".
    ''' </summary>
    Private Function makeValidPath(ByVal path As String) As String
        Dim InvalidPathCharacters() As Char = System.IO.Path.GetInvalidFileNameChars
        ' A leading '\' gives an empty first part, and the join puts it back.
        Dim foldernames() As String = Split(path, "\", , CompareMethod.Text)
        For i As Integer = 0 To UBound(foldernames)
            foldernames(i) = Trim(foldernames(i))
            ' Each character found in InvalidPathCharacters becomes '_', and the others are kept.
            foldernames(i) = New String((From ch As Char In foldernames(i) Select If(InvalidPathCharacters.Contains(ch), "_"c, ch)).ToArray)
        Next

        Return String.Join("\", foldernames)

    End Function

    'recursively check generate commands to create folders
    '-------------------------------------------------
    Private Function CreateFolder(ByVal repo As Server.BCRepository, ByVal path As String) As Boolean
        ' Creates a folder path, creating any missing parents first; returns True only when this
        ' call created the last folder.
        Dim result As Boolean = False
        ' Takes the text after the last '\' by reversing, splitting and reversing back; "\A\B\C"
        ' gives "C".
        Dim FolderName As String = StrReverse(Split(StrReverse(path), "\", , CompareMethod.Text)(0))
        ' Removes the name and its separator, so "\A\B\C" leaves "\A\B"; for "\A" the result is
        ' empty.
        Dim ParentPath As New System.Text.StringBuilder(Strings.Left(path, Len(path) - Len(FolderName) - 1))
        ' An empty or relative parent gets a leading '\', so the top level resolves to "\".
        If Not ParentPath.ToString.StartsWith("\") Then
            ParentPath = ParentPath.Insert(0, "\")
        End If

        Dim ParentfolderPath As String = ParentPath.ToString
        Dim ParentFolderId As String = String.Empty

        ' A missing parent is created recursively in its own transaction, which is committed only
        ' when the recursion created something.
        If Not repo.FSObjectExists(ParentfolderPath) Then
            Using objRepo As Server.BCRepository = repo.NewTransaction
                If CreateFolder(objRepo, ParentfolderPath) Then objRepo.Commit()
            End Using
        End If

        ' The parent is looked up through the outer repository, after the parent's transaction has
        ' committed.
        ParentFolderId = repo.GetFSObject(ParentfolderPath).ID  'get parent folder id 

        ' An existing folder is left alone and the result stays False.
        If Not repo.FSObjectExists(path) Then
            Using objRepo As Server.BCRepository = repo.NewTransaction
                CType(objRepo.GetFSObject(ParentFolderId), Server.BCFolder).NewFolder(FolderName)
                objRepo.Commit()
            End Using
            result = True
        End If
        Return result
    End Function

    'clean project information from folder and subfolders
    Private Sub btnClean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClean.Click
        ' Clean-up is refused while documents below still reference the share, and otherwise needs
        ' the user's confirmation; both refusals arrive as exceptions shown below.
        Try
            Dim sharename As Object = ExtensionHost.ScriptObjects.Folder.Properties("ALLALIOFolderPropertySet.WebProjectSharename")
            CheckAllalioDocumentsInProjectFolder(CStr(sharename))
            'ask if user wants to continue
            If MessageBox.Show(My.Resources.ALLALIOCollaborationStatusResources.PP_Cleanup_are_you_sure, KdString.DialogCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Throw New ApplicationException(My.Resources.ALLALIOCollaborationStatusResources.Exception_operation_aborted)
            'delete everything under folder
            CleanProject()
        Catch ex As Exception
            ' Any failure, including the user's "No", ends the click with an error box.
            MessageBox.Show(String.Format("{0}", ex.Message), KronodocWorkspacePanel.KdString.DialogCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

    End Sub

    ''' <summary>
    ''' Throws when any object in the current folder's subtree has a custom
    ''' ALLALIOCollaboratingShares value matching the share name.
    ''' </summary>
    Private Sub CheckAllalioDocumentsInProjectFolder(ByVal ShareName As String)
        Dim currentFolder As Scripting.BCSFolder = ExtensionHost.ScriptObjects.Folder
        Dim sq As Server.BCSearchQuery = ExtensionHost.Repository.NewSearchQuery
        Dim pf As Server.BCPropertyFilter = sq.NewPropertyFilter
        ' Filters on the Custom property set, not on the folder property set used elsewhere.
        pf.Property = ExtensionHost.Repository.Environment.PropertySets("Custom").PropertyDefs("ALLALIOCollaboratingShares")
        pf.Operator = Server.OperatorKind.FOI_MATCHES
        ' The value is the share name followed by ';', the separator used in share lists.
        pf.Value = ShareName & ";"
        ' SA_PATH_TREE limits the search to the current folder and everything below it.
        sq.LimitSearchArea(Server.SearchAreaKind.SA_PATH_TREE, currentFolder.Path)
        Dim results As Server.BCSearchResults = ExtensionHost.Repository.ExecuteQuery(sq)
        If Not results.Count.Equals(0) Then
            Throw New ApplicationException(My.Resources.ALLALIOCollaborationStatusResources.PP_Cleanup_documents_included)
        End If

    End Sub

    ''' <summary>
    ''' Deletes the remote start-folder record first, then clears the local link properties and
    ''' refreshes the panel.
    ''' </summary>
    Private Sub CleanProject()
        Dim projNumber As Object = GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.WebProject")
        'delete web project al other selected vaults only
        DeleteWebProject(CStr(projNumber))

        ' All four properties are reset in one cloned repository and committed together.
        Using objRepo As Server.BCRepository = ExtensionHost.Repository.Clone
            Using folder As Server.BCFolder = CType(objRepo.GetFSObject(ExtensionHost.ScriptObjects.Folder.ID), Server.BCFolder)
                'delete all data
                objRepo.SavePropertyValue(folder, "ALLALIOFolderPropertySet.WebProject", String.Empty)
                objRepo.SavePropertyValue(folder, "ALLALIOFolderPropertySet.WebProjectSharename", String.Empty)
                objRepo.SavePropertyValue(folder, "ALLALIOFolderPropertySet.ALLALIOCollaboratingShares", String.Empty)
                ' An OLE date of 0 is the marker that ShowWorkspaceSyncDate reads as "not
                ' created".
                objRepo.SavePropertyValue(folder, "ALLALIOFolderPropertySet.WebProjectSyncDate", Date.FromOADate(0))
            End Using
            objRepo.Commit()
        End Using
        ExtensionHost.ScriptObjects.Client.Goto(ExtensionHost.ScriptObjects.Folder.ID)
        ShowWorkspaceControls()

    End Sub

    Private Sub DeleteWebProject(ByVal projNumber As String)
        Dim guessGCFsharename As String = getKronodocAllalioShareName()

        'get share details
        Dim gcfshare As tableALLALIOShares.ALLALIOShare = tableALLALIOShares.getShareDetails(ExtensionHost, guessGCFsharename)

        Dim RemoteAccessProxy As RemoteAccessWebService = New RemoteAccessWebService(gcfshare.remoteAccessUrl, gcfshare.user, gcfshare.password)
        RemoteAccessProxy.deleteStatusStartFolder(projNumber, tableThisVaultShareName.GetThisVaultShareName(ExtensionHost))

    End Sub

    ''' <summary>
    ''' Resets the sync date to the OLE-0 marker so the panel shows the structure as not created and
    ''' it can be rebuilt.
    ''' </summary>
    Private Sub CleanProjectSyncDate()
        'delete all 
        Using sf As Scripting.BCSFolder = ExtensionHost.ScriptObjects.Folder
            'to make sure all of this is rebuilt if user want to click button again. This is valid for web projects, not enlisted pointers
            sf.Properties("ALLALIOFolderPropertySet.WebProjectSyncDate") = Date.FromOADate(0)
        End Using

    End Sub

    ''' <summary>
    ''' Returns True, which sends both remote handlers through the ticket-based web service.
    ''' </summary>
    Private Function UseTicket() As Boolean

        Return True

    End Function

    ''' <summary>
    ''' Toggles remote synchronization for the linked project after the user confirms.
    ''' </summary>
    Private Sub btnDisableEnableSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisableEnableSync.Click
        Dim idLine As Object = GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.WebProject")

        ' Throws when the folder is not linked.
        If String.IsNullOrEmpty(CStr(idLine)) Then
            Throw New ApplicationException(My.Resources.ALLALIOCollaborationStatusResources.The_folder_is_not_in_collaboration)
        End If

        Dim oldprojectstatus As Boolean = _projectstatus
        ' The current state from _projectstatus picks the opposite status: True sends 0 (disable)
        ' and False sends 1 (enable).
        Dim newprojectstatus As Integer = If(oldprojectstatus = True, 0, 1)

        Dim message As String = String.Empty
        Dim caption As String = String.Empty
        If oldprojectstatus = True Then
            caption = My.Resources.ALLALIOCollaborationStatusResources.Disable_Synchronization
            message = My.Resources.ALLALIOCollaborationStatusResources.Proceeding_will_stop
        Else
            caption = My.Resources.ALLALIOCollaborationStatusResources.Enable_Synchronization
            message = My.Resources.ALLALIOCollaborationStatusResources.Proceeding_will_start
        End If
        ' Answering No returns without any remote call.
        If MessageBox.Show(message, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Return
        UpdateWebProjectStatus(CStr(idLine), newprojectstatus)
        ShowWorkspaceControls()
    End Sub

    ''' <summary>
    ''' Holds the shared dialog caption, read once from resources, for all message boxes in the
    ''' panel.
    ''' </summary>
    Public Class KdString
        Public Shared DialogCaption As String = My.Resources.ALLALIOCollaborationStatusResources.CAPTION_ALLALIO_PP
    End Class
End Class
