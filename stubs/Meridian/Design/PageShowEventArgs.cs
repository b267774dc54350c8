// Stand-in for the host API (not the real product): a page is shown.
using System;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class PageShowEventArgs : EventArgs
  {
  }
}
