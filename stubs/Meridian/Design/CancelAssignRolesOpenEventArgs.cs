// Stand-in for the host API (not the real product): opening the assign-roles dialog of a folder.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CancelAssignRolesOpenEventArgs : CancelCurrentObjectEventArgs
  {
  }
}
