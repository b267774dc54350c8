// Stand-in for the host API (not the real product): the property filters of a search query as a
// collection, to which filters made elsewhere (such as a navigation view's) can be added.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCSearchQuery
  {
    public BCCollection<BCPropertyFilter> PropertyFilters =>
      new BCCollection<BCPropertyFilter>(filters, f => f.Property?.FullName, f => filters.Add(f));
  }
}
