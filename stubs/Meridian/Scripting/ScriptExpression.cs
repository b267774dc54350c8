// Stand-in for the host's script engine (not the real product). A vault script function kept as an
// expression ('=' and the expression, VaultScripts.cs) is one expression of this small language:
//   "text" (quotes doubled inside), 12, True, False, Empty / Null / Nothing,
//   Array(e1, e2, ...), Args (the function's arguments), e(i) (item i of an array; Null when there is none),
//   e1 & e2 (text joined).
// Example: Array(Args(0), Args(3)(4)(0) & " mm")
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text.RegularExpressions;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public static class ScriptExpression
  {
    static readonly Regex token = new Regex(@"\s*(""(?:[^""]|"""")*""|\d+|[A-Za-z_]\w*|[(),&])");

    public static object Evaluate(string text, object[] args)
    {
      var tokens = new List<string>();
      var at = 0;
      for (Match m = token.Match(text ?? string.Empty); m.Success && m.Index == at; m = m.NextMatch())
      {
        tokens.Add(m.Groups[1].Value);
        at = m.Index + m.Length;
      }
      if (text == null || text.Substring(at).Trim().Length > 0)
      {
        throw new MeridianException("Script syntax error at: " + (text ?? string.Empty).Substring(at));
      }
      var position = 0;
      var value = Join(tokens, ref position, args);
      if (position != tokens.Count)
      {
        throw new MeridianException("Script syntax error at: " + tokens[position]);
      }
      return value;
    }

    static object Join(List<string> tokens, ref int i, object[] args)
    {
      var value = Item(tokens, ref i, args);
      while (i < tokens.Count && tokens[i] == "&")
      {
        i++;
        value = Convert.ToString(value, CultureInfo.InvariantCulture) + Convert.ToString(Item(tokens, ref i, args), CultureInfo.InvariantCulture);
      }
      return value;
    }

    static object Item(List<string> tokens, ref int i, object[] args)
    {
      if (i >= tokens.Count)
      {
        throw new MeridianException("Script syntax error: the expression ends early.");
      }
      var word = tokens[i++];
      object value;
      if (word.StartsWith("\""))
      {
        value = word.Substring(1, word.Length - 2).Replace("\"\"", "\"");
      }
      else if (char.IsDigit(word[0]))
      {
        value = int.Parse(word, CultureInfo.InvariantCulture);
      }
      else if (word.Equals("Array", StringComparison.OrdinalIgnoreCase))
      {
        value = List(tokens, ref i, args).ToArray();
      }
      else if (word.Equals("Args", StringComparison.OrdinalIgnoreCase))
      {
        value = args;
      }
      else if (word.Equals("True", StringComparison.OrdinalIgnoreCase) || word.Equals("False", StringComparison.OrdinalIgnoreCase))
      {
        value = word.Equals("True", StringComparison.OrdinalIgnoreCase);
      }
      else if (word.Equals("Empty", StringComparison.OrdinalIgnoreCase) || word.Equals("Null", StringComparison.OrdinalIgnoreCase) || word.Equals("Nothing", StringComparison.OrdinalIgnoreCase))
      {
        value = null;
      }
      else
      {
        throw new MeridianException("Script error: unknown name " + word + ".");
      }
      while (i < tokens.Count && tokens[i] == "(")
      {
        var index = List(tokens, ref i, args);
        var array = value as object[];
        var n = index.Count == 1 ? Convert.ToInt32(index[0], CultureInfo.InvariantCulture) : -1;
        value = array != null && n >= 0 && n < array.Length ? array[n] : null;
      }
      return value;
    }

    /// <summary>( e1, e2, ... ) after a name.</summary>
    static List<object> List(List<string> tokens, ref int i, object[] args)
    {
      var items = new List<object>();
      if (i >= tokens.Count || tokens[i++] != "(")
      {
        throw new MeridianException("Script syntax error: ( expected.");
      }
      while (i < tokens.Count && tokens[i] != ")")
      {
        items.Add(Join(tokens, ref i, args));
        if (i < tokens.Count && tokens[i] == ",")
        {
          i++;
        }
      }
      if (i++ >= tokens.Count)
      {
        throw new MeridianException("Script syntax error: ) expected.");
      }
      return items;
    }
  }
}
