// Stand-in for the host client API (not the real product): the client's extensions of an object.
// The stand-in client has none, so its new-document wizard does the plain work without asking:
// it names the new document and puts it in the folder.
using System;
using System.Windows.Forms;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCObjectExtender : IDisposable
  {
    readonly Server.BCFSObject fsObject;

    public BCObjectExtender(Server.BCFSObject fsObject, BCServiceProvider services, IWin32Window owner)
    {
      this.fsObject = fsObject ?? throw new ArgumentNullException(nameof(fsObject));
    }

    public object UnderlyingObject => this;

    public NewDocFlags RunNewWizard(string documentName, Server.BCFolder folder, NewDocFlags flags)
    {
      fsObject.Data.Name = documentName;
      if (folder != null)
      {
        fsObject.Data.Parent = folder.ID;
      }
      return flags;
    }

    public void Dispose() { }
  }
}
