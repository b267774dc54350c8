// Stand-in for the host's COM interop (not the real product): a data store.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IAMDataStore
  {
    string Name { get; }
  }
}
