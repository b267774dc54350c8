// Stand-in for the host's COM user interface (not the real product): the states of the page frame's buttons.
namespace FenveTor.InnoCielo.Interop.AMOmlUI
{
  public enum AMPP_BUTTONS
  {
    AMPP_HIDDEN = 1,
    AMPP_DISABLED = 2,
  }
}
