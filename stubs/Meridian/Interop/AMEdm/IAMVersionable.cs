// Stand-in for the host's COM interop (not the real product): the version of a document.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMVersionable
  {
    string VersionID { get; }
    int VersionNr { get; }
  }
}
