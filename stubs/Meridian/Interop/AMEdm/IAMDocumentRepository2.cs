// Stand-in for the host's COM object model (not the real product): the repository's patch code (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMDocumentRepository2
  {
    string PatchCode { get; }
  }
}
