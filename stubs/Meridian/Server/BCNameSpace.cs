// Stand-in for the host API (not the real product): the client's namespace of vaults; it finds the
// vault document a local copy belongs to (see Client/LocalWorkspace.cs).
using System;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCNameSpace : IDisposable
  {
    /// <summary>The document whose local copy the path is; the repository is opened when none is given.</summary>
    public BCDocument DocumentFromPath(string path, ref BCRepository repository)
    {
      var place = Client.LocalWorkspace.Find(path);
      if (place.Item1 == null)
      {
        throw new MeridianException("The file " + path + " is not in the local workspace of a vault.");
      }
      if (repository == null)
      {
        repository = BCRepository.Open(place.Item1);
      }
      var repo = repository;
      var data = repo.Vault.Documents.FirstOrDefault(d => string.Equals(new BCDocument(repo, d).Path, place.Item2, StringComparison.OrdinalIgnoreCase));
      if (data == null)
      {
        throw new MeridianException("The vault has no document " + place.Item2 + ".");
      }
      return new BCDocument(repo, data);
    }

    public void Dispose() { }
  }
}
