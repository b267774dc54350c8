// Stand-in for the host's COM interop (not the real product): an object that keeps the meta-store it belongs to.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IPersistAMMetaStore
  {
    object AMMetaStore { get; }
  }
}
