// Stand-in for the host's COM object model (not the real product): flags of a folder listing.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  [System.Flags]
  public enum ENUMFOLDERFLAGS { EFF_DONT_SEARCH_SUBFOLDERS = 1, EFF_RETURN_DOCUMENTS = 2 }
}
