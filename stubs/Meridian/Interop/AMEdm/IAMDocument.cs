// Stand-in for the host's COM object model (not the real product): a vault document.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMDocument : IAMFSObject
  {
    AMPropertyCollection LoadProperties(string propertySet);
  }
}
