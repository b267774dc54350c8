// Stand-in for the host API (not the real product): the subfolders and documents of a folder.
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCFolder
  {
    public BCCollectionBase<BCFSObject> Elements(FSObjectKind kinds)
    {
      var folders = kinds.HasFlag(FSObjectKind.fsoSubFolder) ? Repository.Vault.Folders.Where(f => f.Parent == ID) : Enumerable.Empty<VaultObject>();
      var documents = kinds.HasFlag(FSObjectKind.fsoDocument) ? Repository.Vault.Documents.Where(d => d.Parent == ID) : Enumerable.Empty<VaultObject>();
      return new BCCollectionBase<BCFSObject>(folders.Select(f => (BCFSObject)new BCFolder(Repository, f)).Concat(documents.Select(d => new BCDocument(Repository, d))));
    }
  }
}
