Imports System.Windows.Forms
Imports FenveTor.InnoCielo.Meridian

''' <summary>
''' Job 2 on the collaboration itself: the ALLALIO management page (edit, delist) and the folder page
''' that enlists a folder.
''' </summary>
<Collection("UI")>
Public Class ManagementTests

    ''' <summary>
    ''' The vault file is reloaded on every call, so the result shows what the page saved, not the
    ''' page's in-memory repository.
    ''' </summary>
    Private Shared Function Doc(ByVal site As String) As VaultObject
        Return Vault.Load(IO.Path.Combine(Sites.Folder, site & ".xml")).Documents.Single(Function(d) d.Id = "D1")
    End Function

    ''' <summary>
    ''' Each cell is "Column=Value", and only the text between the first and a second '=' becomes
    ''' the value. For example, "TargetShare=S3b" sets TargetShare to "S3b". Every value is passed
    ''' as a string, including "Pending=True".
    ''' </summary>
    Private Shared Sub AddRow(ByVal v As Vault, ByVal table As String, ParamArray cells As String())
        Dim t = v.Table(table)
        Dim row = t.AddRow()
        For Each cell In cells
            t.Set(row, t.ColumnIndex(cell.Split("="c)(0)), cell.Split("="c)(1))
        Next
    End Sub

    <Fact>
    Public Sub DelistRemovesTheSiteAndCleansTheDocumentsRows()
        ' The fill seeds a pending transfer of D1 and a queued DELETEDOC command, both for S3b, so
        ' delisting S3b has rows to clean.
        Sites.Create("S3a", {"S3b", "S3c"}, "S3a;S3b;S3c;", fill:=Sub(v)
                                                                      AddRow(v, "Transfers", "MainDocumentID=D1", "TargetShare=S3b", "Pending=True")
                                                                      AddRow(v, "ALLALIOCommands", "GlobalID=" & Sites.DocGlobalID, "TargetShare=S3b", "Command=DELETEDOC")
                                                                  End Sub)
        Using d As New Dialogs
            ' The delist dialog is answered by choosing S3b and pressing OK once it appears.
            d.Answer(Of frmDelistVault)(Sub(f)
                                            Dialogs.Find(Of ComboBox)(f, "cmbTargetShare").SelectedItem = "S3b"
                                            Dialogs.Find(Of Button)(f, "OK_Button").PerformClick()
                                        End Sub)
            Dim page As New frmALLALIOManagement With {.ExtensionHost = Host.Open("S3a", "D1")}
            ' The page loads its data from the host before it is made read-only, and the delist
            ' still takes effect in read-only mode.
            page.RaiseDataInitialize()
            page.ReadOnly = True
            Dialogs.Find(Of Button)(page, "btnDelist").PerformClick()
            Assert.Empty(d.Messages)
        End Using
        ' S3b is dropped, and the remaining shares keep their order.
        Assert.Equal("S3a;S3c;", Doc("S3a").GetProperty("Custom.ALLALIOCollaboratingShares"))
        Assert.Empty(Sites.Rows("S3a", "Transfers"))
        ' Delisting also removes the transfer and the command queued for S3b.
        Assert.Empty(Sites.Rows("S3a", "ALLALIOCommands"))
    End Sub

    <Fact>
    Public Sub ManagementEditsAreWrittenWhenThePageIsValidated()
        Sites.Create("S3d", {"S3e", "S3f"}, "S3d;S3e;S3f;")
        Using d As New Dialogs
            Dim page As New frmALLALIOManagement With {.ExtensionHost = Host.Open("S3d", "D1")}
            page.RaiseDataInitialize()
            Dim list = Dialogs.Find(Of ListView)(page, "LV_EnlistedVaults")
            ' The list shows the other shares first and the page's own site S3d last.
            Assert.Equal({"S3e", "S3f", "S3d"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            list.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "S3f").Checked = False
            Dialogs.Find(Of CheckBox)(page, "chkOwnershipLocked").Checked = True
            Dialogs.Find(Of TextBox)(page, "txtLockID").Text = "$ALLALIO\S3e"
            ' The edits above change only the controls; the saved values below are checked only
            ' after RaiseDataValidated.
            page.RaiseDataValidated()
            Assert.Empty(d.Messages)
        End Using
        Dim saved = ManagementTests.Doc("S3d")
        Assert.Equal("S3d;S3e;", saved.GetProperty("Custom.ALLALIOCollaboratingShares"))
        Assert.Equal("True", saved.GetProperty("Custom.ALLALIOOwnershipLocked"))
        ' The lock ID typed on the page is stored in the document's _DOCLOCKID property.
        Assert.Equal("$ALLALIO\S3e", saved.GetProperty("AMDocumentPropertySet._DOCLOCKID"))
    End Sub

    <Fact>
    Public Sub EnlistedFolderQueuesItsTransfers()
        ' No shares string is given, so F1 starts outside any collaboration.
        Sites.Create("S3g", {"S3h", "S3i"})
        Using d As New Dialogs
            Dim page As New BCAllalioFolderPage With {.ExtensionHost = Host.Open("S3g", "F1")}
            page.RaiseDataInitialize()
            page.ReadOnly = False
            Dim list = Dialogs.Find(Of ListView)(page, "LV_FolderShares")
            ' Only S3i is checked, yet the saved list below also holds the site's own share S3g,
            ' first.
            list.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "S3i").Checked = True
            page.RaiseDataValidated()
            Assert.Empty(d.Messages)
        End Using
        Dim folder = Vault.Load(IO.Path.Combine(Sites.Folder, "S3g.xml")).Folders.Single(Function(f) f.Id = "F1")
        Assert.Equal("S3g;S3i;", folder.GetProperty("ALLALIOFolderPropertySet.ALLALIOCollaboratingShares"))
        ' The folder itself is queued, with F1 as MainDocumentID and the checked share as target.
        Dim row = Sites.Rows("S3g", "Transfers").Single()
        Assert.Equal("F1", row("MainDocumentID"))
        Assert.Equal("S3i", row("TargetShare"))
        ' With no share checked, a folder that shares nothing stays out of the collaboration.
        Sites.Create("S3j", {"S3k"})
        Using d As New Dialogs
            Dim page As New BCAllalioFolderPage With {.ExtensionHost = Host.Open("S3j", "F1")}
            page.RaiseDataInitialize()
            page.ReadOnly = False
            page.RaiseDataValidated()
        End Using
        folder = Vault.Load(IO.Path.Combine(Sites.Folder, "S3j.xml")).Folders.Single(Function(f) f.Id = "F1")
        ' The If treats a missing property as empty, so the test passes whether the property is
        ' absent or blank.
        Assert.Equal("", If(folder.GetProperty("ALLALIOFolderPropertySet.ALLALIOCollaboratingShares"), ""))
    End Sub

End Class
