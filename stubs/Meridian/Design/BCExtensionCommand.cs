// Stand-in for the host API (not the real product): a command an extension adds to the host's menus.
using System;
using System.Drawing;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class BCExtensionCommand : BCExtensionCommandItem
  {
    public BCExtensionCommand() { }

    public BCExtensionCommand(string caption)
    {
      Caption = caption;
    }

    public string Caption { get; set; }
    public bool Checked { get; set; }
    public bool Enabled { get; set; } = true;
    public Icon Icon { get; set; }
    public bool WizardEnabled { get; set; }

    public event EventHandler<CommandEventArgs> Load;
    public event EventHandler<CommandEventArgs> Execute;

    internal void RaiseLoad(CommandEventArgs e) => Load?.Invoke(this, e);

    internal void RaiseExecute(CommandEventArgs e) => Execute?.Invoke(this, e);
  }
}
