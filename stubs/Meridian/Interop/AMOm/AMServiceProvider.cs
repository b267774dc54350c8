// Stand-in for the host's COM object model (not the real product): the list of services handed to host objects.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface AMServiceProvider
  {
    void set_Service(string id, object service);
    void Remove(string id);
  }
}
