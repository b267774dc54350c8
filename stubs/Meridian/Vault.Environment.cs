// Stand-in for the host's vault server (not the real product): the environment's stored property
// collections and navigation views, the vault's modes, and the document data that workflow, work
// areas, master copies and references keep.
using System.Collections.Generic;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class Vault
  {
    /// <summary>The id of the root folder, which holds the objects that have no parent.</summary>
    public const string RootId = "ROOT";

    [XmlAttribute] public bool APWFEnabled;
    [XmlAttribute] public bool WorkIsolationMode;
    [XmlAttribute] public bool DisableWorkAreas;
    /// <summary>The work area the stand-in's user works in; none is the main area.</summary>
    [XmlAttribute] public string WorkArea;

    [XmlElement("StoredPropertyCollection")] public List<VaultStoredCollection> StoredCollections = new List<VaultStoredCollection>();
    [XmlElement("NavigationView")] public List<VaultNavigationView> NavigationViews = new List<VaultNavigationView>();
  }

  public partial class VaultObject
  {
    /// <summary>The document's workflow state (Server.DocumentWorkflowFlags); 0 is a new working copy.</summary>
    [XmlAttribute] public int WorkflowState;
    [XmlAttribute] public string WorkArea;
    [XmlAttribute] public string MasterCopy;
    [XmlAttribute] public string ProjectScope;
  }

  public partial class VaultReference
  {
    [XmlAttribute] public string Name;
  }

  /// <summary>A named, ordered list of property definitions, by full name (Set.Name).</summary>
  public class VaultStoredCollection
  {
    [XmlAttribute] public string Name;
    [XmlElement("Property")] public List<string> Properties = new List<string>();
  }

  /// <summary>A navigation view: its columns (Properties) and its property filters.</summary>
  public class VaultNavigationView : VaultStoredCollection
  {
    [XmlElement("Filter")] public List<VaultFilter> Filters = new List<VaultFilter>();
  }

  public class VaultFilter
  {
    [XmlAttribute] public string Property;
    [XmlAttribute] public string Operator;
    [XmlAttribute] public string Value;
  }
}
