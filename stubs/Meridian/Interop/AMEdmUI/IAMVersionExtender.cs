// Stand-in for the host's COM object model (not the real product): submits working copies.
namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public interface IAMVersionExtender
  {
    void Init(object document, int parentWindow, object services);
    void SubmitWorkingCopy(bool silent);
  }
}
