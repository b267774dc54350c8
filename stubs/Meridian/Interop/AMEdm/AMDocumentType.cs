// Stand-in for the host's COM object model (not the real product): a document type.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMDocumentType
  {
    string DisplayName { get; set; }
  }
}
