// Stand-in for the host API (not the real product): a navigation view's columns and filters.
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCNavigationView : BCObject
  {
    internal readonly VaultNavigationView Data;

    public BCNavigationView(BCRepository repository, VaultNavigationView data) : base(repository) { Data = data; }

    public string Name => Data.Name;

    public BCStoredPropertyDefCollection ColumnPropertyDefCollection => new BCStoredPropertyDefCollection(Repository, Data);

    public BCCollection<BCPropertyFilter> PropertyFilters =>
      new BCCollection<BCPropertyFilter>(Data.Filters.Select(f => new BCPropertyFilter(Repository)
      {
        Property = Repository.NewPropertyDef(f.Property),
        Operator = (OperatorKind)System.Enum.Parse(typeof(OperatorKind), f.Operator),
        Value = f.Value,
      }).ToList(), f => f.Property?.FullName);
  }
}
