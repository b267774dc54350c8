// Stand-in for the host's COM interop (not the real product): a document: its repository, path and ID.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMDocument
  {
    object Repository { get; }
    string Path { get; }
    string ID { get; }
  }
}
