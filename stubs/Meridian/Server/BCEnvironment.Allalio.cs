// Stand-in for the host API (not the real product): what extensions register in the vault's environment —
// privileges, work package templates, and the properties folders carry.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class Vault
  {
    [XmlElement("PrivilegeDef")] public List<VaultPrivilege> PrivilegeDefs = new List<VaultPrivilege>();
    [XmlElement("WorkPackageTemplate")] public List<string> WorkPackageTemplates = new List<string>();
  }

  public class VaultPrivilege
  {
    [XmlAttribute] public string Name;
    [XmlAttribute] public string DisplayName;
    [XmlAttribute] public string Category;
  }
}

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCEnvironment
  {
    public BCCollectionBase<BCWorkPackageTemplate> WorkPackageTemplates =>
      new BCCollectionBase<BCWorkPackageTemplate>(Repository.Vault.WorkPackageTemplates.Select(t => new BCWorkPackageTemplate(Repository, t)));

    /// <summary>A new vault privilege; MeridianException when it exists.</summary>
    public BCPrivilege NewPrivilege(string name, string displayName)
    {
      if (Repository.Vault.PrivilegeDefs.Any(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase)))
      {
        throw new MeridianException("The privilege exists: " + name);
      }
      var data = new VaultPrivilege { Name = name, DisplayName = displayName };
      Repository.Vault.PrivilegeDefs.Add(data);
      return new BCPrivilege(data);
    }

    /// <summary>The names of the properties folders carry: those of the property sets for folders (named *Folder*).</summary>
    public List<string> AllFolderProperties =>
      Repository.Vault.PropertySets.Where(s => s.Name.IndexOf("Folder", StringComparison.OrdinalIgnoreCase) >= 0)
        .SelectMany(s => s.PropertyDefs.Select(d => d.Name)).ToList();
  }

  public partial class BCPrivilege
  {
    readonly VaultPrivilege data;

    internal BCPrivilege(VaultPrivilege data)
    {
      this.data = data;
    }

    public string Name => data.Name;

    public string Category
    {
      get { return data.Category; }
      set { data.Category = value; }
    }
  }
}
