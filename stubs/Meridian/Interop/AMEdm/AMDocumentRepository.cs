// Stand-in for the host's COM interop (not the real product): one stand-in vault as a section's host.
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public partial class AMDocumentRepository : IAMDocumentRepository
  {
    public AMDocumentRepository(Vault vault)
    {
      Vault = vault;
    }

    public Vault Vault { get; private set; }
  }
}
