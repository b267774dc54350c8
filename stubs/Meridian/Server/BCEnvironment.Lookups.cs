// Stand-in for the host API (not the real product): a document or reference type by its ID.
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCEnvironment
  {
    public BCDocumentType GetDocumentType(string id) => DocumentTypes[id];

    public BCDocRefType GetDocRefType(string id)
    {
      var type = Repository.Vault.RefTypes.FirstOrDefault(t => t.Id == id || t.Name == id) ?? throw new MeridianException("No reference type " + id + ".");
      return new BCDocRefType(Repository, type);
    }
  }
}
