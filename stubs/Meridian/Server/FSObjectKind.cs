// Stand-in for the host API (not the real product): the kinds of object a folder's elements are
// listed for.
using System;

namespace FenveTor.InnoCielo.Meridian.Server
{
  [Flags]
  public enum FSObjectKind
  {
    fsoSubFolder = 1,
    fsoDocument = 2,
  }
}
