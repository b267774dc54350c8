// Stand-in for the host API (not the real product): whether a search query takes the documents referenced by its results.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum RefInclusionKind
  {
    None,
    Direct,
    rikCurrent = Direct,
    rickReferencedOnly = Direct,
  }
}
