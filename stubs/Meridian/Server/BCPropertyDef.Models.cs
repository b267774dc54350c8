// Stand-in for the host API (not the real product): a property definition's value kind and set.
using System;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCPropertyDef
  {
    /// <summary>The kind named by the definition's Type; other names (such as Text) are strings.</summary>
    internal static PropertyValueKind KindOf(VaultPropertyDef data)
    {
      return Enum.TryParse(data.Type, out PropertyValueKind kind) ? kind : PropertyValueKind.String;
    }

    public PropertyValueKind Type { get => KindOf(Data); set => Data.Type = value.ToString(); }

    public BCPropertySet PropertySet =>
      new BCPropertySet(Repository, Repository.PropertySets.First(s => string.Equals(s.Name, SetName, StringComparison.OrdinalIgnoreCase)));
  }
}
