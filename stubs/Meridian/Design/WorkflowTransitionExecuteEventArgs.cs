// Stand-in for the host API (not the real product): a workflow transition was executed on a document.
using System.Collections.Generic;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class WorkflowTransitionExecuteEventArgs : DocumentEventArgs
  {
    public BCWorkflowTransition Transition { get; set; }
    public List<string> ToDoPersons { get; set; }
  }
}
