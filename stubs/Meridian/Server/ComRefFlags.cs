// Stand-in for the host API (not the real product): flags of a registered UI extension (the same
// bits as Interop.AMOm.COMREF_FLAGS).
using System;

namespace FenveTor.InnoCielo.Meridian.Server
{
  [Flags]
  public enum ComRefFlags
  {
    None = 0,
    Enabled = 1,
    WithMenuItems = 2,
  }
}
