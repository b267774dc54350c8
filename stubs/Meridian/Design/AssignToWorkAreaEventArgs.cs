// Stand-in for the host API (not the real product): a document was assigned to a work area.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class AssignToWorkAreaEventArgs : DocumentEventArgs
  {
  }
}
