// Stand-in for the host API (not the real product): before a document is cancelled from a work area.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CancelReassignToWorkAreaEventArgs : CancelDocumentEventArgs
  {
  }
}
