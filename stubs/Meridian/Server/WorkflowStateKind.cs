// Stand-in for the host API (not the real product): the kind of a workflow state.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum WorkflowStateKind
  {
    Normal = 0,
    Co = 1,
  }
}
