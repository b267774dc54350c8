// Stand-in for the host's scripting API (not the real product): a vault table that can be changed. The
// vault file is written after every change, as the host's database keeps it at once.
using System;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSTable : BCSQuery
  {
    internal BCSTable(Vault vault, string tableName) : base(vault, tableName) { }

    public void AddValues(object columns, object values)
    {
      var table = Data;
      var names = Names(columns);
      var vals = Values(values);
      var row = table.AddRow();
      for (var i = 0; i < names.Length; i++)
      {
        table.Set(row, table.ColumnIndex(names[i]), vals[i]);
      }
      Save();
    }

    public int UpdateValues(object keyColumns, object keyValues, object columns, object values)
    {
      var table = Data;
      var rows = Matching(table, Names(keyColumns), Values(keyValues)).ToList();
      Set(table, rows, Names(columns), Values(values));
      return rows.Count;
    }

    public int DeleteValues(object keyColumns, object keyValues)
    {
      var table = Data;
      var rows = Matching(table, Names(keyColumns), Values(keyValues)).ToList();
      table.Rows.RemoveAll(rows.Contains);
      Save();
      return rows.Count;
    }

    /// <summary>UPDATE the rows WHERE a condition with ? placeholders filled from the parameters.</summary>
    public int Update(string where, object parameters, object columns, object values)
    {
      var table = Data;
      var condition = TableWhere.Parse(table, where, Values(parameters));
      var rows = table.Rows.Where(r => condition(r)).ToList();
      Set(table, rows, Names(columns), Values(values));
      return rows.Count;
    }

    /// <summary>(info, column): info 0 is the column name, 1 its type.</summary>
    public object[,] ColumnsInfo
    {
      get
      {
        var table = Data;
        var info = new object[2, table.Columns.Count];
        for (var i = 0; i < table.Columns.Count; i++)
        {
          info[(int)SColumnInfo.Name, i] = table.Columns[i].Name;
          info[(int)SColumnInfo.Type, i] = table.Columns[i].Type;
        }
        return info;
      }
    }

    void Set(VaultTable table, System.Collections.Generic.List<VaultRow> rows, string[] names, object[] vals)
    {
      foreach (var row in rows)
      {
        for (var i = 0; i < names.Length; i++)
        {
          table.Set(row, table.ColumnIndex(names[i]), vals[i]);
        }
      }
      Save();
    }

    void Save()
    {
      if (Vault.FilePath != null)
      {
        Vault.Save();
      }
    }
  }

  public enum SColumnInfo
  {
    Name = 0,
    Type = 1,
  }
}
