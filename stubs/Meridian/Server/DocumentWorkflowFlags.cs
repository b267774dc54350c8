// Stand-in for the host API (not the real product): workflow states and flags of a document.
using System;

namespace FenveTor.InnoCielo.Meridian.Server
{
  [Flags]
  public enum DocumentWorkflowFlags
  {
    None = 0,
    DOCWF_RELEASED = 0x1,
    DOCWF_RESTRICTED = 0x2,
    Completed = 0x4,
    Declined = 0x8,
    Rejected = 0x10,
    CriticalToDo = 0x20,
    ConfidentialCriticalToDo = 0x40,
    CriticalUpdate = 0x80,
  }
}
