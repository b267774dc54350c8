// Stand-in for the host API (not the real product): the host client going to another object (the
// scripts' Client.Goto); the stand-in client follows it through GoneTo.
using System;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Extensions
{
  public partial class ExtensionHost
  {
    public event EventHandler GoneTo;

    internal void Goto(BCFSObject target)
    {
      CurrentObject = target;
      GoneTo?.Invoke(this, EventArgs.Empty);
    }
  }
}
