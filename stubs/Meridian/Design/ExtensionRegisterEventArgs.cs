// Stand-in for the host API (not the real product): an extension is registered in (or removed from) the vault.
using System;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class ExtensionRegisterEventArgs : EventArgs
  {
    public BCComRef ExtensionRef { get; set; }
    public BCEnvironment Environment { get; set; }
  }
}
