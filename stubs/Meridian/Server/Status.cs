// Stand-in for the host API (not the real product): document status values, as workflow states.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public static class Status
  {
    public const DocumentWorkflowFlags Obsolete = DocumentWorkflowFlags.dwfRetired;
  }
}
