// Stand-in for the host's COM object model (not the real product): the dialog that picks a work area (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMUI
{
  public interface IAmContextDlg
  {
    object SelectedVault { get; set; }
    bool ShowWorkAreaDlg(int parentWindow);
  }
}
