// Stand-in for the host API (not the real product): document workflow states and flags; Status.Obsolete
// is the retired state.
using System;

namespace FenveTor.InnoCielo.Meridian.Server
{
  [Flags]
  public enum DocumentWorkflowFlags
  {
    None = 0,
    dwfToApprove = 0x1,
    dwfNotApproved = 0x2,
    dwfReleased = 0x4,
    DOCWF_RELEASED = dwfReleased,
    dwfFinished = 0x8,
    dwfPausedInError = 0x10,
    dwfRetired = 0x20,
    DOCWF_RESTRICTED = 0x40,
    Completed = 0x80,
    Declined = 0x100,
    Rejected = 0x200,
    CriticalToDo = 0x400,
    ConfidentialCriticalToDo = 0x800,
    CriticalUpdate = 0x1000,
    NotUnderWorkflow = 0x2000,
    NotUnderWorkflowAndReleased = 0x4000,
    Released = dwfReleased,
    InReview = dwfToApprove,
  }
}
