// Stand-in for the host API (not the real product): comparison of a search query's property filter.
// Names the files spell differently are aliases of one value.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum OperatorKind
  {
    Equal,
    OpEqual = Equal,
    opEqual = Equal,
    OperatorEquals = Equal,
    koEqual = Equal,
    oEqual = Equal,
    cfEqual = Equal,
    opNotEqual,
    FOI_MATCHES,
    okContains = FOI_MATCHES,
    Contains = FOI_MATCHES,
    Like,
    okLike = Like,
    koWithWildcard = Like,
    oLike = Like,
  }
}
