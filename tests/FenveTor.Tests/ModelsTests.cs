/*
 * Tests the asset-management models against the vault built by ModelsVault. DocumentLinkManager
 * links and unlinks tags and documents, and TagFactory creates tags through the host's
 * new-document wizard. Tags and WhereUsed follow references in the direction the settings give,
 * and PresenterBase builds data tables from navigation views and exports them to an Excel
 * workbook. Each test creates a BCRepository through ModelsVault.Create, adjusting the vault with
 * a callback where needed. It then checks the vault's references, audit trail, documents and
 * properties. Settings come from ModelsVault.Settings, whose reference type TagRef is RT1 in the
 * vault.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ClosedXML.Excel;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.ApplicationLink;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Server;
using Xunit;
using Names = FenveTor.AssetManagement.Settings.Common.Names;

namespace FenveTor.Tests
{
  public class DocumentLinkManagerTests
  {
    /// <summary>
    /// Builds a manager for one base document, D1 by default, taking the reference type from the
    /// default settings in the repository's environment. The last two arguments stay null.
    /// </summary>
    static DocumentLinkManager Manager(BCRepository repository, string baseDocumentId = "D1")
    {
      return new DocumentLinkManager(repository, repository.GetDocument(baseDocumentId),
        Utilities.GetTagReferenceType(ModelsVault.Settings(), repository.Environment), null, null);
    }

    [Fact]
    public void LinksToTwoTagsAndUnlinksOneInBothDirections()
    {
      var repository = ModelsVault.Create();
      // The manager is held as IDisposable so the using block disposes it, and is cast back for
      // the calls.
      using (IDisposable manager = Manager(repository))
      {
        var links = (DocumentLinkManager)manager;
        // The bool sets the direction. With true the tag is the source and the base document the
        // destination, as "Create T1 D1" in the audit trail shows; false reverses them.
        Assert.True(links.Link("T1", true, out var obstacle));
        Assert.Null(obstacle);
        // Link also accepts a document object instead of an ID.
        Assert.True(links.Link(repository.GetDocument("T2"), true, out obstacle));
        // Unlink returns one result per ID, and null means that ID succeeded.
        Assert.Equal(new Exception[] { null }, links.Unlink(new[] { "T1" }, true, false));

        Assert.True(links.Link("T1", false, out obstacle));
        Assert.Equal(new Exception[] { null }, links.Unlink(new[] { "T1" }, false, false));
      }

      // Only the link T2 to D1, of type RT1, remains.
      var reference = repository.Vault.References.Single();
      Assert.Equal(new[] { "T2", "D1", "RT1", "P-101" }, new[] { reference.Source, reference.Destination, reference.Type, reference.Name });
      // Each create and remove appears in call order. The second word of the action, the object ID
      // and the first argument together show the direction of each step.
      Assert.Equal(new[] { "Create T1 D1", "Create T2 D1", "Remove T1 D1", "Create D1 T1", "Remove D1 T1" },
        repository.Vault.AuditTrail.Select(r => r.Action.Split(' ')[1] + " " + r.ObjectId + " " + r.Arg1));
    }

    [Fact]
    public void UserWithoutThePrivilegeIsRefused()
    {
      // guest has none of the privileges ModelsVault gives the first user.
      var repository = ModelsVault.Create(v => v.User = "guest");
      var links = Manager(repository);
      const string refused = "User has not privilege to manage the link between source and target.";

      // Link and IsUnlinkable refuse with the same text, and nothing is written to the references
      // or the audit trail.
      Assert.False(links.Link("T1", true, out var obstacle));
      Assert.Equal(refused, obstacle);
      Assert.False(links.IsUnlinkable("T1", out obstacle));
      Assert.Equal(refused, obstacle);
      Assert.Empty(repository.Vault.References);
      Assert.Empty(repository.Vault.AuditTrail);
    }

    [Fact]
    public void LinkIsRefusedForMissingRetiredOrOtherWorkAreaDocumentsAndInHistory()
    {
      var repository = ModelsVault.Create(v =>
      {
        // AmApp.INI switches on DisableRetiredObjects. T1 becomes Obsolete, and T2 moves to work
        // area WA1.
        v.Files.Add(new VaultFile { Name = "AmApp.INI", Content = "[AMMCUSTOM]\nDisableRetiredObjects=Y\n" });
        v.FindObject("T1").WorkflowState = (int)Status.Obsolete;
        v.FindObject("T2").WorkArea = "WA1";
      });
      var links = Manager(repository);

      Assert.False(links.Link("D9", false, out var obstacle));
      Assert.Equal("Document is not found or it's inaccessible.", obstacle);
      // With false the tag is the target, so the retired T1 is refused as a target.
      Assert.False(links.Link("T1", false, out obstacle));
      Assert.Equal("Target is retired. It is not available as a reference.", obstacle);
      // With true T2 would be the source, and it is refused because it sits in WA1.
      Assert.False(links.Link("T2", true, out obstacle));
      Assert.Equal("Source is in another Work Area.", obstacle);
      // Setting Moment puts the repository at a point in history, and LinkabilityCheck then
      // reports one message per document.
      repository.Moment = DateTime.Today;
      Assert.Equal(new[] { "Source is in History Collection." }, links.LinkabilityCheck(new[] { repository.GetDocument("T1") }, true));
      Assert.Empty(repository.Vault.References);
    }

    [Fact]
    public void UnlinkOfAnUnlinkedDocumentFailsUnlessAllowed()
    {
      var links = Manager(ModelsVault.Create());

      // Unlinking a pair that has no link returns an AssetManagementException in the result
      // instead of throwing it.
      var failure = links.Unlink(new[] { "T1" }, false, false).Single();
      Assert.IsType<AssetManagementException>(failure);
      Assert.StartsWith("Reference Type with Guid", failure.Message);
      // With the third argument true, the same unlink returns null.
      Assert.Null(links.Unlink(new[] { "T1" }, true, true).Single());
    }
  }

  public class TagFactoryTests
  {
    /// <summary>
    /// An owner window with a zero handle, only to fill the factory's IWin32Window parameter.
    /// </summary>
    class Owner : IWin32Window
    {
      public IntPtr Handle => IntPtr.Zero;
    }

    /// <summary>Answers the host's new-document wizard with OK.</summary>
    static Dialogs Wizard() => new Dialogs().Answer("NewDocumentWizard", f => Dialogs.Find<Button>(f, "OK").PerformClick());

    /// <summary>
    /// The factory creates tags for D1 and has F1 set as the folder for new tags. Settings default
    /// to ModelsVault's.
    /// </summary>
    static ITagFactory Factory(BCRepository repository, EnvironmentSet settings = null)
    {
      ITagFactory factory = new TagFactory(repository, new Owner(), settings ?? ModelsVault.Settings(), repository.GetDocument("D1"));
      factory.SetFolderID("F1");
      return factory;
    }

    [Fact]
    public void CreatesNamedTagsWithPropertiesInTheFolderLinkedToTheDocument()
    {
      // X1 already uses the name tag.tag in F1, and the new tags come out as tag (1).tag and tag
      // (2).tag.
      var repository = ModelsVault.Create(v => v.Documents.Add(new VaultObject { Id = "X1", Name = "tag.tag", Parent = "F1", Type = "Tag" }));
      var factory = Factory(repository);

      List<BCDocument> tags;
      IEnumerable<AssetManagementException> failures;
      // The wizard answer only applies inside this using block, where it clicks OK on each
      // NewDocumentWizard form.
      using (Wizard())
      {
        tags = factory.CreateTags(new[] { new TagInfo { Id = "P-102", Type = "Pump" }, new TagInfo { Id = "P-103" } }, out failures).ToList();
      }

      // One null failure is returned per created tag.
      Assert.Equal(new AssetManagementException[] { null, null }, failures);
      Assert.Equal(new[] { @"\Plant\tag (1).tag", @"\Plant\tag (2).tag" }, tags.Select(t => t.Path));
      // P-103 has no type, so its TagType reads back as DBNull.Value.
      Assert.Equal(new object[] { "P-102", "Pump", "P-103", DBNull.Value },
        tags.SelectMany(t => new[] { repository.LoadPropertyValue(t, "Tags.TagId"), repository.LoadPropertyValue(t, "Tags.TagType") }));
      Assert.All(tags, t => Assert.Equal(DocumentWorkflowFlags.dwfReleased, t.Workflow.Status));
      // Each new tag is linked as source to D1, matching the incoming direction of the default
      // settings.
      Assert.Equal(tags.Select(t => t.ID + ">D1"), repository.Vault.References.Select(r => r.Source + ">" + r.Destination));
    }

    [Fact]
    public void TagGoesToTheRootUnlessTheFolderIsSelectable()
    {
      var repository = ModelsVault.Create();
      var settings = ModelsVault.Settings();
      // With the folder not selectable, the F1 set by SetFolderID is not used, and the tag lands
      // at the vault root.
      settings.tagSet.newTagsFolderIsSelectable = false;
      var factory = Factory(repository, settings);

      AssetManagementException failure;
      using (Wizard())
      {
        Assert.Equal(@"\tag.tag", factory.CreateTag(new TagInfo { Id = "P-102" }, out failure).Path);
      }
      Assert.Null(failure);
    }

    [Fact]
    public void TagIsNotCreatedWithoutPrivilegesAndDeletedWhenItCannotBeLinked()
    {
      var repository = ModelsVault.Create(v => v.Users[0].Privileges.Remove("CreateTags"));
      // Without CreateTags the factory throws instead of reporting through the out parameter.
      var error = Assert.Throws<AssetManagementException>(() => Factory(repository).CreateTag(new TagInfo { Id = "P-102" }, out _));
      Assert.Equal("User has not privilege to create new objects.", error.Message);

      // Keeping only CreateTags lets the tag be created but not linked, so CreateTag returns null
      // and reports the link refusal.
      repository.Vault.Users[0].Privileges = new List<string> { "CreateTags" };
      AssetManagementException failure;
      using (Wizard())
      {
        Assert.Null(Factory(repository).CreateTag(new TagInfo { Id = "P-102" }, out failure));
      }
      Assert.Equal("User has not privilege to manage the link between source and target.", failure.Message);
      // The tag that could not be linked is removed, leaving only D1, T1 and T2.
      Assert.Equal(new[] { "D1", "T1", "T2" }, repository.Vault.Documents.Select(d => d.Id));
    }
  }

  public class TagsAndWhereUsedTests
  {
    static BCRepository Vault()
    {
      // Adds drawing D2 and four RT1 references: T1 and T2 to D1, T1 to D2, and T1 to T2. The
      // _ObjectProperties collection names Tags.TagId.
      return ModelsVault.Create(v =>
      {
        v.Documents.Add(new VaultObject { Id = "D2", Name = "P-102.dwg", Parent = "F1", Type = "Drawing" });
        v.References.Add(new VaultReference { Id = "R1", Type = "RT1", Source = "T1", Destination = "D1" });
        v.References.Add(new VaultReference { Id = "R2", Type = "RT1", Source = "T2", Destination = "D1" });
        v.References.Add(new VaultReference { Id = "R3", Type = "RT1", Source = "T1", Destination = "D2" });
        v.References.Add(new VaultReference { Id = "R4", Type = "RT1", Source = "T1", Destination = "T2" });
        v.StoredCollections.Add(new VaultStoredCollection { Name = "_ObjectProperties", Properties = { "Tags.TagId" } });
      });
    }

    /// <summary>
    /// Points the model at the given document and returns each data row joined with "|". The
    /// property definitions come from the navigation view settings and are disposed after the read.
    /// </summary>
    static List<string> Rows(Assets assets, string currentDocumentId)
    {
      var repository = assets.CurrentDocument.Repository;
      assets.CurrentDocument = repository.GetDocument(currentDocumentId);
      using (var properties = Utilities.GetNavigationViewPropertyDefs(ModelsVault.Settings(), true, repository.Environment))
      {
        return assets.GetReferencedDocumentsData(properties).Cast<object[]>().Select(row => string.Join("|", row)).ToList();
      }
    }

    [Fact]
    public void ListsTheTagsOfADocumentAndTheDocumentsWhereATagIsUsed()
    {
      var repository = Vault();
      var settings = ModelsVault.Settings();

      // D1 lists both tags that point to it, and the last column holds the tag ID. WhereUsed on T1
      // lists D1 and D2, but not T2, which T1 also points to.
      Assert.Equal(new[] { "T1|Tag|Pump.tag|Pump.tag|P-101", "T2|Tag|Valve.tag|Valve.tag|V-7" },
        Rows(new Tags(repository, settings) { CurrentDocument = repository.GetDocument("D1") }, "D1"));
      Assert.Equal(new[] { "D1|Drawing|P-101.dwg|P-101.dwg|", "D2|Drawing|P-102.dwg|P-102.dwg|" },
        Rows(new WhereUsed(repository, settings) { CurrentDocument = repository.GetDocument("T1") }, "T1"));
    }

    [Fact]
    public void ReferenceDirectionAndTypeComeFromTheSettings()
    {
      var repository = Vault();
      // Outgoing settings: a document's tags are the destinations of its own references.
      var outgoing = ModelsVault.Settings(false);

      // T1 points only to T2 among tag documents, and nothing points to T1, so WhereUsed is empty.
      Assert.Equal(new[] { "T2|Tag|Valve.tag|Valve.tag|V-7" }, Rows(new Tags(repository, outgoing) { CurrentDocument = repository.GetDocument("T1") }, "T1"));
      Assert.Empty(Rows(new WhereUsed(repository, outgoing) { CurrentDocument = repository.GetDocument("T1") }, "T1"));

      outgoing.referenceSet.referenceType = null;
      // An empty definition collection is enough here, as the call throws once the reference type
      // is null.
      var error = Assert.Throws<AssetManagementException>(() => new Tags(repository, outgoing) { CurrentDocument = repository.GetDocument("D1") }.GetReferencedDocumentsData(new BCCollectionBase<BCPropertyDef>(new BCPropertyDef[0])));
      Assert.Equal("Reference type does not selected in the Administration extension option.", error.Message);
    }
  }

  /// <summary>
  /// In the Excel collection, because the test sets a process-wide environment variable for the
  /// export folder.
  /// </summary>
  [Collection("Excel")]
  public class PresenterBaseTests
  {
    /// <summary>A grid page's presenter over the tags of a document, as the tags page has it.</summary>
    class TagsPresenter : PresenterBase
    {
      /// <summary>
      /// The base gets the repository and a service provider over it.
      /// </summary>
      public TagsPresenter(BCRepository repository) : base(repository, new BCServiceProvider(repository)) { }

      /// <summary>
      /// The stored view comes from tagSet.templateView and is null when tagSet is null. The two
      /// defaults are the legacy tag view names.
      /// </summary>
      protected override MeridianNavigationViewDisplayId StoredNavigationViewDisplayName => environmentSettings.tagSet?.templateView;
      protected override MeridianNavigationViewDisplayId DefaultNavigationViewDisplayName => (MeridianNavigationViewDisplayId)Names.Legacy.TagViewName;
      protected override MeridianStoredPropertyCollectionId DefaultViewStoredPropertyCollectionName =>
        (MeridianStoredPropertyCollectionId)Names.Legacy.NameOfStoredPropertyDefCollectionForDefaultTagView;

      /// <summary>
      /// Exposes the base's application-link settings so the test can check what Vault wrote.
      /// </summary>
      public ApplicationLinkSet ApplicationLink => amApplicationLinkSettings;

      /// <summary>
      /// Runs a Tags model on the given document and turns its rows into a table with the
      /// presenter's navigation view columns. The definitions are disposed once the table is built.
      /// </summary>
      public DataTable TagsOf(string documentId)
      {
        var tags = new Tags(Repository, environmentSettings) { CurrentDocument = Repository.GetDocument(documentId) };
        using (var properties = GetNavigationViewPropertyDefs())
        {
          return CreateDataTable(properties, null, tags.GetReferencedDocumentsData(properties), documentId);
        }
      }
    }

    static BCRepository Vault(EnvironmentSet settings)
    {
      // Two references from T1 and T2 to D1 and a Tag view with two properties are added. The
      // given settings and one application link to a Maximo 7.6 system are then written through
      // the legacy editors.
      var repository = ModelsVault.Create(v =>
      {
        v.References.Add(new VaultReference { Id = "R1", Type = "RT1", Source = "T1", Destination = "D1" });
        v.References.Add(new VaultReference { Id = "R2", Type = "RT1", Source = "T2", Destination = "D1" });
        v.NavigationViews.Add(new VaultNavigationView { Name = "Tag view", Properties = { "Tags.TagId", "Tags.TagType" } });
      });
      using (IEnvironmentSetEditor editor = new AssetManagement.Settings.Environment.Implementation.LegacySetEditor(repository))
      using (IApplicationLinkSetEditor links = new AssetManagement.Settings.ApplicationLink.Implementation.LegacySetEditor(repository))
      {
        editor.Set = settings;
        editor.Write(false);
        links.Set = new List<ApplicationLinkSet> { new ApplicationLinkSet("Link") { System = new AmSystemSettings("Maximo", "7.6") } };
        links.Write(false);
      }
      IniSettingsHelper.ResetIsWelvarelApwf();
      return repository;
    }

    [Fact]
    public void BuildsTheTableFromTheSettingsAndSendsItToExcel()
    {
      // A new random folder under the temp path is passed to the export through
      // FENVETOR_EXCEL_DIR, so the single .xlsx found there is this test's.
      var dir = Path.Combine(Path.GetTempPath(), "FenveTor.Tests", Path.GetRandomFileName());
      Environment.SetEnvironmentVariable("FENVETOR_EXCEL_DIR", dir);
      var presenter = new TagsPresenter(Vault(ModelsVault.Settings()));

      var table = presenter.TagsOf("D1");
      presenter.SendReportToExcel(table, "Tags of P-101.dwg");

      Assert.Equal("Maximo", presenter.ApplicationLink.System.Name);
      // With no templateView set, the columns follow the default view: AMID, Name, TagId,
      // Description, TagType.
      Assert.Equal(new[] { "AMID", "Name", "TagId", "Description", "TagType" }, table.Columns.Cast<DataColumn>().Select(c => c.ColumnName).Take(5));
      using (var book = new XLWorkbook(Directory.GetFiles(dir, "*.xlsx").Single()))
      {
        var sheet = book.Worksheet(1);
        // Row 1 holds the title, row 2 the headers, and rows 3 and 4 one tag each.
        Assert.Equal("Tags of P-101.dwg", sheet.Cell(1, 1).GetString());
        Assert.Equal(new[] { "AMID", "Name", "TagId" }, new[] { 1, 2, 3 }.Select(c => sheet.Cell(2, c).GetString()));
        Assert.Equal(new[] { "T1", "Pump.tag", "P-101", "T2", "Valve.tag", "V-7" },
          new[] { 3, 4 }.SelectMany(r => new[] { 1, 2, 3 }.Select(c => sheet.Cell(r, c).GetString())));
      }
    }

    [Fact]
    public void StoredNavigationViewGivesTheColumnsAndAnUnknownOneFails()
    {
      var settings = ModelsVault.Settings();
      // Naming the stored Tag view makes its property list decide the columns.
      settings.tagSet.templateView = (MeridianNavigationViewDisplayId)"Tag view";
      var repository = Vault(settings);
      // A 64-bit property in the view, with a value beyond the 32-bit range.
      repository.Vault.PropertySets.Single(s => s.Name == "Tags").PropertyDefs.Add(new VaultPropertyDef { Name = "Size", Type = "bmPropValLongLong" });
      repository.Vault.NavigationViews.Single().Properties.Add("Tags.Size");
      // 5,000,000,000 is above Int32.MaxValue (2,147,483,647), so the cell must come back as a
      // long.
      repository.Vault.Documents.Single(d => d.Id == "T1").SetProperty("Tags.Size", "5000000000");

      var table = new TagsPresenter(repository).TagsOf("D1");
      Assert.Equal(new[] { "AMID", "Name", "TagId", "TagType", "Size" }, table.Columns.Cast<DataColumn>().Select(c => c.ColumnName).Take(5));
      Assert.Equal(5000000000L, table.Rows[0]["Size"]);

      // With the view gone, the stored name no longer resolves, and building the table throws.
      repository.Vault.NavigationViews.Clear();
      var error = Assert.Throws<AssetManagementException>(() => new TagsPresenter(repository).TagsOf("D1"));
      Assert.Equal("Navigation view is not found.", error.Message);
    }
  }
}
