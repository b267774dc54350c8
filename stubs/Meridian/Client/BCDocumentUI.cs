// Stand-in for the host client API (not the real product): a document in the client. The stand-in
// vault keeps a document's content as text (VaultObject.Content); see BCDocumentUI.Viewer.cs.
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
      return System.IO.Path.Combine(System.IO.Path.GetTempPath(), "MeridianLocal", document.ID, document.Name);
    }

    public void Dispose() { }
  }
}
