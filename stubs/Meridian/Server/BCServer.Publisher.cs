// Stand-in for the host API (not the real product): a vault server by machine name; the stand-in's
// server is this machine.
using System;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCServer : IDisposable
  {
    public BCServer() { }

    public BCServer(string machineName)
    {
      Address = machineName;
    }

    string address;

    public string Address
    {
      get { return string.IsNullOrEmpty(address) ? Environment.MachineName : address; }
      private set { address = value; }
    }

    public void Dispose() { }
  }
}
