// Stand-in for the host's COM object model (not the real product): loads a document's content from a file (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public interface IAMUIStorage
  {
    void LoadFromFile(string fileName, object reserved);
  }
}
