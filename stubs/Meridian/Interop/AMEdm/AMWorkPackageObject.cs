// Stand-in for the host's COM object model (not the real product): a work area of the stand-in vault.
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  class AMWorkPackageObject : AMWorkPackage
  {
    readonly VaultType data;

    internal AMWorkPackageObject(VaultType data)
    {
      this.data = data;
    }

    public object ID
    {
      get { return data.Id ?? data.Name; }
    }
  }
}
