// Stand-in for the host scripting API (not the real product): the script user is the API's user.
namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSUser : Server.IBCUser
  {
  }
}
