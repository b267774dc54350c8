// Stand-in for the host API (not the real product): the host initializes an extension or a page.
using System;
using FenveTor.InnoCielo.Meridian.Extensions;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class InitializeEventArgs : EventArgs
  {
    public IBCExtensionHost Host { get; set; }
  }
}
