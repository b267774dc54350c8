// Stand-in for the host's COM object model (not the real product): a folder or document of the vault.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMFSObject
  {
    string DisplayName { get; set; }
    bool IsFolder { get; }
    IAMFolder ParentFolder { get; }
  }
}
