// Stand-in for the host's COM object model (not the real product): the asynchronous view service of a client program.
namespace FenveTor.InnoCielo.Interop.AMAutoEx
{
  public interface IAMViewAsyncService
  {
  }
}
