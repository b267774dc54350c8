// Stand-in for the host API (not the real product): the server a repository is open on and the
// licence claimed through it (none: the stand-in's licence server refuses every claim).
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCRepository
  {
    public BCServer AMServer => server ?? (server = new BCServer { Repository = this });

    public BCLicense AMLicense => null;
  }
}
