// Stand-in for the host API (not the real product): what extensions find in the vault's environment —
// work package templates and the properties folders carry.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class Vault
  {
    [XmlElement("WorkPackageTemplate")] public List<string> WorkPackageTemplates = new List<string>();
  }

}

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCEnvironment
  {
    public BCCollectionBase<BCWorkPackageTemplate> WorkPackageTemplates =>
      new BCCollectionBase<BCWorkPackageTemplate>(Repository.Vault.WorkPackageTemplates.Select(t => new BCWorkPackageTemplate(Repository, t)));

    /// <summary>The names of the properties folders carry: those of the property sets for folders (named *Folder*).</summary>
    public List<string> AllFolderProperties =>
      Repository.Vault.PropertySets.Where(s => s.Name.IndexOf("Folder", StringComparison.OrdinalIgnoreCase) >= 0)
        .SelectMany(s => s.PropertyDefs.Select(d => d.Name)).ToList();
  }

}
