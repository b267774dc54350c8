// Stand-in for the host's COM object model (not the real product): kinds of object browser dialogs.
namespace FenveTor.InnoCielo.Interop.AMOmlUI
{
  public enum AMOB_DLGTYPES { AMOB_FOLDERS }
}
