// Stand-in for the host's COM object model (not the real product): binds a host UI object to a vault object.
namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public interface IAMEdmUIPersist
  {
    void Init(object target, object services);
  }
}
