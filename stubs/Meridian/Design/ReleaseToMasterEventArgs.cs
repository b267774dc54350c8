// Stand-in for the host API (not the real product): a project copy was released to its master document.
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class ReleaseToMasterEventArgs : DocumentEventArgs
  {
    public BCDocument Master { get; set; }
  }
}
