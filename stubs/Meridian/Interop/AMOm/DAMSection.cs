// Stand-in for the host's COM interop (not the real product): a section's meta-store and host (the vault).
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface DAMSection : AMSection
  {
    object MetaStore { get; }
    object SectionHost { get; }
  }
}
