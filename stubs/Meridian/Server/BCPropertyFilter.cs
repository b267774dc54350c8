// Stand-in for the host API (not the real product): one property condition of a search query. A
// filter without a property matches when any of the object's properties meets it.
using System;
using System.Linq;
using System.Text.RegularExpressions;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCPropertyFilter : BCObject
  {
    public BCPropertyFilter(BCRepository repository) : base(repository) { }

    public BCPropertyDef Property { get; set; }
    public OperatorKind Operator { get; set; }
    public object Value { get; set; }

    internal bool Matches(VaultObject data)
    {
      if (Property == null)
      {
        return data.Properties.Any(p => Meets(p.Value));
      }
      return Meets(Convert.ToString(Repository.PropertyValue(data, Property.FullName)));
    }

    bool Meets(string value)
    {
      value = value ?? string.Empty;
      var text = Convert.ToString(Value);
      if (Operator == OperatorKind.Like)
      {
        return Regex.IsMatch(value, "^" + Regex.Escape(text).Replace(@"\*", ".*").Replace(@"\?", ".") + "$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
      }
      var equal = string.Equals(value, text, StringComparison.OrdinalIgnoreCase);
      return Operator == OperatorKind.opNotEqual ? !equal : equal;
    }
  }
}
