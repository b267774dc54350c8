// Stand-in for the host API (not the real product): a document was released or cancelled from a work area.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class ReassignToWorkAreaEventArgs : DocumentEventArgs
  {
    public bool Reassign { get; set; }
  }
}
