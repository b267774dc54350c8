// Stand-in for the host API (not the real product): property values of vault objects, kept as text under
// their full names (Set.Property) and handed out typed by the property's definition. A property that no
// set defines raises ArgumentException to scripts, as the host does.
using System;
using System.Globalization;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  static class PropertyValues
  {
    static readonly string[][] BuiltIn =
    {
      new[] { "AMDocumentPropertySet._DOCLOCKID", "String" },
      new[] { "AMDocumentPropertySet._GlobalID", "String" },
      new[] { "AMFSObjectPropertySet._MODIFIEDBY", "String" },
      new[] { "AMFSObjectPropertySet._CREATEDBY", "String" },
      new[] { "AMFSObjectPropertySet._CREATED", "DateTime" },
      new[] { "AMFSObjectPropertySet._MODIFIED", "DateTime" },
      new[] { "AMDocumentWorkFlowPropertySet._TODOPERSON", "String" },
      new[] { "AMDocumentWorkFlowPropertySet._MANAGER", "String" },
      new[] { "AMDocumentWorkFlowPropertySet._COMMENT", "String" },
      new[] { "AMDocumentWorkFlowPropertySet._LOG", "Text" },
      new[] { "AMVersionablePropertySet._VERSIONNUMBER", "bmPropValInteger" },
    };

    /// <summary>The value kind of a property by its full name; ArgumentException when no set defines it.</summary>
    public static PropertyValueKind Kind(Vault vault, string fullName)
    {
      var builtIn = BuiltIn.FirstOrDefault(b => string.Equals(b[0], fullName, StringComparison.OrdinalIgnoreCase));
      if (builtIn != null)
      {
        return (PropertyValueKind)Enum.Parse(typeof(PropertyValueKind), builtIn[1]);
      }
      var dot = fullName.IndexOf('.');
      var set = dot < 0 ? null : vault.PropertySets.FirstOrDefault(s => string.Equals(s.Name, fullName.Substring(0, dot), StringComparison.OrdinalIgnoreCase));
      var def = set?.PropertyDefs.FirstOrDefault(d => string.Equals(d.Name, fullName.Substring(dot + 1), StringComparison.OrdinalIgnoreCase));
      if (def == null)
      {
        throw new ArgumentException("Property not defined: " + fullName);
      }
      return BCPropertyDef.KindOf(def);
    }

    public static object Get(Vault vault, VaultObject obj, string fullName)
    {
      var kind = Kind(vault, fullName);
      if (string.Equals(fullName, "AMVersionablePropertySet._VERSIONNUMBER", StringComparison.OrdinalIgnoreCase))
      {
        return obj.Version;
      }
      var text = obj.Properties.FirstOrDefault(p => string.Equals(p.Name, fullName, StringComparison.OrdinalIgnoreCase))?.Value;
      return text == null ? null : Parse(kind, text);
    }

    public static void Set(Vault vault, VaultObject obj, string fullName, object value)
    {
      var kind = Kind(vault, fullName);
      var name = fullName;
      obj.Properties.RemoveAll(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase));
      var text = ToText(kind, value);
      if (text != null)
      {
        obj.Properties.Add(new VaultProperty { Name = name, Value = text });
      }
    }

    /// <summary>Stored text as the value of the definition's kind; Nothing for no text.</summary>
    public static object Typed(VaultPropertyDef def, string text)
    {
      return text == null ? null : def == null ? text : Parse(BCPropertyDef.KindOf(def), text);
    }

    public static object Parse(PropertyValueKind kind, string text)
    {
      switch (kind & ~PropertyValueKind.List)
      {
        case PropertyValueKind.bmPropValBool: return bool.TryParse(text, out var b) ? b : (object)text;
        case PropertyValueKind.bmPropValDate: return DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, out var d) ? d : (object)text;
        case PropertyValueKind.bmPropValDouble:
        case PropertyValueKind.bmPropValFloat: return double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out var n) ? n : (object)text;
        case PropertyValueKind.bmPropValInteger:
        case PropertyValueKind.bmPropValLong: return int.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out var i) ? i : (object)text;
        default: return text;
      }
    }

    public static string ToText(PropertyValueKind kind, object value)
    {
      if (value == null || value is DBNull)
      {
        return null;
      }
      switch (kind & ~PropertyValueKind.List)
      {
        case PropertyValueKind.bmPropValBool:
          return (value is string s ? (bool.TryParse(s, out var b) ? b : Convert.ToDouble(s, CultureInfo.InvariantCulture) != 0) : Convert.ToBoolean(value)).ToString();
        case PropertyValueKind.bmPropValDate:
          var date = value is DateTime d ? d : value is string ds ? DateTime.Parse(ds, CultureInfo.InvariantCulture) : DateTime.FromOADate(Convert.ToDouble(value, CultureInfo.InvariantCulture));
          return date.ToString("o", CultureInfo.InvariantCulture);
        case PropertyValueKind.bmPropValDouble:
        case PropertyValueKind.bmPropValFloat:
          return Convert.ToDouble(value is DateTime dd ? dd.ToOADate() : value, CultureInfo.InvariantCulture).ToString("R", CultureInfo.InvariantCulture);
        case PropertyValueKind.bmPropValInteger:
        case PropertyValueKind.bmPropValLong:
          return Convert.ToInt32(value, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture);
        default: return Convert.ToString(value, CultureInfo.InvariantCulture);
      }
    }

    /// <summary>The object's global ID, given on first use.</summary>
    public static string GlobalID(Vault vault, VaultObject obj)
    {
      var id = obj.GetProperty("AMDocumentPropertySet._GlobalID");
      if (string.IsNullOrEmpty(id))
      {
        id = "{" + Guid.NewGuid().ToString().ToUpperInvariant() + "}";
        obj.SetProperty("AMDocumentPropertySet._GlobalID", id);
      }
      return id;
    }
  }
}
