using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Settings.ApplicationLink;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.Tests
{
  /// <summary>The models' vault (a drawing D1 linked to tags T1 and T2) with a folder type, the tag
  /// view and the asset-management settings written into it.</summary>
  static class TagsVault
  {
    public static BCRepository Create(Action<Vault> fill = null)
    {
      var repository = ModelsVault.Create(v =>
      {
        v.Users[0].Privileges.Add("ViewAssetManagementPages");
        v.FolderTypes.Add(new VaultType { Id = "FT1", Name = "Folder" });
        v.Roles.Add(new VaultRole { Name = "Engineers" });
        v.Documents.Add(new VaultObject { Id = "D2", Name = "P-102.dwg", Parent = "F1", Type = "Drawing" });
        v.References.Add(new VaultReference { Id = "R1", Type = "RT1", Source = "T1", Destination = "D1" });
        v.References.Add(new VaultReference { Id = "R2", Type = "RT1", Source = "T2", Destination = "D1" });
        v.NavigationViews.Add(new VaultNavigationView { Name = "Tag view", Properties = { "Tags.TagId", "Tags.TagType" } });
        fill?.Invoke(v);
      });
      using (IEnvironmentSetEditor editor = new AssetManagement.Settings.Environment.Implementation.LegacySetEditor(repository))
      using (IApplicationLinkSetEditor links = new AssetManagement.Settings.ApplicationLink.Implementation.LegacySetEditor(repository))
      {
        editor.Set = ModelsVault.Settings();
        editor.Write(false);
        links.Set = new List<ApplicationLinkSet> { new ApplicationLinkSet("Link") { System = new AmSystemSettings("Maximo", "7.6") } };
        links.Write(false);
      }
      IniSettingsHelper.ResetIsWelvarelApwf();
      repository.Save();
      return repository;
    }
  }

  /// <summary>Runs code that opens windows modally and answers them: every message box is taken down
  /// (Yes/OK) and its text kept; other modal forms go to the handler, which must close them.</summary>
  static class Modal
  {
    static readonly FieldInfo MessageText = typeof(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic)
      .GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);

    public static List<string> Run(Action action, Action<Form> handler = null)
    {
      var messages = new List<string>();
      var seen = new HashSet<Form>();
      var timer = new Timer { Interval = 100 };
      timer.Tick += (s, e) =>
      {
        foreach (var form in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.Visible && seen.Add(f)).ToList())
        {
          if (form.GetType() == MessageText.DeclaringType)
          {
            messages.Add((string)MessageText.GetValue(form));
            form.DialogResult = DialogResult.Yes;
          }
          else
          {
            handler(form);
          }
        }
      };
      timer.Start();
      try
      {
        action();
      }
      finally
      {
        timer.Dispose();
      }
      return messages;
    }

    /// <summary>A control of a form or page by its field name.</summary>
    public static T Get<T>(Control owner, string name) where T : Control
    {
      return (T)owner.Controls.Find(name, true).Single();
    }
  }
}
