// Stand-in for the host's COM interop (not the real product): registers, unregisters and reports a system
// behavior.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IAMRegisterBehavior2
  {
    void RegisterSystemBehaviors(AMSection section);
    void UnregisterSystemBehaviors(AMSection section);
    int get_RegistrationStatusSystemBehaviors(AMSection section);
  }
}
