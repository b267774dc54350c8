/*
 * Drives the tag synchronizer dialogs of a drawing from start to finish. Each test builds a vault
 * with TagSyncVault or TagsVault and writes a drawing file with one object per line. It then shows
 * a dialog through Dialogs, whose answers act on each form as it opens and whose Messages collects
 * the message boxes shown. Standalone runs go through StandaloneAutoCadTagSynchronizer, plug-in
 * runs through CadProgram.CadWindow, and the page run through a TagsForm under an ExtensionHost.
 * Results are read back from grid rows, the saved vault, the drawing file, report workbooks and
 * the CAD calls that ICTagExtractor.CadCalls records.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ClosedXML.Excel;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.UI.AutoCadTagSync;
using FenveTor.AssetManagement.UI.Tags;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Extensions;
using Xunit;

namespace FenveTor.Tests
{
  /// <summary>
  /// Any other test class naming the Excel collection shares this xUnit collection with these
  /// tests.
  /// </summary>
  [Collection("Excel")]
  public class AutoCadTagSyncTests
  {
    /// <summary>
    /// Flattens each row to Id|Status|Type|Referenced from the formatted cell values, so a checkbox
    /// cell reads True or False and an empty type leaves two bars side by side, as in X-1|Only in
    /// Vault||True.
    /// </summary>
    static List<string> Rows(Form form)
    {
      var grid = Dialogs.Find<DataGridView>(form, "Tags");
      return grid.Rows.Cast<DataGridViewRow>()
        .Select(r => string.Join("|", new[] { "Id", "Status", "Type", "Referenced" }.Select(c => r.Cells[c].FormattedValue))).ToList();
    }

    /// <summary>Selects the rows of these tag ids and clicks the button.</summary>
    static void Click(Form form, string button, params string[] tagIds)
    {
      // The selection is cleared first, so only the ids given end up selected. With no ids, no row
      // is selected, which is how the commands' no-selection message is reached.
      var grid = Dialogs.Find<DataGridView>(form, "Tags");
      grid.ClearSelection();
      foreach (DataGridViewRow row in grid.Rows)
      {
        row.Selected = tagIds.Contains((string)row.Cells["Id"].Value);
      }
      Dialogs.Find<Button>(form, button).PerformClick();
    }

    /// <summary>
    /// A vault tag in folder F1 named after its tag id; a null type leaves the Type cell of its row
    /// empty.
    /// </summary>
    static VaultObject Tag(string id, string tagId, string type)
    {
      var tag = new VaultObject { Id = id, Name = tagId + ".tag", Parent = "F1", Type = "Tag" };
      tag.SetProperty("Tags.TagId", tagId);
      tag.SetProperty("Tags.TagType", type);
      return tag;
    }

    /// <summary>Shows the dialog for the drawing of D1, hands it to the answer, and closes it.</summary>
    static Dialogs Show(string drawing, Action<Form> answer, Dialogs dialogs = null)
    {
      // One Dialogs can be passed in with its own answers for the forms the command opens; the
      // same object is returned so a test can read the messages collected during the run.
      dialogs = dialogs ?? new Dialogs();
      // The answer closes the form itself, which ends the modal ShowDialog; the synchronizer is
      // then disposed as the using block ends.
      using (dialogs.Answer<AutoCadTagSyncForm>(form => { answer(form); form.Close(); }))
      using (IDisposable sync = new StandaloneAutoCadTagSynchronizer(drawing, null))
      {
        ((StandaloneAutoCadTagSynchronizer)sync).ShowDialog(null);
      }
      return dialogs;
    }

    /// <summary>
    /// The expected rows come out sorted by id, not in drawing order: P-101 is in the drawing and
    /// linked (Ok), TK-3 is only in the drawing, V-7 is a vault tag in the drawing but unlinked
    /// (Not Linked), and X-1 is linked but absent from the drawing (Only in Vault).
    /// </summary>
    [Fact]
    public void StandaloneSyncShowsEachTagOfTheDrawingAndTheVaultWithItsStatus()
    {
      var repository = TagSyncVault.Create(v =>
      {
        v.Documents.Add(Tag("T3", "X-1", null));
        v.References.Add(new VaultReference { Id = "R1", Type = "RT1", Source = "T1", Destination = "D1" });
        v.References.Add(new VaultReference { Id = "R2", Type = "RT1", Source = "T3", Destination = "D1" });
      });
      var drawing = TagSyncVault.Drawing(repository, "D1",
        "1A0 | EQUIPMENT | Pump | 10 | 20 | TAG=P-101", "1A1 | VALVES | Valve | 30 | 20 | TAG=V-7", "1A2 | EQUIPMENT | Tank | 5 | 5 | TAG=TK-3");
      List<string> rows = null;
      Form shown = null;

      Show(drawing, form => rows = Rows(shown = form));

      Assert.Equal(new[] { "P-101|Ok|Pump|True", "TK-3|Only in File|Tank|False", "V-7|Not Linked|Valve|False", "X-1|Only in Vault||True" }, rows);
      // The form closed by the answer must also have been disposed once the synchronizer finished.
      Assert.True(shown.IsDisposed);
    }

    /// <summary>
    /// T1 (P-101) starts unlinked, while T2 (V-7) and T3 (X-1) start linked through R2 and R3. Each
    /// click changes the grid the next click works on.
    /// </summary>
    [Fact]
    public void LinksUnlinksCreatesTheMissingTagsAndWritesAVaultTagIdIntoTheDrawing()
    {
      var repository = TagSyncVault.Create(v =>
      {
        v.Documents.Add(Tag("T3", "X-1", "Tank"));
        v.References.Add(new VaultReference { Id = "R2", Type = "RT1", Source = "T2", Destination = "D1" });
        v.References.Add(new VaultReference { Id = "R3", Type = "RT1", Source = "T3", Destination = "D1" });
      });
      var drawing = TagSyncVault.Drawing(repository, "D1",
        "1A0 | EQUIPMENT | Pump | 10 | 20 | TAG=P-101", "1A2 | EQUIPMENT | Filter | 5 | 5 | TAG=F-3", "1A3 | EQUIPMENT | Tank | 8 | 5 | TAG=TK-?");
      List<string> rows = null;

      // Create asks for a folder and then runs the new-document wizard, both answered with OK.
      // Assign is given the vault tag X-1 and the drawing object TK-? together.
      Show(drawing, form =>
      {
        Click(form, "Link", "P-101");
        Click(form, "Unlink", "V-7");
        Click(form, "Create", "F-3");
        Click(form, "Assign", "X-1", "TK-?");
        rows = Rows(form);
      }, new Dialogs().Answer("OpenFolderDialog", folders => Dialogs.Find<Button>(folders, "OK").PerformClick())
        .Answer("NewDocumentWizard", wizard => Dialogs.Find<Button>(wizard, "OK").PerformClick()));

      // TK-? has gone because it now carries X-1. V-7 stays listed as Only in Vault although its
      // link is removed.
      Assert.Equal(new[] { "F-3|Ok|Filter|True", "P-101|Ok|Pump|True", "V-7|Only in Vault|Valve|False", "X-1|Ok|Tank|True" }, rows);
      var vault = TagSyncVault.Saved(repository);
      var created = vault.Documents.Single(d => d.GetProperty("Tags.TagId") == "F-3");
      // R2 (T2>D1) is gone, and the links for T1 and the created F-3 tag follow the remaining T3
      // link in the order they were made.
      Assert.Equal(new[] { "T3>D1", "T1>D1", created.Id + ">D1" }, vault.References.Select(r => r.Source + ">" + r.Destination));
      // Assign rewrote the tag attribute of the 1A3 line in the drawing file.
      Assert.Contains("1A3 | EQUIPMENT | Tank | 8 | 5 | TAG=X-1", System.IO.File.ReadAllLines(drawing));
    }

    [Fact]
    public void ScriptColumnsObjectPropertiesAndZoom()
    {
      // Clearing ScriptFunctions leaves only these three scripts in the vault. Args(3) of a row
      // holds the drawing object's fields from its type on, so Args(3)(0) & " at " & Args(3)(1)
      // gives Pump at 10. Args(3)(4)(0) gives Acme, the MAKER value requested.
      var repository = TagSyncVault.Create(v =>
      {
        v.ScriptFunctions.Clear();
        v.ScriptFunctions.Add(new VaultScriptFunction { Name = "AMMGetCustomColumnHeaders", Value = "=Array(\"Maker\", \"Drawing type\")" });
        v.ScriptFunctions.Add(new VaultScriptFunction { Name = "AMMPropertiesToBeRequested", Value = "=Array(\"MAKER\")" });
        v.ScriptFunctions.Add(new VaultScriptFunction { Name = "AMMGetCustomColumnValues", Value = "=Array(Args(3)(4)(0), Args(3)(0) & \" at \" & Args(3)(1))" });
        v.References.Add(new VaultReference { Id = "R1", Type = "RT1", Source = "T1", Destination = "D1" });
      });
      var drawing = TagSyncVault.Drawing(repository, "D1", "1A0 | EQUIPMENT | Pump | 10 | 20 | TAG=P-101; MAKER=Acme");
      string[] custom = null;
      // Edit opens the properties dialog; the answer changes Tags.TagType of the linked tag before
      // OK, and the saved vault must show it.
      var dialogs = new Dialogs().Answer("AMPropertiesDialog", properties =>
      {
        var grid = Dialogs.Find<DataGridView>(properties, "Properties");
        grid.Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells[0].Value == "Tags.TagType").Cells[1].Value = "Centrifugal pump";
        Dialogs.Find<Button>(properties, "OK").PerformClick();
      });

      Show(drawing, form =>
      {
        var row = Dialogs.Find<DataGridView>(form, "Tags").Rows[0];
        // The script columns are named CC#00, CC#01 and so on, in the order of the headers.
        custom = new[] { "CC#00", "CC#01" }.Select(c => (string)row.Cells[c].FormattedValue).ToArray();
        Click(form, "Edit", "P-101");
        Click(form, "Zoom", "P-101");
      }, dialogs);

      Assert.Equal(new[] { "Acme", "Pump at 10" }, custom);
      Assert.Equal("Centrifugal pump", TagSyncVault.Saved(repository).Documents.Single(d => d.Id == "T1").GetProperty("Tags.TagType"));
      // The standalone zoom records the drawing's file name before the object handle; the plug-in
      // run records only the handle.
      Assert.Contains("Zoom " + System.IO.Path.GetFileName(drawing) + " 1A0", InnoCielo.Interop.ICTagExtractor.CadCalls.Recorded);
    }

    /// <summary>
    /// The template's AMMTable range covers two rows (A3:C4), but three tags are reported. The
    /// table therefore grows by one row and pushes the footer cell from B6 to B7. AMMHeaderFooter
    /// names B1 and B6, which get the two values of AMMGetReportCustomHeaderValues. A2 is outside
    /// both ranges and keeps its text.
    /// </summary>
    [Fact]
    public void ReportGoesToACopyOfTheTemplateWithARowPerTag()
    {
      var template = Path.Combine(Path.GetTempPath(), "FenveTor.Tests", Path.GetRandomFileName() + ".xlsx");
      using (var book = new XLWorkbook())
      {
        var sheet = book.AddWorksheet("Tags");
        sheet.Cell("A2").Value = "Tag";
        sheet.Cell("B6").Value = "footer";
        book.DefinedNames.Add("AMMTable", sheet.Range("A3:C4"));
        book.DefinedNames.Add("AMMHeaderFooter", "Tags!$B$1,Tags!$B$6");
        book.SaveAs(template);
      }
      var settings = ModelsVault.Settings();
      settings.otherSet.tagSyncReportDocumentType = (MeridianDocumentTypeId)"Report";
      var repository = TagSyncVault.Create(v =>
      {
        v.DocumentTypes.Add(new VaultType { Id = "DT3", Name = "Report" });
        v.DocumentTemplates.Add(new VaultTemplate { Id = "RT-1", Name = "Tag report", DocumentType = "Report", File = template });
        // Each returned row starts with the tag id, the vault object id and the type. TK-3 exists
        // only in the drawing, so its id cell is empty.
        v.ScriptFunctions.Add(new VaultScriptFunction { Name = "AMMGetReportTableRowValues", Value = "=Array(Array(Args(0), Args(2)(0), Args(3)(0)), Args(4))" });
        v.ScriptFunctions.Add(new VaultScriptFunction { Name = "AMMGetReportCustomHeaderValues", Value = "=Array(\"Tags of P-101.dwg\", \"End\")" });
        v.References.Add(new VaultReference { Id = "R1", Type = "RT1", Source = "T1", Destination = "D1" });
      }, settings);
      var drawing = TagSyncVault.Drawing(repository, "D1",
        "1A0 | EQUIPMENT | Pump | 10 | 20 | TAG=P-101", "1A1 | VALVES | Valve | 30 | 20 | TAG=V-7", "1A2 | EQUIPMENT | Tank | 5 | 5 | TAG=TK-3");
      var reports = Path.Combine(Path.GetTempPath(), "FenveTor.Tests", Path.GetRandomFileName());
      // The report workbook is written into the folder this variable names, so the test finds it
      // as the single xlsx there.
      Environment.SetEnvironmentVariable("FENVETOR_EXCEL_DIR", reports);

      var messages = Show(drawing, form =>
      {
        Dialogs.Find<ComboBox>(form, "ReportTemplates").SelectedValue = "RT-1";
        Dialogs.Find<Button>(form, "Report").PerformClick();
      }).Messages;

      Assert.Empty(messages);

      using (var book = new XLWorkbook(Directory.GetFiles(reports, "*.xlsx").Single()))
      {
        var sheet = book.Worksheet("Tags");
        Assert.Equal(new[] { "Tags of P-101.dwg", "Tag", "P-101|T1|Pump", "TK-3||Tank", "V-7|T2|Valve", "End" },
          new[] { sheet.Cell("B1").GetString(), sheet.Cell("A2").GetString() }
            .Concat(new[] { 3, 4, 5 }.Select(r => string.Join("|", new[] { 1, 2, 3 }.Select(c => sheet.Cell(r, c).GetString()))))
            .Concat(new[] { sheet.Cell("B7").GetString() }));
      }
      // The report went to a copy: the template file itself still has its footer at B6.
      Assert.Equal("footer", new XLWorkbook(template).Worksheet("Tags").Cell("B6").GetString());
    }

    /// <summary>
    /// The dialog here is opened by the plug-in from a CAD window. The answer closes that window,
    /// which ends the window's ShowDialog.
    /// </summary>
    [Fact]
    public void CadProgramShowsTheDialogForTheOpenDrawingThroughThePlugIn()
    {
      var repository = TagSyncVault.Create(v => v.References.Add(new VaultReference { Id = "R1", Type = "RT1", Source = "T1", Destination = "D1" }));
      var drawing = TagSyncVault.Drawing(repository, "D1", "1A0 | EQUIPMENT | Pump | 10 | 20 | TAG=P-101", "1A1 | VALVES | Valve | 30 | 20 | TAG=V-7");
      List<string> rows = null;
      var onScreen = false;

      using (var cad = new CadProgram.CadWindow(drawing))
      using (new Dialogs().Answer<AutoCadTagSyncForm>(form =>
      {
        rows = Rows(form);
        onScreen = Screen.PrimaryScreen.Bounds.Contains(form.Bounds);
        Dialogs.Find<Button>(form, "Hotspots").PerformClick();
        Click(form, "Zoom", "P-101");
        cad.Close();
      }))
      {
        cad.ShowDialog();
      }

      Assert.Equal(new[] { "P-101|Ok|Pump|True", "V-7|Not Linked|Valve|False" }, rows);
      // The plug-in dialog must lie fully inside the primary screen.
      Assert.True(onScreen);
      Assert.Contains("AmCMD_UpdateHotspots", InnoCielo.Interop.ICTagExtractor.CadCalls.Recorded);
      Assert.Contains("Zoom 1A0", InnoCielo.Interop.ICTagExtractor.CadCalls.Recorded);
    }

    /// <summary>
    /// The drawing outside the vault is opened through the CAD program's entry point in standalone
    /// mode and only gives a message. The unreadable drawing, whose line lacks the coordinate and
    /// attribute fields, fails in the synchronizer's constructor, so no dialog is ever shown.
    /// </summary>
    [Fact]
    public void ADrawingOutsideTheVaultIsReportedAndAnUnreadableOneGivesNoDialog()
    {
      var repository = TagSyncVault.Create();
      var outside = Path.Combine(Path.GetTempPath(), "FenveTor.Tests", Path.GetRandomFileName() + ".dwg");
      File.WriteAllText(outside, "1A0 | EQUIPMENT | Pump | 10 | 20 | TAG=P-101");
      var unreadable = TagSyncVault.Drawing(repository, "D1", "1A0 | EQUIPMENT | Pump");
      var dialogs = new Dialogs();

      using (dialogs)
      {
        typeof(CadProgram.CadWindow).Assembly.EntryPoint.Invoke(null, new object[] { new[] { "--standalone", outside } });
      }
      Assert.Contains("Cannot access the vault document '" + outside + "' in the vault ''", Assert.Single(dialogs.Messages));
      var error = Assert.Throws<AssetManagementException>(() => new StandaloneAutoCadTagSynchronizer(unreadable, null));
      Assert.Equal("Not AM document.", error.InnerException.Message);
    }

    /// <summary>
    /// Every message box is answered Cancel. Link with nothing selected asks to apply to all
    /// references and is cancelled. Zoom refuses two rows, and Assign with only a vault tag finds
    /// nothing applicable.
    /// </summary>
    [Fact]
    public void DialogCommandsAskForApplicableRowsAndTheLinkPrivilege()
    {
      var repository = TagSyncVault.Create(v => v.References.Add(new VaultReference { Id = "R1", Type = "RT1", Source = "T1", Destination = "D1" }));
      var drawing = TagSyncVault.Drawing(repository, "D1", "1A0 | EQUIPMENT | Pump | 10 | 20 | TAG=P-101", "1A1 | VALVES | Valve | 30 | 20 | TAG=V-7");
      var dialogs = new Dialogs { MessageAnswer = "Cancel" };

      Show(drawing, form =>
      {
        Click(form, "Link");
        Click(form, "Zoom", "P-101", "V-7");
        Click(form, "Assign", "V-7");
      }, dialogs);
      // The vault is committed with the guest user, so the second run meets a user without the
      // link privilege.
      repository.Vault.User = "guest";
      repository.Commit();
      var guest = Show(drawing, form => Click(form, "Link", "V-7"));

      Assert.Equal(new[]
      {
        "There are no selected references, operation will be applicable for all references.",
        "The operation is allowed only for one selected object.",
        "There are no items applicable for the operation.",
        "The current user does not have required privilege for the manage of document links, link table manipulation is not allowed.",
      }, dialogs.Messages.Concat(guest.Messages));
      // None of the commands added or removed a link, so only R1 remains.
      Assert.Single(TagSyncVault.Saved(repository).References);
    }

    /// <summary>
    /// Assign of P-101 to P-? has to write TAG=P-101 into the drawing, which is read-only.
    /// </summary>
    [Fact]
    public void AssignToAReadOnlyDrawingFailsAndLeavesItAsItWas()
    {
      var repository = TagSyncVault.Create(v => v.References.Add(new VaultReference { Id = "R1", Type = "RT1", Source = "T1", Destination = "D1" }));
      var drawing = TagSyncVault.Drawing(repository, "D1", "1A3 | EQUIPMENT | Pump | 8 | 5 | TAG=P-?");
      File.SetAttributes(drawing, FileAttributes.ReadOnly);

      var messages = Show(drawing, form => Click(form, "Assign", "P-101", "P-?")).Messages;

      // The attribute is reset before the asserts, so a failing assert does not leave a read-only
      // file behind.
      File.SetAttributes(drawing, FileAttributes.Normal);
      var message = Assert.Single(messages);
      Assert.StartsWith("An error occurred while assigning the tag to the drawing object.", message);
      Assert.EndsWith("is read-only.", message);
      Assert.Equal(new[] { "1A3 | EQUIPMENT | Pump | 8 | 5 | TAG=P-?" }, File.ReadAllLines(drawing));
    }

    /// <summary>
    /// The first Report click has no template selected and writes a plain workbook with its own
    /// header row. The second click uses a template with no named ranges, fails with a message and
    /// writes no second workbook, as the Single call checks.
    /// </summary>
    [Fact]
    public void ReportWithoutATemplateGoesToAPlainWorkbookAndATemplateNeedsItsRanges()
    {
      var template = Path.Combine(Path.GetTempPath(), "FenveTor.Tests", Path.GetRandomFileName() + ".xlsx");
      using (var book = new XLWorkbook())
      {
        book.AddWorksheet("Tags").Cell("A1").Value = "no names";
        book.SaveAs(template);
      }
      var settings = ModelsVault.Settings();
      settings.otherSet.tagSyncReportDocumentType = (MeridianDocumentTypeId)"Report";
      var repository = TagSyncVault.Create(v =>
      {
        v.DocumentTypes.Add(new VaultType { Id = "DT3", Name = "Report" });
        v.DocumentTemplates.Add(new VaultTemplate { Id = "RT-1", Name = "Tag report", DocumentType = "Report", File = template });
        v.References.Add(new VaultReference { Id = "R1", Type = "RT1", Source = "T1", Destination = "D1" });
      }, settings);
      var drawing = TagSyncVault.Drawing(repository, "D1", "1A0 | EQUIPMENT | Pump | 10 | 20 | TAG=P-101", "1A2 | EQUIPMENT | Tank | 5 | 5 | TAG=TK-3");
      var reports = Path.Combine(Path.GetTempPath(), "FenveTor.Tests", Path.GetRandomFileName());
      Environment.SetEnvironmentVariable("FENVETOR_EXCEL_DIR", reports);

      var messages = Show(drawing, form =>
      {
        Dialogs.Find<Button>(form, "Report").PerformClick();
        Dialogs.Find<ComboBox>(form, "ReportTemplates").SelectedValue = "RT-1";
        Dialogs.Find<Button>(form, "Report").PerformClick();
      }).Messages;

      using (var book = new XLWorkbook(Directory.GetFiles(reports, "*.xlsx").Single()))
      {
        var sheet = book.Worksheet(1);
        // TK-3 is only in the drawing, so its vault type and object cells are empty.
        Assert.Equal(new[] { "Tag ID|Status|Type in Vault|Type in File|Object", "P-101|Ok|Pump|Pump|Pump.tag", "TK-3|Only in File||Tank|" },
          new[] { 1, 2, 3 }.Select(r => string.Join("|", new[] { 1, 2, 3, 4, 5 }.Select(c => sheet.Cell(r, c).GetString()))));
      }
      Assert.Contains("Cannot find report table range.", Assert.Single(messages));
    }

    /// <summary>
    /// The answer closes the CAD window as soon as it shows, after the drawing-not-in-vault message
    /// has been collected.
    /// </summary>
    [Fact]
    public void CadProgramIsToldWhenTheOpenDrawingIsNotInTheVault()
    {
      var outside = Path.Combine(Path.GetTempPath(), "FenveTor.Tests", Path.GetRandomFileName() + ".dwg");
      File.WriteAllText(outside, "1A0 | EQUIPMENT | Pump | 10 | 20 | TAG=P-101");
      var dialogs = new Dialogs();

      using (var cad = new CadProgram.CadWindow(outside))
      using (dialogs.Answer<CadProgram.CadWindow>(window => window.Close()))
      {
        cad.ShowDialog();
      }

      Assert.Contains("Cannot access the vault document '" + outside + "'", Assert.Single(dialogs.Messages));
    }
  }

  public class TagsPageTagSynchronizerTests
  {
    /// <summary>
    /// Reads Id|Referenced|ExistsInFile from the grid; a false checkbox value shows as an empty
    /// cell.
    /// </summary>
    static List<string> Rows(Form form)
    {
      return Dialogs.Find<DataGridView>(form, "tagsDataGridView").Rows.Cast<DataGridViewRow>()
        .Select(r => string.Join("|", new[] { "Id", "Referenced", "ExistsInFile" }.Select(c => r.Cells[c].FormattedValue))).ToList();
    }

    [Fact]
    public void TagsPageOpensTheSynchronizerOfTheDrawingAndShowsTheLinksItLeaves()
    {
      // T1 (P-101, Pump) and T2 (V-7, Valve) are linked to D1. P-101 appears twice in the drawing,
      // the second time as a Motor, which gives two P-101 rows in the synchronizer.
      var repository = TagsVault.Create(v =>
      {
        v.Documents.Single(d => d.Id == "T1").SetProperty("Tags.TagType", "Pump");
        v.Documents.Single(d => d.Id == "T2").SetProperty("Tags.TagType", "Valve");
      });
      TagSyncVault.Drawing(repository, "D1", "1A0 | EQUIPMENT | Pump | 10 | 20 | TAG=P-101", "1A2 | EQUIPMENT | Tank | 5 | 5 | TAG=TK-3",
        "1A3 | EQUIPMENT | Motor | 12 | 20 | TAG=P-101");
      var host = new ExtensionHost(repository) { CurrentObject = repository.GetDocument("D1") };
      var page = new TagsForm { ExtensionHost = host, Dock = DockStyle.Fill };
      List<string> before = null, after = null;
      string status = null, mismatch = null;
      object[] pageTags = null;

      using (var window = new Form())
      using (new Dialogs().Answer<AutoCadTagSynchronizerForm>(form =>
      {
        before = Rows(form);
        var grid = Dialogs.Find<DataGridView>(form, "tagsDataGridView");
        status = (string)grid.Rows[0].Cells["Status"].Value;
        mismatch = (string)grid.Rows[1].Cells["Status"].Value;
        grid.ClearSelection();
        grid.Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells["Id"].Value == "V-7").Selected = true;
        Dialogs.Find<Button>(form, "unlinkButton").PerformClick();
        after = Rows(form);
        form.Close();
      }))
      {
        window.Controls.Add(page);
        window.Show();
        // The page's events are raised in the order visibility check, data initialize, shown,
        // before its sync button is clicked.
        page.RaiseVisibilityCheck();
        page.RaiseDataInitialize();
        page.RaiseShown();
        Dialogs.Find<Button>(page, "autoCadSyncButton").PerformClick();
        // Once the synchronizer dialog has closed, the page's own tag grid is read, and it lists
        // only the link that is left.
        pageTags = Dialogs.Find<DataGridView>(page, "tagsDataGridView").Rows.Cast<DataGridViewRow>().Select(r => r.Cells["TagId"].Value).ToArray();
      }

      // P-101 linked and in the drawing (also as a Motor, a type the vault has not), V-7 linked but not in it,
      // TK-3 only in it; V-7 unlinked.
      Assert.Equal(new[] { "P-101|True|True", "P-101||True", "V-7|True|", "TK-3||True" }, before);
      Assert.Equal(new[] { "P-101|True|True", "P-101||True", "TK-3||True" }, after);
      Assert.Equal("Linked and synchronized properly.", status);
      Assert.StartsWith("Found in dwg. Linked to another object with the Description", mismatch);
      Assert.Equal(new object[] { "P-101" }, pageTags);
    }
  }
}
