// Stand-in for the host API (not the real product): the composer's CommandLoad or CommandExecute.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CommandItemEventArgs : CommandEventArgs
  {
    public BCExtensionCommandItem Command { get; set; }
  }
}
