// Stand-in for the host's vault server (not the real product): the vault's privilege definitions and
// user roles (a role names the privileges it grants).
using System.Collections.Generic;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class Vault
  {
    [XmlElement("PrivilegeDef")] public List<VaultPrivilege> PrivilegeDefs = new List<VaultPrivilege>();
    [XmlElement("Role")] public List<VaultRole> Roles = new List<VaultRole>();
  }

  public class VaultPrivilege
  {
    [XmlAttribute] public string Name;
    [XmlAttribute] public string DisplayName;
    [XmlAttribute] public string Category;
  }

  public class VaultRole
  {
    [XmlAttribute] public string Name;
    [XmlElement("Privilege")] public List<string> Privileges = new List<string>();
  }
}
