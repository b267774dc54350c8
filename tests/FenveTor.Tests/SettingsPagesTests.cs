using System;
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
  static class Modal
  {
    public static List<string> Answer(Action action, params Func<Form, DialogResult>[] answers)
    {
      var seen = new List<string>();
      var handled = new HashSet<Form>();
      using (var timer = new Timer { Interval = 20 })
      {
        timer.Tick += (s, e) =>
        {
          var dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible && !handled.Contains(f));
          if (dialog == null)
          {
            return;
          }
          handled.Add(dialog);
          var text = dialog.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic)?.GetValue(dialog) as string;
          seen.Add(text ?? dialog.GetType().Name);
          dialog.DialogResult = seen.Count <= answers.Length ? answers[seen.Count - 1](dialog) : DialogResult.Cancel;
        };
        timer.Start();
        action();
      }
      return seen;
    }

    public static Func<Form, DialogResult> Press(DialogResult result) => f => result;

    /// <summary>Fills a dialog's controls by name (text boxes take the text, combo boxes select the
    /// item of that id), then presses OK.</summary>
    public static Func<Form, DialogResult> Fill(params string[] nameValues) => f =>
    {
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

    public static void Click(Control page, string button) => Get<Button>(page, button).PerformClick();

    public static string Id(object item) => item?.GetType().GetProperty("Id")?.GetValue(item)?.ToString();

    public static IEnumerable<string> Ids(ComboBox box) => box.Items.Cast<object>().Select(Id);

    public static void Set(Control control, string value)
    {
      var box = control as ComboBox;
      if (box != null)
      {
        box.SelectedItem = box.Items.Cast<object>().Single(i => Id(i) == value);
        return;
      }
      control.Text = value;
    }

    public static void SelectRow(DataGridView grid, int row)
    {
      grid.ClearSelection();
      grid.Rows[row].Selected = true;
    }
  }

  public class AMMRegisterTests
  {
    static readonly string[] Five = { "GeneralSettingsUIExtension", "TagsUIExtension", "TagsSmartSearchUIExtension", "Tags4TagUIExtension", "WhereUsedUIExtension" };

    [Fact]
    public void RegistersReportsAndUnregistersTheFiveExtensions()
    {
      using (var session = new ExtensionSession(ModelsVault.Create().Path(), "AMMRegister"))
      {
        Assert.Equal(0, session.Status());
        session.Register();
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
      var file = ModelsVault.Create().Path();
      using (var settings = new ExtensionSession(file, "GeneralSettingsUIExtension"))
      {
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
    static ExtensionSession Open(string file)
    {
      var session = new ExtensionSession(file, "GeneralSettingsUIExtension");
      var m = Modal.Answer(() => session.Open(session.Repository.Environment)); Assert.True(m.Count == 0, string.Join("|", m));
      return session;
    }

    static string SavedVault(Action<FenveTor.InnoCielo.Meridian.Vault> fill = null)
    {
      var repository = ModelsVault.Create(fill);
      using (IEnvironmentSetEditor editor = new EnvironmentEditor(repository))
      {
        editor.Set = ModelsVault.Settings();
        editor.Write(false);
      }
      repository.Save();
      return repository.Path();
    }

    [Fact]
    public void LoadsFillsAndSavesTheSettingsOnOk()
    {
      var file = SavedVault();
      using (var session = Open(file))
      {
        var page = session.Pages.OfType<GeneralSettingsForm>().Single();
        var status = Pages.Get<ComboBox>(page, "otherStatusMaintenancePropertyComboBox");
        Assert.Equal("Tags.Status", Pages.Id(status.SelectedItem));
        Assert.Equal(new[] { null, "Tags.Description", "Tags.Status", "Tags.TagId", "Tags.TagType" }, Pages.Ids(status).Where(id => id == null || id.StartsWith("Tags.")));
        Assert.Contains("Tag", Pages.Ids(Pages.Get<ComboBox>(page, "tagDocumentTypeComboBox")));
        Assert.Equal(new[] { null, "TagRef" }, Pages.Ids(Pages.Get<ComboBox>(page, "referenceReferenceTypeComboBox")));
        Assert.Equal("True", Pages.Id(Pages.Get<ComboBox>(page, "referenceIncomingRefenceForDocumentComboBox").SelectedItem));
        Assert.Equal(@"[A-Z]-\d+", Pages.Get<TextBox>(page, "textsearchRegularExpressionTextBox").Text);

        Pages.Set(status, "Tags.TagType");
        Pages.Get<TextBox>(page, "textsearchRegularExpressionTextBox").Text = @"\d+";
        Assert.Empty(Modal.Answer(() => Assert.True(session.Validate())));
        Assert.Equal((int)DocRefTypeFlags.DocRefTypeAMM, session.Repository.Vault.RefTypes.Single().Flags);
      }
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
        Pages.Set(Pages.Get<ComboBox>(page, "tagIdPropertyComboBox"), null);
        var messages = Modal.Answer(() => Assert.False(session.Validate()), Modal.Press(DialogResult.Cancel));
        Assert.StartsWith("The settings contain errors:", Assert.Single(messages));
      }
      using (var session = Open(file))
      {
        Assert.Equal("Tags.TagId", Pages.Id(Pages.Get<ComboBox>(session.Pages[0], "tagIdPropertyComboBox").SelectedItem));
      }
    }

    [Fact]
    public void UserInterfacePageIsSavedThroughTheSettingsPage()
    {
      var file = SavedVault(v => v.NavigationViews.Add(new FenveTor.InnoCielo.Meridian.VaultNavigationView { Name = "Tag list" }));
      using (var session = Open(file))
      {
        var page = session.Pages.OfType<UserInterfaceForm>().Single();
        var tagView = Pages.Get<ComboBox>(page, "tagTemplateViewComboBox");
        Assert.Equal(new[] { "Default", "Tag list" }, Pages.Ids(tagView));
        Assert.Equal("Default", Pages.Id(tagView.SelectedItem));
        Pages.Set(tagView, "Tag list");
        Pages.Set(Pages.Get<ComboBox>(page, "tagSyncReportsDocTypeComboBox"), "Drawing");
        Assert.Empty(Modal.Answer(() => Assert.True(session.Validate())));
      }
      using (var session = Open(file))
      {
        var page = session.Pages.OfType<UserInterfaceForm>().Single();
        Assert.Equal("Tag list", Pages.Id(Pages.Get<ComboBox>(page, "tagTemplateViewComboBox").SelectedItem));
        Assert.Equal("Default", Pages.Id(Pages.Get<ComboBox>(page, "documentTemplateViewComboBox").SelectedItem));
        Assert.Equal("Drawing", Pages.Id(Pages.Get<ComboBox>(page, "tagSyncReportsDocTypeComboBox").SelectedItem));
      }
    }
  }
}
