// Stand-in for the host API (not the real product): one property condition of a search query.
using System;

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
      var equal = string.Equals(Convert.ToString(Repository.PropertyValue(data, Property.FullName)), Convert.ToString(Value), StringComparison.OrdinalIgnoreCase);
      if (Operator == OperatorKind.FOI_MATCHES)
      {
        return Convert.ToString(Repository.PropertyValue(data, Property.FullName)).IndexOf(Convert.ToString(Value), StringComparison.OrdinalIgnoreCase) >= 0;
      }
      return Operator == OperatorKind.opNotEqual ? !equal : equal;
    }
  }
}
