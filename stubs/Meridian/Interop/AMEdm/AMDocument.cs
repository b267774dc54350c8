// Stand-in for the host's COM object model (not the real product): the COM interface of a vault object.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMDocument
  {
  }
}
