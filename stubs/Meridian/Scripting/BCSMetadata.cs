// Stand-in for the host scripting API (not the real product): the script objects of the host client
// and the evaluation of the vault's server scripts. The extension host hands out the instance that
// knows it (Host) and so its current object. The vault's script functions are in VaultScripts.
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
      return EvaluateScriptExpression(expression, null);
    }

    public void Dispose() { IsDisposed = true; }
  }
}
