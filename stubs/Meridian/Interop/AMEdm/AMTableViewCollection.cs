// Stand-in for the host's COM object model (not the real product): a list of environment items, looked up by name or index.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMTableViewCollection
  {
    int Count();
    object Item(ref object key);
  }
}
