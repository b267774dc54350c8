// Stand-in for the host API (not the real product): a document's workflow state changed.
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class WorkflowStateChangeEventArgs : DocumentEventArgs
  {
    public string Person { get; set; }
    public DocumentWorkflowFlags Target { get; set; }
  }
}
