// Stand-in for the host's COM interop (not the real product): a section of the vault's meta-store handed to a
// behavior registrar.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface AMSection
  {
  }
}
