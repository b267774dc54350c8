// Stand-in for the host API (not the real product): Refresh has nothing to re-read, the stand-in's
// repositories show the vault as it is.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCRepository
  {
    public void Refresh() { }
  }
}
