// Stand-in for the host API (not the real product): a document was rerouted in its workflow.
using System.Collections.Generic;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class WorkflowRerouteEventArgs : DocumentEventArgs
  {
    public List<string> Persons { get; set; }
    public BCWorkflowState Target { get; set; }
  }
}
