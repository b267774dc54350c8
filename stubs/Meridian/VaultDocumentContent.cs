// Stand-in for the host's vault server (not the real product): a document's content and rendition,
// kept as text in the vault file.
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class VaultObject
  {
    [XmlElement("Content")] public string Content;
    [XmlElement("Rendition")] public string Rendition;
  }
}
