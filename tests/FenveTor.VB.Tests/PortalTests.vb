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

    Private ReadOnly kronodoc As KronodocServer
    Private ReadOnly remote As RemoteAccessServer
    Private ReadOnly site As String = "S6a" & Guid.NewGuid().ToString("N").Substring(0, 6)
    Private ReadOnly portal As String = "S6p" & Guid.NewGuid().ToString("N").Substring(0, 6)

    Public Sub New()
        Dim kport = Host.FreePort(), rport = Host.FreePort()
        kronodoc = New KronodocServer(String.Format("http://127.0.0.1:{0}/", kport), Nothing)
        Sites.Create(portal, {site}, fill:=Sub(v)
                                               v.SetProperty("KronodocUser", "kduser")
                                               v.SetProperty("KronodocPassword", "kdpass")
                                           End Sub)
        remote = New RemoteAccessServer(String.Format("http://127.0.0.1:{0}/ALLALIORemoteAccess/", rport), IO.Path.Combine(Sites.Folder, portal & ".xml"))
        Sites.Create(site, {portal}, fill:=Sub(v)
                                               Dim t = v.Table("ALLALIOShares")
                                               Dim row = t.Rows(0)
                                               t.Set(row, t.ColumnIndex("RootURL"), String.Format("http://127.0.0.1:{0}/ALLALIORemoteAccess/ALLALIORemoteAccess.asmx", rport))
                                               t.Set(row, t.ColumnIndex("VaultName"), String.Format("http://127.0.0.1:{0}", kport))
                                               t.Set(row, t.ColumnIndex("Type"), 4)
                                           End Sub)
    End Sub

    Private Function Panel(ByVal h As Extensions.ExtensionHost) As KronodocWorkspacePanel
        Dim p As New KronodocWorkspacePanel With {.ExtensionHost = h}
        p.ShowWorkspaceControls()
        Return p
    End Function

    Private Function Folder() As VaultObject
        Return Vault.Load(IO.Path.Combine(Sites.Folder, site & ".xml")).Folders.Single(Function(f) f.Id = "F1")
    End Function

    <Fact>
    Public Sub SelectWorkspaceFolderLinksTheFolderAtThePortal()
        Dim h = Host.Open(site, "F1")
        Using d As New Dialogs
            d.Answer(Of frmSelectKronodocWorkspaceFolder)(
                Sub(f)
                    Dim combo = Dialogs.Find(Of ComboBox)(f, "cmbSelectWorkspace")
                    Assert.Equal(1, combo.Items.Count)          ' the frozen workspace is left out
                    Dim tree = Dialogs.Find(Of TreeView)(f, "tvFolders")
                    Assert.Equal({"Engineering"}, tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                    Dialogs.Raise(tree, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(tree.Nodes(0), MouseButtons.Left, 1, 0, 0))
                    Dialogs.Find(Of Button)(f, "btnShowFolderStructure").PerformClick()
                    Dim process = tree.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Process")
                    tree.SelectedNode = process
                    Dialogs.Raise(tree, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(process, MouseButtons.Left, 1, 0, 0))
                    Dialogs.Find(Of RadioButton)(f, "rbCapex").Checked = True
                    Dialogs.Find(Of Button)(f, "btnOK").PerformClick()
                End Sub)
            Dialogs.Find(Of Button)(Panel(h), "btnSelectWorkspaceFolder").PerformClick()
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("Plant-12-101", Folder().GetProperty("ALLALIOFolderPropertySet.WebProject"))
        Assert.Equal(portal, Folder().GetProperty("ALLALIOFolderPropertySet.WebProjectSharename"))
        Dim row = Sites.Rows(portal, "WebProjects").Single()
        Assert.Equal("\Plant", row("ProjectPath"))
        Assert.Equal("12", row("WorkspaceID"))
        Assert.Equal(1, row("Active"))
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
                    tree.SelectedNode = tree.Nodes(0)
                    Dialogs.Raise(tree, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(tree.Nodes(0), MouseButtons.Left, 1, 0, 0))
                    Dialogs.Find(Of RadioButton)(f, "rbOpex").Checked = True
                    Dialogs.Find(Of Button)(f, "btnOK").PerformClick()
                End Sub)
            Dialogs.Find(Of Button)(Panel(h), "btnSelectWorkspaceFolder").PerformClick()
            Assert.Empty(d.Messages)
        End Using
        Dim made = kronodoc.Data.Elements("Folder").Single(Function(x) CStr(x.Attribute("name")) = "Plant")
        Assert.Equal("100", CStr(made.Attribute("parent")))
        Assert.Equal("Plant-12-" & CStr(made.Attribute("id")), Folder().GetProperty("ALLALIOFolderPropertySet.WebProject"))
    End Sub

    ''' <summary>The folder as linked to workspace 12, folder 101 (Process), with the project row copied from the portal.</summary>
    Private Sub Link()
        For Each name In {site, portal}
            Dim v = Vault.Load(IO.Path.Combine(Sites.Folder, name & ".xml"))
            Dim t = v.Table("WebProjects")
            Dim row = t.AddRow()
            For Each cell In {"Project=Plant-12-101", "ProjectPath=\Plant", "WorkspaceID=12", "FolderID=101", "Info=Plant 12 : P12", "Active=1", "ShareName=" & site}
                t.Set(row, t.ColumnIndex(cell.Split("="c)(0)), cell.Split("="c)(1))
            Next
            If name = site Then
                Dim f = v.Folders.Single(Function(x) x.Id = "F1")
                f.SetProperty("ALLALIOFolderPropertySet.WebProject", "Plant-12-101")
                f.SetProperty("ALLALIOFolderPropertySet.WebProjectSharename", portal)
                f.SetProperty("ALLALIOFolderPropertySet.ALLALIOCollaboratingShares", portal & ";" & site & ";")
            End If
            v.Save()
        Next
    End Sub

    <Fact>
    Public Sub SyncCreatesTheWorkspaceFoldersUnderTheProject()
        Link()
        Dim h = Host.Open(site, "F1")
        Using d As New Dialogs
            Dim p = Panel(h)
            Assert.Equal("Synchronization enabled", Dialogs.Find(Of Label)(p, "lbSyncStatus").Text)
            Dialogs.Find(Of Button)(p, "btnSyncFolderStructureFromWorkspace").PerformClick()
            Assert.Empty(d.Messages)
        End Using
        Dim v = Vault.Load(IO.Path.Combine(Sites.Folder, site & ".xml"))
        Assert.Contains(v.Folders, Function(f) f.Name = "Pumps" AndAlso f.Parent = "F1")
        Assert.NotNull(Folder().GetProperty("ALLALIOFolderPropertySet.WebProjectSyncDate"))
    End Sub

    <Fact>
    Public Sub DisableSyncSwitchesTheStartFolderOffAtThePortal()
        Link()
        Using d As New Dialogs With {.MessageAnswer = "Yes"}
            Dialogs.Find(Of Button)(Panel(Host.Open(site, "F1")), "btnDisableEnableSync").PerformClick()
        End Using
        Assert.Equal(0, Sites.Rows(portal, "WebProjects").Single()("Active"))
    End Sub

    <Fact>
    Public Sub CleanUnlinksTheFolderAndRemovesTheStartFolder()
        Link()
        Using d As New Dialogs With {.MessageAnswer = "Yes"}
            Dialogs.Find(Of Button)(Panel(Host.Open(site, "F1")), "btnClean").PerformClick()
            Assert.Single(d.Messages)
        End Using
        Assert.Empty(Sites.Rows(portal, "WebProjects"))
        Assert.Equal("", If(Folder().GetProperty("ALLALIOFolderPropertySet.WebProject"), ""))
    End Sub

    <Fact>
    Public Sub CleanIsRefusedWhileDocumentsAreSharedWithThePortal()
        Link()
        Dim v = Vault.Load(IO.Path.Combine(Sites.Folder, site & ".xml"))
        v.Documents(0).SetProperty("Custom.ALLALIOCollaboratingShares", portal & ";" & site & ";")
        v.Save()
        Using d As New Dialogs With {.MessageAnswer = "Yes"}
            Dialogs.Find(Of Button)(Panel(Host.Open(site, "F1")), "btnClean").PerformClick()
            Assert.Contains("included in the project portal", d.Messages.Single())
        End Using
        Assert.Single(Sites.Rows(portal, "WebProjects"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        kronodoc.Dispose()
        remote.Dispose()
    End Sub

End Class
