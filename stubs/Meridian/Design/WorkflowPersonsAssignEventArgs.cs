// Stand-in for the host API (not the real product): to-do persons were assigned to a document.
using System.Collections.Generic;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class WorkflowPersonsAssignEventArgs : DocumentEventArgs
  {
    public List<string> Persons { get; set; }
  }
}
