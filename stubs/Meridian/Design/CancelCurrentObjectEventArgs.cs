// Stand-in for the host API (not the real product): a cancellable event about the current object.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CancelCurrentObjectEventArgs : CurrentObjectEventArgs
  {
    public bool Cancel { get; set; }
  }
}
