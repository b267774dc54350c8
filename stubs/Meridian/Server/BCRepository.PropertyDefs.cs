// Stand-in for the host API (not the real product): property definitions by full name and new,
// empty lists of them for a query's columns.
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCRepository
  {
    /// <summary>The definition of the property with the full name (Set.Name), null when there is none.</summary>
    public BCPropertyDef GetPropertyDef(string fullName)
    {
      return NewPropertyDef(fullName);
    }

    public BCCollection<BCPropertyDef> NewPropertyDefCollection()
    {
      return new BCCollection<BCPropertyDef>(Enumerable.Empty<BCPropertyDef>(), p => p.FullName, p => { });
    }
  }

  public partial class BCPropertyDef
  {
    /// <summary>The name of the value's type (Text, Date, Collection, ...).</summary>
    public string DataType => Data.Type;
  }
}
