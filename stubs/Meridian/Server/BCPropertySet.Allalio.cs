// Stand-in for the host API (not the real product): property sets as extensions register them — display
// name, and new definitions whose kind is set afterwards; a name that exists raises MeridianException.
using System;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCPropertySet
  {
    public string DisplayName
    {
      get { return Data.DisplayName ?? Data.Name; }
      set { Data.DisplayName = value; }
    }

    public BCPropertyDef NewPropertyDef(string name, PropertyEffectivityKind effectivity)
    {
      if (Data.PropertyDefs.Any(d => string.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase)))
      {
        throw new MeridianException("The property '" + Name + "." + name + "' exists.");
      }
      return NewPropertyDef(name, effectivity, PropertyValueKind.String);
    }
  }
}
