// Stand-in for the host's scripting API (not the real product): a query over a vault table. Results are
// (column, row) arrays; an empty result has no rows.
using System;
using System.Collections.Generic;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSQuery : IDisposable
  {
    internal readonly Vault Vault;
    internal readonly string TableName;

    internal BCSQuery(Vault vault, string tableName)
    {
      Vault = vault;
      TableName = tableName;
      Vault.Table(tableName);
    }

    internal VaultTable Data => Vault.Table(TableName);

    /// <summary>The rows whose key columns equal the values; the result columns (all when none are given),
    /// optionally distinct and ordered by the given columns.</summary>
    public object GetValues(object keyColumns = null, object keyValues = null, object resultColumns = null, object distinct = null, object orderBy = null)
    {
      var table = Data;
      var rows = Matching(table, Names(keyColumns), Values(keyValues)).ToList();
      var columns = Names(resultColumns);
      return Result(table, rows, columns.Length == 0 ? table.Columns.Select(c => c.Name).ToArray() : columns,
        distinct != null && Convert.ToBoolean(distinct), Names(orderBy));
    }

    /// <summary>SELECT fields (comma separated) WHERE a condition with ? placeholders filled from the parameters.</summary>
    public object Select(string fields, string where, object orderBy, object groupBy, object having, object parameters)
    {
      var table = Data;
      var condition = TableWhere.Parse(table, where, Values(parameters));
      var rows = table.Rows.Where(r => condition(r)).ToList();
      return Result(table, rows, fields.Split(',').Select(f => f.Trim()).ToArray(), false, Names(orderBy));
    }

    internal static IEnumerable<VaultRow> Matching(VaultTable table, string[] columns, object[] values)
    {
      var indexes = columns.Select(table.ColumnIndex).ToArray();
      return table.Rows.Where(r => indexes.Select((c, i) => table.Compare(r, c, values[i]) == 0).All(m => m)).ToList();
    }

    static object[,] Result(VaultTable table, List<VaultRow> rows, string[] columns, bool distinct, string[] orderBy)
    {
      var indexes = columns.Select(table.ColumnIndex).ToArray();
      IEnumerable<VaultRow> ordered = rows;
      foreach (var o in orderBy.Reverse())
      {
        var oi = table.ColumnIndex(o);
        ordered = ordered.OrderBy(r => r, Comparer<VaultRow>.Create((a, b) => table.Compare(a, oi, table.Get(b, oi))));
      }
      var cells = ordered.Select(r => indexes.Select(i => table.Get(r, i)).ToArray()).ToList();
      if (distinct)
      {
        cells = cells.GroupBy(c => string.Join("\u0001", c.Select(v => v.ToString()))).Select(g => g.First()).ToList();
      }
      var result = new object[indexes.Length, cells.Count];
      for (var r = 0; r < cells.Count; r++)
      {
        for (var c = 0; c < indexes.Length; c++)
        {
          result[c, r] = cells[r][c];
        }
      }
      return result;
    }

    internal static string[] Names(object names)
    {
      if (names == null || names is DBNull)
      {
        return new string[0];
      }
      if (names is string s)
      {
        return new[] { s };
      }
      return ((System.Collections.IEnumerable)names).Cast<object>().Select(n => n.ToString()).ToArray();
    }

    internal static object[] Values(object values)
    {
      if (values == null)
      {
        return new object[0];
      }
      if (values is Array a && !(values is byte[]))
      {
        return a.Cast<object>().ToArray();
      }
      return new[] { values };
    }

    public bool IsDisposed { get; private set; }

    public void Dispose()
    {
      IsDisposed = true;
    }
  }
}
