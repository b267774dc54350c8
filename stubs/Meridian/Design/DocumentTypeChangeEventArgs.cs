// Stand-in for the host API (not the real product): a document's type changed.
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class DocumentTypeChangeEventArgs : DocumentEventArgs
  {
    public BCDocumentType DocumentType { get; set; }
  }
}
