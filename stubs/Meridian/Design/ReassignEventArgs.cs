// Stand-in for the host API (not the real product): a working copy was submitted or revoked.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class ReassignEventArgs : DocumentEventArgs
  {
  }
}
