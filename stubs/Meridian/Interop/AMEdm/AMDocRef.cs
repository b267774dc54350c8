// Stand-in for the host's COM object model (not the real product): a reference between two documents.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMDocRef
  {
    string ID { get; }
    string DisplayName { get; set; }
  }
}
