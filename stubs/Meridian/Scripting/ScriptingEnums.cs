// Stand-in for the host's scripting API (not the real product): the flag sets vault scripts use. Members
// spelled differently by callers are aliases of one value.
using System;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  [Flags]
  public enum SImportFlags
  {
    None = 0,
    FromFile = 1,
    Document = 2,
    FormsDocument = 4,
    MonitoredDocument = 8,
    Link = 16,
    Project = 32,
    SubProject = 64,
    WorkArea = 128,
  }

  public enum SDocumentWorkflowFlags
  {
    None = 0,
    Completed = 1,
  }

  [Flags]
  public enum SRefreshFlags
  {
    None = 0,
    VCRF_REFRESH_OPEN_PANES = 1,
    refreshBC_BRIEFCASE = 2,
  }
}
