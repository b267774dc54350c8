// Stand-in for the host's COM object model (not the real product): the object cache; the stand-in caches nothing.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public class AMStallClass : AMStall
  {
    public void Clean()
    {
    }
  }
}
