// Stand-in for the host's COM object model (not the real product): work isolation flags.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public enum WorkIsolationMode { WIM_READ_CONSOLIDATED = 1 }
}
