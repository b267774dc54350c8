// Stand-in for the host scripting API (not the real product): script metadata for a document with a
// window for the scripts' dialogs, and whether it is disposed.
using System.Windows.Forms;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSMetadata
  {
    public BCSMetadata(Client.BCServiceProvider services, Server.BCFSObject fsObject, IWin32Window owner) : this(services, fsObject) { }

    public bool IsDisposed { get; private set; }
  }
}
