// Stand-in for the host's COM object model (not the real product): a vault document: its repository, path,
// ID and properties.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMDocument : IAMFSObject
  {
    object Repository { get; }
    string Path { get; }
    string ID { get; }
    AMPropertyCollection LoadProperties(string propertySet);
  }
}
