// Stand-in for the host scripting API (not the real product): the base of a scheduled task. The
// host's scheduler (here a test or a script) connects it to a vault, then runs it on an object.
using System;
using System.Collections.Generic;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public abstract partial class BCTaskObject
  {
    public BCRepository Repository { get; private set; }

    public virtual string Description => GetType().Name;

    /// <summary>Connects the task: OnConnect may change the names; then the vault's repository opens.</summary>
    public bool Connect(string machineName, string vaultOrDataStoreName, string workAreaID, string userName)
    {
      string password;
      if (!OnConnect(ref machineName, ref vaultOrDataStoreName, ref workAreaID, ref userName, out password))
      {
        return false;
      }
      Repository = new BCRepository(vaultOrDataStoreName, machineName);
      return true;
    }

    /// <summary>Runs the task on the object; the result is when to run it again (null: not again).</summary>
    public DateTime? Execute(string currentObjectID, IDictionary<string, object> arguments)
    {
      DateTime? runAgain;
      OnExecute(currentObjectID, arguments, out runAgain);
      return runAgain;
    }

    protected abstract void OnExecute(string currentObjectID, IDictionary<string, object> arguments, out DateTime? runAgain);

    protected virtual bool OnConnect(ref string machineName, ref string vaultOrDataStoreName, ref string workAreaID, ref string userName, out string password)
    {
      password = null;
      return true;
    }
  }
}
