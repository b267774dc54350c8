// Stand-in for the host client API (not the real product): options of the client's dialogs.
namespace FenveTor.InnoCielo.Meridian.Client
{
  [System.Flags]
  public enum CommonDialogFlags
  {
    bmCDF_ReadOnly = 1,
    ReadOnly = bmCDF_ReadOnly,
    bmCDF_MustBeApprovedByAccessControls = 2,
    bmCDF_MustBeApprovedByEditControl = 4,
    NoCategory = 8,
    NoRevision = 16,
    ModeSheetParent = 32,
  }
}
