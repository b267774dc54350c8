// Stand-in for the host API (not the real product): a user as the API hands it out.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public interface IBCUser
  {
    string FullName { get; }

    bool HasPrivilege(string privilege, object onObject = null);
  }
}
