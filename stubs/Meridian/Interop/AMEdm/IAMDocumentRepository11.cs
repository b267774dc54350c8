// Stand-in for the host's COM object model (not the real product): a repository opened on a work area.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMDocumentRepository11
  {
    void CloseRepository(bool commit);
    void OpenRepositoryEx(string dataStore, string vault, ref object cookie, ref object workPackageId, bool check, object user, TRANSACTIONMODE mode, object reserved);
    uint GetInfoFlags(uint flags);
  }
}
