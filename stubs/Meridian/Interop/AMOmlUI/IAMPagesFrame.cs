// Stand-in for the host's COM user interface (not the real product): the frame around property pages, whose
// buttons (OK, Cancel) a page can hide or disable.
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace FenveTor.InnoCielo.Interop.AMOmlUI
{
  [Guid("5c7d3a1e-2f44-4b8e-9a51-6d2b0e7c4f10")]
  public interface IAMPagesFrame
  {
    [IndexerName("State")]
    AMPP_BUTTONSM this[AMPP_BUTTONS button] { get; set; }
  }
}
