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
      var index = Interop.AMOmlUI.StandInPicker.Pick(Description ?? "Select Folder", folders.Select(f => f.Path).ToArray(),
        Math.Max(0, folders.FindIndex(f => f.ID == ObjectID)), "OpenFolderDialog", owner);
      if (index < 0)
      {
        return false;
      }
      ObjectID = folders[index].ID;
      return true;
    }

    public void Dispose() { }
  }
}
