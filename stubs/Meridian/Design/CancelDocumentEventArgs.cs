// Stand-in for the host API (not the real product): a cancellable event about one document.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CancelDocumentEventArgs : DocumentEventArgs
  {
    public bool Cancel { get; set; }
  }
}
