// Stand-in for the host API (not the real product): what a reference type is used for.
using System;

namespace FenveTor.InnoCielo.Meridian.Server
{
  [Flags]
  public enum DocRefTypeFlags
  {
    None = 0,
    DocRefTypeAMM = 1,
  }
}
