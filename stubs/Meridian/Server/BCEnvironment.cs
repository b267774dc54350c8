// Stand-in for the host API (not the real product): the vault's configuration: document and
// reference types, property sets, stored property collections and navigation views.
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCEnvironment : BCObject
  {
    public BCEnvironment(BCRepository repository) : base(repository) { }

    Vault Vault => Repository.Vault;

    public BCCollection<BCDocumentType> DocumentTypes =>
      new BCCollection<BCDocumentType>(Vault.DocumentTypes.Select(t => new BCDocumentType(Repository, t)), t => t.Name);

    public BCCollection<BCDocRefType> DocRefTypes =>
      new BCCollection<BCDocRefType>(Vault.RefTypes.Select(t => new BCDocRefType(Repository, t)), t => t.Name);

    public BCCollection<BCPropertySet> PropertySets =>
      new BCCollection<BCPropertySet>(Repository.PropertySets.Select(s => new BCPropertySet(Repository, s)), s => s.Name);

    public BCCollection<BCStoredPropertyDefCollection> StoredPropertyDefCollections =>
      new BCCollection<BCStoredPropertyDefCollection>(Vault.StoredCollections.Select(c => new BCStoredPropertyDefCollection(Repository, c)), c => c.Name);

    public BCCollection<BCNavigationView> NavigationViews =>
      new BCCollection<BCNavigationView>(Vault.NavigationViews.Select(v => new BCNavigationView(Repository, v)), v => v.Name);

    public BCPropertySet NewPropertySet(string name)
    {
      var set = new VaultPropertySet { Name = name };
      Vault.PropertySets.Add(set);
      return new BCPropertySet(Repository, set);
    }

    public BCStoredPropertyDefCollection NewStoredPropertyDefCollection(string name)
    {
      var collection = new VaultStoredCollection { Name = name };
      Vault.StoredCollections.Add(collection);
      return new BCStoredPropertyDefCollection(Repository, collection);
    }
  }
}
