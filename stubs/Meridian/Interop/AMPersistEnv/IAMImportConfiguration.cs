// Stand-in for the host's COM object model (not the real product): settings of an environment file (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMPersistEnv
{
  public interface IAMImportConfiguration
  {
    void LoadFile(string fileName);
    bool WIM { get; }
  }
}
