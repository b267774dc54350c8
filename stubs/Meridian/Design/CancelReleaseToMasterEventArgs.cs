// Stand-in for the host API (not the real product): before a project copy is released to its master document.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CancelReleaseToMasterEventArgs : CancelDocumentEventArgs
  {
  }
}
