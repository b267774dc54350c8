// Stand-in for the host's COM interop (not the real product): flags of a UI extension entry.
using System;

namespace FenveTor.InnoCielo.Interop.AMOm
{
  [Flags]
  public enum COMREF_FLAGS
  {
    BCOMREF_ENABLED = 1,
    BCOMREF_WITH_MENUITEMS = 2,
  }
}
