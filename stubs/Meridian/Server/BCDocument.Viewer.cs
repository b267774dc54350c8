// Stand-in for the host API (not the real product): what the viewer needs to know of a document.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCDocument
  {
    /// <summary>The format the viewer opens the content with: the extension of the document's name.</summary>
    public string ViewerData => System.IO.Path.GetExtension(Name).TrimStart('.');
  }
}
