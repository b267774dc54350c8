// Stand-in for the host API (not the real product): before a working copy is revoked.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CancelReassignEventArgs : CancelDocumentEventArgs
  {
  }
}
