// Stand-in for the host's COM object model (not the real product): a list of vault items, looked up by index
// or by name or display name (ignoring case); an unknown key throws as the host does.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  class AMTableViewCollectionObject : AMTableViewCollection, AMTableViewROCollection
  {
    readonly List<Tuple<string, string, object>> items;

    internal AMTableViewCollectionObject(IEnumerable<Tuple<string, string, object>> items)
    {
      this.items = items.ToList();
    }

    internal static Tuple<string, string, object> Entry(string name, string displayName, object item)
    {
      return Tuple.Create(name, displayName, item);
    }

    public int Count()
    {
      return items.Count;
    }

    public object Item(ref object key)
    {
      if (key is int)
      {
        return items[(int)key].Item3;
      }
      var name = Convert.ToString(key);
      var found = items.FirstOrDefault(i => string.Equals(i.Item1, name, StringComparison.OrdinalIgnoreCase))
                  ?? items.FirstOrDefault(i => string.Equals(i.Item2, name, StringComparison.OrdinalIgnoreCase));
      if (found == null)
      {
        throw new COMException("No item " + name + ".", AMDocumentRepositoryClass.NotFound);
      }
      return found.Item3;
    }
  }
}
