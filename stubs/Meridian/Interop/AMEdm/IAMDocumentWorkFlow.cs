// Stand-in for the host's COM object model (not the real product): a document's workflow state.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMDocumentWorkFlow
  {
    DWF_STATES Status { get; }
  }
}
