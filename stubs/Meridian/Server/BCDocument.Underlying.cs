// Stand-in for the host API (not the real product): a document's COM object (AMDocument), handed out
// through the API's proxy. The stand-in document is its own COM object.
using FenveTor.InnoCielo.Interop.AMEdm;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCDocument : AMDocument
  {
    public new object UnderlyingObject => new ComInterceptor(this, typeof(AMDocument)).GetTransparentProxy();
  }
}
