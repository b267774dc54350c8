// Stand-in for the host API (not the real product): the order of a search query's results.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum SortKind
  {
    skDefault,
    sbByNameAsc,
  }

  public static class PropConstants
  {
    /// <summary>No sort order: the vault's own order.</summary>
    public const SortKind NoIndexNoSortCondition = SortKind.skDefault;
  }
}
