// Stand-in for the host API (not the real product): an entry of an extension's Commands.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class BCExtensionCommandItem
  {
    public object Tag { get; set; }

    public bool Visible { get; set; } = true;
  }
}
