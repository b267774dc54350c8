// Stand-in for the host's COM object model (not the real product): file-store option of a repository (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMBFAManagement
  {
    bool UseAMFS { set; }
  }
}
