// Stand-in for the host's COM interop (not the real product): the vault as a section's host.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMDocumentRepository
  {
    /// <summary>\\server\data store of the vault.</summary>
    string get_Path(bool flags);
  }
}
