// Stand-in for the host's client API (not the real product): a connection to a vault server over HTTP, and the
// server's remote calls. The server is this machine (see RemoteVaults).
using System;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCHttpProvider : IDisposable
  {
    readonly string url;
    readonly string userName;
    readonly string password;

    public BCHttpProvider(string url, string userName, string password)
    {
      this.url = url;
      this.userName = userName;
      this.password = password;
    }

    public BCXServer Server => new BCXServer(url, userName, password);

    public void Dispose() { }
  }

  public partial class BCXServer : IDisposable
  {
    readonly string url;
    readonly string userName;
    readonly string password;

    internal BCXServer(string url, string userName, string password)
    {
      this.url = url;
      this.userName = userName;
      this.password = password;
    }

    /// <summary>Runs the vault script function on the server's vault, for the document with the global ID when given.</summary>
    public object CallRemote(string vaultName, string functionName, string globalId = null, object arguments = null)
    {
      return RemoteVaults.Call(url, userName, password, vaultName, globalId, functionName, arguments);
    }

    public void Dispose() { }
  }
}
