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
  /// where-used data: tag T1 (Pump) is used in P-101 (\Plant) and P-102 (\Plant\Area2, whose main tag is T1);
  /// P-103 uses no tag.</summary>
  static class AssetVault
  {
    public static BCRepository Create(EnvironmentSet settings = null, Action<Vault> fill = null)
    {
      var repository = ModelsVault.Create(v =>
      {
        v.Users[0].Privileges.AddRange(new[] { "ViewAssetManagementPages", "_DOCUMENT_VIEWCONTENT" });
        v.Folders.Add(new VaultObject { Id = "F2", Name = "Area2", Parent = "F1" });
        v.Folders[1].SetProperty("Tags.MainTag", "T1");
        v.Documents.Add(new VaultObject { Id = "D2", Name = "P-102.txt", Parent = "F2", Type = "Drawing", Content = "Pump P-101, area 2" });
        v.Documents.Add(new VaultObject { Id = "D3", Name = "P-103.dwg", Parent = "F1", Type = "Drawing" });
        v.References.Add(new VaultReference { Id = "R1", Type = "RT1", Source = "T1", Destination = "D1" });
        v.References.Add(new VaultReference { Id = "R2", Type = "RT1", Source = "T1", Destination = "D2" });
        v.Scripts.Add(new VaultScript { Name = "AMMUseMainTag", Type = "Boolean", Value = "true" });
        v.Scripts.Add(new VaultScript { Name = "AMMMainTagDocumentId", Property = "Tags.MainTag" });
        v.Scripts.Add(new VaultScript { Name = "AMMWhereUsedPageIsVisible", Type = "Boolean", Value = "true" });
        v.Scripts.Add(new VaultScript { Name = "AMMTags4TagPageIsVisible", Type = "Boolean", Value = "true" });
        fill?.Invoke(v);
      });
      using (IEnvironmentSetEditor editor = new AssetManagement.Settings.Environment.Implementation.LegacySetEditor(repository))
      {
        editor.Set = settings ?? ModelsVault.Settings();
        editor.Write(false);
      }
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
      if (!page.RaiseVisibilityCheck())
      {
        return false;
      }
      page.RaiseDataInitialize();
      page.RaiseShown();
      page.Dock = DockStyle.Fill;
      window.Controls.Add(page);
      window.Show();
      return true;
    }

    /// <summary>The host client over the vault, showing the object in the window.</summary>
    public static ExtensionHost Host(BCRepository repository, string currentObjectId, Form window)
    {
      return new ExtensionHost(repository, window) { CurrentObject = repository.GetFSObject(currentObjectId) };
    }

    public static List<string> Column(DataGridView grid, string column)
    {
      return grid.Rows.Cast<DataGridViewRow>().Where(r => r.Visible).Select(r => Convert.ToString(r.Cells[column].Value)).ToList();
    }
  }

  [Collection("Excel")]
  public class WhereUsedTests
  {
    [Fact]
    public void RegistersAndUnregistersFromTheClient()
    {
      var repository = AssetVault.Create();
      using (var session = new ExtensionSession(repository.Vault.FilePath, "WhereUsedUIExtension"))
      {
        session.Register();
        var entry = session.Repository.Vault.UIExtensions.Single(x => x.Name == "WhereUsedUIExtension");
        Assert.Equal(2, session.Status());
        Assert.Equal("AMDocument", entry.TypeID);
        Assert.Contains(entry.AttachedTo, a => a.Kind == "DocumentType" && a.Target == "DT2");
        Assert.Contains(entry.AttachedTo, a => a.Kind == "Class" && a.Target == ((int)ObjectKind.FScabinet).ToString());

        session.Unregister();
        Assert.Equal(0, session.Status());
        Assert.DoesNotContain(session.Repository.Vault.UIExtensions, x => x.Name == "WhereUsedUIExtension");
      }
    }

    [Fact]
    public void WithoutTheLicenceTheClientShowsNoPage()
    {
      var repository = AssetVault.Create();
      using (var dialogs = new ModalDialogs())
      using (var session = new ExtensionSession(repository.Vault.FilePath, "WhereUsedUIExtension"))
      {
        session.Open(repository.GetFSObject("T1"));
        Assert.Empty(session.Pages);
        Assert.Single(dialogs.Messages);
      }
    }

    [Fact]
    public void ListsFiltersReportsAndViewsTheDocumentsOfTheFoldersMainTag()
    {
      var excel = Path.Combine(Path.GetTempPath(), "FenveTor.Tests", Path.GetRandomFileName());
      Environment.SetEnvironmentVariable("FENVETOR_EXCEL_DIR", excel);
      var repository = AssetVault.Create();
      using (var window = new Form())
      using (var dialogs = new ModalDialogs())
      {
        var page = new WhereUsedForm();
        Assert.True(AssetVault.Show(page, AssetVault.Host(repository, "F2", window), window));
        var grid = ModalDialogs.Find<DataGridView>(page, "documentsDataGridView");
        Assert.Equal(new[] { @"\Plant\P-101.dwg", @"\Plant\Area2\P-102.txt" }, AssetVault.Column(grid, "_ObjectPath"));

        ModalDialogs.Find<Button>(page, "folderFilterButton").PerformClick();
        Assert.Equal(new[] { "D2" }, AssetVault.Column(grid, "AMID"));

        ModalDialogs.Find<Button>(page, "reportButton").PerformClick();
        using (var book = new XLWorkbook(Directory.GetFiles(excel, "*.xlsx").Single()))
        {
          Assert.Equal("Documents using Pump.tag", book.Worksheet(1).Cell(1, 1).GetString());
          Assert.Equal("P-102.txt", book.Worksheet(1).Cell(3, 2).GetString());
        }

        ModalDialogs.Find<Button>(page, "viewerButton").PerformClick();
        var viewer = Application.OpenForms.OfType<DocumentsViewerForm>().Single();
        Assert.Equal("Pump P-101, area 2", ModalDialogs.Find<AxAMViewX>(viewer, "axAMViewX1").ShownText);
        Assert.Equal("P-102.txt - content", viewer.Text);
        Assert.Empty(dialogs.Messages);
      }
    }

    [Fact]
    public void LinksAndUnlinksDocumentsFoundByName()
    {
      var repository = AssetVault.Create();
      using (var window = new Form())
      using (var dialogs = new ModalDialogs())
      {
        var page = new WhereUsedForm();
        AssetVault.Show(page, AssetVault.Host(repository, "T1", window), window);
        List<string> found = null;
        dialogs.Answer<ManageWhereUsedForm>(form =>
        {
          ModalDialogs.Find<TextBox>(form, "documentNameTextBox").Text = "P-10?.dwg";
          ModalDialogs.Find<Button>(form, "findButton").PerformClick();
          var foundGrid = ModalDialogs.Find<DataGridView>(form, "foundDataGridView");
          found = AssetVault.Column(foundGrid, "_DISPLAYNAME");
          foundGrid.Rows[0].Selected = true;
          ModalDialogs.Find<Button>(form, "createLinkButton").PerformClick();

          var referenced = ModalDialogs.Find<DataGridView>(form, "referencedDataGridView");
          referenced.ClearSelection();
          referenced.Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells["_DISPLAYNAME"].Value == "P-101.dwg").Selected = true;
          ModalDialogs.Find<Button>(form, "removeLinkButton").PerformClick();
          form.Close();
        });
        ModalDialogs.Find<Button>(page, "manageLinksButton").PerformClick();

        Assert.Equal(new[] { "P-103.dwg" }, found);
        Assert.Equal(new[] { "D2", "D3" }, repository.Vault.References.Where(r => r.Source == "T1").Select(r => r.Destination).OrderBy(d => d));
        Assert.Equal(new[] { "P-102.txt", "P-103.dwg" }, AssetVault.Column(ModalDialogs.Find<DataGridView>(page, "documentsDataGridView"), "Name").OrderBy(n => n));
        Assert.Empty(dialogs.Messages);
      }
    }
    [Theory]
    [InlineData("false", new[] { "DocumentType DT2" }, 0)]
    [InlineData(null, new string[0], 1)]
    public void TheMainTagScriptDecidesTheCabinetAttachmentAndItsLackFailsTheRegistration(string useMainTag, string[] attachments, int messages)
    {
      var repository = AssetVault.Create(fill: v =>
      {
        v.Scripts.RemoveAll(x => x.Name == "AMMUseMainTag");
        if (useMainTag != null)
          v.Scripts.Add(new VaultScript { Name = "AMMUseMainTag", Type = "Boolean", Value = useMainTag });
      });
      using (var dialogs = new ModalDialogs())
      using (var session = new ExtensionSession(repository.Vault.FilePath, "WhereUsedUIExtension"))
      {
        session.Register();
        Assert.Equal(attachments, session.Repository.Vault.UIExtensions.Single().AttachedTo.Select(a => a.Kind + " " + a.Target));
        Assert.Equal(messages, dialogs.Messages.Count);
      }
    }

    [Theory]
    [InlineData("ViewAssetManagementPages", "true", true, 0)]
    [InlineData(null, "true", false, 0)]
    [InlineData("ViewAssetManagementPages", "false", false, 0)]
    [InlineData("ViewAssetManagementPages", null, false, 1)]
    public void ThePageShowsToPrivilegedUsersUnlessTheScriptSaysNo(string privilege, string visible, bool shown, int messages)
    {
      var repository = AssetVault.Create(fill: v =>
      {
        v.Users[0].Privileges.Remove("ViewAssetManagementPages");
        if (privilege != null)
          v.Users[0].Privileges.Add(privilege);
        v.Scripts.RemoveAll(x => x.Name == "AMMWhereUsedPageIsVisible");
        if (visible != null)
          v.Scripts.Add(new VaultScript { Name = "AMMWhereUsedPageIsVisible", Type = "Boolean", Value = visible });
      });
      using (var window = new Form())
      using (var dialogs = new ModalDialogs())
      {
        Assert.Equal(shown, AssetVault.Show(new WhereUsedForm(), AssetVault.Host(repository, "T1", window), window));
        Assert.Equal(messages, dialogs.Messages.Count);
      }
    }

    [Fact]
    public void AFolderWithoutAMainTagListsNothingAndSaysWhy()
    {
      var repository = AssetVault.Create(fill: v => v.Folders[1].SetProperty("Tags.MainTag", null));
      using (var window = new Form())
      using (var dialogs = new ModalDialogs())
      {
        var page = new WhereUsedForm();
        AssetVault.Show(page, AssetVault.Host(repository, "F2", window), window);
        Assert.Empty(AssetVault.Column(ModalDialogs.Find<DataGridView>(page, "documentsDataGridView"), "AMID"));
        Assert.Contains("The main tag of the folder could not be retrieved.", dialogs.Messages.Single());
        Assert.False(ModalDialogs.Find<Button>(page, "manageLinksButton").Enabled);
      }
    }

    [Fact]
    public void TheViewerShowsNoContentWithoutThePrivilege()
    {
      var repository = AssetVault.Create(fill: v => v.Users[0].Privileges.Add("_DOCUMENT_VIEWRENDITION"));
      repository.Vault.Users[0].Privileges.Remove("_DOCUMENT_VIEWCONTENT");
      using (var viewer = new DocumentsViewerForm())
      {
        viewer.Show();
        viewer.Document = repository.GetDocument("D2");
        var control = ModalDialogs.Find<AxAMViewX>(viewer, "axAMViewX1");
        Assert.Null(control.FileName);
        Assert.Equal("You have no privilege to view the document's content.", control.BgString);
      }
    }

    [Fact]
    public void WithoutTheEditTagsPrivilegeTheLinkManagerLinksNothing()
    {
      var repository = AssetVault.Create(fill: v => v.Users[0].Privileges.Remove("EditTags"));
      using (IDisposable presenter = new LinkManagerPresenter(repository, ModelsVault.Settings(), repository.GetDocument("T1"), null))
      using (var form = new ManageWhereUsedForm((ILinkManagerPresenter)presenter))
      {
        form.Show();
        ModalDialogs.Find<Button>(form, "findButton").PerformClick();
        var found = ModalDialogs.Find<DataGridView>(form, "foundDataGridView");
        found.Rows[0].Selected = true;
        Assert.EndsWith("(You have no privilege to edit the links of this object.)", form.Text);
        Assert.False(ModalDialogs.Find<Button>(form, "createLinkButton").Enabled);
      }
    }
  }
}
