// Stand-in for the host's COM interop (not the real product): a folder type's own object.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMFolderType
  {
    IAMClass AMClass { get; }
  }
}
