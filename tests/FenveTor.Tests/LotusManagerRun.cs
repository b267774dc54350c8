using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Threading;
using System.Windows.Forms;
using FenveTor.InnoCielo.Meridian;
using LotusManagerUI;

namespace FenveTor.Tests
{
  /// <summary>
  /// Runs LotusManager.exe's Main in this process on the test's thread (WinForms under Xvfb), with a user settings
  /// folder, a vault folder and a mail folder of its own. A timer on the UI thread runs the test's steps in turn
  /// while the program runs, closes every message box (keeping its caption) and closes the main window when the
  /// steps are done.
  /// </summary>
  class LotusManagerRun
  {
    readonly List<Tuple<Func<bool>, Action>> steps = new List<Tuple<Func<bool>, Action>>();
    public readonly List<string> Boxes = new List<string>();
    public readonly string Root = Path.Combine(Path.GetTempPath(), "FenveTor.Tests", "lotus-" + Path.GetRandomFileName());
    public string Mail => Path.Combine(Root, "mail");
    public string VaultFile => Path.Combine(Root, "vaults", "Mail.xml");
    public string SettingsFolder => Path.Combine(Root, "config", "LotusNotes Integration");
    public bool FormShown { get; private set; }
    Exception stepError;

    public LotusManagerRun()
    {
      // Leftover FileStorage instances of earlier runs would delete the shared temp folder mid-run.
      GC.Collect();
      GC.WaitForPendingFinalizers();
      Directory.CreateDirectory(Mail);
      Directory.CreateDirectory(SettingsFolder);
      Directory.CreateDirectory(Path.GetDirectoryName(VaultFile));
      Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Root, "config"));
      Environment.SetEnvironmentVariable("MERIDIAN_VAULT_DIR", Path.GetDirectoryName(VaultFile));
      var vault = new Vault { Name = "Mail" };
      vault.Users.Add(new VaultUser { Name = "admin" });
      foreach (var type in new[] { "E-mail", "Attachment", "Document" })
      {
        vault.DocumentTypes.Add(new VaultType { Id = "DT-" + type, Name = type, DisplayName = type });
      }
      vault.Folders.Add(new VaultObject { Id = "F1", Name = "Projects" });
      vault.WorkAreas.Add(new VaultType { Id = "WA1", Name = "Inspections" });
      vault.Save(VaultFile);
    }

    /// <summary>Saved vault context: the Mail vault on this machine, folder \Projects.</summary>
    public LotusManagerRun Connected(string dataStore = "Mail")
    {
      new LotusManager.UserSettings { ServerName = "local", DataStoreName = dataStore, VaultName = "Mail", VaultDisplayName = "Mail", VaultFolder = @"\Projects" }.SaveUserSettings();
      return this;
    }

    public LotusManagerRun Settings(string import)
    {
      File.WriteAllText(Path.Combine(SettingsFolder, "LotusManager.ini"), "[DocumentTypes]\nMessages=E-mail\nAttachments=Attachment;Document\n[Import]\n" + import + "\n");
      return this;
    }

    /// <summary>Writes a message with attachments (name=text) into the mail folder.</summary>
    public LotusManagerRun Eml(string file, string subject, params string[] attachments)
    {
      var parts = string.Concat(attachments.Select(a => a.Split('=')).Select(a =>
        $"--b\r\nContent-Type: text/plain; name=\"{a[0]}\"\r\nContent-Disposition: attachment; filename=\"{a[0]}\"\r\n\r\n{a[1]}\r\n"));
      File.WriteAllText(Path.Combine(Mail, file),
        $"From: Anna <anna@example.com>\r\nTo: office@example.com\r\nSubject: {subject}\r\nDate: Mon, 07 Dec 2026 09:30:00 +0100\r\nMessage-ID: <{file}@example.com>\r\n" +
        "MIME-Version: 1.0\r\nContent-Type: multipart/mixed; boundary=\"b\"\r\n\r\n--b\r\nContent-Type: text/plain\r\n\r\nSee attached.\r\n" + parts + "--b--\r\n");
      return this;
    }

    public static LotusManagerMainForm MainForm => Application.OpenForms.OfType<LotusManagerMainForm>().FirstOrDefault();

    /// <summary>The main window has read the folder: its caption then names the vault context.</summary>
    public static bool Read => MainForm != null && MainForm.Text.Contains(" - ");

    public LotusManagerRun When(Func<bool> ready, Action act)
    {
      steps.Add(Tuple.Create(ready, act));
      return this;
    }

    public LotusManagerRun Do(Action<LotusManagerMainForm> act) => When(() => Read, () => act(MainForm));

    public void Main(params string[] args)
    {
      var error = (Exception)null;
      // A step runs from the message loop, not inside the timer's tick, so the timer goes on ticking
      // while the step waits in a dialog.
      var invoker = new Control();
      invoker.CreateControl();
      var timer = new System.Windows.Forms.Timer { Interval = 100 };
      timer.Tick += (s, e) => Tick(invoker);
      timer.Start();
      try
      {
        typeof(LotusManagerMainForm).Assembly.EntryPoint.Invoke(null, new object[] { args });
      }
      catch (TargetInvocationException e)
      {
        error = e.InnerException;
      }
      finally
      {
        timer.Dispose();
        invoker.Dispose();
      }
      error = stepError ?? error;
      if (error != null)
      {
        ExceptionDispatchInfo.Capture(error).Throw();
      }
    }

    void Tick(Control invoker)
    {
      var box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm");
      if (box != null)
      {
        Boxes.Add(box.Text);
        box.Close();
        return;
      }
      FormShown |= MainForm != null;
      if (steps.Count == 0)
      {
        if (Read)
        {
          MainForm.Close();
        }
        return;
      }
      var step = steps[0];
      if (step.Item1())
      {
        steps.RemoveAt(0);
        invoker.BeginInvoke((Action)(() =>
        {
          try
          {
            step.Item2();
          }
          catch (Exception e)
          {
            stepError = stepError ?? e;
          }
        }));
      }
    }

    public static T Field<T>(object form, string name)
    {
      return (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
    }

    /// <summary>Picks an entry in the stand-in host's list dialog of this title.</summary>
    public static Action Pick(string title, string entry) => () =>
    {
      var dialog = Application.OpenForms.Cast<Form>().First(f => f.Text == title);
      dialog.Controls.OfType<ListBox>().Single().SelectedItem = entry;
      dialog.DialogResult = DialogResult.OK;
    };

    public static Func<bool> Shown(string title) => () => Application.OpenForms.Cast<Form>().Any(f => f.Text == title && f.Visible);

    public Vault Vault => Vault.Load(VaultFile);

    public static string ExeFolder => Path.GetDirectoryName(new Uri(typeof(LotusManagerMainForm).Assembly.CodeBase).LocalPath);
  }
}
