// Stand-in for the host's COM object model (not the real product): a read-only list, looked up by name or index.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMTableViewROCollection
  {
    object Item(ref object key);
  }
}
