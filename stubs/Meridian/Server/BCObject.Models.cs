// Stand-in for the host API (not the real product): the object behind an API object. The stand-in
// has no COM objects beneath its API, so it is the API object itself.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public abstract partial class BCObject
  {
    public object UnderlyingObject => this;
  }
}
