// Stand-in for the host's COM object model (not the real product): draft versions of a document (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMVersionable5
  {
    void BeginDraftVersion(out object draft);
    string VersionNr { set; }
    void EndDocumentDraftVersion(int flags, string comment);
  }
}
