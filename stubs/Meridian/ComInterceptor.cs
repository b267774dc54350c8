// Stand-in for the host API (not the real product): the proxy through which the API hands out the COM
// object beneath an API object; TargetObject is that object, and calls through the proxy go to it.
using System;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class ComInterceptor : RealProxy
  {
    public ComInterceptor(object target, Type interfaceType) : base(interfaceType)
    {
      TargetObject = target;
    }

    public object TargetObject { get; private set; }

    public override IMessage Invoke(IMessage msg)
    {
      var call = (IMethodCallMessage)msg;
      var result = call.MethodBase.Invoke(TargetObject, call.Args);
      return new ReturnMessage(result, call.Args, call.ArgCount, call.LogicalCallContext, call);
    }
  }
}
