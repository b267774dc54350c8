// Stand-in for the host's COM object model (not the real product): sets property values of a document of the
// stand-in vault. A value is taken only for a property the vault defines (Set.Name); ApplyPropertyValues writes
// the values taken, RefreshPropertyValues drops them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using FenveTor.InnoCielo.Interop.AMEdm;

namespace FenveTor.InnoCielo.Interop.AMOm
{
  public class AMDataSourceClass
  {
    readonly Dictionary<string, string> values = new Dictionary<string, string>();

    public object Object { get; set; }

    AMDocumentObject Document
    {
      get { return (AMDocumentObject)Object; }
    }

    public void set_PropertyValue(string name, ref object value)
    {
      var parts = name.Split(new[] { '.' }, 2);
      var vault = Document.Repository.Opened;
      if (parts.Length < 2 || !vault.PropertySets.Any(s => string.Equals(s.Name, parts[0], StringComparison.OrdinalIgnoreCase)
            && s.PropertyDefs.Any(d => string.Equals(d.Name, parts[1], StringComparison.OrdinalIgnoreCase))))
      {
        throw new COMException("No property " + name + " is defined.", AMDocumentRepositoryClass.NotFound);
      }
      values[name] = value is IEnumerable && !(value is string)
        ? string.Join("\n", ((IEnumerable)value).Cast<object>().Select(v => Convert.ToString(v, CultureInfo.InvariantCulture)))
        : value is DateTime ? ((DateTime)value).ToString("s", CultureInfo.InvariantCulture) : Convert.ToString(value, CultureInfo.InvariantCulture);
    }

    public void ApplyPropertyValues()
    {
      foreach (var value in values)
      {
        Document.Data.SetProperty(value.Key, value.Value);
      }
      values.Clear();
    }

    public void RefreshPropertyValues()
    {
      values.Clear();
    }
  }
}
