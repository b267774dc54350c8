// Stand-in for the host's vault server (not the real product): the flags a reference type carries
// (the settings page marks the asset-management reference type).
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class VaultType
  {
    /// <summary>Server.DocRefTypeFlags of a reference type.</summary>
    [XmlAttribute] public int Flags;
  }
}
