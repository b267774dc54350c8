// Stand-in for the host's scripting API (not the real product): the WHERE conditions vault-table queries take
// (column op ?, IS [NOT] NULL, AND, OR, NOT, parentheses), with ? filled from the parameters in order.
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  static class TableWhere
  {
    public static Func<VaultRow, bool> Parse(VaultTable table, string where, object[] parameters)
    {
      if (string.IsNullOrWhiteSpace(where))
      {
        return r => true;
      }
      var tokens = new List<string>();
      foreach (Match m in Regex.Matches(where, @"\[[^\]]+\]|<=|>=|<>|[=<>()?]|\w+"))
      {
        tokens.Add(m.Value);
      }
      var parser = new Parser { Table = table, Tokens = tokens, Parameters = parameters };
      var result = parser.Or();
      if (parser.Position != tokens.Count)
      {
        throw new ArgumentException("Cannot read the condition: " + where);
      }
      return result;
    }

    class Parser
    {
      public VaultTable Table;
      public List<string> Tokens;
      public object[] Parameters;
      public int Position;
      int parameter;

      string Peek => Position < Tokens.Count ? Tokens[Position] : null;

      bool Take(string token)
      {
        if (string.Equals(Peek, token, StringComparison.OrdinalIgnoreCase))
        {
          Position++;
          return true;
        }
        return false;
      }

      public Func<VaultRow, bool> Or()
      {
        var left = And();
        while (Take("OR"))
        {
          var l = left;
          var r = And();
          left = row => l(row) || r(row);
        }
        return left;
      }

      Func<VaultRow, bool> And()
      {
        var left = Not();
        while (Take("AND"))
        {
          var l = left;
          var r = Not();
          left = row => l(row) && r(row);
        }
        return left;
      }

      Func<VaultRow, bool> Not()
      {
        if (Take("NOT"))
        {
          var inner = Not();
          return row => !inner(row);
        }
        if (Take("("))
        {
          var inner = Or();
          if (!Take(")"))
          {
            throw new ArgumentException("Missing ) in the condition");
          }
          return inner;
        }
        return Comparison();
      }

      Func<VaultRow, bool> Comparison()
      {
        var column = Table.ColumnIndex(Tokens[Position++]);
        if (Take("IS"))
        {
          var negate = Take("NOT");
          if (!Take("NULL"))
          {
            throw new ArgumentException("Expected NULL in the condition");
          }
          return row => (Table.Get(row, column) is DBNull) != negate;
        }
        var op = Tokens[Position++];
        if (!Take("?"))
        {
          throw new ArgumentException("Expected ? in the condition");
        }
        var value = Parameters[parameter++];
        switch (op)
        {
          case "=": return row => !(Table.Get(row, column) is DBNull) && Table.Compare(row, column, value) == 0;
          case "<>": return row => !(Table.Get(row, column) is DBNull) && Table.Compare(row, column, value) != 0;
          case "<": return row => !(Table.Get(row, column) is DBNull) && Table.Compare(row, column, value) < 0;
          case "<=": return row => !(Table.Get(row, column) is DBNull) && Table.Compare(row, column, value) <= 0;
          case ">": return row => !(Table.Get(row, column) is DBNull) && Table.Compare(row, column, value) > 0;
          case ">=": return row => !(Table.Get(row, column) is DBNull) && Table.Compare(row, column, value) >= 0;
          default: throw new ArgumentException("Unknown operator " + op);
        }
      }
    }
  }
}
