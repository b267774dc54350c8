// Stand-in for the host's COM object model (not the real product): the work-area dialog; the stand-in picks
// work areas in its vault dialog (AMOpenVaultClass) instead.
using System;

namespace FenveTor.InnoCielo.Interop.AMUI
{
  public class AmContextDlgClass : IAmContextDlg
  {
    public object SelectedVault { get; set; }

    public bool ShowWorkAreaDlg(int parentWindow)
    {
      throw new NotSupportedException("Not in the stand-in: the work-area dialog.");
    }
  }
}
