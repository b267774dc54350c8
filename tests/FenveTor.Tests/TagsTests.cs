/*
 * Tests the tags extensions end to end on vaults built by TagsVault. They cover registration and
 * licensing of the tags page and smart search, the tags page with its workbook export, the
 * manage-tags form that links tags to document D1, and the smart search form. Dialogs opened by
 * button clicks are driven inside Modal.Run's callback, and the messages it returns are asserted,
 * mostly as empty. Forms are shown for real and closed at the end of each test. Protected handlers
 * are called by reflection to simulate double-clicks and link clicks.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ClosedXML.Excel;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.UI.Tags;
using FenveTor.AssetManagement.UICommon.UIExtensions;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Server;
using MeridianClient;
using Xunit;

namespace FenveTor.Tests
{
  public class TagsExtensionTests
  {
    /// <summary>
    /// Only the file path is returned, so each ExtensionSession opens its own repository from that
    /// file.
    /// </summary>
    static string NewVaultFile(Action<InnoCielo.Meridian.Vault> fill = null)
    {
      return TagsVault.Create(fill).Vault.FilePath;
    }

    [Fact]
    public void ClientRegistersReportsAndUnregistersTheTagsExtensions()
    {
      // EditTags is defined beforehand, so registration meets an existing privilege and only adds
      // the missing ones.
      var file = NewVaultFile(v => v.PrivilegeDefs.Add(new InnoCielo.Meridian.VaultPrivilege { Name = "EditTags" }));
      using (var search = new ExtensionSession(file, "TagsSmartSearchUIExtension"))
      {
        // The search extension is registered first and, as the end of the test checks, outlives
        // unregistering the tags extension.
        Assert.Empty(Modal.Run(search.Register));
      }
      using (var tags = new ExtensionSession(file, "TagsUIExtension"))
      {
        Assert.Equal((int)RegistrationStatus.NotRegistered, tags.Status());
        Assert.Empty(Modal.Run(tags.Register));

        Assert.Equal((int)RegistrationStatus.Registered, tags.Status());
        var vault = tags.Repository.Vault;
        var tagsRef = vault.UIExtensions.Single(x => x.Name == "TagsUIExtension");
        // The class GUID in "B" format, with braces, is compared to the stored Clsid ignoring
        // case.
        Assert.Equal(typeof(TagsUIExtension).GUID.ToString("B"), tagsRef.Clsid, StringComparer.OrdinalIgnoreCase);
        Assert.Equal("AMDocument", tagsRef.TypeID);
        // On every document type but the tag type.
        Assert.Equal(new[] { "Class:" + (int)ObjectKind.Document, "DocumentType:DT1" }, tagsRef.AttachedTo.Select(a => a.Kind + ":" + a.Target));
        Assert.Equal(new[] { "Class:" + (int)ObjectKind.CategoryConnectedDocument },
          vault.UIExtensions.Single(x => x.Name == "TagsSmartSearchUIExtension").AttachedTo.Select(a => a.Kind + ":" + a.Target));
        // The existing EditTags comes first, followed by the two privileges registration added.
        Assert.Equal(new[] { "EditTags", "CreateTags", "ViewAssetManagementPages" }, vault.PrivilegeDefs.Select(p => p.Name));
        // EditTags existed before, so the new view privilege went to the roles.
        Assert.Equal(new[] { "ViewAssetManagementPages" }, vault.Roles.Single().Privileges);

        tags.Unregister();
        Assert.Equal((int)RegistrationStatus.NotRegistered, tags.Status());
        // Unregistering removes only the tags extension's own entry.
        Assert.Equal(new[] { "TagsSmartSearchUIExtension" }, vault.UIExtensions.Select(x => x.Name));
      }
    }

    [Fact]
    public void WithoutALicenceThereIsNoPageAndTheSearchCommandDoesNothing()
    {
      var file = NewVaultFile();
      using (var tags = new ExtensionSession(file, "TagsUIExtension"))
      using (var search = new ExtensionSession(file, "TagsSmartSearchUIExtension"))
      {
        // Both sessions register and open inside one Modal.Run, and any dialog throws, so a dialog
        // appearing fails the test; instead two licence messages are expected.
        var messages = Modal.Run(() =>
        {
          tags.Register();
          search.Register();
          tags.Open(tags.Repository.GetDocument("D1"));
          search.Open(search.Repository.Environment);
          search.Composer.RaiseCommandExecute(search.Commands.Single());
        }, form => throw new InvalidOperationException("no dialog expected: " + form.Text));

        // Without a licence the tags session creates no page at all.
        Assert.Empty(tags.Pages);
        Assert.Equal(2, messages.Count);
        Assert.All(messages, m => Assert.Contains("client seat is not obtained", m));
      }
    }
  }

  /// <summary>
  /// Belongs to the same shared xUnit collection as the tag-to-tag tests, so they are not run in
  /// parallel.
  /// </summary>
  [Collection("Excel")]
  public class TagsPageTests
  {
    /// <summary>
    /// The page is hosted in a visible window, and the visibility check's result is passed out
    /// before data initialisation. ReadOnly is set before RaiseShown, which is why the properties
    /// grid later reports read-only.
    /// </summary>
    static TagsForm ShowPage(BCRepository repository, object currentObject, out bool visible)
    {
      var host = new ExtensionHost(repository) { CurrentObject = currentObject };
      var page = new TagsForm { ExtensionHost = host, Dock = DockStyle.Fill };
      var window = new Form { Width = 700, Height = 400 };
      window.Controls.Add(page);
      window.Show();
      visible = page.RaiseVisibilityCheck();
      page.RaiseDataInitialize();
      page.ReadOnly = true;
      page.RaiseShown();
      return page;
    }

    [Fact]
    public void ShowsTheTagsOfTheDocumentTheirPropertiesAndSendsThemToExcel()
    {
      // A fresh random temp folder is named in FENVETOR_EXCEL_DIR, so the single .xlsx found later
      // can only come from this test.
      var dir = Path.Combine(Path.GetTempPath(), "FenveTor.Tests", Path.GetRandomFileName());
      Environment.SetEnvironmentVariable("FENVETOR_EXCEL_DIR", dir);
      var repository = TagsVault.Create();
      bool visible;
      var page = ShowPage(repository, repository.GetDocument("D1"), out visible);
      var grid = Modal.Get<DataGridView>(page, "tagsDataGridView");

      Assert.True(visible);
      Assert.Equal(new object[] { "P-101", "V-7" }, grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["TagId"].Value));
      grid.ClearSelection();
      // Selecting the second row, V-7, makes it the tag whose properties the dialog shows.
      grid.Rows[1].Selected = true;
      string[] properties = null;
      Assert.Empty(Modal.Run(() =>
      {
        // The properties button opens the dialog handled by the second callback; the report button
        // produces the workbook checked afterwards.
        Modal.Get<Button>(page, "propertiesButton").PerformClick();
        Modal.Get<Button>(page, "reportButton").PerformClick();
      }, dialog =>
      {
        var list = Modal.Get<DataGridView>(dialog, "Properties");
        // Each row becomes "name=value", with " (read-only)" appended when the list grid is
        // read-only.
        properties = list.Rows.Cast<DataGridViewRow>().Select(r => r.Cells[0].Value + "=" + r.Cells[1].Value + (list.ReadOnly ? " (read-only)" : "")).ToArray();
        dialog.Close();
      }));
      Assert.Contains("Tags.TagId=V-7 (read-only)", properties);
      using (var book = new XLWorkbook(Directory.GetFiles(dir, "*.xlsx").Single()))
      {
        var sheet = book.Worksheet(1);
        // Row 1 holds the title and row 2 the headers; tags start at row 3, so T1 is on row 3 and
        // T2 on row 4.
        Assert.Equal("Tags into P-101.dwg", sheet.Cell(1, 1).GetString());
        Assert.Equal(new[] { "AMID", "Name", "TagId" }, new[] { 1, 2, 3 }.Select(c => sheet.Cell(2, c).GetString()));
        Assert.Equal(new[] { "T1", "T2" }, new[] { 3, 4 }.Select(r => sheet.Cell(r, 1).GetString()));
      }
      page.FindForm().Close();
    }

    [Fact]
    public void PageIsHiddenForAFolderWithoutPlaceholderAndForAUserWithoutTheViewPrivilege()
    {
      var repository = TagsVault.Create();
      bool visible;
      // Folder F1 has no placeholder, so the page reports itself not visible.
      ShowPage(repository, repository.GetFSObject("F1"), out visible).FindForm().Close();
      Assert.False(visible);

      // The guest user lacks the view privilege, so even document D1 hides the page.
      repository.Vault.User = "guest";
      ShowPage(repository, repository.GetDocument("D1"), out visible).FindForm().Close();
      Assert.False(visible);
    }
  }

  public class ManageTagsFormTests
  {
    /// <summary>The vault with 260 more tags X-001 … X-260, one page and a bit.</summary>
    static BCRepository ManyTags()
    {
      // D3 formatting zero-pads the ids: i = 7 gives "X-007" and i = 260 gives "X-260".
      return TagsVault.Create(v =>
      {
        for (var i = 1; i <= 260; i++)
        {
          var tag = new InnoCielo.Meridian.VaultObject { Id = "X" + i, Name = "X" + i + ".tag", Parent = "F1", Type = "Tag" };
          tag.SetProperty("Tags.TagId", "X-" + i.ToString("D3"));
          v.Documents.Add(tag);
        }
      });
    }

    static ManageTagsForm Show(BCRepository repository)
    {
      // Builds the presenter for document D1 from the environment settings stored in the vault.
      var presenter = new LinkManagerPresenter(repository, Utilities.GetEnvironmentSettings(repository.Environment), repository.GetDocument("D1"), null);
      var form = new ManageTagsForm(presenter);
      form.Show();
      return form;
    }

    static void Select(DataGridView grid, string tagId)
    {
      grid.ClearSelection();
      // Rows are chosen by their bound TagId, not by index. The refresh and DoEvents let pending
      // UI messages run before the next click.
      grid.Rows.Cast<DataGridViewRow>().Single(r => Equals(((DataRowView)r.DataBoundItem)["TagId"], tagId)).Selected = true;
      grid.FindForm().Refresh();
      Application.DoEvents();
    }

    static string[] Linked(BCRepository repository)
    {
      // Returns the sorted ids of every object that references D1.
      return repository.Vault.References.Where(r => r.Destination == "D1").Select(r => r.Source).OrderBy(s => s).ToArray();
    }

    [Fact]
    public void FindsWithWildcardsPagesLinksUnlinksAndLinksANewTag()
    {
      var repository = ManyTags();
      var form = Show(repository);
      var found = Modal.Get<DataGridView>(form, "foundDataGridView");
      var referenced = Modal.Get<DataGridView>(form, "referencedDataGridView");

      var messages = Modal.Run(() =>
      {
        // "?" matches one character, so "X-?1*" needs a 1 as the second digit: X-010 to 019, X-110
        // to 119 and X-210 to 219, 30 in all.
        Modal.Get<TextBox>(form, "objectNumberTextBox").Text = "X-?1*";
        Modal.Get<Button>(form, "findButton").PerformClick();
        Assert.Equal(30, found.RowCount);
        Modal.Get<TextBox>(form, "objectNumberTextBox").Text = "X-*";
        Modal.Get<Button>(form, "findButton").PerformClick();
        // Results come 250 to a page; Next loads the remaining 10 for 260.
        Assert.Equal(250, found.RowCount);
        Modal.Get<Button>(form, "nextButton").PerformClick();
        Assert.Equal(260, found.RowCount);

        // Links X7 to D1, unlinks V-7 (T2), then creates a new tag through the wizard, which is
        // also linked.
        Select(found, "X-007");
        Modal.Get<Button>(form, "createLinkButton").PerformClick();
        Select(referenced, "V-7");
        Modal.Get<Button>(form, "removeLinkButton").PerformClick();
        Modal.Get<Button>(form, "newObjectButton").PerformClick();
      }, dialog =>
      {
        // Only the wizard gets a TagId; any other dialog is simply confirmed with OK.
        if (dialog.Name == "NewDocumentWizard")
        {
          Modal.Get<DataGridView>(dialog, "Properties").Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells[0].Value == "Tags.TagId").Cells[1].Value = "X-900";
        }
        Modal.Get<Button>(dialog, "OK").PerformClick();
      });

      Assert.Empty(messages);
      var newTag = repository.Vault.Documents.Last();
      Assert.Equal("X-900", newTag.GetProperty("Tags.TagId"));
      // The linked set holds the new tag, T1 (linked in the vault from the start) and X7, while T2
      // is gone; the referenced grid shows the same three.
      Assert.Equal(new[] { newTag.Id, "T1", "X7" }.OrderBy(s => s), Linked(repository));
      Assert.Equal("Tag", newTag.Type);
      Assert.Equal(3, referenced.RowCount);
      form.Close();
    }

    [Fact]
    public void NewObjectWizardCancelledLeavesNoTag()
    {
      var repository = TagsVault.Create();
      var form = Show(repository);

      var messages = Modal.Run(() => Modal.Get<Button>(form, "newObjectButton").PerformClick(),
        dialog => Modal.Get<Button>(dialog, dialog.Name == "NewDocumentWizard" ? "Cancel" : "OK").PerformClick());

      Assert.EndsWith("The new document wizard was cancelled.", Assert.Single(messages));
      // The document list is unchanged, so cancelling created no tag.
      Assert.Equal(new[] { "D1", "T1", "T2", "D2" }, repository.Vault.Documents.Select(d => d.Id));
      form.Close();
    }

    [Fact]
    public void UserWithoutThePrivilegeCannotEditLinks()
    {
      var repository = ManyTags();
      repository.Vault.User = "guest";
      var form = Show(repository);
      var found = Modal.Get<DataGridView>(form, "foundDataGridView");
      Modal.Get<TextBox>(form, "objectNumberTextBox").Text = "X-00*";
      Modal.Get<Button>(form, "findButton").PerformClick();
      Select(found, "X-007");
      Select(Modal.Get<DataGridView>(form, "referencedDataGridView"), "V-7");

      // For this user the title gains a parenthesised suffix.
      Assert.EndsWith(")", form.Text);
      Assert.False(Modal.Get<Button>(form, "createLinkButton").Enabled);
      Assert.False(Modal.Get<Button>(form, "removeLinkButton").Enabled);
      Assert.False(Modal.Get<Button>(form, "newObjectButton").Enabled);

      // Double-clicking the found row must not try to link it either.
      var linked = Linked(repository);
      // The row is captured before the double-click so its RowError can be checked; an empty error
      // means no link was attempted.
      var row = ((DataRowView)found.SelectedRows[0].DataBoundItem).Row;
      // OnCellMouseDoubleClick is protected, so it is invoked by reflection for column 0 of the
      // selected row.
      typeof(DataGridView).GetMethod("OnCellMouseDoubleClick", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
        .Invoke(found, new object[] { new DataGridViewCellMouseEventArgs(0, found.SelectedRows[0].Index, 2, 2, new MouseEventArgs(MouseButtons.Left, 2, 2, 2, 0)) });
      Assert.Equal("", row.RowError);
      Assert.Equal(linked, Linked(repository));
      form.Close();
    }
  }

  public class TagsSmartSearchFormTests
  {
    [Fact]
    public void FindsByNumberDescriptionAndTypePagesGoesToTheTagAndShowsAll()
    {
      var repository = TagsVault.Create(v =>
      {
        // This description is what the later "motor AND pump" search matches.
        v.Documents.Single(d => d.Id == "T1").SetProperty("Tags.Description", "Feed pump and motor");
        v.Documents.Single(d => d.Id == "T1").SetProperty("Tags.TagType", "Pump");
        v.Documents.Single(d => d.Id == "T2").SetProperty("Tags.TagType", "Valve");
        for (var i = 1; i <= 260; i++)
        {
          var tag = new InnoCielo.Meridian.VaultObject { Id = "X" + i, Name = "X" + i + ".tag", Parent = "F1", Type = "Tag" };
          tag.SetProperty("Tags.TagId", "X-" + i.ToString("D3"));
          v.Documents.Add(tag);
        }
      });
      var host = new ExtensionHost(repository);
      var wentTo = new System.Collections.Generic.List<object>();
      host.GoneTo += (s, e) => wentTo.Add(host.CurrentObject);
      using (var presenter = new TagsSmartSearchFormPresenter(repository, Utilities.GetEnvironmentSettings(repository.Environment)))
      using (var form = new TagsSmartSearchForm(presenter, host))
      {
        form.Show();
        var grid = Modal.Get<DataGridView>(form, "foundDataGridView");
        var number = Modal.Get<TextBox>(form, "objectNumberTextBox");
        var description = Modal.Get<TextBox>(form, "descriptionTextBox");
        var type = Modal.Get<ComboBox>(form, "objectTypeComboBox");
        // Sets all three criteria, clicks Find and returns the TagIds in grid order.
        Func<string, string, string, string[]> find = (n, d, t) =>
        {
          number.Text = n;
          description.Text = d;
          type.SelectedItem = t;
          Modal.Get<Button>(form, "findButton").PerformClick();
          return grid.Rows.Cast<DataGridViewRow>().Select(r => (string)r.Cells["TagId"].Value).ToArray();
        };

        Assert.Equal(new[] { "P-101" }, find("P-1*", "", "*"));
        ((ITagsSmartSearchFormPresenter)presenter).SearchResultPresenter.Data.Columns.Clear();
        // Both words match T1's description "Feed pump and motor", in any order and any letter
        // case.
        Assert.Equal(new[] { "P-101" }, find("", "motor AND pump", "*"));
        Assert.Equal(new[] { "V-7" }, find("", "", "Valve"));
        Assert.Equal(250, find("X-*", "", "*").Length);
        Modal.Get<Button>(form, "nextButton").PerformClick();
        Assert.Equal(260, grid.RowCount);
        // Once all 260 rows are loaded, there is no further page and Next is disabled.
        Assert.False(Modal.Get<Button>(form, "nextButton").Enabled);

        ((DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell)grid.Columns["TagId"].HeaderCell).Filter("X-123");
        Assert.Equal(1, grid.RowCount);
        var showAll = Modal.Get<LinkLabel>(form, "showAllFoundLabel");
        typeof(LinkLabel).GetMethod("OnLinkClicked", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
          .Invoke(showAll, new object[] { new LinkLabelLinkClickedEventArgs(showAll.Links[0]) });
        Assert.Equal(260, grid.RowCount);

        grid.ClearSelection();
        // Rows run from X-001 at index 0, so index 122 is X-123, whose object id is "X123".
        grid.Rows[122].Selected = true;
        Modal.Get<Button>(form, "goToObjectButton").PerformClick();
        // The GoneTo handler recorded host.CurrentObject, so exactly one navigation reached the
        // selected tag.
        Assert.Equal("X123", ((BCFSObject)wentTo.Single()).ID);
      }
    }
  }
}
