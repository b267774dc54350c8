// Stand-in for the host API (not the real product): a page is hidden (the user leaves its tab).
using System;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class BCExtensionPageControl
  {
    public event EventHandler Hidden;

    public void RaiseHidden() => Hidden?.Invoke(this, EventArgs.Empty);
  }
}
