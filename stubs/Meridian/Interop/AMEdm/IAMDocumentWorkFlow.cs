// Stand-in for the host's COM object model (not the real product): a document's workflow state (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMDocumentWorkFlow
  {
    DWF_STATES Status { get; }
  }
}
