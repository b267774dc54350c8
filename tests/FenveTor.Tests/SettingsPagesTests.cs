/*
 * Drives the vault client's settings extension pages through their WinForms controls, as a user
 * would, and checks what reaches the vault file. PageDialogs answers modal dialogs on a timer
 * while an action runs, and Pages finds controls by name and selects combo box items by their Id.
 * AMMRegisterTests registers and unregisters the five extensions and checks the reported status.
 * SettingsPageTests writes settings into a fresh vault, opens the pages for editing, changes
 * values, validates, then reopens the file to see they were kept. ConfigurationsPageTests does the
 * same for the configuration page, including its add, rename, remove, filter, grid and
 * connection-test dialogs.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using FenveTor.AssetManagement.Settings.ApplicationLink;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.UI.Settings.ApplicationLink;
using FenveTor.AssetManagement.UI.Settings.Common;
using FenveTor.AssetManagement.UI.Settings.Environment;
using FenveTor.InnoCielo.Meridian.Server;
using MeridianClient;
using Xunit;
using EnvironmentEditor = FenveTor.AssetManagement.Settings.Environment.Implementation.LegacySetEditor;

namespace FenveTor.Tests
{
  /// <summary>Answers the modal dialogs an action opens, one answer a dialog in order, and records
  /// each dialog's message (a message box's text, else the dialog itself).</summary>
  static class PageDialogs
  {
    /// <summary>
    /// Each newly seen dialog takes the next answer in order, so the first dialog gets answers[0]
    /// and the second gets answers[1]; with two answers, a third dialog is recorded and then
    /// cancelled.
    /// </summary>
    public static List<string> Answer(Action action, params Func<Form, DialogResult>[] answers)
    {
      var seen = new List<string>();
      // Holds the dialog handled on the previous tick, so a form that is still closing is not
      // recorded or answered a second time.
      Form answered = null;
      using (var timer = new Timer { Interval = 20 })
      {
        timer.Tick += (s, e) =>
        {
          // Only the last visible modal form in OpenForms is handled on a tick, so a dialog opened
          // from another dialog is the one answered.
          var dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible);
          if (dialog == null || dialog == answered)
          {
            // When no dialog is open, answered becomes null, so a form instance shown again later
            // is handled as new.
            answered = dialog;
            return;
          }
          answered = dialog;
          var text = dialog.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic)?.GetValue(dialog) as string;
          // Message boxes are recorded by their text, and other dialogs by their type name.
          seen.Add(text ?? dialog.GetType().Name);
          try
          {
            // seen.Count is the one-based position of this dialog because its entry was just
            // added; setting DialogResult on a modal form ends its ShowDialog with that result. An
            // answer that threw earlier adds a second entry, which moves later dialogs one answer
            // along.
            dialog.DialogResult = seen.Count <= answers.Length ? answers[seen.Count - 1](dialog) : DialogResult.Cancel;
          }
          catch (Exception ex)
          {
            // A throwing answer, such as a failed assertion inside it, is recorded with a leading
            // "!" and the dialog is cancelled, so action can still return.
            seen.Add("! " + ex.Message);
            dialog.DialogResult = DialogResult.Cancel;
          }
        };
        timer.Start();
        action();
      }
      return seen;
    }

    /// <summary>
    /// The returned answer ignores the dialog and only yields the given result.
    /// </summary>
    public static Func<Form, DialogResult> Press(DialogResult result) => f => result;

    /// <summary>Fills a dialog's controls by name (text boxes take the text, combo boxes select the
    /// item of that id), then presses OK.</summary>
    public static Func<Form, DialogResult> Fill(params string[] nameValues) => f =>
    {
      // nameValues holds pairs of control name then value; with an odd count the last nameValues[i
      // + 1] throws, and Answer records that throw.
      for (var i = 0; i < nameValues.Length; i += 2)
      {
        Pages.Set(f.Controls.Find(nameValues[i], true).Single(), nameValues[i + 1]);
      }
      return DialogResult.OK;
    };
  }

  /// <summary>Reaches a page's controls by name, as a user would.</summary>
  static class Pages
  {
    public static T Get<T>(Control page, string name) where T : Control => (T)page.Controls.Find(name, true).Single();

    /// <summary>Raises the button's Click (PerformClick needs the page on screen).</summary>
    public static void Click(Control page, string button) =>
      typeof(Button).GetMethod("OnClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(Get<Button>(page, button), new object[] { EventArgs.Empty });

    /// <summary>
    /// Reads an Id property by reflection so any item type works; a null item, an item without Id,
    /// or a null Id all give null, which is how the empty choice appears in the tests.
    /// </summary>
    public static string Id(object item) => item?.GetType().GetProperty("Id")?.GetValue(item)?.ToString();

    public static IEnumerable<string> Ids(ComboBox box) => box.Items.Cast<object>().Select(Id);

    public static void Set(Control control, string value)
    {
      var box = control as ComboBox;
      if (box != null)
      {
        // Single throws unless exactly one item has this Id; a null value selects the item whose
        // Id is null, the empty choice.
        box.SelectedItem = box.Items.Cast<object>().Single(i => Id(i) == value);
        return;
      }
      // Any other control, such as a text box, takes the value as its text.
      control.Text = value;
    }

    public static void SelectRow(DataGridView grid, int row)
    {
      // Clearing first leaves only the given row selected.
      grid.ClearSelection();
      grid.Rows[row].Selected = true;
    }
  }

  public class AMMRegisterTests
  {
    /// <summary>A vault the five extensions register in (the where-used one asks the script function AMMUseMainTag).</summary>
    internal static string Vault(Action<FenveTor.InnoCielo.Meridian.Vault> fill = null) => ModelsVault.Create(v =>
    {
      // fill runs after this function is added, so a test can change its value or add more.
      v.ScriptFunctions.Add(new FenveTor.InnoCielo.Meridian.VaultScriptFunction { Name = "AMMUseMainTag", Value = "false" });
      fill?.Invoke(v);
    }).Path();

    /// <summary>
    /// The order matters, because the first test compares this array item by item with the vault's
    /// registered extensions.
    /// </summary>
    static readonly string[] Five = { "GeneralSettingsUIExtension", "TagsUIExtension", "TagsSmartSearchUIExtension", "Tags4TagUIExtension", "WhereUsedUIExtension" };

    [Fact]
    public void RegistersReportsAndUnregistersTheFiveExtensions()
    {
      using (var session = new ExtensionSession(Vault(), "AMMRegister"))
      {
        // Status is 0 before registering and 2 once all five are in; SomeRegisteredIsDangling
        // gives 1 when only some are registered.
        Assert.Equal(0, session.Status());
        // Registering must open no dialog at all.
        Assert.Empty(PageDialogs.Answer(session.Register));
        Assert.Equal(Five, session.Repository.Vault.UIExtensions.Select(x => x.Name));
        Assert.Equal(2, session.Status());
        session.Unregister();
        Assert.Empty(session.Repository.Vault.UIExtensions);
        Assert.Equal(0, session.Status());
      }
    }

    [Fact]
    public void SomeRegisteredIsDangling()
    {
      var file = Vault();
      using (var settings = new ExtensionSession(file, "GeneralSettingsUIExtension"))
      {
        // Only one of the five extensions is registered here, before the registrar session checks
        // the status.
        settings.Register();
      }
      using (var session = new ExtensionSession(file, "AMMRegister"))
      {
        Assert.Equal(1, session.Status());
      }
    }
  }

  public class SettingsPageTests
  {
    /// <summary>The client as it starts (the extension registered) on the vault, its pages made editable with Edit.</summary>
    internal static ExtensionSession Open(string file)
    {
      var session = new ExtensionSession(file, "GeneralSettingsUIExtension");
      // Register, Open and Edit run inside Answer, so any dialog they raise is recorded, and the
      // failure text joins every recorded message with "|".
      var m = PageDialogs.Answer(() => { session.Register(); session.Open(session.Repository.Environment); session.Edit(); }); Assert.True(m.Count == 0, string.Join("|", m));
      return session;
    }

    internal static string SavedVault(Action<FenveTor.InnoCielo.Meridian.Vault> fill = null)
    {
      var repository = BCRepository.Open(AMMRegisterTests.Vault(fill));
      using (IEnvironmentSetEditor editor = new EnvironmentEditor(repository))
      {
        // The editor writes the prepared settings set with false, and the repository is saved
        // after the editor is disposed.
        editor.Set = ModelsVault.Settings();
        editor.Write(false);
      }
      repository.Save();
      return repository.Path();
    }

    [Fact]
    public void LoadsFillsAndSavesTheSettingsOnOk()
    {
      // The settings written here make the page open with the values asserted below, such as
      // Tags.Status for the status property and [A-Z]-\d+ for the expression.
      var file = SavedVault();
      using (var registrar = new ExtensionSession(file, "AMMRegister"))
      {
        Assert.Empty(PageDialogs.Answer(registrar.Register));
      }
      using (var session = Open(file))
      {
        var tags = session.Repository.Vault.UIExtensions.Single(x => x.Name == "TagsUIExtension");
        Assert.NotEmpty(tags.AttachedTo);
        // Clearing the attachments lets the NotEmpty check after Validate show that saving
        // attaches the tags extension again.
        tags.AttachedTo.Clear();
        var page = session.Pages.OfType<GeneralSettingsForm>().Single();
        var status = Pages.Get<ComboBox>(page, "otherStatusMaintenancePropertyComboBox");
        Assert.Equal("Tags.Status", Pages.Id(status.SelectedItem));
        // Only the empty choice and the Tags.* properties are compared, in list order; other
        // properties in the box are filtered out.
        Assert.Equal(new[] { null, "Tags.Description", "Tags.Status", "Tags.TagId", "Tags.TagType" }, Pages.Ids(status).Where(id => id == null || id.StartsWith("Tags.")));
        Assert.Contains("Tag", Pages.Ids(Pages.Get<ComboBox>(page, "tagDocumentTypeComboBox")));
        Assert.Equal(new[] { null, "TagRef" }, Pages.Ids(Pages.Get<ComboBox>(page, "referenceReferenceTypeComboBox")));
        Assert.Equal("True", Pages.Id(Pages.Get<ComboBox>(page, "referenceIncomingRefenceForDocumentComboBox").SelectedItem));
        Assert.Equal(@"[A-Z]-\d+", Pages.Get<TextBox>(page, "textsearchRegularExpressionTextBox").Text);

        Pages.Set(status, "Tags.TagType");
        Pages.Get<TextBox>(page, "textsearchRegularExpressionTextBox").Text = @"\d+";
        // Validate takes the place of OK here; it must succeed without any dialog and leave
        // exactly one reference type, carrying the AMM flag.
        Assert.Empty(PageDialogs.Answer(() => Assert.True(session.Validate())));
        Assert.Equal((int)DocRefTypeFlags.DocRefTypeAMM, session.Repository.Vault.RefTypes.Single().Flags);
        Assert.NotEmpty(tags.AttachedTo);
      }
      // A fresh session on the same file reads back what Validate saved.
      using (var session = Open(file))
      {
        var page = session.Pages.OfType<GeneralSettingsForm>().Single();
        Assert.Equal("Tags.TagType", Pages.Id(Pages.Get<ComboBox>(page, "otherStatusMaintenancePropertyComboBox").SelectedItem));
        Assert.Equal(@"\d+", Pages.Get<TextBox>(page, "textsearchRegularExpressionTextBox").Text);
      }
    }

    [Fact]
    public void RefusesASetWithARequiredFieldEmptyUnlessConfirmed()
    {
      var file = SavedVault();
      using (var session = Open(file))
      {
        var page = session.Pages.OfType<GeneralSettingsForm>().Single();
        // Selecting the empty choice leaves a required field without a value.
        Pages.Set(Pages.Get<ComboBox>(page, "tagIdPropertyComboBox"), null);
        // The single dialog is the error message box, answered with Cancel, so Validate returns
        // false; the reopened session below still shows Tags.TagId.
        var messages = PageDialogs.Answer(() => Assert.False(session.Validate()), PageDialogs.Press(DialogResult.Cancel));
        Assert.StartsWith("The settings contain errors:", Assert.Single(messages));
      }
      using (var session = Open(file))
      {
        // Get throws unless Pages[0] holds this combo box.
        Assert.Equal("Tags.TagId", Pages.Id(Pages.Get<ComboBox>(session.Pages[0], "tagIdPropertyComboBox").SelectedItem));
      }
    }

    [Fact]
    public void UserInterfacePageIsSavedThroughTheSettingsPage()
    {
      // One added navigation view gives the template view box a second choice after Default.
      var file = SavedVault(v => v.NavigationViews.Add(new FenveTor.InnoCielo.Meridian.VaultNavigationView { Name = "Tag list" }));
      using (var session = Open(file))
      {
        var page = session.Pages.OfType<UserInterfaceForm>().Single();
        var tagView = Pages.Get<ComboBox>(page, "tagTemplateViewComboBox");
        Assert.Equal(new[] { "Default", "Tag list" }, Pages.Ids(tagView));
        Assert.Equal("Default", Pages.Id(tagView.SelectedItem));
        Pages.Set(tagView, "Tag list");
        Pages.Set(Pages.Get<ComboBox>(page, "tagSyncReportsDocTypeComboBox"), "Drawing");
        Assert.Empty(PageDialogs.Answer(() => Assert.True(session.Validate())));
      }
      using (var session = Open(file))
      {
        var page = session.Pages.OfType<UserInterfaceForm>().Single();
        Assert.Equal("Tag list", Pages.Id(Pages.Get<ComboBox>(page, "tagTemplateViewComboBox").SelectedItem));
        // The document template view was not touched, so it keeps Default.
        Assert.Equal("Default", Pages.Id(Pages.Get<ComboBox>(page, "documentTemplateViewComboBox").SelectedItem));
        Assert.Equal("Drawing", Pages.Id(Pages.Get<ComboBox>(page, "tagSyncReportsDocTypeComboBox").SelectedItem));
      }
    }
  }

  public class ConfigurationsPageTests
  {
    /// <summary>
    /// The connection tests expect a database reachable at this address; the success test's
    /// password connects, while "wrong" makes the server report an authentication failure.
    /// </summary>
    const string Db = "Host=127.0.0.1;Database=fenvetor;Username=fenvetor";

    static ApplicationLinkForm Page(ExtensionSession session) => session.Pages.OfType<ApplicationLinkForm>().Single();

    /// <summary>
    /// Each call makes a new vault file with settings written and opens its pages for editing.
    /// </summary>
    static ExtensionSession OpenNew() => SettingsPageTests.Open(SettingsPageTests.SavedVault());

    [Fact]
    public void EditsConfigurationsAndSavesThemOnOk()
    {
      string file;
      using (var session = OpenNew())
      {
        file = session.Repository.Path();
        var page = Page(session);
        var names = Pages.Get<ComboBox>(page, "configurationNameComboBox");
        Assert.Equal(new object[] { "Default" }, names.Items.Cast<object>());
        // Each Answer call handles the one name dialog the button opens, filling it and confirming
        // with OK.
        PageDialogs.Answer(() => Pages.Click(page, "newConfigurationButton"), PageDialogs.Fill("nameTextBox", "Temp"));
        PageDialogs.Answer(() => Pages.Click(page, "newConfigurationButton"), PageDialogs.Fill("nameTextBox", "Plant"));
        // Rename acts on the selected configuration; since the reopened page lists PlantB and no
        // Plant, it was Plant, the last one added.
        PageDialogs.Answer(() => Pages.Click(page, "renameConfigurationButton"), PageDialogs.Fill("nameTextBox", "PlantB"));
        names.SelectedItem = "Temp";
        // Temp is removed once its question is confirmed with OK, leaving Default and PlantB.
        PageDialogs.Answer(() => Pages.Click(page, "removeConfigurationButton"), PageDialogs.Press(DialogResult.OK));
        names.SelectedItem = "PlantB";

        // SelectedValue matches the value member of the bound rows, unlike Pages.Set, which
        // matches an item's Id.
        Pages.Get<ComboBox>(page, "applicationNameComboBox").SelectedValue = "Maximo";
        Pages.Get<ComboBox>(page, "applicationVersionComboBox").SelectedValue = "5.2";
        Pages.Get<TextBox>(page, "dbConnectionStringTextBox").Text = Db;
        Pages.Get<TextBox>(page, "dbPasswordTextBox").Text = "fenvetor";
        // The success message box is the only dialog, so its text is the whole returned list.
        Assert.Equal(new[] { "The database connection succeeded." }, PageDialogs.Answer(() => Pages.Click(page, "testConnectionButton")));
        PageDialogs.Answer(() => Pages.Click(page, "editOpenUrlButton"), f =>
        {
          PageDialogs.Fill("urlTextBox", "http://srv/[TAG]?site=[SITEID]", "tagTextBox", "P-101", "siteIdTextBox", "S1")(f);
          Assert.Equal("http://srv/P-101?site=S1", Pages.Get<TextBox>(f, "realUrlTextBox").Text);
          return DialogResult.OK;
        });
        Pages.Get<TextBox>(page, "importPathTextBox").Text = @"\\files\import";
        Pages.Set(Pages.Get<ComboBox>(page, "importDocumentTypeComboBox"), "Drawing");
        Pages.Get<ListView>(page, "referencesListView").Items.Cast<ListViewItem>().Single(i => i.Text == "TagRef").Checked = true;

        PageDialogs.Answer(() => Pages.Click(page, "newFilterButton"), PageDialogs.Fill("propertyComboBox", "Tags.TagId", "criteriaComboBox", "Equals", "argumentTextBox", "eqnum"));
        PageDialogs.Answer(() => Pages.Click(page, "newOutputDeviceButton"), PageDialogs.Fill("deviceTextBox", "LPT1", "nameTextBox", "Plotter"));
        PageDialogs.Answer(() => Pages.Click(page, "newOutputDeviceButton"), PageDialogs.Fill("deviceTextBox", "LPT2", "nameTextBox", "Printer"));
        // The reopened page holds one device named Laser after row 0 is removed, so this edit
        // changed the other row, the one added last.
        PageDialogs.Answer(() => Pages.Click(page, "editOutputDeviceButton"), PageDialogs.Fill("nameTextBox", "Laser"));
        Pages.SelectRow(Pages.Get<DataGridView>(page, "outputDevicesGridView"), 0);
        PageDialogs.Answer(() => Pages.Click(page, "removeOutputDeviceButton"), PageDialogs.Press(DialogResult.OK));
        PageDialogs.Answer(() => Pages.Click(page, "newOutputDriverButton"), PageDialogs.Fill("fileExtensionsTextBox", "dwg", "programIdTextBox", "Plot.Driver"));
        PageDialogs.Answer(() => Pages.Click(page, "newRwoColumnButton"), PageDialogs.Fill("nameTextBox", "wonum", "headerTextBox", "Work order", "widthTextBox", "80"));
        // The user combo box is set by item Id, here guest.
        PageDialogs.Answer(() => Pages.Click(page, "newAccountMappingButton"), PageDialogs.Fill("meridianUserComboBox", "guest", "userTextBox", "maxuser"));
        Assert.Empty(PageDialogs.Answer(() => Assert.True(session.Validate())));
      }
      using (var session = SettingsPageTests.Open(file))
      {
        var page = Page(session);
        var names = Pages.Get<ComboBox>(page, "configurationNameComboBox");
        // Only Default and PlantB remain after the add, rename and remove steps; the box holds the
        // names as plain strings.
        Assert.Equal(new object[] { "Default", "PlantB" }, names.Items.Cast<object>());
        names.SelectedItem = "PlantB";
        Assert.Equal("Maximo", Pages.Get<ComboBox>(page, "applicationNameComboBox").SelectedValue);
        // The version list for the chosen system has four entries, read from the version column of
        // its bound rows.
        Assert.Equal(new[] { "4.1.1", "5.1", "5.2", "6" }, Pages.Get<ComboBox>(page, "applicationVersionComboBox").Items.Cast<DataRowView>().Select(v => (string)v["version"]));
        Assert.Equal("5.2", Pages.Get<ComboBox>(page, "applicationVersionComboBox").SelectedValue);
        Assert.Equal(Db, Pages.Get<TextBox>(page, "dbConnectionStringTextBox").Text);
        Assert.Equal("http://srv/[TAG]?site=[SITEID]", Pages.Get<TextBox>(page, "connectionRootUrlTextBox").Text);
        Assert.Equal(@"\\files\import", Pages.Get<TextBox>(page, "importPathTextBox").Text);
        Assert.Equal("Drawing", Pages.Id(Pages.Get<ComboBox>(page, "importDocumentTypeComboBox").SelectedItem));
        Assert.Equal(new[] { "TagRef" }, Pages.Get<ListView>(page, "referencesListView").CheckedItems.Cast<ListViewItem>().Select(i => i.Text));
        var filter = Assert.Single((List<FilterSettings>)Pages.Get<DataGridView>(page, "filtersGridView").DataSource);
        Assert.Equal(new[] { "Tags.TagId", "Equals", "eqnum" }, new[] { (string)filter.MeridianProperty, filter.Criteria, filter.Argument });
        Assert.Equal("Laser", Assert.Single((List<OutputDeviceSettings>)Pages.Get<DataGridView>(page, "outputDevicesGridView").DataSource).Name);
        Assert.Equal("Plot.Driver", Assert.Single((List<OutputDriverSettings>)Pages.Get<DataGridView>(page, "outputDriversGridView").DataSource).ProgramId);
        // The width typed as the text 80 is kept as a nullable ushort.
        Assert.Equal((ushort?)80, Assert.Single((List<RwoColumn>)Pages.Get<DataGridView>(page, "rwoColumnsGridView").DataSource).Width);
        Assert.Equal("guest", Assert.Single((List<AccountMappingSettings>)Pages.Get<DataGridView>(page, "accountMappingsGridView").DataSource).MeridianUser);
      }
    }

    [Fact]
    public void RemoveAllIsOfferedAfterEditAndEmptiesItsGrid()
    {
      using (var session = OpenNew())
      {
        var page = Page(session);
        PageDialogs.Answer(() => Pages.Click(page, "newOutputDeviceButton"), PageDialogs.Fill("deviceTextBox", "LPT1", "nameTextBox", "Plotter"));
        PageDialogs.Answer(() => Pages.Click(page, "newOutputDriverButton"), PageDialogs.Fill("fileExtensionsTextBox", "dwg", "programIdTextBox", "Plot.Driver"));
        PageDialogs.Answer(() => Pages.Click(page, "newRwoColumnButton"), PageDialogs.Fill("nameTextBox", "wonum", "headerTextBox", "Work order", "widthTextBox", "80"));
        PageDialogs.Answer(() => Pages.Click(page, "newAccountMappingButton"), PageDialogs.Fill("meridianUserComboBox", "guest", "userTextBox", "maxuser"));
        // Each pair is a grid and its remove-all button; the loop expects the button enabled now
        // that the grid has a row, confirms with OK and expects the grid empty.
        foreach (var (grid, removeAll) in new[] { ("outputDevicesGridView", "removeAllOutputDevicesButton"), ("outputDriversGridView", "removeAllOutputDriversButton"),
          ("rwoColumnsGridView", "removeAllRwoColumnsButton"), ("accountMappingsGridView", "removeAllAccountMappingsButton") })
        {
          Assert.True(Pages.Get<Button>(page, removeAll).Enabled, removeAll);
          PageDialogs.Answer(() => Pages.Click(page, removeAll), PageDialogs.Press(DialogResult.OK));
          Assert.Empty(Pages.Get<DataGridView>(page, grid).Rows);
        }
      }
    }

    [Fact]
    public void NewConfigurationWithoutSystemOffersAndSavesNoVersion()
    {
      using (var session = OpenNew())
      {
        var page = Page(session);
        PageDialogs.Answer(() => Pages.Click(page, "newConfigurationButton"), PageDialogs.Fill("nameTextBox", "Plant"));
        // A new configuration with no application chosen offers no versions.
        Assert.Empty(Pages.Get<ComboBox>(page, "applicationVersionComboBox").Items);
        Assert.Empty(PageDialogs.Answer(() => Assert.True(session.Validate())));
        // The saved settings XML in this vault property must not contain 4.1.1, the first version
        // the system's list offers.
        Assert.DoesNotContain("4.1.1", session.Repository.Vault.GetProperty("psMaximoLinkSettings.SettingsXML_MEMO"));
      }
    }

    [Fact]
    public void TestConnectionReportsTheServersMessage()
    {
      using (var session = OpenNew())
      {
        var page = Page(session);
        Pages.Get<TextBox>(page, "dbConnectionStringTextBox").Text = Db;
        Pages.Get<TextBox>(page, "dbPasswordTextBox").Text = "wrong";
        // A wrong password gives one message box whose text carries the server's own error.
        var message = Assert.Single(PageDialogs.Answer(() => Pages.Click(page, "testConnectionButton")));
        Assert.StartsWith("The database connection failed: ", message);
        Assert.Contains("password authentication failed", message);
      }
    }

    [Fact]
    public void RefusedConfigurationNameAsksAgain()
    {
      using (var session = OpenNew())
      {
        var page = Page(session);
        // Five dialogs take the five answers in order: the name Default, OK on its refusal, the
        // name 9lives, OK on that refusal, then Cancel on the name dialog shown a third time;
        // seen[1] and seen[3] are the two refusals.
        var seen = PageDialogs.Answer(() => Pages.Click(page, "newConfigurationButton"),
          PageDialogs.Fill("nameTextBox", "Default"), PageDialogs.Press(DialogResult.OK), PageDialogs.Fill("nameTextBox", "9lives"), PageDialogs.Press(DialogResult.OK), PageDialogs.Press(DialogResult.Cancel));
        Assert.Contains("A configuration named 'Default' already exists.", seen[1]);
        Assert.Contains("The name '9lives' must start with a letter", seen[3]);
        Assert.Equal(5, seen.Count);
        // Cancelling leaves the list as it was, with Default alone.
        Assert.Equal(new object[] { "Default" }, Pages.Get<ComboBox>(page, "configurationNameComboBox").Items.Cast<object>());
      }
    }
  }
}
