// Stand-in for the host's COM object model (not the real product): a work area of the vault.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMWorkPackage
  {
    object ID { get; }
  }
}
