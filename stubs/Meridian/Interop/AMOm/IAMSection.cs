// Stand-in for the host's COM interop (not the real product): a section of the vault: the data store it is in.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IAMSection : AMSection
  {
    IAMDataStore DataStore { get; }
  }
}
