// Stand-in for the host API (not the real product): the vault's configuration (types, extensions).
using System;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCEnvironment : BCObject
  {
    public BCEnvironment(BCRepository repository) : base(repository) { }

    static bool HasKey(string id, string name, string key) =>
      string.Equals(id, key, StringComparison.OrdinalIgnoreCase) || string.Equals(name, key, StringComparison.OrdinalIgnoreCase);

    public BCCollection<BCDocumentType> DocumentTypes =>
      new BCCollection<BCDocumentType>(Repository.Vault.DocumentTypes.Select(t => new BCDocumentType(Repository, t)), (t, key) => HasKey(t.ID, t.Name, key));

    public BCCollection<BCFolderType> FolderTypes =>
      new BCCollection<BCFolderType>(Repository.Vault.FolderTypes.Select(t => new BCFolderType(Repository, t)), (t, key) => HasKey(t.ID, t.Name, key));

    /// <summary>The UI extensions registered in the vault; Remove deletes one from the vault.</summary>
    public BCCollection<BCComRef> UIExtensionRefs =>
      new BCCollection<BCComRef>(Repository.Vault.UIExtensions.Select(x => new BCComRef(Repository, x)), (x, key) => HasKey(x.ID, x.Name, key),
        x => Repository.Vault.UIExtensions.Remove(x.Data));
  }
}
