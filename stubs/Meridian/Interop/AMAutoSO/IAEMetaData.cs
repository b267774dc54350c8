// Stand-in for the host's COM object model (not the real product): the metadata of the script service (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMAutoSO
{
  public interface IAEMetaData
  {
    IASVault Vault { get; }
  }
}
