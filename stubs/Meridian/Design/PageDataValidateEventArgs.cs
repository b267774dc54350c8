// Stand-in for the host API (not the real product): a page validates its data when the user confirms (OK).
using System;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class PageDataValidateEventArgs : EventArgs
  {
    public bool Cancel { get; set; }
    public bool HandleError { get; set; }
  }
}
