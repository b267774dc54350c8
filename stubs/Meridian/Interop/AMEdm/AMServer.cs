// Stand-in for the host's COM interop (not the real product): the server a stand-in vault is on (this
// machine) and the publishing server the vault names (Vault.HyperionServerAddress).
using System;
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public partial class AMServer : IAMServer11
  {
    readonly Vault vault;

    public AMServer(Vault vault)
    {
      this.vault = vault;
    }

    public string Address => Environment.MachineName;

    public string HyperionServerAddress => vault.HyperionServerAddress;
  }
}
