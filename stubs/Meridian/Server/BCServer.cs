// Stand-in for the host API (not the real product): the vault server a repository is open on.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCServer
  {
    public BCLicenseServer LicenseServer { get; } = new BCLicenseServer();
  }
}
