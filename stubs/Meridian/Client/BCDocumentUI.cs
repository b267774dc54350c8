// Stand-in for the host client API (not the real product): a document in the client. The stand-in
// vault keeps a document's content as text (VaultObject.Content; see BCDocumentUI.Viewer.cs); its local copy
// is kept in the local workspace (Client/LocalWorkspace.cs), where a file put there stands for it.
using System;
using System.IO;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCDocumentUI : IDisposable
  {
    readonly Server.BCDocument document;

    public BCDocumentUI(Server.BCDocument document, BCServiceProvider services)
    {
      this.document = document ?? throw new ArgumentNullException(nameof(document));
    }

    public object UnderlyingObject => this;

    /// <summary>Where the client keeps the document's local copy.</summary>
    public string Location()
    {
      return LocalWorkspace.LocalCopy(document);
    }

    public void Dispose() { }
  }
}
