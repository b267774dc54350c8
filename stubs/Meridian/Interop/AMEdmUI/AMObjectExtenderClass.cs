// Stand-in for the host's COM object model (not the real product): calculates file names. The stand-in vault has no
// workflow or naming rules, so this does nothing but report that.
using System;

namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public class AMObjectExtenderClass
  {
    public void Init(object document, int parentWindow, object services) { }
    public string CalculateFileName() { throw NotInStandIn(); }

    static Exception NotInStandIn()
    {
      return new NotSupportedException("Not in the stand-in: calculates file names.");
    }
  }
}
