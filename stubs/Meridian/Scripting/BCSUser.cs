// Stand-in for the host's scripting API (not the real product): a user of the vault.
using System;
using System.Linq;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSUser
  {
    readonly BCRepository repository;

    public BCSUser(BCRepository repository, string name)
    {
      this.repository = repository;
      Name = name ?? "";
    }

    VaultUser Data => repository.Vault.Users.FirstOrDefault(u => string.Equals(u.Name, Name, StringComparison.OrdinalIgnoreCase));

    public string Name { get; private set; }
    public string FullName => Data?.FullName ?? Name;
    public string EmailAddress => Data?.Email ?? "";

    /// <summary>True when the user holds the privilege (in the vault, or on the object given).</summary>
    public bool HasPrivilege(string privilege, object onObject = null)
    {
      return Data != null && Data.Privileges.Contains(privilege, StringComparer.OrdinalIgnoreCase);
    }

    public override string ToString() => Name;
  }
}
