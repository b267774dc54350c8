// Stand-in for the host's COM interop (not the real product): a document type's own object.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMDocumentType6
  {
    /// <summary>The UI extensions attached to this document type.</summary>
    IAMTableViewCollection LocalUIExtensions { get; }
  }
}
