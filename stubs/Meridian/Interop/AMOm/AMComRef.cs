// Stand-in for the host's COM interop (not the real product): a UI extension entry of the meta-store.
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMOm
{
  public partial class AMComRef
  {
    internal readonly VaultUIExtension Data;

    internal AMComRef(VaultUIExtension data)
    {
      Data = data;
    }

    public string CLSID { get { return Data.Clsid; } set { Data.Clsid = value; } }

    public COMREF_FLAGS Flags { get { return (COMREF_FLAGS)Data.Flags; } set { Data.Flags = (int)value; } }
  }
}
