// Stand-in for the host's COM object model (not the real product): changes workflow states.
using FenveTor.InnoCielo.Interop.AMEdm;
namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public interface IAMSDWFExtender
  {
    void Init(object document, int parentWindow, object services);
    void ChangeState(DWF_STATES state, string comment, object user);
  }
}
