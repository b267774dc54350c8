// Stand-in for the host's vault (not the real product): the document templates of document types.
using System.Collections.Generic;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class Vault
  {
    [XmlElement("DocumentTemplate")] public List<VaultTemplate> DocumentTemplates = new List<VaultTemplate>();
  }

  /// <summary>A template of a document type; its content is the file File (relative to the vault file's folder).</summary>
  public class VaultTemplate
  {
    [XmlAttribute] public string Id;
    [XmlAttribute] public string Name;
    [XmlAttribute] public string DocumentType;
    [XmlAttribute] public string File;
  }
}
