// Stand-in for the host's COM object model (not the real product): a lookup list (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMLookupList
  {
    object Values { get; }
  }
}
