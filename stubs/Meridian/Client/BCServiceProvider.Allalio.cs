// Stand-in for the host client API (not the real product): the services the host offers its extensions
// by interface ID (for example the frame around property pages).
using System;
using System.Collections.Generic;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCServiceProvider
  {
    readonly Dictionary<Guid, object> services = new Dictionary<Guid, object>();

    public bool ContainsKey(Guid serviceId) => services.ContainsKey(serviceId);

    public object this[Guid serviceId]
    {
      get { return services[serviceId]; }
      set { services[serviceId] = value; }
    }
  }
}
