// Stand-in for the host client API (not the real product): the dialog that picks a vault folder. It lists
// the vault's folders by path, the root first, with the folder it opens on (ObjectID, else the root) chosen;
// OK takes the folder picked.
using System;
using System.Linq;
using System.Windows.Forms;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCOpenFolderDialog : IDisposable
  {
    readonly Server.BCRepository repository;

    public BCOpenFolderDialog(Server.BCRepository repository, BCServiceProvider services)
    {
      this.repository = repository;
      ObjectID = repository.Root.ID;
    }

    public string Description { get; set; }

    public string ObjectID { get; set; }

    public bool ShowDialog(IWin32Window owner)
    {
      var folders = new[] { repository.Root }.Concat(repository.Vault.Folders.Select(f => new Server.BCFolder(repository, f)))
        .OrderBy(f => f.Path, StringComparer.OrdinalIgnoreCase).ToList();
      using (var dialog = new Form { Name = "OpenFolderDialog", Text = Description ?? "Select Folder", Width = 420, Height = 320 })
      using (var list = new ListBox { Name = "Folders", Dock = DockStyle.Fill })
      using (var ok = new Button { Name = "OK", Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom })
      using (var cancel = new Button { Name = "Cancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom })
      {
        list.Items.AddRange(folders.Select(f => f.Path).ToArray());
        list.SelectedIndex = Math.Max(0, folders.FindIndex(f => f.ID == ObjectID));
        dialog.Controls.AddRange(new Control[] { list, ok, cancel });
        dialog.AcceptButton = ok;
        dialog.CancelButton = cancel;
        if (dialog.ShowDialog(owner) != DialogResult.OK || list.SelectedIndex < 0)
        {
          return false;
        }
        ObjectID = folders[list.SelectedIndex].ID;
        return true;
      }
    }

    public void Dispose() { }
  }
}
