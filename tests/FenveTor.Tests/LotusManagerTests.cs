/*
 * Drives the LotusManager program end to end through its Main, grouped by job: start, vault
 * connection, the message tree, export and unattended import. Each test builds a LotusManagerRun
 * with a temporary root, a mail folder of .eml files, optional saved settings and a vault, then
 * passes Main the mail folder. Actions given to Do receive the main form, and When pairs a
 * condition with a reaction for dialogs that appear. Afterwards each test checks the recorded
 * message boxes, the form state captured in closures, the saved settings, the vault's documents
 * and links, and whether the mail folder was emptied. The LotusManager collection keeps these
 * tests from running in parallel with each other.
 */
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using AdvancedDataGridView;
using FenveTor.InnoCielo.Meridian.Server;
using Xunit;
using static FenveTor.Tests.LotusManagerRun;

namespace FenveTor.Tests
{
  /// <summary>015 LotusManager.exe, from its Main, on folders of .eml files the tests make.</summary>
  [Collection("LotusManager")]
  public class LotusManagerTests
  {
    /// <summary>
    /// Looks the grid up on the form by its member name through Field, so renaming the control
    /// breaks every test that uses this helper.
    /// </summary>
    static TreeGridView Grid(Form form) => Field<TreeGridView>(form, "treeGridView");

    /// <summary>
    /// Finds a menu item by member name and runs its click handler through PerformClick, as a
    /// user's click would.
    /// </summary>
    static void Menu(Form form, string item) => Field<ToolStripMenuItem>(form, item).PerformClick();

    /// <summary>
    /// Cell 0 holds the import check box, and Rows includes collapsed child rows, so the result has
    /// one flag per grid row in grid order; the bool cast throws if a cell is still null.
    /// </summary>
    static bool[] Checks(Form form) => Grid(form).Rows.Cast<DataGridViewRow>().Select(r => (bool)r.Cells[0].Value).ToArray();

    // Job 1: start

    [Fact]
    public void Start_LogsAndASecondStartHandsOverLeavingItsFolderAlone()
    {
      // The first message goes in the run's mail folder, and a second folder under the root gets
      // its own message.
      var run = new LotusManagerRun().Eml("a.eml", "First");
      var second = Directory.CreateDirectory(Path.Combine(run.Root, "second")).FullName;
      File.WriteAllText(Path.Combine(second, "b.eml"), "Subject: Second\r\n\r\nx\r\n");
      int exitCode = -1;
      // While the first instance is running, a second instance is started under mono on the other
      // folder, and the test waits up to 30 seconds for it to exit.
      run.Do(f =>
      {
        using (var p = Process.Start(new ProcessStartInfo("mono", $"\"{Path.Combine(ExeFolder, "LotusManager.exe")}\" \"{second}\"") { UseShellExecute = false }))
        {
          Assert.True(p.WaitForExit(30000));
          exitCode = p.ExitCode;
        }
      }).Main(run.Mail);

      // The second instance exits with 0 and leaves b.eml where it was, while the first run
      // empties its own mail folder.
      Assert.Equal(0, exitCode);
      Assert.True(File.Exists(Path.Combine(second, "b.eml")));
      Assert.Empty(Directory.GetFiles(run.Mail));
      // The test host has no entry assembly to put a Logs folder beside, so the log stays where the
      // embedded configuration opened it.
      var log = log4net.LogManager.GetRepository().GetAppenders().OfType<log4net.Appender.FileAppender>().First().File;
      // FileShare.ReadWrite is needed because the appender may still have the log open for
      // writing.
      using (var reader = new StreamReader(new FileStream(log, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
      {
        Assert.Contains("MailProcessor.OpenVaultMsg", reader.ReadToEnd());
      }
    }

    /// <summary>
    /// Covers three ways the folder can be missing: no argument at all, an empty argument, and a
    /// path under the root that was never created.
    /// </summary>
    [Theory]
    [InlineData(null)]
    [InlineData("")]
    [InlineData("missing")]
    public void Start_WithoutAnExistingFolderShowsTheErrorAndEnds(string folder)
    {
      var run = new LotusManagerRun();
      // Null gives an empty argument array, the empty string is passed unchanged, and any other
      // name is combined with the root.
      run.Main(folder == null ? new string[0] : new[] { folder.Length == 0 ? "" : Path.Combine(run.Root, folder) });

      // Exactly one box, StartUp.DataIncomplete, is recorded, and the main form never appears.
      Assert.Equal(new[] { "StartUp.DataIncomplete" }, run.Boxes);
      Assert.False(run.FormShown);
    }

    // Job 2: vault connection

    [Fact]
    public void Connect_FromTheSavedSettings()
    {
      // Connected() with no store name gives settings that do connect, so the form opens already
      // attached to the vault.
      var run = new LotusManagerRun().Connected().Eml("a.eml", "First");
      string caption = null;
      bool export = false;
      run.Do(f => { caption = f.Text; export = Field<Button>(f, "btnExport").Enabled; }).Main(run.Mail);

      // The caption joins the store name and the vault folder. No work area is saved, so no
      // bracketed part appears; compare the caption in the vault-button test.
      Assert.Equal(@"Lotus Manager - Mail \Projects", caption);
      Assert.True(export);
    }

    [Fact]
    public void Connect_FailureIsShownAndTheRunGoesOnWithoutVault()
    {
      // A store name that does not exist makes the connection at start fail.
      var run = new LotusManagerRun().Connected("NoSuchStore").Eml("a.eml", "First");
      string caption = null;
      bool export = true;
      int rows = 0;
      run.Do(f => { caption = f.Text; export = Field<Button>(f, "btnExport").Enabled; rows = Grid(f).Rows.Count; }).Main(run.Mail);

      // The error is recorded once, and the caption falls back to the no-vault text. Export stays
      // disabled, but the message is still listed in the grid.
      Assert.Equal(new[] { "StartUp.VaultConnectError" }, run.Boxes);
      Assert.Equal("Lotus Manager - Main.NoVaultSelected", caption);
      Assert.False(export);
      Assert.Equal(1, rows);
    }

    [Fact]
    public void Connect_VaultButtonPicksVaultWorkAreaAndFolderAndRereads()
    {
      // No Connected() call here, so the form starts without a vault.
      var run = new LotusManagerRun().Eml("a.eml", "First");
      string caption = null;
      // The vault button opens Open Vault and then Select Folder, and each When answers one of
      // them once it is shown. The last When waits until the grid has been reread and the caption
      // names the work area, and only then captures the caption.
      run.Do(f => Field<Button>(f, "btnVault").PerformClick())
         .When(Shown("Open Vault"), Pick("Open Vault", "Mail - Mail / Inspections"))
         .When(Shown("Select Folder"), Pick("Select Folder", @"\Projects"))
         .When(() => Read && MainForm.Text.Contains("Inspections") && Grid(MainForm).Rows.Count == 1, () => caption = MainForm.Text)
         .Main(run.Mail);

      Assert.Equal(@"Lotus Manager - Mail [Inspections] \Projects", caption);
      // The choice is saved as three keys in UserSettings.ini in the run's settings folder.
      var saved = File.ReadAllText(Path.Combine(run.SettingsFolder, "UserSettings.ini"));
      Assert.Contains("DataStoreName=Mail", saved);
      Assert.Contains("WorkAreaName=Inspections", saved);
      Assert.Contains(@"VaultFolder=\Projects", saved);
    }

    // Job 3: the messages in the tree

    [Fact]
    public void Form_ListsEveryMessageWithItsAttachments()
    {
      // Two messages: one with a text attachment and a .p7s signature file, and B.EML, whose
      // upper-case extension must also be picked up.
      var run = new LotusManagerRun().Connected()
        .Eml("a.eml", "Pump report", "report.txt=worn", "smime.p7s=sig")
        .Eml("B.EML", "Valve note");
      string[] rows = null;
      run.Do(f =>
      {
        var grid = Grid(f);
        // Cells 0, 1 and 2 hold the check, the name and the type. Each top node becomes
        // name:type:check, followed by its child nodes in brackets.
        rows = grid.Nodes.Select(n => n.Cells[1].Value + ":" + n.Cells[2].Value + ":" + n.Cells[0].Value
          + string.Concat(n.Nodes.Select(c => " [" + c.Cells[1].Value + ":" + c.Cells[2].Value + ":" + c.Cells[0].Value + "]"))).ToArray();
      }).Main(run.Mail);

      // The signature file is not listed as a child, and every row starts checked. Rows are sorted
      // because directory enumeration gives no fixed file order.
      Assert.Equal(new[] { "Pump report:E-mail:True [report.txt:Attachment:True]", "Valve note:E-mail:True" }, rows.OrderBy(r => r));
    }

    [Fact]
    public void Form_MenuSelectsMarksAndTogglesRows()
    {
      // Two messages with one attachment each give four rows, each message directly followed by
      // its attachment.
      var run = new LotusManagerRun().Connected().Eml("a.eml", "Pump report", "report.txt=worn").Eml("b.eml", "Valve note", "valve.txt=ok");
      bool[] none = null, first = null;
      int selected = 0;
      bool[] expanded = null, collapsed = null;
      run.Do(f =>
      {
        var grid = Grid(f);
        // Select All selects all four rows, and Do Not Import then clears every check.
        Menu(f, "selectAllToolStripMenuItem");
        selected = grid.SelectedRows.Count;
        Menu(f, "markAsDoNotImportToolStripMenuItem");
        none = Checks(f);
        grid.ClearSelection();
        // Only the first message row is selected, yet marking it for import also checks its
        // attachment in row 1.
        grid.Rows[0].Selected = true;
        Menu(f, "markAsImportToolStripMenuItem");
        first = Checks(f);
        // Two toggles in a row: first every row is visible, then only the two message rows.
        Menu(f, "toggleExpansionToolStripMenuItem");
        expanded = grid.Rows.Cast<DataGridViewRow>().Select(r => r.Visible).ToArray();
        Menu(f, "toggleExpansionToolStripMenuItem");
        collapsed = grid.Rows.Cast<DataGridViewRow>().Select(r => r.Visible).ToArray();
      }).Main(run.Mail);

      Assert.Equal(4, selected);
      Assert.Equal(new[] { false, false, false, false }, none);
      Assert.Equal(new[] { true, true, false, false }, first);
      Assert.Equal(new[] { true, true, true, true }, expanded);
      Assert.Equal(new[] { true, false, true, false }, collapsed);
    }

    [Fact]
    public void Form_DocTypeChosenOnOneOfSeveralSelectedRowsGoesToThemAll()
    {
      var run = new LotusManagerRun().Connected().Eml("a.eml", "Pump report", "report.txt=worn").Eml("b.eml", "Valve note", "valve.txt=ok");
      string[] rows = null;
      run.Do(f =>
      {
        var grid = Grid(f);
        Menu(f, "selectAllToolStripMenuItem");
        Menu(f, "markAsDoNotImportToolStripMenuItem");
        // After all checks are cleared, only the attachment rows (node level 2) are selected.
        foreach (var row in grid.Rows.Cast<DataGridViewRow>())
        {
          row.Selected = grid.GetNodeForRow(row).Level == 2;
        }
        // The grid's edit of one combo cell, as the user opens it and picks a type.
        var combo = new DataGridViewComboBoxEditingControl { BindingContext = new BindingContext(), DataSource = new[] { "Attachment", "Document" } };
        // OnEditingControlShowing is protected, so it is invoked by reflection to hand the grid a
        // combo editor, as when the user opens a type cell.
        typeof(DataGridView).GetMethod("OnEditingControlShowing", BindingFlags.NonPublic | BindingFlags.Instance)
          .Invoke(grid, new object[] { new DataGridViewEditingControlShowingEventArgs(combo, new DataGridViewCellStyle()) });
        combo.SelectedItem = "Document";
        // Raising the protected SelectionChangeCommitted plays the user's commit of the Document
        // pick.
        typeof(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(combo, new object[] { System.EventArgs.Empty });
        rows = grid.Rows.Cast<DataGridViewRow>().Select(r => grid.GetNodeForRow(r).Level + ":" + r.Cells[2].Value + ":" + r.Cells[0].Value).ToArray();
      }).Main(run.Mail);

      // Both selected attachment rows take Document and become checked again, while the messages
      // keep E-mail and stay unchecked.
      Assert.Equal(new[] { "1:E-mail:False", "1:E-mail:False", "2:Document:True", "2:Document:True" }, rows.OrderBy(t => t));
    }

    // Job 4: export

    static string[] Documents(LotusManagerRun run)
    {
      // Opens the run's vault in a new repository and lists each document as path:type:version.
      // The list is sorted so comparisons do not depend on import order.
      var repository = new BCRepository(run.Vault);
      return repository.Vault.Documents.Select(d => repository.GetDocument(d.Id).Path + ":" + d.Type + ":" + d.Version).OrderBy(d => d).ToArray();
    }

    [Fact]
    public void Export_ImportsAndReleasesTheCheckedItemsWithPropertiesAndLinksShowsTheSummaryAndEmptiesTheFolder()
    {
      var run = new LotusManagerRun().Connected().Eml("a.eml", "Pump report", "report.txt=worn", "photo.txt=img").Eml("b.eml", "Valve note");
      run.Do(f =>
      {
        // Unchecking photo.txt keeps it out of the export. Single fails unless exactly one row has
        // that name.
        Grid(f).Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells[1].Value == "photo.txt").Cells[0].Value = false;
        Field<Button>(f, "btnExport").PerformClick();
      }).Main(run.Mail);

      // Each message goes to a folder under \Projects named after its .eml file, stored under its
      // subject with an .eml extension, next to its checked attachments. All are at version 1.
      Assert.Equal(new[] { @"\Projects\a\Pump report.eml:E-mail:1", @"\Projects\a\report.txt:Attachment:1", @"\Projects\b\Valve note.eml:E-mail:1" }, Documents(run));
      var vault = run.Vault;
      var message = vault.Documents.Single(d => d.Name == "Pump report.eml");
      // The header fields come back as Custom properties, and the sender keeps its quoted display
      // name.
      Assert.Equal("Pump report", message.GetProperty("Custom.Subject"));
      Assert.Equal("\"Anna\" <anna@example.com>", message.GetProperty("Custom.From"));
      Assert.Equal("a.eml@example.com", message.GetProperty("Custom.MessageID"));
      var link = vault.References.Single();
      // Exactly one reference exists: type Attachment, running from the message to report.txt.
      Assert.Equal(new[] { "Attachment", message.Id, vault.Documents.Single(d => d.Name == "report.txt").Id }, new[] { link.Type, link.Source, link.Destination });
      // Every imported document ends in the released workflow state.
      Assert.All(vault.Documents, d => Assert.Equal((int)DocumentWorkflowFlags.dwfReleased, d.WorkflowState));
      // The summary box is the only box shown.
      Assert.Equal(new[] { "Main.Summary" }, run.Boxes);
      Assert.Empty(Directory.GetFiles(run.Mail));
    }

    // Job 5: unattended import

    [Fact]
    public void Unattended_ImportsTheFolderWithoutTheForm()
    {
      // SkipDocTypesDialog makes the run unattended. The settings text is split into lines with
      // \n, and AttachmentFilter names the .p7s files to leave out.
      var run = new LotusManagerRun().Connected().Settings("SkipDocTypesDialog=true\nAttachmentFilter=*.p7s")
        .Eml("a.eml", "Pump report", "report.txt=worn", "smime.p7s=sig");
      run.Main(run.Mail);

      // No form and no box appear, and the filtered signature file becomes neither a document nor
      // a link.
      Assert.False(run.FormShown);
      Assert.Empty(run.Boxes);
      Assert.Equal(new[] { @"\Projects\a\Pump report.eml:E-mail:1", @"\Projects\a\report.txt:Attachment:1" }, Documents(run));
      Assert.Single(run.Vault.References);
      Assert.Empty(Directory.GetFiles(run.Mail));
    }

    [Fact]
    public void Unattended_TheSameMessageAgainMakesNewVersionsAndKeepsOneLink()
    {
      var run = new LotusManagerRun().Connected().Settings("SkipDocTypesDialog=true");
      // The same message is written and imported twice with one run, so the second import meets
      // the vault state left by the first.
      run.Eml("a.eml", "Pump report", "report.txt=worn").Main(run.Mail);
      run.Eml("a.eml", "Pump report", "report.txt=worn").Main(run.Mail);

      // The second pass raises both documents to version 2 instead of adding new ones, and the
      // link between them is not doubled.
      Assert.Equal(new[] { @"\Projects\a\Pump report.eml:E-mail:2", @"\Projects\a\report.txt:Attachment:2" }, Documents(run));
      Assert.Single(run.Vault.References);
    }

    [Fact]
    public void Unattended_WithoutVaultImportsNothingAndStillEmptiesTheFolder()
    {
      var run = new LotusManagerRun().Connected("NoSuchStore").Settings("SkipDocTypesDialog=true").Eml("a.eml", "Pump report");
      run.Main(run.Mail);

      // The connection error is still recorded without the form. Nothing reaches the vault, but
      // the mail folder is emptied all the same.
      Assert.Equal(new[] { "StartUp.VaultConnectError" }, run.Boxes);
      Assert.Empty(run.Vault.Documents);
      Assert.Empty(Directory.GetFiles(run.Mail));
    }
  }
}
