// Stand-in for the host client API (not the real product): the local copies of a document's content
// and rendition, written from the vault.
using System.IO;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCDocumentUI
  {
    public BCDocumentUI(Server.BCDocument document) : this(document, null) { }

    /// <summary>The local copy's path; synchronizing writes the document's content there.</summary>
    public string Location(CacheSyncKind sync)
    {
      var path = Location();
      if (sync == CacheSyncKind.csyncSyncDocument && document.Data.Content != null)
      {
        Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path));
        File.WriteAllText(path, document.Data.Content);
      }
      return path;
    }

    /// <summary>The local copy of the document's rendition (text), null when it has none.</summary>
    public string Rendition
    {
      get
      {
        if (document.Data.Rendition == null)
        {
          return null;
        }
        var path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "MeridianLocal", document.ID, "Rendition", document.Name + ".txt");
        Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path));
        File.WriteAllText(path, document.Data.Rendition);
        return path;
      }
    }
  }
}
