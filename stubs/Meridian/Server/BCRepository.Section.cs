// Stand-in for the host API (not the real product): a repository over the vault a registration
// section stands for (the constructor the registrars reach by reflection).
using FenveTor.InnoCielo.Interop.AMEdm;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCRepository
  {
    internal BCRepository(IAMDocumentRepository repository, IComTracer tracer, bool ownsRepository)
      : this(((AMDocumentRepositoryClass)repository).Vault)
    {
    }
  }
}
