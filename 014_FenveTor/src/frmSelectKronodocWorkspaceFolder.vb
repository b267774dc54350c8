' Lets a user pick a workspace and then a folder inside it from a KronodocWebService, and hands
' the chosen path and IDs back to the caller. The caller sets SiteAddress, then calls
' FillWorkspaces with either credentials or an existing service; this loads the workspaces, sorts
' them and lists them in the combo box, and selecting one loads its root folders into the tree.
' Choosing a root with the show button or a double-click switches the tree out of roots mode and
' loads the folder structure to a depth read from the current user's registry. OK records the
' selected node, optionally appends projectFolderNameInMeridian and resolves that folder's ID,
' sets OK and closes the form; IsTreeViewRootsMode decides how clicks and OK behave.
Option Explicit On

Imports System.Windows.Forms

Public Class frmSelectKronodocWorkspaceFolder
    ''' <summary>
    ''' True only when btnOK closed the form with a folder node selected outside roots mode, and
    ''' False on cancel, so callers read it after the form closes.
    ''' </summary>
    Public OK As Boolean

    Private siteUrl As String
    ''' <summary>
    ''' Picks the service the private helpers use: when True they reuse kservice, which is set by
    ''' the service-taking overloads; when False they build a new service from siteUrl and the
    ''' stored credentials.
    ''' </summary>
    Private UseTicketAuth As Boolean = True
    Private folderPath As String
    ''' <summary>
    ''' Folder name appended under the chosen node when rbOpex is checked, so the caller sets it
    ''' before the user presses OK.
    ''' </summary>
    Public projectFolderNameInMeridian As String

    ''' <summary>
    ''' Workspaces returned by the service, where each entry's Index ties it to its combo box row,
    ''' or holds -1 for an unnamed workspace that was not listed.
    ''' </summary>
    Private allWorks As List(Of KronodocWebService.workspace)

#Region "KronodocAuthentication"
    Dim _user As String
    Dim _password As String
#End Region

#Region "Properties"
    WriteOnly Property SiteAddress() As String
        Set(ByVal value As String)
            siteUrl = value
        End Set
    End Property

    ''' <summary>
    ''' The String value goes into a Boolean field through VB's implicit conversion, so text such as
    ''' "True" or "False" is expected.
    ''' </summary>
    WriteOnly Property UseTicketAuthentication() As String
        Set(ByVal value As String)
            UseTicketAuth = value
        End Set
    End Property

    ReadOnly Property FolderPathInKronodoc() As String
        Get
            Return folderPath
        End Get
    End Property

    ''' <summary>
    ''' _FolderID is the root folder ID taken from a clicked node's Tag, and _depth is the number of
    ''' levels FolderStructure requests.
    ''' </summary>
    Dim _WorkSpaceID As String
    Dim _WorkSpaceInfo As String
    Dim _FolderID As String
    Dim _depth As Integer
    Dim _Project As String
    Dim _ProjectFolderID As String
#End Region

#Region "CaoFunctions"
    ''' <summary>
    ''' Keeps the credentials so that later helpers can build their own service when ticket
    ''' authentication is off.
    ''' </summary>
    Sub FillWorkspaces(ByVal user As String, ByVal password As String)
        _user = user
        _password = password

        Dim service As New KronodocWebService(siteUrl, _user, _password)

        FillWorkspacesBase(service)
    End Sub

    ''' <summary>
    ''' Stores the given service in kservice, which the helpers reuse while UseTicketAuth is True.
    ''' </summary>
    Sub FillWorkspaces(ByVal service As KronodocWebService)
        kservice = service
        FillWorkspacesBase(kservice)
    End Sub

    Private Sub FillWorkspacesBase(ByVal service As KronodocWebService)
        Cursor.Current = Cursors.WaitCursor
        ' KronoListWorkspaces fills the service's list, which GetWorkspaces then returns, so these
        ' two calls must stay in this order.
        service.KronoListWorkspaces()
        Cursor.Current = Cursors.Default

        allWorks = service.GetWorkspaces()

        If allWorks.Count.Equals(0) Then
            ' Throws before the combo box is touched, so an empty result never reaches
            ' ShowWorkspaces.
            Throw New ALLALIOProjectPortalException("", My.Resources.FensaRixResources.No_workspaces)
        End If

        ShowWorkspaces()
        btnOK.Enabled = False
        SetDepth()
    End Sub

    ''' <summary>
    ''' Loads a given workspace folder straight into the tree and passes "-1" as the depth argument,
    ''' unlike FolderStructure, which passes _depth.
    ''' </summary>
    Sub FillFoldersTree(ByVal user As String, ByVal password As String, ByVal workspaceID As String, ByVal folder As String)
        _user = user
        _password = password

        Dim service As New KronodocWebService(siteUrl, _user, _password)
        tvFolders.Nodes.Clear()
        Cursor.Current = Cursors.WaitCursor
        service.KronoFolderStructure(workspaceID, folder, tvFolders, "-1")
        Cursor.Current = Cursors.Default
    End Sub

    Private kservice As KronodocWebService
    Sub FillFoldersTree(ByVal service As KronodocWebService, ByVal workspaceID As String, ByVal folder As String)

        kservice = service

        tvFolders.Nodes.Clear()
        Cursor.Current = Cursors.WaitCursor
        kservice.KronoFolderStructure(workspaceID, folder, tvFolders, "-1")
        Cursor.Current = Cursors.Default
    End Sub

    ReadOnly Property WorkSpaceID() As String
        Get
            Return _WorkSpaceID
        End Get
    End Property

    ReadOnly Property WorkSpaceInfo() As String
        Get
            Return _WorkSpaceInfo
        End Get
    End Property

    ReadOnly Property ProjectPath() As String
        Get
            Return _Project
        End Get
    End Property

    ReadOnly Property ProjectFolderID() As String
        Get
            Return _ProjectFolderID
        End Get
    End Property

#End Region

#Region "Common Functions"
    ''' <summary>
    ''' Leaves roots mode before loading, so later node clicks select a target folder and enable OK
    ''' instead of choosing a root. Exceptions from the load propagate to the event handlers, which
    ''' show them in a message box.
    ''' </summary>
    Private Sub ShowFoldersMain()
        IsTreeViewRootsMode = False

        FolderStructure()

        tvFolders.Focus()
        lbTreeViewText.Text = String.Format("{0}:", My.Resources.FensaRixResources.Folder_Folder)
        btnShowFolderStructure.Enabled = False
    End Sub

    Private Sub FolderStructure()
        Dim service As KronodocWebService
        ' IIf evaluates both branches, so a new KronodocWebService is constructed even when
        ' kservice is the one returned.
        service = IIf(UseTicketAuth, kservice, New KronodocWebService(siteUrl, _user, _password))

        tvFolders.Nodes.Clear()
        Cursor.Current = Cursors.WaitCursor
        ' A Timeout registry value overrides the service timeout. -1 means no value was found, and
        ' the service's own setting is then kept.
        Dim timeout As Integer = getTimeOutFromRegistry()
        If Not timeout.Equals(-1) Then
            service.settimeout = timeout
        End If
        ' Fetches the tree below the chosen root to _depth levels. For example, with no Depth
        ' registry value SetDepth leaves _depth at 3, so "3" is sent.
        service.KronoFolderStructure(_WorkSpaceID, _FolderID, tvFolders, Convert.ToString(_depth))
        Cursor.Current = Cursors.Default
        tvFolders.Show()
    End Sub

    ''' <summary>
    ''' Walks every node depth first and reads each FullPath.
    ''' </summary>
    Private Sub getnode1(ByVal nods As TreeNodeCollection)
        For Each nod As TreeNode In nods
            Dim path As String = nod.FullPath
            If nod.Nodes.Count <> 0 Then
                getnode1(nod.Nodes)
            End If
        Next
    End Sub

    Private Sub CreateProjectInRoot(ByVal workspaceID As String, ByVal folderPath As String)
        Dim service As KronodocWebService
        service = IIf(UseTicketAuth, kservice, New KronodocWebService(siteUrl, _user, _password))
        ' Only a non-empty folder ID replaces _ProjectFolderID; otherwise the selected node's Tag,
        ' set in btnOK_Click, is kept.
        Dim fid As String = service.getFolder(workspaceID, folderPath)
        If Not String.IsNullOrEmpty(fid) Then
            _ProjectFolderID = fid
        End If
    End Sub
#End Region

#Region "Workspaces and Root folders"
    Private Sub ShowWorkspaces()
        ' Sorting by name before adding keeps combo order the same as allWorks order, and Index
        ' stores the row that Items.Add returns.
        allWorks.Sort(Function(x As KronodocWebService.workspace, y As KronodocWebService.workspace) x.name.CompareTo(y.name))

        For Each w As KronodocWebService.workspace In allWorks
            If Not String.IsNullOrEmpty(w.name) Then
                ' For example, name "Alpha", code "A1" and not selectable give "Alpha  (A1) "
                ' followed by the Not_accessible text.
                Dim item As String = String.Format("{0}  ({1}){2}", w.name, w.Code, IIf(w.selectable, "", " " + My.Resources.FensaRixResources.Not_accessible))
                w.Index = cmbSelectWorkspace.Items.Add(item)
            Else
                w.Index = -1
            End If
        Next

        ' Moving the selection off -1 raises SelectedIndexChanged, which loads the first entry's
        ' root folders.
        cmbSelectWorkspace.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Runs after the roots are fetched, because that fetch can change selectable. The row at the
    ''' stored Index is rewritten and reselected, which raises SelectedIndexChanged again and takes
    ''' its not-selectable branch.
    ''' </summary>
    Private Sub CheckNotSelectableWorkspaces(ByVal w1 As KronodocWebService.workspace)
        If Not w1.selectable Then
            Dim item As String = String.Format("{0}  ({1}){2}", w1.name, w1.Code, " " + My.Resources.FensaRixResources.Not_accessible)
            Dim i As Integer = w1.Index
            cmbSelectWorkspace.Items.RemoveAt(i)
            cmbSelectWorkspace.Items.Insert(i, item)
            cmbSelectWorkspace.SelectedIndex = i
        End If
    End Sub

    Private Sub ShowRootFolders(ByVal workspace As KronodocWebService.workspace)
        IsTreeViewRootsMode = True
        Me.tvFolders.Nodes.Clear()

        Me.tvFolders.BeginUpdate()
        ' Roots are cached on the workspace object and fetched only the first time that workspace
        ' is shown.
        If workspace.Roots Is Nothing Then
            Dim service As KronodocWebService
            service = IIf(UseTicketAuth, kservice, New KronodocWebService(siteUrl, _user, _password))
            service.WorkspaceRootFolders(workspace)
            CheckNotSelectableWorkspaces(workspace)
        End If

        If Not workspace.Roots Is Nothing Then
            For Each folder As KronodocWebService.rootfolder In workspace.Roots
                Dim node As New TreeNode(folder.name)
                ' The root ID in Tag is read back when the node is clicked.
                node.Tag = folder.ID
                Me.tvFolders.Nodes.Add(node)
            Next
        End If
        Me.tvFolders.EndUpdate()
    End Sub

#End Region

    Private Sub cmbSelectWorkspace_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSelectWorkspace.SelectedIndexChanged
        ' Stored for FindIndex, which List.Find calls on each workspace until one's Index matches
        ' the combo row.
        SelectedIndex = cmbSelectWorkspace.SelectedIndex
        Dim w As KronodocWebService.workspace = allWorks.Find(AddressOf FindIndex)
        If w.selectable Then
            _WorkSpaceID = w.ID
            _WorkSpaceInfo = String.Format("{0} : {1}", w.name, w.Code)
            btnShowFolderStructure.Enabled = False
            ShowRootFolders(w)
            lbTreeViewText.Text = My.Resources.FensaRixResources.Root_folder
            btnOK.Enabled = False
        Else
            tvFolders.Nodes.Clear()
            btnShowFolderStructure.Enabled = False
            btnOK.Enabled = False
        End If
    End Sub

    Private Function FindIndex(ByVal work As KronodocWebService.workspace) As Boolean
        If work.Index = SelectedIndex Then
            Return True
        End If
        Return False
    End Function

    Private SelectedNode As TreeNode

    Private IsTreeViewRootsMode As Boolean
    Dim SelectedIndex As String
    Private Sub tvFolders_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvFolders.NodeMouseClick
        If IsTreeViewRootsMode Then
            ' In roots mode a click only remembers the root ID and enables the show button. In
            ' folder mode it remembers the node so SetFocusSelectedNode can restore it.
            _FolderID = e.Node.Tag
            btnShowFolderStructure.Enabled = True
        Else
            tvFolders.Focus()
            SelectedNode = e.Node
            btnOK.Enabled = True
        End If
    End Sub

    Private Sub tvFolders_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvFolders.NodeMouseDoubleClick
        ' Double-clicking a root loads its structure at once; double-clicks are ignored in folder
        ' mode.
        If IsTreeViewRootsMode Then
            _FolderID = e.Node.Tag
            Try
                ShowFoldersMain()
            Catch ex As Exception
                MessageBox.Show(String.Format(My.Resources.FensaRixResources.An_error_occured_format, ex.Message.Trim), My.Resources.FensaRixResources.CAPTION_Show_Folders, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub btnShowFolderStructure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowFolderStructure.Click
        Try
            ShowFoldersMain()
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.FensaRixResources.An_error_occured_format, ex.Message.Trim), My.Resources.FensaRixResources.CAPTION_Show_Folders, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' OK becomes True only outside roots mode with a node selected. For example, node path
        ' "Projects\P1" with rbOpex checked gives folderPath "Projects\P1\" followed by
        ' projectFolderNameInMeridian, while rbCapex gives "Projects\P1" alone.
        If Not IsTreeViewRootsMode Then
            If tvFolders.SelectedNode IsNot Nothing Then
                _Project = tvFolders.SelectedNode.FullPath
                _ProjectFolderID = tvFolders.SelectedNode.Tag

                If rbOpex.Checked Then
                    folderPath = _Project + "\" + projectFolderNameInMeridian
                    CreateProjectInRoot(_WorkSpaceID, folderPath)
                Else 'rbCapex.Checked
                    folderPath = _Project
                End If

                OK = True
            Else
                OK = False
            End If
        Else
            OK = False
        End If

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        OK = False
        Me.Close()
    End Sub

    Private Sub rbOpex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOpex.Click
        SetFocusSelectedNode()
    End Sub

    Private Sub rbCapex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCapex.Click
        SetFocusSelectedNode()
    End Sub

    ''' <summary>
    ''' Clicking a radio button takes focus away from the tree, so this refocuses it and reselects
    ''' the node remembered on the last click.
    ''' </summary>
    Private Sub SetFocusSelectedNode()
        If tvFolders.SelectedNode IsNot Nothing Then
            tvFolders.Focus()
            tvFolders.SelectedNode = Me.SelectedNode
        End If
    End Sub

    ''' <summary>
    ''' Starts from a depth of 3 and replaces it with the registry Depth value when one is present.
    ''' </summary>
    Private Sub SetDepth()
        _depth = 3
        Dim depth As Integer = getDepthFromRegistry()
        If Not depth.Equals(-1) Then
            _depth = depth
        End If
    End Sub

    ''' <summary>
    ''' Reads Depth from the current user's registry key. A missing key or value returns -1, which
    ''' callers treat as unset, and Convert.ToInt32 throws on non-numeric data.
    ''' </summary>
    Private Function getDepthFromRegistry() As Integer
        Dim objValue As Object = Nothing
        Dim regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Teldavio\AutoManager Meridian\CurrentVersion\ProjectPortal")
        If Not regKey Is Nothing Then
            objValue = regKey.GetValue("Depth")
            regKey.Close()
        End If
        If (objValue IsNot Nothing) Then
            Return Convert.ToInt32(objValue)
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Same lookup as getDepthFromRegistry, but for the Timeout value, again returning -1 when the
    ''' key or value is absent.
    ''' </summary>
    Private Function getTimeOutFromRegistry() As Integer
        Dim objValue As Object = Nothing
        Dim regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Teldavio\AutoManager Meridian\CurrentVersion\ProjectPortal")
        If Not regKey Is Nothing Then
            objValue = regKey.GetValue("Timeout")
            regKey.Close()
        End If
        If (objValue IsNot Nothing) Then
            Return Convert.ToInt32(objValue)
        Else
            Return -1
        End If
    End Function
End Class
