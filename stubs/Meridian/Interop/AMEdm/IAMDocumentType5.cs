// Stand-in for the host's COM object model (not the real product): name, display name and availability of a document type.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMDocumentType5
  {
    string Name { get; }
    string DisplayName { get; }
    DOCUMENT_TYPE_AVAILABILITY Availability { get; }
  }
}
