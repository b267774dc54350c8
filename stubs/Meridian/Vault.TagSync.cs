// Stand-in for the host's vault (not the real product): the document templates of document types and
// the server scripts the vault holds.
using System.Collections.Generic;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class Vault
  {
    [XmlElement("DocumentTemplate")] public List<VaultTemplate> DocumentTemplates = new List<VaultTemplate>();
    [XmlElement("Script")] public List<VaultScript> Scripts = new List<VaultScript>();
  }

  /// <summary>A template of a document type; its content is the file File (relative to the vault file's folder).</summary>
  public class VaultTemplate
  {
    [XmlAttribute] public string Id;
    [XmlAttribute] public string Name;
    [XmlAttribute] public string DocumentType;
    [XmlAttribute] public string File;
  }

  /// <summary>A server script function: its name and its body, an expression (see Scripting/ScriptExpression.cs).</summary>
  public class VaultScript
  {
    [XmlAttribute] public string Name;
    [XmlText] public string Text;
  }
}
