// Stand-in for the host's client program (not the real product): a window over one stand-in vault
// and one extension. Pick the current object in the list; the extension's pages show in tabs, its
// commands in the Commands menu. OK validates the pages; closing the window releases them and saves
// the vault.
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
      extensionMenu.DropDownItems.Add("&Register", null, (s, e) => { session.Register(); ShowStatus(); });
      extensionMenu.DropDownItems.Add("&Unregister", null, (s, e) => { session.Unregister(); ShowStatus(); });
      extensionMenu.DropDownItems.Add("&Status", null, (s, e) => ShowStatus());
      extensionMenu.DropDownItems.Add("E&xit", null, (s, e) => Close());
      commandsMenu.DropDownOpening += (s, e) => LoadCommands();
      LoadCommands();
      var menu = new MenuStrip();
      menu.Items.AddRange(new ToolStripItem[] { extensionMenu, commandsMenu });

      var ok = new Button { Text = "OK", Dock = DockStyle.Right };
      ok.Click += (s, e) => session.Validate();
      var cancel = new Button { Text = "Cancel", Dock = DockStyle.Right };
      cancel.Click += (s, e) => OpenCurrent();
      var buttons = new Panel { Dock = DockStyle.Bottom, Height = 30 };
      buttons.Controls.AddRange(new Control[] { cancel, ok });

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

    void OpenCurrent()
    {
      tabs.TabPages.Clear();
      session.Open(objects.SelectedItem);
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
      foreach (var command in session.Composer?.Commands ?? new System.Collections.Generic.List<BCExtensionCommandItem>())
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
          try { session.Composer.RaiseCommandExecute(command); }
          finally { session.Host.BatchOperation = null; }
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
