// Stand-in for the host API (not the real product): the kind of a workflow definition's state.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum WorkflowStateKind
  {
    wskNormal = 0,
    Normal = wskNormal,
    wskSuccessful = 1,
    Co = 2,
  }
}
