/*
 * Builds a throwaway vault for publisher tests and answers modal windows while UI actions run. The
 * PublisherWorld constructor points the vault-directory environment variable at a shared temp
 * folder. It builds a vault with one privileged user, one document type, one folder and two
 * documents, and lets the caller adjust the vault and the publisher settings before saving both.
 * Open, Source, Job and Server then reach that same vault and its server through Name and Url.
 * ModalWindows polls on a timer while an action runs, recording each visible modal form and
 * answering or closing it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using FenveTor.EnterpriseService.Client.Services;
using FenveTor.EnterpriseService.Contracts.DataContracts;
using FenveTor.EnterpriseService.Contracts.DataContracts.Publishing;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Scripting;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.Publisher.MeridianUI;

namespace FenveTor.Tests
{
  /// <summary>A vault (file named after it in MERIDIAN_VAULT_DIR) linked to a publishing server of its
  /// own, with its publisher settings saved, made through the stand-ins.</summary>
  class PublisherWorld
  {
    /// <summary>
    /// Eight hex characters from a new GUID give each world its own vault file, URL and explorer
    /// repository name inside the one shared temp folder.
    /// </summary>
    public readonly string Name = "V" + Guid.NewGuid().ToString("N").Substring(0, 8);
    public readonly string Url;
    public readonly string VaultFile;

    public PublisherWorld(Action<Vault> fill = null, Action<Settings> settings = null, bool linked = true)
    {
      var dir = Path.Combine(Path.GetTempPath(), "FenveTor.Tests.Publisher");
      Directory.CreateDirectory(dir);
      // The variable is process-wide, and every world sets it to the same folder, so worlds made
      // one after another do not disturb each other.
      Environment.SetEnvironmentVariable("MERIDIAN_VAULT_DIR", dir);
      Url = "http://localhost/ES-" + Name;
      // With linked false the vault gets no server address, yet Url is still set and is still
      // written into the publisher settings below.
      var vault = new Vault { Name = Name, User = "admin", ExplorerRepositoryName = "Explorer-" + Name, HyperionServerAddress = linked ? Url : null };
      vault.Users.Add(new VaultUser { Name = "admin", FullName = "Administrator", Privileges = { "PublishDocument" } });
      vault.DocumentTypes.Add(new VaultType { Id = "Drawing", Name = "Drawing" });
      vault.Folders.Add(new VaultObject { Id = "F1", Name = "Plant" });
      vault.Documents.Add(new VaultObject { Id = "D1", Name = "P-101.dwg", Parent = "F1", Type = "Drawing" });
      vault.Documents.Add(new VaultObject { Id = "D2", Name = "P-102.dwg", Parent = "F1", Type = "Drawing" });
      // fill runs after the defaults are added, so it can change or remove them before anything is
      // saved.
      fill?.Invoke(vault);
      var s = new Settings { ServerAddress = Url, RenditionJob = "Render", UpdateToDocJob = "TitleTo" };
      settings?.Invoke(s);
      // The settings are written into the in-memory vault before vault.Save, so the saved file
      // already holds them.
      s.Save(new BCSMetadata(new BCServiceProvider(new BCRepository(vault))));
      VaultFile = Path.Combine(dir, Name + ".xml");
      vault.Save(VaultFile);
    }

    public BCRepository Open() => BCRepository.Open(VaultFile);

    public MeridianSpecification Source => new MeridianSpecification { DataStore = Name, Server = Environment.MachineName, Name = Environment.MachineName + "\\" + Name };

    /// <summary>A job from this vault to the targets (by name).</summary>
    public PublishingConfiguration Job(string name, PublishBehavior behavior, params string[] targets)
    {
      var job = new PublishingConfiguration { Name = name, DisplayName = name, IsActive = true, Behavior = behavior, SourceDmsCategory = DmsCategory.Meridian, TargetDmsCategory = DmsCategory.Meridian };
      job.SourceSystems.Add(Source);
      foreach (var target in targets) job.TargetSystems.Add(new DmsSpecification { Name = target });
      return job;
    }

    public ServerStore Server(Action<ServerStore> change = null)
    {
      // Each call opens the store for this Url afresh; only when change is given are its edits
      // saved before the store is returned.
      var store = ServerStore.Open(Url);
      if (change != null)
      {
        change(store);
        store.Save();
      }
      return store;
    }
  }

  /// <summary>Answers the modal windows (dialogs, message boxes) that open while an action runs, as a
  /// person would, through the windows' own controls.</summary>
  static class ModalWindows
  {
    /// <summary>Runs the action; each modal window that shows is handed to answer (or closed) and its
    /// caption and message are returned.</summary>
    public static List<string> Answer(Action action, Action<Form> answer = null)
    {
      var seen = new List<string>();
      // A WinForms timer ticks on the UI thread, so it only fires while something pumps messages,
      // such as a modal window's own loop inside action; the using disposes it once action
      // returns.
      using (var timer = new Timer { Interval = 50 })
      {
        timer.Tick += (s, e) =>
        {
          foreach (var form in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.Visible).ToList())
          {
            // Message box forms keep their text in a private field of this name; for other forms
            // the lookup yields null, and that null is what routes the form to answer.
            var text = form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic)?.GetValue(form) as string;
            seen.Add(form.Text + ": " + text);
            // Message boxes, and every modal form when answer is null, are closed; a form still
            // open after answer is recorded again on the next tick.
            if (text == null && answer != null) answer(form); else form.Close();
          }
        };
        timer.Start();
        action();
      }
      return seen;
    }

    /// <summary>
    /// Searches all nested controls; Single throws unless exactly one control has that name.
    /// </summary>
    public static T Find<T>(Control form, string name) where T : Control => (T)form.Controls.Find(name, true).Single();

    public static void Click(Form form, string button) => Find<Button>(form, button).PerformClick();
  }
}
