// Stand-in for the host scripting API (not the real product): evaluating the vault's server
// scripts. The stand-in vault has no scripts, so every expression names one that does not exist.
using System;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSMetadata : IDisposable
  {
    public BCSMetadata(Client.BCServiceProvider services, Server.BCFSObject fsObject)
    {
      Services = services;
    }

    public BCSMetadata(Client.BCServiceProvider services) : this(services, null) { }

    internal Client.BCServiceProvider Services { get; private set; }

    /// <summary>The extension host that hands out this instance (and so its current object).</summary>
    internal Extensions.IBCExtensionHost Host { get; set; }

    public object EvaluateScriptExpression(string expression)
    {
      throw new MeridianException("The vault has no script '" + expression + "'.");
    }

    public void Dispose() { }
  }
}
