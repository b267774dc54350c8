// Stand-in for the host API (not the real product): the licence server. The stand-in has no licences
// to give: every claim is refused.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCLicenseServer
  {
    public BCLicense ClaimLicense(string productCode, string option, string user)
    {
      throw new MeridianException("No licence for this product is available on the server.");
    }
  }
}
