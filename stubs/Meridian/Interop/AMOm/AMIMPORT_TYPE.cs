// Stand-in for the host's COM object model (not the real product): kind of an import.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public enum AMIMPORT_TYPE { AMIT_MAIN }
}
