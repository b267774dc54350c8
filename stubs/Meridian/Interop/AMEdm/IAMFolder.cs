// Stand-in for the host's COM object model (not the real product): a vault folder.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMFolder : IAMFSObject
  {
    bool HasChildWithDisplayName(string name);
    object get_FSObjectWithDisplayName(ENUMFOLDERFLAGS flags, string name);
      IAMFolder NewFolder();
    AMDocument NewDocument(string docType);
    object get_Elements(ENUMFOLDERFLAGS flags, object filter, int columns);
    void DeleteFSObjectWithID(string id);
  }
}
