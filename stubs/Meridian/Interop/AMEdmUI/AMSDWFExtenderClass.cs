// Stand-in for the host's COM object model (not the real product): changes workflow states. The stand-in vault has no
// workflow or naming rules, so this does nothing but report that.
using System;

namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public class AMSDWFExtenderClass : IAMSDWFExtender
  {
    public void Init(object document, int parentWindow, object services) { }
    public void ChangeState(AMEdm.DWF_STATES state, string comment, object user) { throw NotInStandIn(); }

    static Exception NotInStandIn()
    {
      return new NotSupportedException("Not in the stand-in: changes workflow states.");
    }
  }
}
