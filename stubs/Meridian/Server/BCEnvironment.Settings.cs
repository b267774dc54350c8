// Stand-in for the host API (not the real product): the settings pages' reads of the environment and
// the repository: all document properties, the users' work lists, reference-type flags and view names.
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCEnvironment
  {
    public BCReadOnlyCollection<BCPropertyDef> AllDocumentProperties =>
      new BCReadOnlyCollection<BCPropertyDef>(Repository.PropertySets.SelectMany(s => s.PropertyDefs.Select(d => new BCPropertyDef(Repository, s, d))), d => new object[] { d.FullName });
  }

  public partial class BCRepository
  {
    public BCWorkLists WorkLists => new BCWorkLists(Vault.Users.Select(u => new BCWorkList(u)));
  }

  public partial class BCDocRefType
  {
    public DocRefTypeFlags TypeOfRefType
    {
      get { return (DocRefTypeFlags)Data.Flags; }
      set { Data.Flags = (int)value; }
    }
  }

  /// <summary>The stand-in's views have one name, shown as is.</summary>
  public partial class BCNavigationView
  {
    public string DisplayName => Data.Name;
  }
}
