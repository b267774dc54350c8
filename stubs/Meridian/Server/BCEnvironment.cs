// Stand-in for the host API (not the real product): the vault's configuration: document, folder and
// reference types, property sets, stored property collections, navigation views and UI extensions.
using System;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCEnvironment : BCObject
  {
    public BCEnvironment(BCRepository repository) : base(repository) { }

    Vault Vault => Repository.Vault;

    static bool HasKey(string id, string name, string key) =>
      string.Equals(id, key, StringComparison.OrdinalIgnoreCase) || string.Equals(name, key, StringComparison.OrdinalIgnoreCase);

    public BCCollection<BCDocumentType> DocumentTypes =>
      new BCCollection<BCDocumentType>(Vault.DocumentTypes.Select(t => new BCDocumentType(Repository, t)), (t, key) => HasKey(t.ID, t.Name, key));

    public BCCollection<BCFolderType> FolderTypes =>
      new BCCollection<BCFolderType>(Vault.FolderTypes.Select(t => new BCFolderType(Repository, t)), (t, key) => HasKey(t.ID, t.Name, key));

    public BCCollection<BCDocRefType> DocRefTypes =>
      new BCCollection<BCDocRefType>(Vault.RefTypes.Select(t => new BCDocRefType(Repository, t)), t => t.Name);

    public BCCollection<BCPropertySet> PropertySets =>
      new BCCollection<BCPropertySet>(Repository.PropertySets.Select(s => new BCPropertySet(Repository, s)), s => s.Name);

    public BCCollection<BCStoredPropertyDefCollection> StoredPropertyDefCollections =>
      new BCCollection<BCStoredPropertyDefCollection>(Vault.StoredCollections.Select(c => new BCStoredPropertyDefCollection(Repository, c)), c => c.Name);

    public BCCollection<BCNavigationView> NavigationViews =>
      new BCCollection<BCNavigationView>(Vault.NavigationViews.Select(v => new BCNavigationView(Repository, v)), v => v.Name);

    /// <summary>The UI extensions registered in the vault; Remove deletes one from the vault.</summary>
    public BCCollection<BCComRef> UIExtensionRefs =>
      new BCCollection<BCComRef>(Vault.UIExtensions.Select(x => new BCComRef(Repository, x)), (x, key) => HasKey(x.ID, x.Name, key),
        x => Vault.UIExtensions.Remove(x.Data));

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
