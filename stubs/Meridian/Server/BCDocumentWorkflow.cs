// Stand-in for the host API (not the real product): a document's workflow. The stand-in's one
// workflow takes a new document (state 0) to released, and a released one to retired; it has no
// workflow definitions with transitions of their own.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCDocumentWorkflow
  {
    readonly BCDocument document;

    internal BCDocumentWorkflow(BCDocument document)
    {
      this.document = document;
    }

    public DocumentWorkflowFlags Status => (DocumentWorkflowFlags)document.Data.WorkflowState;

    public DocumentWorkflowFlags PossibleNextStates =>
      Status == 0 ? DocumentWorkflowFlags.dwfReleased : Status == DocumentWorkflowFlags.dwfReleased ? DocumentWorkflowFlags.dwfRetired : 0;

    public void ChangeState(DocumentWorkflowFlags state, string comment, string person)
    {
      if ((PossibleNextStates & state) != state)
      {
        throw new MeridianException("The workflow cannot go to " + state + ".");
      }
      document.Data.WorkflowState = (int)state;
    }

    public BCWorkflowDef WorkflowDef => new BCWorkflowDef();

    public void RerouteToState(BCWorkflowState state)
    {
      document.Data.WorkflowState = (int)state.State;
    }

    public void ExecuteTransition(BCWorkflowTransition transition)
    {
      document.Data.WorkflowState = (int)transition.TargetState.State;
    }
  }
}
