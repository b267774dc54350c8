// Stand-in for the host's vault server (not the real product): the work areas of a vault, by name.
using System.Collections.Generic;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class Vault
  {
    [XmlElement("WorkArea")] public List<VaultType> WorkAreas = new List<VaultType>();
  }
}
