// Stand-in for the host API (not the real product): a property set and its definitions.
using System;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCPropertySet : BCObject
  {
    internal readonly VaultPropertySet Data;

    public BCPropertySet(BCRepository repository, VaultPropertySet data) : base(repository) { Data = data; }

    public string Name => Data.Name;

    public BCCollection<BCPropertyDef> PropertyDefs =>
      new BCCollection<BCPropertyDef>(Data.PropertyDefs.Select(d => new BCPropertyDef(Repository, Data, d)), d => d.Name);

    public BCPropertyDef GetPropertyDefWithName(string name)
    {
      var def = Data.PropertyDefs.FirstOrDefault(d => string.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase))
        ?? throw new MeridianException("The property '" + Name + "." + name + "' is not defined.");
      return new BCPropertyDef(Repository, Data, def);
    }

    public BCPropertyDef NewPropertyDef(string name, PropertyEffectivityKind effectivity, PropertyValueKind kind)
    {
      var def = new VaultPropertyDef { Name = name, Type = kind.ToString() };
      Data.PropertyDefs.Add(def);
      return new BCPropertyDef(Repository, Data, def);
    }
  }
}
