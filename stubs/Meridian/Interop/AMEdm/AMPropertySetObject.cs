// Stand-in for the host's COM object model (not the real product): a property set of the stand-in vault.
using System;
using System.Linq;
using System.Runtime.InteropServices;
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  class AMPropertySetObject : AMPropertySet
  {
    readonly Vault vault;
    readonly VaultPropertySet data;

    internal AMPropertySetObject(Vault vault, VaultPropertySet data)
    {
      this.vault = vault;
      this.data = data;
    }

    public AMTableViewCollection PropertyDefs
    {
      get { return new AMTableViewCollectionObject(data.PropertyDefs.Select(d => AMTableViewCollectionObject.Entry(d.Name, d.DisplayName, new AMPropertyDefObject(d)))); }
    }

    public AMPropertyDef GetPropertyDefWithName(string name)
    {
      object key = name;
      return (AMPropertyDef)PropertyDefs.Item(ref key);
    }

    public AMPropertyDef NewPropertyDef(string name, AMPROPERTYEFFECTIVITYTYPES effectivity)
    {
      if (data.PropertyDefs.Any(d => string.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase)))
      {
        throw new COMException("A property named " + name + " exists already in " + data.Name + ".");
      }
      var def = new VaultPropertyDef { Name = name, DisplayName = name };
      data.PropertyDefs.Add(def);
      return new AMPropertyDefObject(def);
    }
  }
}
