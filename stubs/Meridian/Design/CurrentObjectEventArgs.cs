// Stand-in for the host API (not the real product): the object an event of the host client is about.
using System;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CurrentObjectEventArgs : EventArgs
  {
    public object CurrentObject { get; set; }
  }
}
