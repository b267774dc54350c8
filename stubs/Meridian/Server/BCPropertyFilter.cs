// Stand-in for the host API (not the real product): one property condition of a search query.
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
      // A filter without a property looks in all the document's properties and its name.
      var values = Property == null ? data.Properties.Select(p => p.Value).Concat(new[] { data.Name })
        : new[] { Convert.ToString(Repository.PropertyValue(data, Property.FullName)) };
      var value = Convert.ToString(Value);
      if (Operator == OperatorKind.FOI_MATCHES)
      {
        return values.Any(v => v != null && v.IndexOf(value, StringComparison.OrdinalIgnoreCase) >= 0);
      }
      if (Operator == OperatorKind.Like)
      {
        var pattern = "^" + Regex.Escape(value).Replace("\\*", ".*").Replace("\\?", ".") + "$";
        return values.Any(v => v != null && Regex.IsMatch(v, pattern, RegexOptions.IgnoreCase));
      }
      var equal = values.Any(v => string.Equals(v, value, StringComparison.OrdinalIgnoreCase));
      return Operator == OperatorKind.opNotEqual ? !equal : equal;
    }
  }
}
