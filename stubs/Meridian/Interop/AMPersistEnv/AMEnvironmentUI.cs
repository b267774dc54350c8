// Stand-in for the host's COM object model (not the real product): loads an environment file into a vault (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMPersistEnv
{
  public interface AMEnvironmentUI
  {
    void Load(string fileName);
    void ReCreateEnvironmentInVault(object repository);
  }
}
