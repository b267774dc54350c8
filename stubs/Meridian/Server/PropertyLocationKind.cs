// Stand-in for the host API (not the real product): where an object attribute is kept.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum PropertyLocationKind
  {
    Database = 0,
    Db = Database,
  }
}
