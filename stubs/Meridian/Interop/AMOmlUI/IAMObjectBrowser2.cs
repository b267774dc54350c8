// Stand-in for the host's COM object model (not the real product): the dialog that picks a folder of a vault.
namespace FenveTor.InnoCielo.Interop.AMOmlUI
{
  public interface IAMObjectBrowser2
  {
    object SelectedVault { set; }
    void SetSelectedItemID(string id);
    void SelectObjectDlgEx(AMOB_DLGTYPES type, int parentWindow, object services);
    string SelectedItemID { get; }
  }
}
