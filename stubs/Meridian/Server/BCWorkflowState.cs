// Stand-in for the host API (not the real product): a state of a workflow definition.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCWorkflowState
  {
    public string Name { get; set; }
    public WorkflowStateKind Type { get; set; }
    internal DocumentWorkflowFlags State { get; set; }
  }
}
