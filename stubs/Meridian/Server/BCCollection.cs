// Stand-in for the host API (not the real product): a list of vault objects looked up by ID or name,
// whose Add and Remove change the vault.
using System;
using System.Collections.Generic;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCCollection<T> : BCCollectionBase<T>
  {
    readonly Func<T, string, bool> hasKey;
    readonly Action<T> added;
    readonly Action<T> removed;

    public BCCollection(IEnumerable<T> items, Func<T, string> key, Action<T> added = null, Action<T> removed = null)
      : this(items, (item, name) => string.Equals(key(item), name, StringComparison.OrdinalIgnoreCase), removed)
    {
      this.added = added;
    }

    public BCCollection(IEnumerable<T> items, Func<T, string, bool> hasKey, Action<T> removed = null) : base(items)
    {
      this.hasKey = hasKey;
      this.removed = removed;
    }

    /// <summary>The position of the item with this ID or name (case ignored), or -1.</summary>
    public int IndexOf(string name)
    {
      return Items.FindIndex(item => hasKey(item, name));
    }

    public T this[string name]
    {
      get
      {
        T item;
        if (!TryGetValue(name, out item))
        {
          throw new KeyNotFoundException("'" + name + "' is not in the collection.");
        }
        return item;
      }
    }

    public bool TryGetValue(string name, out T item)
    {
      item = Items.FirstOrDefault(i => hasKey(i, name));
      return item != null;
    }

    public void Add(T item)
    {
      if (added == null)
      {
        throw new MeridianException("The collection is read-only.");
      }
      added(item);
      Items.Add(item);
    }

    /// <summary>Removes the item with that ID or name from the vault.</summary>
    public void Remove(string name)
    {
      var item = this[name];
      if (removed == null)
      {
        throw new MeridianException("The collection is read-only.");
      }
      removed(item);
      Items.Remove(item);
    }
  }
}
