// Stand-in for the host's COM object model (not the real product): the part flag of a reference type (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMDocRefType4
  {
    bool IsPart { set; }
  }
}
