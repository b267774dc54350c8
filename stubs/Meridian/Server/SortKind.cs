// Stand-in for the host API (not the real product): the order of a search query's results.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum SortKind
  {
    skDefault,
    sbByNameAsc,
    skPageOrder = skDefault,
    PropertyValueDescending,
  }
}
