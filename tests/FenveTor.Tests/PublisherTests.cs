/*
 * Tests the publisher's vault extensions, queue services and script wrappers against a
 * PublisherWorld, which pairs a vault file with a publishing server whose state Server() reads
 * back. Client sessions register an extension on the vault, open a document or the environment,
 * and raise its commands through the composer. ModalWindows.Answer runs an action, answers the
 * dialogs it raises and returns the texts shown. Other tests call RenditionQueue, the Queue script
 * object, the scheduled Task and the BcEs wrappers directly and check the server's queue, packages
 * and the stored settings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using FenveTor.EnterpriseService.Client;
using FenveTor.EnterpriseService.Client.Services;
using FenveTor.EnterpriseService.Contracts.DataContracts;
using FenveTor.EnterpriseService.Contracts.DataContracts.Metadata;
using FenveTor.EnterpriseService.Contracts.DataContracts.Packages;
using FenveTor.EnterpriseService.Contracts.DataContracts.Publishing;
using FenveTor.EnterpriseService.Contracts.DataContracts.Renditions;
using FenveTor.EnterpriseService.Contracts.DataContracts.Renditions.LookUpList;
using FenveTor.EnterpriseService.Contracts.Dms;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Scripting;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.Publisher.MeridianAPI;
using FenveTor.Publisher.MeridianUI;
using FenveTor.Publisher.MeridianUI.Services;
using MeridianClient;
using Xunit;
using Task = FenveTor.Publisher.MeridianUI.Task;

namespace FenveTor.Tests
{
  public class PublisherTests
  {
    /// <summary>
    /// Builds a route with the job as both ID and name plus a target index. For Web, index 0 is
    /// Portal and index 1 is Intranet.
    /// </summary>
    static string Route(string job, uint target) => new PublishingRoute(job, job, null, target).ToString();

    static PublisherWorld WithJobs(Action<Vault> fill = null, Action<Settings> settings = null)
    {
      // The optional callbacks adjust the vault and the settings before the three jobs are added.
      var w = new PublisherWorld(fill, settings);
      w.Server(s =>
      {
        // Adds three jobs: Render with target Vault, Web with Portal and Intranet, and TitleTo,
        // which updates content to the document.
        s.Jobs.Add(w.Job("Render", PublishBehavior.RenditionMerge, "Vault"));
        s.Jobs.Add(w.Job("Web", PublishBehavior.PublishDocumentsToTargets, "Portal", "Intranet"));
        var title = w.Job("TitleTo", PublishBehavior.UpdateContent);
        title.UpdateJobType = UpdateJobTypeEnum.ToDocument;
        s.Jobs.Add(title);
      });
      return w;
    }

    /// <summary>The client over the world's vault with the extension registered, as it starts.</summary>
    static ExtensionSession Client(PublisherWorld w, string extension)
    {
      var session = new ExtensionSession(w.VaultFile, extension, new Form());
      session.Register();
      return session;
    }

    /// <summary>
    /// Raises the Execute event of the command at the given index, as a click would.
    /// </summary>
    static void Run(ExtensionSession session, int command) => session.Composer.RaiseCommandExecute(session.Composer.Commands[command]);

    [Fact]
    public void RegistersThePublishSettingsAndPackageExtensionsButNotMasterManagement()
    {
      var w = new PublisherWorld();
      // Each registrar runs in its own session, and the vault file is reloaded afterwards to read
      // what they wrote.
      foreach (var registrar in new[] { "BehaviorRegister", "PackagesBehaviorRegister" })
      {
        using (var session = new ExtensionSession(w.VaultFile, registrar, new Form()))
        {
          session.Register();
        }
      }
      var vault = Vault.Load(w.VaultFile);
      var publish = vault.UIExtensions.Single(x => x.Name == "PublishDocumentExtension");
      Assert.Equal(typeof(PublishDocumentExtension).GUID.ToString("B"), publish.Clsid);
      Assert.Equal(1, publish.Flags & 1);
      Assert.Contains(publish.AttachedTo, a => a.Kind == "DocumentType" && a.Target == "Drawing");
      // The settings extension is attached to the RootAMMetaStore kind, stored as its number in
      // text.
      Assert.Contains(vault.UIExtensions.Single(x => x.Name == "SettingsExtension").AttachedTo, a => a.Target == ((int)ObjectKind.RootAMMetaStore).ToString());
      Assert.DoesNotContain(vault.UIExtensions, x => x.Name == "MasterManagementExtension");
      Assert.Contains(vault.UIExtensions, x => x.Name == "DocPackagesExt");
      Assert.Contains(vault.UIExtensions.Single(x => x.Name == "VaultPackagesExt").AttachedTo, a => a.Target == ((int)ObjectKind.OK_TEMPLATE).ToString());
      Assert.Equal("BC Publisher", vault.PrivilegeDefs.Single(p => p.Name == "PublishDocument").Category);
    }

    [Fact]
    public void PublishAsksForJobAndTargetAndQueuesTheDocumentsOfTheBatch()
    {
      var w = WithJobs();
      List<string> seen;
      using (var session = Client(w, "PublishDocumentExtension"))
      {
        // A batch of two in which D1 is not last: the dialog shows only for D1, and its answer
        // also serves D2 once IsLastInBatch is set.
        var batch = new BCSBatchOperation { BatchSize = 2, IsLastInBatch = false };
        session.Host.BatchOperation = batch;
        session.Open(session.Repository.GetDocument("D1"));
        seen = ModalWindows.Answer(() => Run(session, 0), f =>
        {
          // The second entry of each list yields Web and Intranet, as the queue asserts confirm.
          ModalWindows.Find<ComboBox>(f, "cbJob").SelectedIndex = 1;
          ModalWindows.Find<ComboBox>(f, "cbTarget").SelectedIndex = 1;
          ModalWindows.Click(f, "btnOK");
        });
        batch.IsLastInBatch = true;
        session.Open(session.Repository.GetDocument("D2"));
        seen.AddRange(ModalWindows.Answer(() => Run(session, 0)));
      }
      Assert.Equal(new[] { "Publish P-101.dwg: " }, seen);
      var queue = w.Server().Queue;
      Assert.Equal(new[] { "Plant\\P-101.dwg", "Plant\\P-102.dwg" }, queue.Select(q => q.Document.Path));
      Assert.All(queue, q => Assert.Equal("Web/Intranet", q.JobId + "/" + q.Target.Name));
      // The queue page URL from the configuration service points to a local file, which already
      // lists the second document.
      var page = new Uri(new ServiceHelper(w.Url, null, null).ConfigurationService.GetPublisherQueueURL(w.Name)).LocalPath;
      Assert.Contains("Plant\\P-102.dwg", File.ReadAllText(page));
    }

    [Fact]
    public void CancellingThePublishDialogForTheWholeBatchAbortsItAndQueuesNothing()
    {
      var w = WithJobs();
      var batch = new BCSBatchOperation { BatchSize = 2, IsLastInBatch = false };
      using (var session = Client(w, "PublishDocumentExtension"))
      {
        session.Host.BatchOperation = batch;
        session.Open(session.Repository.GetDocument("D1"));
        // Cancel on the first document's dialog aborts the whole batch.
        ModalWindows.Answer(() => Run(session, 0), f => ModalWindows.Click(f, "btnCancel"));
      }
      Assert.True(batch.Aborted);
      Assert.Empty(w.Server().Queue);
    }

    [Fact]
    public void PublishIsOfferedOnlyForDocumentsTheUserMayPublishAndThatAreNotReleased()
    {
      var w = WithJobs(v =>
      {
        // A released D2 and a hybrid part D3 are the two document cases that hide the command.
        v.Documents.Single(d => d.Id == "D2").WorkflowState = (int)DocumentWorkflowFlags.Released;
        v.Documents.Add(new VaultObject { Id = "D3", Name = "Hybrid", Parent = "F1", Type = "_HybridPartDocument" });
      });
      using (var session = Client(w, "PublishDocumentExtension"))
      {
        Func<string, bool> offered = id =>
        {
          session.Open(session.Repository.GetDocument(id));
          // The load event sets the command's visibility for the opened document.
          session.Composer.RaiseCommandLoad(session.Composer.Commands[0]);
          return session.Composer.Commands[0].Visible;
        };
        Assert.True(offered("D1"));
        Assert.False(offered("D2"));
        Assert.False(offered("D3"));
        // Without privileges the command is hidden even for D1.
        session.Repository.Vault.Users[0].Privileges.Clear();
        Assert.False(offered("D1"));
      }
    }

    [Fact]
    public void AddToPackageAddsTheDocumentToThePackagePicked()
    {
      var w = new PublisherWorld();
      // Packages are keyed by repository name "Explorer-" plus the world's name.
      w.Server(s => s.Packages.Add(new PackageRecord { Repository = "Explorer-" + w.Name, Package = new BceCollection { ID = 7, Name = "Handover" } }));
      string globalId;
      using (var session = Client(w, "DocPackagesExt"))
      {
        session.Open(session.Repository.GetDocument("D1"));
        ModalWindows.Answer(() => Run(session, 0), f =>
        {
          ModalWindows.Find<ListView>(f, "lvPackages").Items[0].Selected = true;
          ModalWindows.Click(f, "btnOK");
        });
        globalId = session.Repository.GetDocument("D1").GlobalID;
      }
      Assert.Equal(globalId, w.Server().Packages.Single().Documents.Single().GlobalID);
    }

    [Fact]
    public void SettingsPageSavesThePickedJobsSyncsTheLookupListsAndOpensTheQueue()
    {
      // Both jobs start unset, so saving them can be seen afterwards.
      var w = WithJobs(settings: s => s.RenditionJob = s.UpdateToDocJob = null);
      // A render cluster whose engine offers the page sizes A3 and A4, which the synced lookup
      // list must hold.
      w.Server(s => s.RenderClusters.Add(new RenderCapability { MachineName = "render1", Engines = { new LookUpListCapability { PageMediaSizeNames = { "A3", "A4" } } } }));
      List<string> seen;
      using (var session = Client(w, "SettingsExtension"))
      {
        session.Open(session.Repository.Environment);
        session.Edit();
        var page = session.Pages.Single();
        ModalWindows.Find<ComboBox>(page, "cbRenditionJob").SelectedItem = "Render";
        ModalWindows.Find<ComboBox>(page, "cbSyncTbToDoc").SelectedItem = "TitleTo";
        ModalWindows.Find<CheckBox>(page, "chbSyncRenditionLookups").Checked = true;
        Assert.True(session.Validate());
        // After saving, the page's first command opens the queue, seen as one message containing
        // .queue.html.
        session.Composer.RaiseCommandLoad(session.Composer.Commands[0]);
        seen = ModalWindows.Answer(() => Run(session, 0));
      }
      var vault = Vault.Load(w.VaultFile);
      var settings = Settings.Load(new BCSMetadata(new BCServiceProvider(new BCRepository(vault))));
      Assert.Equal("Render/TitleTo", settings.RenditionJob + "/" + settings.UpdateToDocJob);
      Assert.Equal(new[] { "A3", "A4" }, vault.LookupLists.Single(l => l.Name == "BCP_RenditionPageSize").Values);
      Assert.Equal(15, vault.LookupLists.Single(l => l.DisplayName == "Rendition Print Quality").Values.Count);
      Assert.Contains(".queue.html", Assert.Single(seen));
    }

    [Fact]
    public void SettingsPageKeepsTheStoredJobsWhenItsJobListsCouldNotBeLoaded()
    {
      var w = WithJobs();
      // The server's state is read from this file, and its content is kept so it can be restored.
      var store = ServerStore.FileOf(w.Url);
      var kept = File.ReadAllText(store);
      File.WriteAllText(store, ""); // the server gives no readable answer while the page opens
      using (var session = Client(w, "SettingsExtension"))
      {
        session.Open(session.Repository.Environment);
        // Restored before Edit, so only the page's opening saw the empty answer; validating must
        // then keep Render and TitleTo.
        File.WriteAllText(store, kept);
        session.Edit();
        Assert.True(session.Validate());
      }
      var settings = Settings.Load(new BCSMetadata(new BCServiceProvider(BCRepository.Open(w.VaultFile))));
      Assert.Equal("Render/TitleTo", settings.RenditionJob + "/" + settings.UpdateToDocJob);
    }

    [Fact]
    public void SettingsAreNotSavedWhenThePublishingServerCannotBeReached()
    {
      // linked: false with an unreachable address; RenditionJob Old is the value that must
      // survive.
      var w = new PublisherWorld(settings: s => { s.ServerAddress = "not a url"; s.RenditionJob = "Old"; }, linked: false);
      using (var session = Client(w, "SettingsExtension"))
      {
        session.Open(session.Repository.Environment);
        session.Edit();
        List<string> seen = null;
        // RunAndKeep lets Answer wrap Validate and still hands back its bool.
        Assert.False(RunAndKeep(() => session.Validate(), a => seen = ModalWindows.Answer(a)));
        Assert.Contains("'not a url' is not available", Assert.Single(seen));
      }
      Assert.Equal("Old", Settings.Load(new BCSMetadata(new BCServiceProvider(BCRepository.Open(w.VaultFile)))).RenditionJob);
    }

    [Fact]
    public void OkOnTheViewedPageDoesNothing()
    {
      var w = new PublisherWorld(settings: s => s.ServerAddress = "not a url", linked: false);
      using (var session = Client(w, "SettingsExtension"))
      {
        session.Open(session.Repository.Environment);
        // Validate without Edit, on a page only viewed, returns false and shows no dialog.
        Assert.Empty(ModalWindows.Answer(() => Assert.False(session.Validate())));
      }
    }

    [Fact]
    public void TheClientShowsACommandsErrorAndGoesOn()
    {
      var w = new PublisherWorld(settings: s => s.ServerAddress = "");
      using (var client = new ClientForm(w.VaultFile, "SettingsExtension"))
      {
        client.Show();
        // Picks the first entry of the client's only combo box, then runs the first command of the
        // second menu. With an empty server address the error is shown, and the client stays open.
        client.Controls.OfType<ComboBox>().Single().SelectedIndex = 0;
        var commands = ((ToolStripMenuItem)client.MainMenuStrip.Items[1]).DropDownItems;
        var seen = ModalWindows.Answer(() => commands[0].PerformClick());
        Assert.StartsWith("MeridianClient - SettingsExtension: ", Assert.Single(seen));
        Assert.True(client.Visible);
        client.Close();
      }
    }

    /// <summary>
    /// Runs f inside runner and returns its result, or default(T) if runner never calls the action.
    /// </summary>
    static T RunAndKeep<T>(Func<T> f, Action<Action> runner)
    {
      var result = default(T);
      runner(() => result = f());
      return result;
    }

    [Fact]
    public void RenditionAndTitleBlockUpdatesAreQueuedBackToTheVault()
    {
      var w = WithJobs();
      var repository = w.Open();
      var services = new BCServiceProvider(repository);
      // Without an open batch, both updates are queued at once, aimed at the world's source
      // target.
      new RenditionQueue().UpdateRendition(repository.GetDocument("D1"), services);
      ((IBSECUpdateContentQueue)new IXTEZAUpdateContent()).UpdateTBToDocument(repository.GetDocument("D2"), services);
      var queue = w.Server().Queue;
      Assert.Equal(new[] { "Render:Plant\\P-101.dwg", "TitleTo:Plant\\P-102.dwg" }, queue.Select(q => q.JobId + ":" + q.Document.Path));
      Assert.All(queue, q => Assert.Equal(w.Source.Name, q.Target.Name));
    }

    [Fact]
    public void RenditionBatchQueuesItsDocumentsAtCommitAndRollbackDropsThem()
    {
      var w = WithJobs();
      var repository = w.Open();
      // With a batch open, updates between BeginBatch and CommitBatch reach the server only at
      // commit.
      var services = new BCServiceProvider(repository) { BatchOperation = new BCSBatchOperation() };
      var renditions = new RenditionQueue();
      renditions.BeginBatch(services, 0);
      renditions.UpdateRendition(repository.GetDocument("D1"), services);
      renditions.UpdateRendition(repository.GetDocument("D2"), services);
      Assert.Empty(w.Server().Queue);
      renditions.CommitBatch(services);
      Assert.Equal(2, w.Server().Queue.Count);
      renditions.BeginBatch(services, 0);
      renditions.UpdateRenditionEx(repository.GetDocument("D1"), services, "pdf");
      // Rollback drops the pdf update, so the next commit adds nothing, and the count stays 2.
      renditions.RollbackBatch(services);
      renditions.CommitBatch(services);
      Assert.Equal(2, w.Server().Queue.Count);
    }

    [Fact]
    public void RenditionWithoutAConfiguredJobFails()
    {
      var w = WithJobs(settings: s => s.RenditionJob = null);
      var repository = w.Open();
      var error = Assert.Throws<InvalidOperationException>(() => new RenditionQueue().UpdateRendition(repository.GetDocument("D1"), new BCServiceProvider(repository)));
      Assert.Equal("No rendition job is configured.", error.Message);
    }

    [Fact]
    public void QueueScriptObjectRegistersDocumentsInABatchAndRollsBack()
    {
      var w = WithJobs();
      var repository = w.Open();
      var queue = new Queue { Repository = repository, Services = new BCServiceProvider(repository) { BatchOperation = new BCSBatchOperation() } };
      queue.BeginBatch();
      // Inside a batch RegisterDocument returns no IDs; CommitBatch returns them in server queue
      // order.
      Assert.Empty(queue.RegisterDocument(null, Route("Web", 0), "D1"));
      // A document can also be named by path, and each customColumns pair becomes a document
      // property on the server.
      queue.RegisterDocument(null, Route("Web", 1), "\\Plant\\P-102.dwg", customColumns: new object[] { new object[] { "Color", "red" } });
      var ids = queue.CommitBatch();
      Assert.Equal(w.Server().Queue.Select(q => (object)q.Id), ids);
      Assert.Equal("Portal,Intranet", string.Join(",", w.Server().Queue.Select(q => q.Target.Name)));
      Assert.Equal("red", w.Server().Queue[1].Document.Properties.Single(p => p.Name == "Color").Value);
      queue.BeginBatch();
      queue.RegisterDocument(null, Route("Render", 0), "D1");
      queue.RollbackBatch();
      Assert.Empty(queue.CommitBatch());
      Assert.Equal(2, w.Server().Queue.Count);
    }

    [Fact]
    public void RegisteringADocumentWaitingInTheQueueAgainIsRefused()
    {
      var w = WithJobs();
      var repository = w.Open();
      var queue = new Queue { Repository = repository };
      // Outside a batch the document is queued at once, and one ID is returned.
      Assert.Single(queue.RegisterDocument(null, Route("Web", 0), "D1"));
      // The same job and target for a waiting document throws, but another target of the same job
      // is accepted.
      var error = Assert.Throws<InvalidOperationException>(() => queue.RegisterDocument(null, Route("Web", 0), "D1"));
      Assert.Contains("already queued", error.Message);
      Assert.Single(queue.RegisterDocument(null, Route("Web", 1), "D1"));
      Assert.Equal(2, w.Server().Queue.Count);
    }

    [Fact]
    public void ScheduledTaskPublishesItsDocumentWithTheOtherArgumentsAsProperties()
    {
      var w = WithJobs();
      var task = new Task();
      Assert.True(task.Connect(Environment.MachineName, w.Name, null, "admin"));
      // Arguments other than JobCode and PreventDuplicate become document properties, so only
      // Color arrives.
      task.Execute("D2", new Dictionary<string, object> { { "JobCode", Route("Web", 0) }, { "Color", "blue" }, { "PreventDuplicate", false } });
      var item = w.Server().Queue.Single();
      Assert.Equal("Web/Portal/admin/Plant\\P-102.dwg", item.JobId + "/" + item.Target.Name + "/" + item.UserName + "/" + item.Document.Path);
      Assert.Equal("Color", item.Document.Properties.Single().Name);
    }

    [Fact]
    public void TaskWithATargetTheJobLacksFailsAndQueuesNothing()
    {
      var w = WithJobs();
      var task = new Task();
      task.Connect(Environment.MachineName, w.Name, null, "admin");
      // Web has two targets, so index 5 fails before anything is queued.
      var error = Assert.Throws<InvalidOperationException>(() => task.Execute("D1", new Dictionary<string, object> { { "JobCode", Route("Web", 5) } }));
      Assert.StartsWith("The target of the publishing job was not found", error.Message);
      Assert.Empty(w.Server().Queue);
    }

    [Fact]
    public void DocumentPagesListTheDocumentsPackagesAndVaultCommandsOpenThePackageViews()
    {
      var w = new PublisherWorld(v =>
      {
        // D1 gets global ID {G1}, which the server's package and import package refer to. The
        // ImportPackagesPage event returning true lets the import page appear.
        v.Documents[0].SetProperty("AMDocumentPropertySet._GlobalID", "{G1}");
        v.PageEvents.Add(new VaultPageEvent { Name = "ImportPackagesPage", Result = true });
      });
      w.Server(s =>
      {
        s.Packages.Add(new PackageRecord { Repository = "Explorer-" + w.Name, Package = new BceCollection { ID = 7, Name = "Handover" }, Documents = { new CollectionDocument { GlobalID = "{G1}" } } });
        s.ImportPackages.Add(new ImportPackage { ID = 3, Name = "From vendor", CreatedByUserID = 9, ReceivedDate = DateTime.UtcNow, MeridianIDs = { "{G1}" } });
        s.Users.Add(new User { ID = 9, Name = "Vendor" });
      });
      using (var session = Client(w, "DocPackagesExt"))
      using (var form = new Form())
      {
        session.Open(session.Repository.GetDocument("D1"));
        Assert.Equal(new[] { "Export Packages", "Import Packages" }, session.Pages.Select(p => p.Caption));
        session.Pages.ForEach(p => form.Controls.Add(p));
        form.Show();
        var grids = session.Pages.Select(p => ModalWindows.Find<DataGridView>(p, "dataGridView1")).ToList();
        Assert.Equal("Handover", ((BceCollection)grids[0].Rows.Cast<DataGridViewRow>().Single().DataBoundItem).Name);
        Assert.Equal("From vendor/Vendor", grids[1].Rows[0].Cells["clName"].Value + "/" + grids[1].Rows[0].Cells["clCreatedBy"].Value);
        foreach (var grid in grids)
        {
          var cell = grid.GetCellDisplayRectangle(0, 0, false);
          // OnMouseDown is protected, so it is invoked by reflection as a right click on the first
          // cell, before that grid's context menu is used.
          typeof(Control).GetMethod("OnMouseDown", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(grid, new object[] { new MouseEventArgs(MouseButtons.Right, 1, cell.X + 2, cell.Y + 2, 0) });
        }
        // The package command shows the Explorer URL for package 7, and the import command shows
        // the Administration URL with ID 3.
        Assert.Contains(w.Url + "/Explorer?RN=Explorer-" + w.Name + "&ViewCat=Package&PackageID=7", Assert.Single(ModalWindows.Answer(() => grids[0].ContextMenuStrip.Items[0].PerformClick())));
        Assert.Contains(w.Url + "/Administration?MOD=IMPORT&HOME=NO&ID=3", Assert.Single(ModalWindows.Answer(() => grids[1].ContextMenuStrip.Items[0].PerformClick())));
      }
      using (var session = Client(w, "VaultPackagesExt"))
      {
        session.Open(session.Repository.Environment);
        // The vault-level commands give the same URLs without a package or import ID.
        var seen = ModalWindows.Answer(() => { Run(session, 0); Run(session, 1); });
        Assert.Contains(w.Url + "/Explorer?RN=Explorer-" + w.Name + "&ViewCat=Package", seen[0]);
        Assert.Contains(w.Url + "/Administration?MOD=IMPORT&HOME=NO", seen[1]);
      }
    }

    [Fact]
    public void ImportPackagesPageStaysHiddenWhenTheVaultScriptDoesNotAllowIt()
    {
      var w = new PublisherWorld();
      using (var session = Client(w, "DocPackagesExt"))
      {
        session.Open(session.Repository.GetDocument("D1"));
        // Without the page event, only the export page is offered.
        Assert.Equal(new[] { "Export Packages" }, session.Pages.Select(p => p.Caption));
      }
    }

    [Fact]
    public void ScriptWrappersWorkOnThePackagesExplorerConfigurationAndImportPackagesOfTheServer()
    {
      var w = new PublisherWorld();
      w.Server(s =>
      {
        s.Repositories.Add(new ExplorerSpecification { ID = 1, Active = true, Name = "Main" });
        s.ImportPackages.Add(new ImportPackage { ID = 3, Name = "From vendor", CreatedByUserID = 9, MeridianIDs = { "{G1}" } });
        s.Users.Add(new User { ID = 9, Name = "Vendor" });
        s.Toggles.Add(new Toggle { Name = "Beta", Description = "Beta features", Enable = true });
      });
      _IBcEsCollectionService packages = new BcEsCollectionService();
      packages.Init(w.Url, "admin", null);
      packages.RepositoryName = "Main";
      var package = packages.CreateNewPackage("Handover");
      package.Recipient = "Contractor";
      package.Update();
      package.AddDocument("{G1}");
      // Global IDs and, below, package names are matched without regard to case.
      Assert.True(packages.GetCollectionByID(package.ID).IsDocumentInPackage("{g1}"));
      package.Send();
      Assert.Equal(_BcEsCollectionStatus.Exported, packages.GetPackageByName("handover").Status);
      package.Reopen();
      Assert.Equal(_BcEsCollectionStatus.Open, packages.GetPackageByName("handover").Status);
      Assert.False(package.IsDocumentOutdatedInPackage("{G1}"));
      // The short pause separates the second AddDocument in time from the first, after which the
      // document counts as outdated.
      System.Threading.Thread.Sleep(20);
      package.AddDocument("{G1}");
      Assert.True(package.IsDocumentOutdatedInPackage("{G1}"));
      Assert.Equal("Contractor", ((_IBcEsCollection)((object[])packages.GetPackagesForDocument("{G1}", 0, 10)).Single()).Recipient);

      _IBcEsExplorerConfiguration explorer = new BcEsExplorerConfiguration();
      explorer.Init(w.Url, null, null);
      Assert.Equal("Main", ((_IBcEsExplorerSpecification)((object[])explorer.GetRepositoryCollection()).Single()).Name);
      // A toggle comes back as name, description and enabled flag; an unknown name gives null.
      Assert.Equal(new object[] { "Beta", "Beta features", true }, (object[])((object[])explorer.GetToggles("Beta")).Single());
      Assert.Null(explorer.GetToggles("Gamma"));

      _IBcEsImportPackageService imports = new BcEsImportPackageService();
      imports.Init(w.Url, null, null);
      Assert.Equal("Vendor", ((_IBcEsImportPackage)((object[])imports.GetImportPackagesForMeridianID("{G1}")).Single()).CreatedBy);
    }

    [Fact]
    public void ScriptWrappersFailAsWithAnUnreachableServerWhenTheAddressIsMalformed()
    {
      _IBcEsImportPackageService imports = new BcEsImportPackageService();
      imports.Init("", null, null);
      // An empty address fails with TimeoutException, the same as an unreachable server.
      Assert.Throws<TimeoutException>(() => imports.GetImportPackagesForMeridianID("{G1}"));
    }
  }
}
