// Stand-in for the host API (not the real product): a document's type.
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCDocument
  {
    public BCDocumentType DocumentType
    {
      get
      {
        var type = Repository.Vault.DocumentTypes.FirstOrDefault(t => t.Name == Data.Type || t.Id == Data.Type) ?? new VaultType { Name = Data.Type };
        return new BCDocumentType(Repository, type);
      }
    }
  }
}
