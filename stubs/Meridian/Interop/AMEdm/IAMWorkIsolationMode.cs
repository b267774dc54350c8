// Stand-in for the host's COM object model (not the real product): work isolation of a repository (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMWorkIsolationMode
  {
    bool WorkIsolationMode { set; }
  }
}
