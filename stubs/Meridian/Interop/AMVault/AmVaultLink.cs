// Stand-in for the host's COM object model (not the real product): a vault link.
namespace FenveTor.InnoCielo.Interop.AMVault
{
  public interface AmVaultLink : IAmVaultLink2
  {
  }
}
