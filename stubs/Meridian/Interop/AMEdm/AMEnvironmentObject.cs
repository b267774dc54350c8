// Stand-in for the host's COM object model (not the real product): the environment of the stand-in vault,
// that is its document types, reference types and property sets.
using System;
using System.Linq;
using System.Runtime.InteropServices;
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  class AMEnvironmentObject : AMEDMEnvironment
  {
    readonly AMDocumentRepositoryClass repository;

    internal AMEnvironmentObject(AMDocumentRepositoryClass repository)
    {
      this.repository = repository;
    }

    Vault Vault
    {
      get { return repository.Opened; }
    }

    public AMTableViewCollection DocumentTypes
    {
      get { return new AMTableViewCollectionObject(Vault.DocumentTypes.Select(t => AMTableViewCollectionObject.Entry(t.Name, t.DisplayName, new AMTypeObject(t)))); }
    }

    public AMTableViewCollection DocRefTypes
    {
      get { return new AMTableViewCollectionObject(Vault.RefTypes.Select(t => AMTableViewCollectionObject.Entry(t.Name, t.DisplayName, new AMTypeObject(t)))); }
    }

    public AMTableViewCollection PropertySets
    {
      get { return new AMTableViewCollectionObject(Vault.PropertySets.Select(s => AMTableViewCollectionObject.Entry(s.Name, s.DisplayName, new AMPropertySetObject(Vault, s)))); }
    }

    /// <summary>Every property definition, by its full name Set.Name or by its own name.</summary>
    public AMTableViewROCollection AllDocumentProperties
    {
      get
      {
        return new AMTableViewCollectionObject(Vault.PropertySets.SelectMany(s => s.PropertyDefs.Select(d =>
          AMTableViewCollectionObject.Entry(s.Name + "." + d.Name, d.Name, new AMPropertyDefObject(d)))));
      }
    }

    public AMDocumentType NewDocumentType(string name)
    {
      return new AMTypeObject(Add(Vault.DocumentTypes, name, "DT"));
    }

    public AMDocRefType NewDocRefType(string name)
    {
      return new AMTypeObject(Add(Vault.RefTypes, name, "RT"));
    }

    VaultType Add(System.Collections.Generic.List<VaultType> types, string name, string prefix)
    {
      if (types.Any(t => string.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase)))
      {
        throw new COMException("A type named " + name + " exists already.");
      }
      var type = new VaultType { Id = Vault.NewId(prefix), Name = name, DisplayName = name };
      types.Add(type);
      return type;
    }

    public AMPropertySet NewPropertySet(string name)
    {
      if (Vault.PropertySets.Any(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)))
      {
        throw new COMException("A property set named " + name + " exists already.");
      }
      var set = new VaultPropertySet { Name = name, DisplayName = name };
      Vault.PropertySets.Add(set);
      return new AMPropertySetObject(Vault, set);
    }
  }
}
