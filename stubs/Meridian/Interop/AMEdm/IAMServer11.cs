// Stand-in for the host's COM interop (not the real product): the server a vault is on, with the address of the publishing server it is linked to.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMServer11 : IAMServer
  {
    string HyperionServerAddress { get; }
  }
}
