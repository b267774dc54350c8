// Stand-in for the host API (not the real product): the area a search query is limited to.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum SearchAreaKind
  {
    saFSArea,
    SA_PATH_TREE = saFSArea,
  }
}
