// Stand-in for the host's COM object model (not the real product): a property definition of the stand-in
// vault; its type is kept as the vault's type text ("Text" for a string).
using System;
using FenveTor.InnoCielo.Interop.AMOm;
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  class AMPropertyDefObject : AMPropertyDef
  {
    readonly VaultPropertyDef data;

    internal AMPropertyDefObject(VaultPropertyDef data)
    {
      this.data = data;
    }

    public string Name
    {
      get { return data.Name; }
    }

    public AMPROPERTYTYPES Type
    {
      get
      {
        AMPROPERTYTYPES type;
        return Enum.TryParse(data.Type, out type) ? type : AMPROPERTYTYPES.AMPROPERTYTYPE_STR;
      }
      set { data.Type = value == AMPROPERTYTYPES.AMPROPERTYTYPE_STR ? "Text" : value.ToString(); }
    }
  }
}
