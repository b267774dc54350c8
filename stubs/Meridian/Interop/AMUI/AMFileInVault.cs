// Stand-in for the host's COM object model (not the real product): a file kept in the vault (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMUI
{
  public interface AMFileInVault
  {
    void Init(object repository, object services);
    void ReadFromVault(string name, out string localPath);
    void WriteToVault(string filePath, string name);
  }
}
