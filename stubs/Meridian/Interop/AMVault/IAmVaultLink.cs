// Stand-in for the host's COM object model (not the real product): names a vault: machine, data store, vault and work area.
namespace FenveTor.InnoCielo.Interop.AMVault
{
  public interface IAmVaultLink
  {
    string MachineName { get; set; }
    string DataStoreName { get; set; }
    string VaultName { get; set; }
    string VaultDisplayName { get; }
    string WorkPackageDisplayName { get; }
    object CreateVault(object reserved);
  }
}
