// Stand-in for the host's vault server (not the real product): the UI extensions registered in the
// vault and the classes, document types and folder types each one is attached to.
using System.Collections.Generic;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class Vault
  {
    [XmlElement("UIExtension")] public List<VaultUIExtension> UIExtensions = new List<VaultUIExtension>();
  }

  public class VaultUIExtension
  {
    [XmlAttribute] public string Id;
    [XmlAttribute] public string Name;
    [XmlAttribute] public string Clsid;
    [XmlAttribute] public string TypeID;
    [XmlAttribute] public string FileVersion;
    [XmlAttribute] public int Flags;
    /// <summary>Where the extension shows: Kind "Class" (Target = the ObjectKind number),
    /// "DocumentType" or "FolderType" (Target = the type's ID).</summary>
    [XmlElement("AttachedTo")] public List<VaultAttachment> AttachedTo = new List<VaultAttachment>();
  }

  public class VaultAttachment
  {
    [XmlAttribute] public string Kind;
    [XmlAttribute] public string Target;
  }
}
