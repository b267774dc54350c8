// Stand-in for the host's COM interop (not the real product): the account a section is open for.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IAMSecurityContext3
  {
    void GetUserAndDomainName(out string userName, out string domainName);
  }
}
