// Stand-in for the host's COM object model (not the real product): a document type or reference type of the
// stand-in vault. The vault keeps a type's name and display name only; flags it does not keep are accepted and
// dropped, and every type has the default availability.
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  class AMTypeObject : AMDocumentType, AMDocRefType, IAMDocumentType5
  {
    readonly VaultType data;

    internal AMTypeObject(VaultType data)
    {
      this.data = data;
    }

    public string Name
    {
      get { return data.Name; }
    }

    public string DisplayName
    {
      get { return data.DisplayName ?? data.Name; }
      set { data.DisplayName = value; }
    }

    public DOCUMENT_TYPE_AVAILABILITY Availability
    {
      get { return 0; }
    }

    public bool CopyWithParent
    {
      set { }
    }

    public bool SetByHand
    {
      set { }
    }
  }
}
