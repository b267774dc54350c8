// Stand-in for the host API (not the real product): before a document is copied.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CancelCopyEventArgs : CancelDocumentEventArgs
  {
  }
}
