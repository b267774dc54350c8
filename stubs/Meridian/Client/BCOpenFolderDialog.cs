// Stand-in for the host client API (not the real product): the dialog that picks a vault folder.
// The stand-in shows no window: it accepts the folder it opens on, the vault's root unless ObjectID
// names another.
using System;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCOpenFolderDialog : IDisposable
  {
    public BCOpenFolderDialog(Server.BCRepository repository, BCServiceProvider services)
    {
      ObjectID = repository.Root.ID;
    }

    public string Description { get; set; }

    public string ObjectID { get; set; }

    public bool ShowDialog(System.Windows.Forms.IWin32Window owner)
    {
      return true;
    }

    public void Dispose() { }
  }
}
