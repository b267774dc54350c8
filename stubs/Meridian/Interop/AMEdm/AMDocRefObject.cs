// Stand-in for the host's COM object model (not the real product): a reference of the stand-in vault. The
// vault keeps no name of its own for a reference: it shows its target's name.
using System.Linq;
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  class AMDocRefObject : AMDocRef
  {
    readonly Vault vault;
    readonly VaultReference data;

    internal AMDocRefObject(Vault vault, VaultReference data)
    {
      this.vault = vault;
      this.data = data;
    }

    public string ID
    {
      get { return data.Id; }
    }

    public string DisplayName
    {
      get { return vault.FindObject(data.Destination)?.Name; }
      set { }
    }
  }
}
