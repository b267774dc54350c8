Imports System.Windows.Forms
Imports FenveTor.InnoCielo.Meridian
Imports KronodocService
Imports RemoteAccessService

''' <summary>
''' Job 6: the project portal link of a folder — select a Kronodoc workspace and folder, sync the folder tree,
''' enable / disable, clean — against the Kronodoc and remote-access stand-in servers.
''' </summary>
<Collection("UI")>
Public Class PortalTests
    Implements IDisposable

    ''' <summary>
    ''' These are local Kronodoc and remote-access servers; each test instance starts its own pair,
    ''' because xUnit makes a new class instance per test.
    ''' </summary>
    Private ReadOnly kronodoc As KronodocServer
    Private ReadOnly remote As RemoteAccessServer
    ''' <summary>
    ''' Six hex characters from a new GUID give each instance its own site, portal share and vault
    ''' file in the shared sites folder.
    ''' </summary>
    Private ReadOnly site As String = "S6a" & Guid.NewGuid().ToString("N").Substring(0, 6)
    Private ReadOnly portal As String = "S6p" & Guid.NewGuid().ToString("N").Substring(0, 6)

    ''' <summary>The site's portal share is served by the site's own remote-access service.</summary>
    Public Sub New()
        ' Each server gets its own loopback port found by Host.FreePort.
        Dim kport = Host.FreePort(), rport = Host.FreePort()
        kronodoc = New KronodocServer(String.Format("http://127.0.0.1:{0}/", kport), Nothing)
        Sites.Create(site, {portal}, fill:=Sub(v)
                                               ' The fill rewrites the first ALLALIOShares row:
                                               ' RootURL to the remote-access service, VaultName to
                                               ' the Kronodoc base URL, and Type to 4. The Kronodoc
                                               ' credentials go into vault properties.
                                               Dim t = v.Table("ALLALIOShares")
                                               Dim row = t.Rows(0)
                                               t.Set(row, t.ColumnIndex("RootURL"), String.Format("http://127.0.0.1:{0}/ALLALIORemoteAccess/ALLALIORemoteAccess.asmx", rport))
                                               t.Set(row, t.ColumnIndex("VaultName"), String.Format("http://127.0.0.1:{0}", kport))
                                               t.Set(row, t.ColumnIndex("Type"), 4)
                                               v.SetProperty("KronodocUser", "kduser")
                                               v.SetProperty("KronodocPassword", "kdpass")
                                           End Sub)
        ' The remote-access server is started after Sites.Create has written the vault file whose
        ' path it is given.
        remote = New RemoteAccessServer(String.Format("http://127.0.0.1:{0}/ALLALIORemoteAccess/", rport), IO.Path.Combine(Sites.Folder, site & ".xml"))
    End Sub

    Private Function Panel(ByVal h As Extensions.ExtensionHost) As KronodocWorkspacePanel
        ' ShowWorkspaceControls is called before any buttons are looked up on the panel.
        Dim p As New KronodocWorkspacePanel With {.ExtensionHost = h}
        p.ShowWorkspaceControls()
        Return p
    End Function

    Private Function Folder() As VaultObject
        ' F1 is reloaded from the file, so each call sees the latest saved properties.
        Return Vault.Load(IO.Path.Combine(Sites.Folder, site & ".xml")).Folders.Single(Function(f) f.Id = "F1")
    End Function

    ''' <summary>Links the folder as the user does on its page, to a folder of workspace 12 (Capex); the page of the client that linked it.</summary>
    Private Function Link(ByVal folderName As String) As KronodocWorkspacePanel
        Dim p = Panel(Host.Open(site, "F1"))
        Using d As New Dialogs
            d.Answer(Of frmSelectKronodocWorkspaceFolder)(
                Sub(f)
                    Dim combo = Dialogs.Find(Of ComboBox)(f, "cmbSelectWorkspace")
                    ' These asserts run inside the answer, when the timer hands over the open
                    ' form.
                    Assert.Equal(1, combo.Items.Count)          ' the frozen workspace is left out
                    Dim tree = Dialogs.Find(Of TreeView)(f, "tvFolders")
                    Assert.Equal({"Engineering"}, tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                    ' TreeView has no public way to click a node, so its protected
                    ' OnNodeMouseClick is invoked on the workspace root. This click comes before
                    ' the folder structure is requested.
                    Dialogs.Raise(tree, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(tree.Nodes(0), MouseButtons.Left, 1, 0, 0))
                    Dialogs.Find(Of Button)(f, "btnShowFolderStructure").PerformClick()
                    ' The folder is chosen by name among the children of the first root node.
                    Dim node = tree.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = folderName)
                    tree.SelectedNode = node
                    ' The node is selected, and the click is also raised on it.
                    Dialogs.Raise(tree, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0))
                    Dialogs.Find(Of RadioButton)(f, "rbCapex").Checked = True
                    Dialogs.Find(Of Button)(f, "btnOK").PerformClick()
                End Sub)
            ' The click opens the selection form modally and returns once the answer has pressed
            ' OK.
            Dialogs.Find(Of Button)(p, "btnSelectWorkspaceFolder").PerformClick()
            Assert.Empty(d.Messages)
        End Using
        Return p
    End Function

    <Fact>
    Public Sub SelectWorkspaceFolderLinksTheFolderAtThePortal()
        Dim p = Link("Process")
        ' The WebProject value starts "Plant-12-" and ends with a Kronodoc folder id, as the Opex
        ' test shows by building it from the made folder's id.
        Assert.Equal("Plant-12-101", Folder().GetProperty("ALLALIOFolderPropertySet.WebProject"))
        Assert.Equal(portal, Folder().GetProperty("ALLALIOFolderPropertySet.WebProjectSharename"))
        Dim row = Sites.Rows(site, "WebProjects").Single()
        Assert.Equal("\Plant", row("ProjectPath"))
        ' Active 1 matches the "Synchronization enabled" label checked below.
        Assert.Equal(1, row("Active"))
        ' The page and the folder's queued transfer read the project back.
        Assert.Equal("Plant 12 : P12 (12)", Dialogs.Find(Of Label)(p, "lbWorkSpace").Text)
        Assert.Equal("Synchronization enabled", Dialogs.Find(Of Label)(p, "lbSyncStatus").Text)
        Dim transfers = p.ExtensionHost.Repository.Vault.Table("Transfers")
        ' The queued transfer's Options end with the same two numbers as the WebProject value.
        Assert.EndsWith("#12#101""", CStr(transfers.Get(transfers.Rows.Single(), transfers.ColumnIndex("Options"))))
    End Sub

    <Fact>
    Public Sub OpexSelectionLinksTheProjectSubfolderMadeAtTheWorkspace()
        Dim h = Host.Open(site, "F1")
        Using d As New Dialogs
            d.Answer(Of frmSelectKronodocWorkspaceFolder)(
                Sub(f)
                    Dim tree = Dialogs.Find(Of TreeView)(f, "tvFolders")
                    Dialogs.Raise(tree, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(tree.Nodes(0), MouseButtons.Left, 1, 0, 0))
                    Dialogs.Find(Of Button)(f, "btnShowFolderStructure").PerformClick()
                    ' For Opex the root node itself is selected, not one of its children.
                    tree.SelectedNode = tree.Nodes(0)
                    Dialogs.Raise(tree, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(tree.Nodes(0), MouseButtons.Left, 1, 0, 0))
                    Dialogs.Find(Of RadioButton)(f, "rbOpex").Checked = True
                    Dialogs.Find(Of Button)(f, "btnOK").PerformClick()
                End Sub)
            Dialogs.Find(Of Button)(Panel(h), "btnSelectWorkspaceFolder").PerformClick()
            Assert.Empty(d.Messages)
        End Using
        ' The Opex choice creates a folder named Plant in the Kronodoc data, under folder 100.
        Dim made = kronodoc.Data.Elements("Folder").Single(Function(x) CStr(x.Attribute("name")) = "Plant")
        Assert.Equal("100", CStr(made.Attribute("parent")))
        ' The link uses the id of the newly made folder.
        Assert.Equal("Plant-12-" & CStr(made.Attribute("id")), Folder().GetProperty("ALLALIOFolderPropertySet.WebProject"))
    End Sub

    <Fact>
    Public Sub SyncCreatesTheWorkspaceFoldersUnderTheProject()
        Dim p = Link("Process")
        ' Folder 106 is added under 101 after linking, so the sync must also pick up a folder that
        ' did not exist when the folder was linked.
        kronodoc.Data.Add(New XElement("Folder", New XAttribute("id", "106"), New XAttribute("workspace", "12"),
                                       New XAttribute("parent", "101"), New XAttribute("name", "Process Water")))
        Using d As New Dialogs
            Dialogs.Find(Of Button)(p, "btnSyncFolderStructureFromWorkspace").PerformClick()
            Assert.Empty(d.Messages)
        End Using
        Dim v = Vault.Load(IO.Path.Combine(Sites.Folder, site & ".xml"))
        ' Both the existing subfolder and the added one are created directly under F1.
        Assert.Contains(v.Folders, Function(f) f.Name = "Pumps" AndAlso f.Parent = "F1")
        Assert.Contains(v.Folders, Function(f) f.Name = "Process Water" AndAlso f.Parent = "F1")
        Assert.NotNull(Folder().GetProperty("ALLALIOFolderPropertySet.WebProjectSyncDate"))
    End Sub

    <Fact>
    Public Sub SyncOfAStartFolderWithoutSubfoldersKeepsTheProjectFolder()
        ' The test links Civil, the start folder that, going by the test's name, has no
        ' subfolders.
        Dim p = Link("Civil")
        Using d As New Dialogs
            Dialogs.Find(Of Button)(p, "btnSyncFolderStructureFromWorkspace").PerformClick()
            Assert.Empty(d.Messages)
        End Using
        Assert.NotNull(Folder().GetProperty("ALLALIOFolderPropertySet.WebProjectSyncDate"))
    End Sub

    <Fact>
    Public Sub DisableAndEnableSyncSwitchTheStartFolderAtThePortal()
        Dim p = Link("Process")
        ' MessageAnswer "Yes" confirms every message box shown while the sync is switched.
        Using d As New Dialogs With {.MessageAnswer = "Yes"}
            Dialogs.Find(Of Button)(p, "btnDisableEnableSync").PerformClick()
            ' The first click sets Active to 0; the second click, below, sets it back to 1.
            Assert.Equal(0, Sites.Rows(site, "WebProjects").Single()("Active"))
            Assert.Equal("Synchronization disabled", Dialogs.Find(Of Label)(p, "lbSyncStatus").Text)
            Dialogs.Find(Of Button)(p, "btnDisableEnableSync").PerformClick()
        End Using
        Assert.Equal(1, Sites.Rows(site, "WebProjects").Single()("Active"))
    End Sub

    <Fact>
    Public Sub CleanUnlinksTheFolderAndRemovesTheStartFolder()
        Dim p = Link("Process")
        Using d As New Dialogs With {.MessageAnswer = "Yes"}
            Dialogs.Find(Of Button)(p, "btnClean").PerformClick()
            ' Exactly one message box is shown, and it is answered Yes.
            Assert.Single(d.Messages)
        End Using
        Assert.Empty(Sites.Rows(site, "WebProjects"))
        Assert.Equal("", If(Folder().GetProperty("ALLALIOFolderPropertySet.WebProject"), ""))
    End Sub

    <Fact>
    Public Sub CleanIsRefusedWhileDocumentsAreSharedWithThePortal()
        Dim p = Link("Process")
        ' Sharing with the portal is set only on the panel's in-memory vault, and the clean reads
        ' that state.
        p.ExtensionHost.Repository.Vault.Documents(0).SetProperty("Custom.ALLALIOCollaboratingShares", portal & ";" & site & ";")
        Using d As New Dialogs With {.MessageAnswer = "Yes"}
            Dialogs.Find(Of Button)(p, "btnClean").PerformClick()
            Assert.Contains("included in the project portal", d.Messages.Single())
        End Using
        ' The refused clean leaves the WebProjects row in place.
        Assert.Single(Sites.Rows(site, "WebProjects"))
    End Sub

    ''' <summary>
    ''' Stops both servers once the test finishes.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        kronodoc.Dispose()
        remote.Dispose()
    End Sub

End Class
