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

    Public Sub Dispose() Implements IDisposable.Dispose
        kronodoc.Dispose()
        remote.Dispose()
    End Sub

End Class
