// Stand-in for the host's COM interop (not the real product): the server a vault is on.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMServer
  {
    string Address { get; }
  }
}
