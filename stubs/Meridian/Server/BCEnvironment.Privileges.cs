// Stand-in for the host API (not the real product): the vault's privileges and user roles.
using System;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCEnvironment
  {
    public BCCollection<BCPrivilege> Privileges =>
      new BCCollection<BCPrivilege>(Repository.Vault.PrivilegeDefs.Select(p => new BCPrivilege(Repository, p)), p => p.Name);

    /// <summary>A new vault privilege; MeridianException when it exists.</summary>
    public BCPrivilege NewPrivilege(string name, string displayName)
    {
      if (Privileges.Contains(name))
      {
        throw new MeridianException("The privilege exists: " + name);
      }
      var data = new VaultPrivilege { Name = name, DisplayName = displayName };
      Repository.Vault.PrivilegeDefs.Add(data);
      return new BCPrivilege(Repository, data);
    }

    public BCCollectionBase<BCUserRole> UserRoles =>
      new BCCollectionBase<BCUserRole>(Repository.Vault.Roles.Select(r => new BCUserRole(Repository, r)));
  }
}
