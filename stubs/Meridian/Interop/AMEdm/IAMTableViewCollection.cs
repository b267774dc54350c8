// Stand-in for the host's COM interop (not the real product): a list of UI extensions attached to one place.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMTableViewCollection
  {
    /// <summary>Detaches the extension whose name is given.</summary>
    void Remove(ref object key);
  }
}
