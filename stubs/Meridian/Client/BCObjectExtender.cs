// Stand-in for the host client API (not the real product): the client's extensions of an object.
// Its new-document wizard names the new document, puts it in the folder and asks its properties in the
// host's properties dialog (editable, with what the caller set); Cancel cancels the wizard with a MeridianException.
using System;
using System.Windows.Forms;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCObjectExtender : IDisposable
  {
    readonly Server.BCFSObject fsObject;
    readonly IWin32Window owner;

    public BCObjectExtender(Server.BCFSObject fsObject, BCServiceProvider services, IWin32Window owner)
    {
      this.fsObject = fsObject ?? throw new ArgumentNullException(nameof(fsObject));
      this.owner = owner;
    }

    public object UnderlyingObject => this;

    public NewDocFlags RunNewWizard(string documentName, Server.BCFolder folder, NewDocFlags flags)
    {
      fsObject.Data.Name = documentName;
      if (folder != null)
      {
        fsObject.Data.Parent = folder.ID;
      }
      if (BCPropertiesDialog.Show((Server.BCDocument)fsObject, "NewDocumentWizard", false, owner) != DialogResult.OK)
      {
        throw new MeridianException("The new document wizard was cancelled.");
      }
      return flags;
    }

    public void Dispose() { }
  }
}
