// Stand-in for the host API (not the real product): a command's Load or Execute.
using System;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CommandEventArgs : EventArgs
  {
    public object CurrentObject { get; set; }
  }
}
