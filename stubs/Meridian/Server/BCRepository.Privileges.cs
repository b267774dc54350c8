// Stand-in for the host API (not the real product): privilege checks that say which inheritance
// counts. The stand-in's privileges are vault-wide, so every way of holding one gives the same answer.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCRepository
  {
    public bool HasPrivilege(string user, string objectId, string privilege, PrivilegeInfoFlags flags)
    {
      return HasPrivilege(user, objectId, privilege);
    }
  }
}
