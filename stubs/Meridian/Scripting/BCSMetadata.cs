// Stand-in for the host scripting API (not the real product): the script objects of the host client
// and the evaluation of the vault's server scripts. The extension host hands out the instance that
// knows it (Host) and so its current object. An expression names one of the vault's scripts
// (VaultScripts.cs); naming none that exists is an error.
using System;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Extensions;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSMetadata : IDisposable
  {
    public BCSMetadata(BCServiceProvider services)
    {
      Services = services;
    }

    public BCSMetadata(BCServiceProvider services, Server.BCFSObject fsObject) : this(services) { }

    internal BCServiceProvider Services { get; private set; }

    internal IBCExtensionHost Host { get; set; }

    public object EvaluateScriptExpression(string expression)
    {
      var script = Services?.Repository.Vault.Scripts.Find(s => s.Name == expression)
        ?? throw new MeridianException("The vault has no script '" + expression + "'.");
      return script.Evaluate(Host?.CurrentObject as Server.BCFSObject);
    }

    public void Dispose() { }
  }
}
