// Stand-in for the host's COM user interface (not the real product): on or off for a page frame button state.
namespace FenveTor.InnoCielo.Interop.AMOmlUI
{
  public enum AMPP_BUTTONSM
  {
    AMPPM_OFF = 0,
    AMPPM_ON = 1,
  }
}
