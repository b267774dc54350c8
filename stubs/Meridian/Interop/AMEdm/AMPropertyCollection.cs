// Stand-in for the host's COM object model (not the real product): the values of one property set of a document.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMPropertyCollection
  {
    AMProperty Get(string name);
    AMProperty Item(int index);
    int Count { get; }
  }
}
