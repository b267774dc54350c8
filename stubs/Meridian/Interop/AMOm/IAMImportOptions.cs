// Stand-in for the host's COM object model (not the real product): options an import host gives an import.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IAMImportOptions
  {
  }
}
