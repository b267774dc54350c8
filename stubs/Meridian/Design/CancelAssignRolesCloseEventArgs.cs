// Stand-in for the host API (not the real product): closing the assign-roles dialog of a folder; Canceled tells the user cancelled it.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CancelAssignRolesCloseEventArgs : CurrentObjectEventArgs
  {
    public bool Canceled { get; set; }
  }
}
