// Stand-in for the host's COM interop (not the real product): a section's data store (the vault) and
// the account it is open for (the vault's user, with no domain).
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public partial class AMSectionClass : IAMSection, IAMDataStore, IAMSecurityContext3
  {
    public IAMDataStore DataStore => this;

    public string Name => vault.Name;

    public void GetUserAndDomainName(out string userName, out string domainName)
    {
      userName = vault.User;
      domainName = null;
    }
  }
}
