// Stand-in for the host's COM object model (not the real product): names a vault of the stand-in and opens it.
// The stand-in's vaults are the vault files of this machine, so its machine name is "local", the code's own word
// for this machine; a vault link opens its vault through the data store (see AMDocumentRepositoryClass). The
// stand-in runs no client check before opening.
using System;
using System.Linq;
using FenveTor.InnoCielo.Interop.AMEdm;

namespace FenveTor.InnoCielo.Interop.AMVault
{
  public class AmVaultLinkClass : AmVaultLink
  {
    public const string ThisMachine = "local";

    public string MachineName { get; set; } = ThisMachine;
    public string DataStoreName { get; set; }
    public string VaultName { get; set; }
    public string VaultDisplayName { get; internal set; }
    public string WorkPackageDisplayName { get; internal set; }

    public object CreateVault(object reserved)
    {
      var repository = new AMDocumentRepositoryClass();
      object cookie = null;
      repository.OpenRepository(DataStoreName, VaultName, ref cookie, null, true, null, TRANSACTIONMODE.TM_PROTECTED, null);
      if (!string.IsNullOrEmpty(WorkPackageDisplayName))
      {
        object name = WorkPackageDisplayName;
        object id = ((AMWorkPackage)repository.SubWorkPackages.Item(ref name)).ID;
        repository.OpenRepositoryEx(DataStoreName, VaultName, ref cookie, ref id, true, null, TRANSACTIONMODE.TM_PROTECTED, null);
      }
      return repository;
    }

    public object CreateVaultVsCheck(object reserved, int parentWindow, ref object result)
    {
      return CreateVault(reserved);
    }
  }
}
