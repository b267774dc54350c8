// Stand-in for the host's COM object model (not the real product): the vault server's data-store management (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface DAMServer
  {
    string DefaultDataPath { get; }
    void CreateHypertrieveDataStore(string name, string dataPath, string logPath, string options);
    void RemoveDataStore(string name);
  }
}
