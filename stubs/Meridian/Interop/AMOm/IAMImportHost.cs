// Stand-in for the host's COM object model (not the real product): the import host that the import asks for the document type of each file.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IAMImportHost
  {
    string DocTypeMapping(string filePathName);
  }
}
