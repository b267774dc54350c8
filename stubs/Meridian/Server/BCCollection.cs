// Stand-in for the host API (not the real product): a list of vault objects that can be looked up by
// ID or name and removed from the vault.
using System;
using System.Collections.Generic;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCCollection<T> : BCCollectionBase<T>
  {
    readonly Func<T, string, bool> hasKey;
    readonly Action<T> remove;

    public BCCollection(IEnumerable<T> items, Func<T, string, bool> hasKey, Action<T> remove = null) : base(items)
    {
      this.hasKey = hasKey;
      this.remove = remove;
    }

    public T this[string key]
    {
      get
      {
        T item;
        if (!TryGetValue(key, out item))
        {
          throw new KeyNotFoundException(key);
        }
        return item;
      }
    }

    public bool TryGetValue(string key, out T item)
    {
      item = Items.FirstOrDefault(i => hasKey(i, key));
      return item != null;
    }

    /// <summary>Removes the item with that ID or name from the vault.</summary>
    public void Remove(string key)
    {
      var item = this[key];
      remove(item);
      Items.Remove(item);
    }
  }
}
