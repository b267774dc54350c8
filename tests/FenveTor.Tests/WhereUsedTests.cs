/*
 * Tests the where-used and Tags4Tag extension pages against a vault built by WhereUsedVault. They
 * cover registration with the client, the licence, privilege and script checks, the list of a
 * folder's main-tag documents with its folder filter, report and viewer, and the link manager.
 * Tests change vault data through the fill callback and settings through the settings argument.
 * WhereUsedVault.Show plays the client opening a page. Modal.Run answers the dialogs a page raises
 * and returns the message-box texts, which tests count or match.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ClosedXML.Excel;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.UI.WhereUsed;
using FenveTor.InnoCielo.Interop.AMViewX2Ex;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Server;
using MeridianClient;
using Xunit;
using AxAMViewX = AxFenveTor.InnoCielo.Interop.AMViewX2Ex.AxAMViewX;

namespace FenveTor.Tests
{
  /// <summary>The models vault with the asset-management settings written, the scripts the pages ask and
  /// where-used data: tag T1 (Pump), the main tag of the folders, is used in P-101 (\Plant) and P-102
  /// (\Plant\Area2); P-103 uses no tag.</summary>
  static class WhereUsedVault
  {
    /// <summary>
    /// A null settings argument falls back to ModelsVault.Settings(). The fill callback runs last
    /// inside the builder, after the where-used data, so a test can remove or replace the scripts
    /// and privileges added here.
    /// </summary>
    public static BCRepository Create(EnvironmentSet settings = null, Action<Vault> fill = null)
    {
      var repository = ModelsVault.Create(v =>
      {
        v.Users[0].Privileges.AddRange(new[] { "ViewAssetManagementPages", "_DOCUMENT_VIEWCONTENT" });
        v.Folders.Add(new VaultObject { Id = "F2", Name = "Area2", Parent = "F1" });
        // D2 carries text content, which the viewer test expects to see displayed.
        v.Documents.Add(new VaultObject { Id = "D2", Name = "P-102.txt", Parent = "F2", Type = "Drawing", Content = "Pump P-101, area 2" });
        v.Documents.Add(new VaultObject { Id = "D3", Name = "P-103.dwg", Parent = "F1", Type = "Drawing" });
        // Both references start at T1. D3 gets none, so among the .dwg drawings it is the one a
        // name search finds unlinked.
        v.References.Add(new VaultReference { Id = "R1", Type = "RT1", Source = "T1", Destination = "D1" });
        v.References.Add(new VaultReference { Id = "R2", Type = "RT1", Source = "T1", Destination = "D2" });
        // Each entry is split at '=' into a script function name and its value, so
        // "AMMMainTagDocumentId=T1" gives the name AMMMainTagDocumentId and the value T1.
        foreach (var script in new[] { "AMMUseMainTag=true", "AMMMainTagDocumentId=T1", "AMMWhereUsedPageIsVisible=true", "AMMTags4TagPageIsVisible=true" })
          v.ScriptFunctions.Add(new VaultScriptFunction { Name = script.Split('=')[0], Value = script.Split('=')[1] });
        fill?.Invoke(v);
      });
      using (IEnvironmentSetEditor editor = new AssetManagement.Settings.Environment.Implementation.LegacySetEditor(repository))
      {
        editor.Set = settings ?? ModelsVault.Settings();
        editor.Write(false);
      }
      // The vault is saved to its file so that sessions opened on Vault.FilePath see the data and
      // the written settings.
      repository.Vault.Save();
      IniSettingsHelper.ResetIsWelvarelApwf();
      return repository;
    }

    /// <summary>A page as the host client shows an object to view: read-only; when its visibility check
    /// passes, its DataInitialize and Shown, then in a window.</summary>
    public static bool Show(BCExtensionPageControl page, ExtensionHost host, Form window)
    {
      page.ExtensionHost = host;
      page.ReadOnly = true;
      // A failed visibility check returns false before DataInitialize and Shown run, and the page
      // is never added to the window.
      if (!page.RaiseVisibilityCheck())
      {
        return false;
      }
      page.RaiseDataInitialize();
      page.RaiseShown();
      page.Dock = DockStyle.Fill;
      window.Controls.Add(page);
      // The window is shown modelessly, so control comes back to the test while Modal.Run's timer
      // answers any modal dialogs.
      window.Show();
      return true;
    }

    /// <summary>The host client over the vault, showing the object in the window.</summary>
    public static ExtensionHost Host(BCRepository repository, string currentObjectId, Form window)
    {
      // The current object decides what the page lists: folder F2 goes through its main tag, while
      // tag T1 lists its own documents.
      return new ExtensionHost(repository, window) { CurrentObject = repository.GetFSObject(currentObjectId) };
    }

    public static List<string> Column(DataGridView grid, string column)
    {
      // Only visible rows are kept, so rows hidden by a filter drop out. Convert.ToString turns
      // null cells into empty strings.
      return grid.Rows.Cast<DataGridViewRow>().Where(r => r.Visible).Select(r => Convert.ToString(r.Cells[column].Value)).ToList();
    }
  }

  /// <summary>
  /// xUnit runs the tests of one collection one after another, and this class sets the process-wide
  /// FENVETOR_EXCEL_DIR variable.
  /// </summary>
  [Collection("Excel")]
  public class WhereUsedTests
  {
    [Fact]
    public void RegistersAndUnregistersFromTheClient()
    {
      var repository = WhereUsedVault.Create();
      using (var session = new ExtensionSession(repository.Vault.FilePath, "WhereUsedUIExtension"))
      {
        Assert.Empty(Modal.Run(session.Register));
        var entry = session.Repository.Vault.UIExtensions.Single(x => x.Name == "WhereUsedUIExtension");
        // The session status reads 2 once the extension is registered and 0 after Unregister.
        Assert.Equal(2, session.Status());
        Assert.Equal("AMDocument", entry.TypeID);
        // The extension is attached to the cabinet class, given by its ObjectKind number, and to
        // document type DT2. The cabinet entry depends on AMMUseMainTag, as the script theory
        // shows.
        Assert.Equal(new[] { "Class " + (int)ObjectKind.FScabinet, "DocumentType DT2" }, entry.AttachedTo.Select(a => a.Kind + " " + a.Target));

        session.Unregister();
        Assert.Equal(0, session.Status());
        Assert.Empty(session.Repository.Vault.UIExtensions);
      }
    }

    [Theory]
    [InlineData("WhereUsedUIExtension")]
    [InlineData("Tags4TagUIExtension")]
    public void WithoutTheLicenceTheClientShowsNoPage(string extension)
    {
      // Tag-to-tag links shown, so that Tags4Tag too is attached to the tag type.
      var settings = ModelsVault.Settings();
      settings.referenceSet.tag2TagReferencesAreVisible = true;
      var repository = WhereUsedVault.Create(settings);
      using (var session = new ExtensionSession(repository.Vault.FilePath, extension))
      {
        // Registering and opening run under one Modal.Run, so the licence message from either step
        // is caught. Exactly one message is expected.
        var messages = Modal.Run(() => { session.Register(); session.Open(repository.GetDocument("T1")); });
        Assert.Empty(session.Pages);
        Assert.Contains("client seat is not obtained", messages.Single());
      }
    }

    [Fact]
    public void ListsFiltersReportsAndViewsTheDocumentsOfTheFoldersMainTag()
    {
      // A fresh random folder receives the report, so the Single() lookup below finds just the
      // workbook written here.
      var excel = Path.Combine(Path.GetTempPath(), "FenveTor.Tests", Path.GetRandomFileName());
      Environment.SetEnvironmentVariable("FENVETOR_EXCEL_DIR", excel);
      var repository = WhereUsedVault.Create();
      using (var window = new Form())
      {
        var page = new WhereUsedForm();
        var grid = Modal.Get<DataGridView>(page, "documentsDataGridView");
        string[] folders = null;
        var messages = Modal.Run(() =>
        {
          // On folder F2 the main tag T1 lists D1 and D2 with their full paths, in that order.
          Assert.True(WhereUsedVault.Show(page, WhereUsedVault.Host(repository, "F2", window), window));
          Assert.Equal(new[] { @"\Plant\P-101.dwg", @"\Plant\Area2\P-102.txt" }, WhereUsedVault.Column(grid, "_ObjectPath"));
          // The filter opens the dialog handled below. The report writes a workbook into the Excel
          // folder. The viewer button opens a DocumentsViewerForm that is still open after Run
          // returns.
          Modal.Get<Button>(page, "folderFilterButton").PerformClick();
          Modal.Get<Button>(page, "reportButton").PerformClick();
          Modal.Get<Button>(page, "viewerButton").PerformClick();
        }, dialog =>
        {
          var list = Modal.Get<ListBox>(dialog, "Items");
          folders = list.Items.Cast<string>().ToArray();
          // Choosing \Plant\Area2 and pressing OK leaves only D2 visible, and the report and
          // viewer then work on that row.
          list.SelectedItem = @"\Plant\Area2";
          Modal.Get<Button>(dialog, "OK").PerformClick();
        });

        Assert.Empty(messages);
        Assert.Equal(new[] { @"\", @"\Plant", @"\Plant\Area2" }, folders);
        Assert.Equal(new[] { "D2" }, WhereUsedVault.Column(grid, "AMID"));
        using (var book = new XLWorkbook(Directory.GetFiles(excel, "*.xlsx").Single()))
        {
          // Cell A1 holds the title with the tag's name. Row 3, column 2 holds the first listed
          // document, which is the filtered P-102.txt.
          Assert.Equal("Documents using Pump.tag", book.Worksheet(1).Cell(1, 1).GetString());
          Assert.Equal("P-102.txt", book.Worksheet(1).Cell(3, 2).GetString());
        }
        var viewer = Application.OpenForms.OfType<DocumentsViewerForm>().Single();
        // The viewer shows D2's text, and its title is the file name followed by "- content".
        Assert.Equal("Pump P-101, area 2", Modal.Get<AxAMViewX>(viewer, "axAMViewX1").ShownText);
        Assert.Equal("P-102.txt - content", viewer.Text);
        viewer.Close();
      }
    }

    [Fact]
    public void LinksAndUnlinksDocumentsFoundByName()
    {
      var repository = WhereUsedVault.Create();
      using (var window = new Form())
      {
        var page = new WhereUsedForm();
        WhereUsedVault.Show(page, WhereUsedVault.Host(repository, "T1", window), window);
        List<string> found = null;
        var messages = Modal.Run(() => Modal.Get<Button>(page, "manageLinksButton").PerformClick(), dialog =>
        {
          // Of the two .dwg drawings matching "P-10?", D1 is already linked to T1, so the found
          // grid lists only P-103.dwg.
          Modal.Get<TextBox>(dialog, "documentNameTextBox").Text = "P-10?.dwg";
          Modal.Get<Button>(dialog, "findButton").PerformClick();
          var foundGrid = Modal.Get<DataGridView>(dialog, "foundDataGridView");
          found = WhereUsedVault.Column(foundGrid, "_DISPLAYNAME");
          // Linking the found row adds a T1-to-D3 reference. Then only P-101.dwg is selected for
          // removal, so R1 goes and R2 stays.
          foundGrid.Rows[0].Selected = true;
          Modal.Get<Button>(dialog, "createLinkButton").PerformClick();
          var referenced = Modal.Get<DataGridView>(dialog, "referencedDataGridView");
          referenced.ClearSelection();
          referenced.Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells["_DISPLAYNAME"].Value == "P-101.dwg").Selected = true;
          Modal.Get<Button>(dialog, "removeLinkButton").PerformClick();
          dialog.Close();
        });

        Assert.Empty(messages);
        Assert.Equal(new[] { "P-103.dwg" }, found);
        // OrderBy makes the check independent of the order the references are stored in.
        Assert.Equal(new[] { "D2", "D3" }, repository.Vault.References.Where(r => r.Source == "T1").Select(r => r.Destination).OrderBy(d => d));
        // After the dialog closes, the page grid lists the new set of linked documents.
        Assert.Equal(new[] { "P-102.txt", "P-103.dwg" }, WhereUsedVault.Column(Modal.Get<DataGridView>(page, "documentsDataGridView"), "Name").OrderBy(n => n));
      }
    }

    [Theory]
    [InlineData("false", new[] { "DocumentType DT2" }, 0)]
    [InlineData(null, new string[0], 1)]
    public void TheMainTagScriptDecidesTheCabinetAttachmentAndItsLackFailsTheRegistration(string useMainTag, string[] attachments, int messages)
    {
      var repository = WhereUsedVault.Create(fill: v =>
      {
        // Removing first and adding only a non-null value lets the null case leave the script out
        // entirely.
        v.ScriptFunctions.RemoveAll(f => f.Name == "AMMUseMainTag");
        if (useMainTag != null)
          v.ScriptFunctions.Add(new VaultScriptFunction { Name = "AMMUseMainTag", Value = useMainTag });
      });
      using (var session = new ExtensionSession(repository.Vault.FilePath, "WhereUsedUIExtension"))
      {
        // With "false" the extension attaches to DT2 alone and no message appears. Without the
        // script, registration shows one message and attaches to nothing.
        Assert.Equal(messages, Modal.Run(session.Register).Count);
        Assert.Equal(attachments, session.Repository.Vault.UIExtensions.Single().AttachedTo.Select(a => a.Kind + " " + a.Target));
      }
    }

    /// <summary>
    /// The page shows only with the privilege and a "true" script. A missing privilege or "false"
    /// hides it silently, and a missing script hides it with one message.
    /// </summary>
    [Theory]
    [InlineData("ViewAssetManagementPages", "true", true, 0)]
    [InlineData(null, "true", false, 0)]
    [InlineData("ViewAssetManagementPages", "false", false, 0)]
    [InlineData("ViewAssetManagementPages", null, false, 1)]
    public void ThePageShowsToPrivilegedUsersUnlessTheScriptSaysNo(string privilege, string visible, bool shown, int messages)
    {
      var repository = WhereUsedVault.Create(fill: v =>
      {
        v.Users[0].Privileges.Remove("ViewAssetManagementPages");
        if (privilege != null)
          v.Users[0].Privileges.Add(privilege);
        v.ScriptFunctions.RemoveAll(f => f.Name == "AMMWhereUsedPageIsVisible");
        if (visible != null)
          v.ScriptFunctions.Add(new VaultScriptFunction { Name = "AMMWhereUsedPageIsVisible", Value = visible });
      });
      using (var window = new Form())
      {
        var result = false;
        // result is assigned inside the action, so Show's return value is read once its dialogs
        // have been answered.
        Assert.Equal(messages, Modal.Run(() => result = WhereUsedVault.Show(new WhereUsedForm(), WhereUsedVault.Host(repository, "T1", window), window)).Count);
        Assert.Equal(shown, result);
      }
    }

    [Fact]
    public void AFolderWithoutAMainTagListsNothingAndSaysWhy()
    {
      // The main-tag script returns an empty id, and the page is then shown on folder F2.
      var repository = WhereUsedVault.Create(fill: v => v.ScriptFunctions.Single(f => f.Name == "AMMMainTagDocumentId").Value = "");
      using (var window = new Form())
      {
        var page = new WhereUsedForm();
        var messages = Modal.Run(() => WhereUsedVault.Show(page, WhereUsedVault.Host(repository, "F2", window), window));
        // One message explains the failure, the grid stays empty and link management is disabled.
        Assert.Contains("The main tag of the folder could not be retrieved.", messages.Single());
        Assert.Empty(WhereUsedVault.Column(Modal.Get<DataGridView>(page, "documentsDataGridView"), "AMID"));
        Assert.False(Modal.Get<Button>(page, "manageLinksButton").Enabled);
      }
    }

    [Fact]
    public void TheViewerShowsNoContentWithoutThePrivilege()
    {
      // _DOCUMENT_VIEWCONTENT is replaced in place by _DOCUMENT_VIEWRENDITION, so the user keeps a
      // view privilege but loses the content one.
      var repository = WhereUsedVault.Create(fill: v => v.Users[0].Privileges[v.Users[0].Privileges.IndexOf("_DOCUMENT_VIEWCONTENT")] = "_DOCUMENT_VIEWRENDITION");
      using (var viewer = new DocumentsViewerForm())
      {
        viewer.Show();
        viewer.Document = repository.GetDocument("D2");
        var control = Modal.Get<AxAMViewX>(viewer, "axAMViewX1");
        // No file is loaded, and the control's background string carries the refusal instead.
        Assert.Null(control.FileName);
        Assert.Equal("You have no privilege to view the document's content.", control.BgString);
      }
    }

    [Fact]
    public void WithoutTheEditTagsPrivilegeTheLinkManagerLinksNothing()
    {
      var repository = WhereUsedVault.Create(fill: v => v.Users[0].Privileges.Remove("EditTags"));
      using (IDisposable presenter = new LinkManagerPresenter(repository, ModelsVault.Settings(), repository.GetDocument("T1"), null))
      using (var form = new ManageWhereUsedForm((ILinkManagerPresenter)presenter))
      {
        form.Show();
        Modal.Get<Button>(form, "findButton").PerformClick();
        Modal.Get<DataGridView>(form, "foundDataGridView").Rows[0].Selected = true;
        // With a found row selected, the title still ends in the privilege note and the create
        // button stays disabled.
        Assert.EndsWith("(You have no privilege to edit the links of this object.)", form.Text);
        Assert.False(Modal.Get<Button>(form, "createLinkButton").Enabled);

        // Double-clicking the found row must not try to link it either.
        var found = Modal.Get<DataGridView>(form, "foundDataGridView");
        // The row and the reference count are captured before the double-click so both can be
        // compared after it.
        var row = ((DataRowView)found.Rows[0].DataBoundItem).Row;
        var references = repository.Vault.References.Count;
        // OnCellMouseDoubleClick is protected, so reflection raises a left double-click on cell
        // (0,0). An empty RowError and an unchanged count show that no link was made.
        typeof(DataGridView).GetMethod("OnCellMouseDoubleClick", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
          .Invoke(found, new object[] { new DataGridViewCellMouseEventArgs(0, 0, 2, 2, new MouseEventArgs(MouseButtons.Left, 2, 2, 2, 0)) });
        Assert.Equal("", row.RowError);
        Assert.Equal(references, repository.Vault.References.Count);
      }
    }
  }
}
