// Stand-in for the host API (not the real product): an event about one document.
using System;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class DocumentEventArgs : EventArgs
  {
    public BCDocument Document { get; set; }
  }
}
