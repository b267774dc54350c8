// Stand-in for the host's COM object model (not the real product): imports files into the folder the UI object is bound to.
namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public interface IAMEdmUINew
  {
    void SetOptions(int options, int docsPerTransaction);
    void ImportFiles(int parentWindow, ref object selection, string reserved);
    object LastResult { get; }
  }
}
