// Stand-in for the host API (not the real product): the vault's folder types and the UI extensions
// registered in it (Remove deletes one from the vault).
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCEnvironment
  {
    public BCCollection<BCFolderType> FolderTypes =>
      new BCCollection<BCFolderType>(Repository.Vault.FolderTypes.Select(t => new BCFolderType(Repository, t)), t => t.Name);

    public BCCollection<BCComRef> UIExtensionRefs =>
      new BCCollection<BCComRef>(Repository.Vault.UIExtensions.Select(x => new BCComRef(Repository, x)), x => x.Name,
        removed: x => Repository.Vault.UIExtensions.Remove(x.Data));
  }
}
