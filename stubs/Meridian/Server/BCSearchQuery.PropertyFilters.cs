// Stand-in for the host API (not the real product): the property filters of a search query; Add puts
// one more filter (such as a navigation view's) on the query.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCSearchQuery
  {
    public BCCollection<BCPropertyFilter> PropertyFilters =>
      new BCCollection<BCPropertyFilter>(filters, f => f.Property?.Name, added: f => filters.Add(f));
  }
}
