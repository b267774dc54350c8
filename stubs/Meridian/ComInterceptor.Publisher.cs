// Stand-in for the host API (not the real product): the wrapper that traces calls to a COM object the
// host hands in. The stand-in's objects are plain .NET objects, so the wrapper is the object itself.
using System;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class ComInterceptor
  {
    public static object GetWrapper(object comObject, Type interfaceType, IComTracer tracer, bool ownsObject = false)
    {
      return comObject;
    }
  }
}
