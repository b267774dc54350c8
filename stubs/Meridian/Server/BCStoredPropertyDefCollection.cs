// Stand-in for the host API (not the real product): a stored, ordered collection of property
// definitions; adding and removing change the vault.
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCStoredPropertyDefCollection : BCObject
  {
    internal readonly VaultStoredCollection Data;

    public BCStoredPropertyDefCollection(BCRepository repository, VaultStoredCollection data) : base(repository) { Data = data; }

    public string Name => Data.Name;

    /// <summary>The definitions in stored order; names the vault no longer defines are left out.</summary>
    public BCCollection<BCPropertyDef> PropertyDefs =>
      new BCCollection<BCPropertyDef>(Data.Properties.Select(Repository.NewPropertyDef).Where(d => d != null).ToList(), d => d.Name,
        d => Data.Properties.Add(d.FullName), d => Data.Properties.Remove(d.FullName));
  }
}
