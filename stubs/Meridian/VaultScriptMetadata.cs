// Stand-in for the host's vault server (not the real product): the named values of the vault's script
// metadata.
using System.Collections.Generic;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class Vault
  {
    [XmlElement("NamedProperty")] public List<VaultProperty> NamedProperties = new List<VaultProperty>();
  }
}
