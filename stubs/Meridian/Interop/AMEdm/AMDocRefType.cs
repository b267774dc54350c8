// Stand-in for the host's COM object model (not the real product): a reference type.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMDocRefType
  {
    string DisplayName { get; set; }
    bool CopyWithParent { set; }
    bool SetByHand { set; }
  }
}
