// Stand-in for the host's COM object model (not the real product): the dialog that picks a vault.
namespace FenveTor.InnoCielo.Interop.AMOmlUI
{
  public interface IAMOpenVaultDlg
  {
    object SelectedVault { get; set; }
    bool ShowDateTime { set; }
    bool ShowDatastores { set; }
    bool ShowWorkPackages { set; }
    bool Show(int parentWindow);
  }
}
