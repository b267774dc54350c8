// Stand-in for the host API (not the real product): the ways a privilege may be held on an object.
namespace FenveTor.InnoCielo.Meridian.Server
{
  [System.Flags]
  public enum PrivilegeInfoFlags
  {
    PrivilegeInheritedFromParentManual = 1,
    PrivilegeInheritedFromParentOverriden = 2,
    PrivilegeInheritedFromGroup = 4,
  }
}
