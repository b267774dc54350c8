// Stand-in for the host's scripting API (not the real product): the vault as vault scripts see it.
using System;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSVault : IDisposable
  {
    readonly Server.BCRepository repository;

    internal BCSVault(Server.BCRepository repository)
    {
      this.repository = repository;
      Arguments = new BCSArguments(repository.Vault);
    }

    /// <summary>The vault arguments of the session, by name; an unset one is Nothing.</summary>
    public BCSArguments Arguments { get; private set; }

    public BCSTable Table(string name)
    {
      return new BCSTable(repository.Vault, name);
    }

    public BCSQuery Query(string name)
    {
      return new BCSQuery(repository.Vault, name);
    }

    /// <summary>The moment of the past the vault is viewed at; Nothing for the present.</summary>
    public DateTime? Moment => repository.Moment;

    public DateTime ServerTimeGMT => DateTime.UtcNow;

    /// <summary>True when the vault works in isolated work areas.</summary>
    public bool WorkIsolationMode => repository.Vault.WorkIsolationMode;

    /// <summary>Runs a vault script function of a remote vault (on this machine) and returns its result.</summary>
    public object CallRemote(string url, string userName, string password, string vaultName, string functionName, object arguments = null)
    {
      return Client.RemoteVaults.Call(url, userName, password, vaultName, null, functionName, arguments);
    }

    public void Dispose() { }
  }

  /// <summary>Vault arguments by name (the default member Item).</summary>
  public partial class BCSArguments
  {
    readonly Vault vault;

    internal BCSArguments(Vault vault)
    {
      this.vault = vault;
    }

    public object this[string name]
    {
      get { return vault.Arguments.TryGetValue(name, out var value) ? value : null; }
      set { vault.Arguments[name] = value; }
    }
  }
}
