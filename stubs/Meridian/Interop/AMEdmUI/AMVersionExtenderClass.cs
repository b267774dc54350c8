// Stand-in for the host's COM object model (not the real product): submits working copies. The stand-in vault has no
// workflow or naming rules, so this does nothing but report that.
using System;

namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public class AMVersionExtenderClass : IAMVersionExtender
  {
    public void Init(object document, int parentWindow, object services) { }
    public void SubmitWorkingCopy(bool silent) { throw NotInStandIn(); }

    static Exception NotInStandIn()
    {
      return new NotSupportedException("Not in the stand-in: submits working copies.");
    }
  }
}
