// Stand-in for the host API (not the real product): a document's work area and draft version.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCVersionable
  {
    /// <summary>Whether the document is in the work area the user works in (both none: the main area).</summary>
    public bool InCurrentWorkPackage => (document.Data.WorkArea ?? string.Empty) == (document.Repository.Vault.WorkArea ?? string.Empty);

    /// <summary>Ends the draft: the document becomes a released version.</summary>
    public void EndDraftVersion(EndDraftVersionFlags flags, string comment)
    {
      document.Data.WorkflowState = (int)DocumentWorkflowFlags.dwfReleased;
    }
  }
}
