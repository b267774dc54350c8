// Stand-in for the host API (not the real product): the order of a search query's results. The
// stand-in's navigation views keep no order of their own, so theirs is the default.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum SortKind
  {
    skDefault,
    UseNavigationViewSortKind = skDefault,
    sbByNameAsc,
    skAscending = sbByNameAsc,
    skPageOrder = skDefault,
    PropertyValueDescending,
  }
}
