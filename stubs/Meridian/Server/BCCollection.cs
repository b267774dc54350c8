// Stand-in for the host API (not the real product): a collection looked up by name, whose Add and
// Remove change the vault.
using System;
using System.Collections.Generic;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCCollection<T> : BCCollectionBase<T>
  {
    readonly Func<T, string> key;
    readonly Action<T> added;
    readonly Action<T> removed;

    public BCCollection(IEnumerable<T> items, Func<T, string> key, Action<T> added = null, Action<T> removed = null) : base(items)
    {
      this.key = key;
      this.added = added;
      this.removed = removed;
    }

    /// <summary>The position of the item with this name (case ignored), or -1.</summary>
    public int IndexOf(string name)
    {
      return Items.FindIndex(item => string.Equals(key(item), name, StringComparison.OrdinalIgnoreCase));
    }

    public T this[string name]
    {
      get
      {
        var index = IndexOf(name);
        if (index < 0)
        {
          throw new MeridianException("'" + name + "' is not in the collection.");
        }
        return Items[index];
      }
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
