// Stand-in for the host API (not the real product): constants for search queries.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public static class PropConstants
  {
    /// <summary>No sort order: the vault's own order.</summary>
    public const SortKind NoIndexNoSortCondition = SortKind.skDefault;
  }
}
