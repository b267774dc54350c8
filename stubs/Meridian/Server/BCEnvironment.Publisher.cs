// Stand-in for the host API (not the real product): the environment as an object of its repository
// and of the meta-store, and the vault's lookup lists.
using System;
using System.Linq;
using FenveTor.InnoCielo.Interop.AMOm;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCEnvironment : BCRepositoryObject, IPersistAMMetaStore
  {
    object IPersistAMMetaStore.AMMetaStore => new AMMetaStore(Repository.Vault);

    /// <summary>The lookup lists by display name or name.</summary>
    public BCCollection<BCLookupList> LookupLists =>
      new BCCollection<BCLookupList>(Repository.Vault.LookupLists.Select(l => new BCLookupList(Repository, l)),
        (l, key) => string.Equals(l.DisplayName, key, StringComparison.OrdinalIgnoreCase) || string.Equals(l.Name, key, StringComparison.OrdinalIgnoreCase));

    public BCLookupList NewLookupList(string name)
    {
      if (LookupLists.Contains(name))
      {
        throw new MeridianException("The lookup list exists: " + name);
      }
      var data = new VaultLookupList { Name = name };
      Repository.Vault.LookupLists.Add(data);
      return new BCLookupList(Repository, data);
    }
  }
}
