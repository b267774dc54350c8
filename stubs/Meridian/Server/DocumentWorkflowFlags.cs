// Stand-in for the host API (not the real product): document workflow states; Status.Obsolete is the retired state.
namespace FenveTor.InnoCielo.Meridian.Server
{
  [System.Flags]
  public enum DocumentWorkflowFlags
  {
    dwfToApprove = 1,
    dwfNotApproved = 2,
    dwfReleased = 4,
    dwfFinished = 8,
    dwfPausedInError = 16,
    dwfRetired = 32,
  }
}
