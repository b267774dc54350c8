// Stand-in for the host's vault server (not the real product): the vault tables that vault scripts and
// extensions read and write (Vault.Table(name)), the vault's script arguments of the running session, and
// the vault script functions kept as data.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class Vault
  {
    [XmlElement("Table")] public List<VaultTable> Tables = new List<VaultTable>();

    /// <summary>The vault's script functions whose result is a plain value (settings scripts).</summary>
    [XmlElement("ScriptFunction")] public List<VaultScriptFunction> ScriptFunctions = new List<VaultScriptFunction>();

    /// <summary>The vault arguments of the running session (Vault.Arguments in scripts); not saved.</summary>
    [XmlIgnore] public readonly Dictionary<string, object> Arguments = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

    /// <summary>The table; a table the vault lacks raises ArgumentException, as the host does.</summary>
    public VaultTable Table(string name)
    {
      MergeTables();
      return Tables.FirstOrDefault(t => string.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase))
        ?? throw new ArgumentException("Table not found: " + name, nameof(name));
    }

    /// <summary>The rows of the file's tables as this vault last read or wrote them; a transaction's rollback
    /// sets them back, and the file is then read again.</summary>
    internal Dictionary<string, List<string>> TablesOnFile
    {
      get { return tablesOnFile; }
      set { tablesOnFile = value; textOnFile = null; }
    }

    Dictionary<string, List<string>> tablesOnFile = new Dictionary<string, List<string>>(StringComparer.OrdinalIgnoreCase);
    string textOnFile;

    void KeepTables(Vault onFile, string text)
    {
      tablesOnFile = onFile.Tables.ToDictionary(t => t.Name, t => t.Rows.Select(Key).ToList(), StringComparer.OrdinalIgnoreCase);
      textOnFile = text;
    }

    static string Key(VaultRow row) => string.Join("\u0001", row.Values.Select(v => v ?? "\u0002")).TrimEnd('\u0001', '\u0002');

    /// <summary>The vault tables are the vault database's, shared by every program that has the vault open: the
    /// rows another program added to the file since this vault last read or wrote it are added here, those it
    /// removed are removed, and this vault's own changes stay.</summary>
    void MergeTables()
    {
      var text = FilePath != null && System.IO.File.Exists(FilePath) ? System.IO.File.ReadAllText(FilePath) : null;
      if (text == null || text == textOnFile)
      {
        return;
      }
      var onFile = (Vault)serializer.Deserialize(new System.IO.StringReader(text));
      foreach (var theirs in onFile.Tables)
      {
        var mine = Tables.FirstOrDefault(t => string.Equals(t.Name, theirs.Name, StringComparison.OrdinalIgnoreCase));
        if (mine == null)
        {
          Tables.Add(theirs);
          continue;
        }
        var known = tablesOnFile.TryGetValue(theirs.Name, out var rows) ? rows.ToList() : new List<string>();
        mine.Rows.AddRange(theirs.Rows.Where(r => !known.Remove(Key(r))));
        foreach (var removed in known)
        {
          mine.Rows.Remove(mine.Rows.FirstOrDefault(r => Key(r) == removed));
        }
      }
      KeepTables(onFile, text);
    }
  }

  public partial class VaultUser
  {
    [XmlAttribute] public string Email;
  }

  public partial class VaultObject
  {
    /// <summary>A folder that is a project (its definition's name).</summary>
    [XmlAttribute] public string ProjectDefinition;

    [XmlIgnore] public bool IsProject => !string.IsNullOrEmpty(ProjectDefinition);
  }

  public class VaultScriptFunction
  {
    [XmlAttribute] public string Name;
    [XmlText] public string Value;
  }

  public class VaultTable
  {
    [XmlAttribute] public string Name;
    [XmlElement("Column")] public List<VaultColumn> Columns = new List<VaultColumn>();
    [XmlElement("Row")] public List<VaultRow> Rows = new List<VaultRow>();

    public VaultTable() { }

    /// <summary>A table with columns given as "Name:Type" (String, Integer, Double, Boolean, Date); the type defaults to String.</summary>
    public VaultTable(string name, params string[] columns)
    {
      Name = name;
      foreach (var c in columns)
      {
        var parts = c.Split(':');
        Columns.Add(new VaultColumn { Name = parts[0], Type = parts.Length > 1 ? parts[1] : "String" });
      }
    }

    public int ColumnIndex(string name)
    {
      var bare = name.Trim().Trim('[', ']');
      var i = Columns.FindIndex(c => string.Equals(c.Name, bare, StringComparison.OrdinalIgnoreCase));
      if (i < 0)
      {
        throw new ArgumentException(string.Format("Column '{0}' not found in table '{1}'", bare, Name));
      }
      return i;
    }

    /// <summary>The cell as a typed value; an empty cell is DBNull.</summary>
    public object Get(VaultRow row, int column)
    {
      var text = column < row.Values.Count ? row.Values[column] : null;
      if (text == null)
      {
        return DBNull.Value;
      }
      switch (Columns[column].Type)
      {
        case "Integer": return int.Parse(text, CultureInfo.InvariantCulture);
        case "Double": return double.Parse(text, CultureInfo.InvariantCulture);
        case "Boolean": return bool.Parse(text);
        case "Date": return DateTime.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
        default: return text;
      }
    }

    public void Set(VaultRow row, int column, object value)
    {
      while (row.Values.Count < Columns.Count)
      {
        row.Values.Add(null);
      }
      row.Values[column] = ToText(Columns[column].Type, value);
    }

    static string ToText(string type, object value)
    {
      if (value == null || value is DBNull)
      {
        return null;
      }
      switch (type)
      {
        case "Integer": return Convert.ToInt32(value, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture);
        case "Double": return Convert.ToDouble(value is DateTime d ? d.ToOADate() : value, CultureInfo.InvariantCulture).ToString("R", CultureInfo.InvariantCulture);
        case "Boolean": return ToBoolean(value).ToString();
        case "Date": return ToDate(value).ToString("o", CultureInfo.InvariantCulture);
        default: return Convert.ToString(value, CultureInfo.InvariantCulture);
      }
    }

    static bool ToBoolean(object value)
    {
      if (value is string s)
      {
        return bool.TryParse(s, out var b) ? b : Convert.ToDouble(s, CultureInfo.InvariantCulture) != 0;
      }
      return Convert.ToDouble(value, CultureInfo.InvariantCulture) != 0;
    }

    static DateTime ToDate(object value)
    {
      if (value is DateTime d)
      {
        return d;
      }
      if (value is string s)
      {
        return DateTime.Parse(s, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
      }
      return DateTime.FromOADate(Convert.ToDouble(value, CultureInfo.InvariantCulture));
    }

    /// <summary>Compares a cell with a value the way the vault's database does: booleans as -1/0 or True/False,
    /// dates with dates or OA dates, text without regard to case. Less than zero, zero or more.</summary>
    public int Compare(VaultRow row, int column, object value)
    {
      var cell = Get(row, column);
      if (cell is DBNull || value == null || value is DBNull)
      {
        return (cell is DBNull ? 0 : 1) - (value == null || value is DBNull ? 0 : 1);
      }
      switch (Columns[column].Type)
      {
        case "Integer":
        case "Double": return Convert.ToDouble(cell).CompareTo(Convert.ToDouble(value is DateTime d ? d.ToOADate() : value, CultureInfo.InvariantCulture));
        case "Boolean": return ((bool)cell).CompareTo(ToBoolean(value));
        case "Date": return ((DateTime)cell).CompareTo(ToDate(value));
        default: return string.Compare((string)cell, Convert.ToString(value, CultureInfo.InvariantCulture), StringComparison.OrdinalIgnoreCase);
      }
    }

    public VaultRow AddRow()
    {
      var row = new VaultRow();
      Rows.Add(row);
      while (row.Values.Count < Columns.Count)
      {
        row.Values.Add(null);
      }
      return row;
    }
  }

  public class VaultColumn
  {
    [XmlAttribute] public string Name;
    [XmlAttribute] public string Type = "String";
  }

  public class VaultRow
  {
    [XmlElement("V", IsNullable = true)] public List<string> Values = new List<string>();
  }
}
