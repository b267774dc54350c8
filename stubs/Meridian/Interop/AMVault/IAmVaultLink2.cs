// Stand-in for the host's COM object model (not the real product): a vault link that opens its vault after the client checks.
namespace FenveTor.InnoCielo.Interop.AMVault
{
  public interface IAmVaultLink2 : IAmVaultLink
  {
    object CreateVaultVsCheck(object reserved, int parentWindow, ref object result);
  }
}
