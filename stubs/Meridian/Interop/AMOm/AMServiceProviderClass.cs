// Stand-in for the host's COM object model (not the real product): the services handed to host objects, by ID.
using System.Collections.Generic;

namespace FenveTor.InnoCielo.Interop.AMOm
{
  public class AMServiceProviderClass : AMServiceProvider
  {
    internal readonly Dictionary<string, object> Services = new Dictionary<string, object>(System.StringComparer.OrdinalIgnoreCase);

    public void set_Service(string id, object service)
    {
      Services[id] = service;
    }

    public void Remove(string id)
    {
      Services.Remove(id);
    }
  }
}
