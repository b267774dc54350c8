// Stand-in for the host's COM object model (not the real product): the values of one property set of a
// document of the stand-in vault; a value set here is written to the document.
using System;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  class AMPropertyCollectionObject : AMPropertyCollection
  {
    readonly VaultObject document;
    readonly string prefix;

    internal AMPropertyCollectionObject(VaultObject document, string propertySet)
    {
      this.document = document;
      prefix = propertySet + ".";
    }

    VaultProperty[] Values
    {
      get { return document.Properties.Where(p => p.Name.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)).ToArray(); }
    }

    public int Count
    {
      get { return Values.Length; }
    }

    public AMProperty Item(int index)
    {
      return new Property(Values[index], prefix);
    }

    public AMProperty Get(string name)
    {
      var value = document.Properties.FirstOrDefault(p => string.Equals(p.Name, prefix + name, StringComparison.OrdinalIgnoreCase));
      if (value == null)
      {
        throw new COMException("No property " + prefix + name + ".", AMDocumentRepositoryClass.NotFound);
      }
      return new Property(value, prefix);
    }

    class Property : AMProperty
    {
      readonly VaultProperty data;
      readonly string prefix;

      internal Property(VaultProperty data, string prefix)
      {
        this.data = data;
        this.prefix = prefix;
      }

      public string Name
      {
        get { return data.Name.Substring(prefix.Length); }
      }

      public object Value
      {
        get { return data.Value; }
        set { data.Value = Convert.ToString(value, CultureInfo.InvariantCulture); }
      }
    }
  }
}
