// Stand-in for the host API (not the real product): a collection's items as rows of column values.
using System;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCCollectionBase<T>
  {
    /// <summary>The column values of one item; set by whoever makes the collection.</summary>
    internal Func<T, object[]> Row = item => new object[] { item };

    public bool CacheResults { get; set; }

    public int RowCount => Count;

    public int ColumnCount => Count == 0 ? 0 : Row(Items[0]).Length;

    /// <summary>count rows from first (count -1: to the end), each an object[] of column values.</summary>
    public object[][] GetMultipleRowColumns(int first, int count)
    {
      return Items.Skip(first).Take(count < 0 ? Count : count).Select(Row).ToArray();
    }
  }
}
