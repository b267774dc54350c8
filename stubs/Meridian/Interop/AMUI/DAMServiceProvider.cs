// Stand-in for the host's COM interop (not the real product): the provider of the host's services by interface ID; an ID it does not serve throws InvalidCastException.
namespace FenveTor.InnoCielo.Interop.AMUI
{
  public interface DAMServiceProvider
  {
    object get_Service(string serviceId);
  }
}
