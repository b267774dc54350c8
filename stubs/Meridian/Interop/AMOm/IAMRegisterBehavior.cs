// Stand-in for the host's COM interop (not the real product): registers a system behavior.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IAMRegisterBehavior
  {
    void RegisterSystemBehaviors(AMSection section);
  }
}
