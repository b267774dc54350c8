// Stand-in for the host's client program (not the real product): a window over one stand-in vault
// and one extension. Pick the current object in the list; where the extension is attached its pages
// show in tabs, read-only until Edit, and its commands in the Commands menu. OK validates the pages,
// OK and Cancel end the edit; an error the extension throws is shown in a message box; closing the
// window releases the pages and saves the vault.
using System;
using System.Linq;
using System.Windows.Forms;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;

namespace MeridianClient
{
  public class ClientForm : Form
  {
    readonly ExtensionSession session;
    readonly ComboBox objects = new ComboBox { Dock = DockStyle.Top, DropDownStyle = ComboBoxStyle.DropDownList, FormattingEnabled = true };
    readonly TabControl tabs = new TabControl { Dock = DockStyle.Fill };
    readonly ToolStripMenuItem commandsMenu = new ToolStripMenuItem("&Commands");

    public ClientForm(string vaultFile, string extensionClassName)
    {
      Text = "MeridianClient - " + extensionClassName;
      Width = 900;
      Height = 650;
      session = new ExtensionSession(vaultFile, extensionClassName, this);
      session.Register();

      var extensionMenu = new ToolStripMenuItem("&Extension");
      extensionMenu.DropDownItems.Add("&Register", null, (s, e) => { Run(session.Register); ShowStatus(); });
      extensionMenu.DropDownItems.Add("&Unregister", null, (s, e) => { Run(session.Unregister); ShowStatus(); });
      extensionMenu.DropDownItems.Add("&Status", null, (s, e) => ShowStatus());
      extensionMenu.DropDownItems.Add("&New Document...", null, (s, e) => NewDocument());
      extensionMenu.DropDownItems.Add("E&xit", null, (s, e) => Close());
      commandsMenu.DropDownOpening += (s, e) => LoadCommands();
      LoadCommands();
      var menu = new MenuStrip();
      menu.Items.AddRange(new ToolStripItem[] { extensionMenu, commandsMenu });

      var edit = new Button { Text = "Edit", Dock = DockStyle.Left };
      edit.Click += (s, e) => Run(session.Edit);
      var ok = new Button { Text = "OK", Dock = DockStyle.Right };
      ok.Click += (s, e) => Run(() => session.Validate());
      var cancel = new Button { Text = "Cancel", Dock = DockStyle.Right };
      cancel.Click += (s, e) => OpenCurrent();
      var buttons = new Panel { Dock = DockStyle.Bottom, Height = 30 };
      buttons.Controls.AddRange(new Control[] { cancel, ok, edit });

      objects.Format += (s, e) => e.Value = e.ListItem is BCFSObject ? ((BCFSObject)e.ListItem).Path : "(vault " + session.Repository.Name + ")";
      objects.Items.AddRange(session.Objects.ToArray());
      objects.SelectedIndexChanged += (s, e) => OpenCurrent();
      // An extension going to an object (the scripts' Client.Goto) opens that object.
      session.Host.GoneTo += (s, e) => objects.SelectedItem = objects.Items.OfType<BCFSObject>()
        .FirstOrDefault(o => o.ID == ((BCFSObject)session.Host.CurrentObject).ID) ?? objects.SelectedItem;

      Controls.AddRange(new Control[] { tabs, objects, buttons, menu });
      MainMenuStrip = menu;
      Load += (s, e) => objects.SelectedIndex = objects.Items.Count > 1 ? 1 : 0;
      FormClosed += (s, e) => session.Dispose();
    }

    void ShowStatus()
    {
      MessageBox.Show(this, "Registration status: " + session.Status(), Text);
    }

    /// <summary>Runs an extension's code as the host does: an error it throws is shown, and the client goes on.</summary>
    void Run(Action action)
    {
      try { action(); }
      catch (Exception ex)
      {
        MessageBox.Show(this, (ex as System.Reflection.TargetInvocationException)?.InnerException?.Message ?? ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
    }

    /// <summary>The host's new-document wizard in the current folder (the root on the vault or a document).</summary>
    void NewDocument()
    {
      using (var wizard = new Form { Text = "New Document", Width = 320, Height = 130, FormBorderStyle = FormBorderStyle.FixedDialog })
      {
        var type = new ComboBox { Name = "type", Dock = DockStyle.Top, DropDownStyle = ComboBoxStyle.DropDownList };
        type.Items.AddRange(session.Repository.Vault.DocumentTypes.Select(t => t.Name).ToArray());
        var name = new TextBox { Name = "name", Dock = DockStyle.Top };
        var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
        wizard.Controls.AddRange(new Control[] { name, type, ok });
        wizard.AcceptButton = ok;
        if (wizard.ShowDialog(this) == DialogResult.OK && type.SelectedItem != null)
        {
          // The new document (the vault's last object) is listed and opened, also when AfterWizard failed.
          Run(() => session.NewDocument(objects.SelectedItem as BCFolder ?? session.Repository.Root, (string)type.SelectedItem, name.Text));
          objects.Items.AddRange(session.Objects.Skip(objects.Items.Count).ToArray());
          objects.SelectedIndex = objects.Items.Count - 1;
        }
      }
    }

    void OpenCurrent()
    {
      tabs.TabPages.Clear();
      Run(() => session.Open(objects.SelectedItem));
      foreach (var page in session.Pages)
      {
        var tab = new TabPage(page.Caption ?? page.Name);
        page.Dock = DockStyle.Fill;
        tab.Controls.Add(page);
        tabs.TabPages.Add(tab);
      }
      LoadCommands();
    }

    void LoadCommands()
    {
      commandsMenu.DropDownItems.Clear();
      foreach (var command in session.Commands)
      {
        // A command the extension cannot load for the current object stays hidden, as the host keeps it.
        try { session.Composer.RaiseCommandLoad(command); }
        catch (Exception) { command.Visible = false; }
        var item = new ToolStripMenuItem((command as BCExtensionCommand)?.Caption ?? command.Tag?.ToString())
        {
          Visible = command.Visible,
          Enabled = (command as BCExtensionCommand)?.Enabled ?? true,
        };
        // The host runs a command over the selection as a batch; here the selection is the current object.
        item.Click += (s, e) =>
        {
          session.Host.BatchOperation = new FenveTor.InnoCielo.Meridian.Scripting.BCSBatchOperation();
          Run(() => session.Composer.RaiseCommandExecute(command));
          session.Host.BatchOperation = null;
        };
        commandsMenu.DropDownItems.Add(item);
      }
    }

    [STAThread]
    static int Main(string[] args)
    {
      if (args.Length != 2)
      {
        Console.Error.WriteLine("usage: MeridianClient <vault.xml> <extension class name>");
        return 2;
      }
      Application.EnableVisualStyles();
      Application.Run(new ClientForm(args[0], args[1]));
      return 0;
    }
  }
}
