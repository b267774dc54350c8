// Stand-in for the host's COM object model (not the real product): an installed extension's own
// handling of references. The stand-in client installs none, so no object implements it.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMObjectExtenderEx4
  {
    AMDocRef CreateOutgoingReference(AMDocRefType type, AMDocument destination, string name);
    void DeleteOutgoingReference(string referenceId);
  }
}
