// Stand-in for the host's COM object model (not the real product): the client program as the host sees it.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IAMClientApp
  {
  }
}
