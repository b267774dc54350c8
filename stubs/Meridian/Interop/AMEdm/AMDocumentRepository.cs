// Stand-in for the host's COM object model (not the real product): an open vault.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMDocumentRepository : IAMDocumentRepository
  {
    void OpenRepository(string dataStore, string vault, ref object cookie, object user, bool check, object password, TRANSACTIONMODE mode, object reserved);
    void CloseRepository(bool commit);
    void ReOpen(bool commit);
    string PathToID(string path);
    string IDToPath(string id);
    IAMFSObject GetFSObject(string id);
    IAMFolder Root { get; }
    AMEDMEnvironment Environment { get; }
    AMTableViewROCollection SubWorkPackages { get; }
    AMBaseline NewBaseline();
    DAMServer AMServer { get; }
    bool RequireChangeThroughSubWP { get; }
    string User { get; }
  }
}
