// Stand-in for the host scripting API (not the real product): evaluating the vault's server
// scripts. The stand-in vault has no scripts, so every expression names one that does not exist.
using System;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSMetadata : IDisposable
  {
    public BCSMetadata(Client.BCServiceProvider services, Server.BCFSObject fsObject)
    {
      Repository = services.Repository;
      CurrentObject = fsObject;
    }

    public object EvaluateScriptExpression(string expression)
    {
      return EvaluateScriptExpression(expression, null);
    }

    public void Dispose() { }
  }
}
