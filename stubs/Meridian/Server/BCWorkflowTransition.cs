// Stand-in for the host API (not the real product): a transition of a workflow definition.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCWorkflowTransition
  {
    public string Name { get; set; }
    public BCWorkflowState SourceState { get; set; }
    public BCWorkflowState TargetState { get; set; }
  }
}
