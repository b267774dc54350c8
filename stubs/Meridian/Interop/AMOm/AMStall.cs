// Stand-in for the host's COM object model (not the real product): the cache of host objects.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface AMStall
  {
    void Clean();
  }
}
