// Stand-in for the host's COM interop (not the real product): an extension sink's registration, which raises
// its composer's ExtensionRegister.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface _IAMRegisterExtension
  {
    void RegisterExtension(AMSection section, AMComRef comRef);
  }
}
