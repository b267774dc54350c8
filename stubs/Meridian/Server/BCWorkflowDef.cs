// Stand-in for the host API (not the real product): a workflow definition; the stand-in vault defines no transitions of its own.
using System.Collections.Generic;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCWorkflowDef
  {
    public List<BCWorkflowTransition> WorkflowTransitions { get; } = new List<BCWorkflowTransition>();
  }
}
