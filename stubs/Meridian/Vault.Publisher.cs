// Stand-in for the host's vault server (not the real product): what the publishing extensions read
// from a vault: the publishing server it is linked to, the explorer repository it is shown as, the
// answers of its script to page events, and its lookup lists.
using System.Collections.Generic;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class Vault
  {
    /// <summary>The address of the publishing server the vault is linked to; none when empty.</summary>
    [XmlAttribute] public string HyperionServerAddress;
    [XmlAttribute] public string ExplorerRepositoryName;

    /// <summary>The answers the vault's script gives to page events (a page event with no answer
    /// here has no handler in the script).</summary>
    [XmlElement("PageEvent")] public List<VaultPageEvent> PageEvents = new List<VaultPageEvent>();

    [XmlElement("LookupList")] public List<VaultLookupList> LookupLists = new List<VaultLookupList>();
  }

  public class VaultPageEvent
  {
    [XmlAttribute] public string Name;
    [XmlAttribute] public bool Result;
  }

  public class VaultLookupList
  {
    [XmlAttribute] public string Name;
    [XmlAttribute] public string DisplayName;
    [XmlElement("Value")] public List<string> Values = new List<string>();
  }
}
