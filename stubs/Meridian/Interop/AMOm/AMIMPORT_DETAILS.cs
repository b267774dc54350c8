// Stand-in for the host's COM object model (not the real product): detail level of an import.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public enum AMIMPORT_DETAILS { AMID_NONE }
}
