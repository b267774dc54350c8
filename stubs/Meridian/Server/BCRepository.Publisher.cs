// Stand-in for the host API (not the real product): the repository's COM object.
using FenveTor.InnoCielo.Interop.AMEdm;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCRepository
  {
    public object UnderlyingObject => new AMDocumentRepositoryClass(Vault);
  }
}
