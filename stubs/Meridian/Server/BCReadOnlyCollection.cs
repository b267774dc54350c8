// Stand-in for the host API (not the real product): a read-only list, such as a query's result.
using System;
using System.Collections.Generic;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCReadOnlyCollection<T> : BCCollectionBase<T>
  {
    public BCReadOnlyCollection(IEnumerable<T> items, Func<T, object[]> row) : base(items)
    {
      Row = row;
    }
  }
}
