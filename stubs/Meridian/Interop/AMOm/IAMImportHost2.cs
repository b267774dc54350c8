// Stand-in for the host's COM object model (not the real product): the import host, second version.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IAMImportHost2
  {
  }
}
