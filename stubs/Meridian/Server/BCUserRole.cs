// Stand-in for the host API (not the real product): a user role and the privileges it grants.
using System;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCUserRole : BCObject
  {
    readonly VaultRole data;

    internal BCUserRole(BCRepository repository, VaultRole data) : base(repository)
    {
      this.data = data;
    }

    public string Name => data.Name;

    public BCCollection<BCPrivilege> Privileges =>
      new BCCollection<BCPrivilege>(Repository.Vault.PrivilegeDefs.Where(p => data.Privileges.Contains(p.Name, StringComparer.OrdinalIgnoreCase)).Select(p => new BCPrivilege(Repository, p)),
        p => p.Name, added: p => data.Privileges.Add(p.Name));
  }
}
