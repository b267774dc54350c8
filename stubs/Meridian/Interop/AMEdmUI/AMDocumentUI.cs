// Stand-in for the host's COM object model (not the real product): the UI object of a document.
namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public interface AMDocumentUI
  {
  }
}
