// Stand-in for the host API (not the real product): refreshing a repository's cached state. Every
// repository of the stand-in reads the vault in memory, so it always shows the current state.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCRepository
  {
    public void Refresh()
    {
    }
  }
}
