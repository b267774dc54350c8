// Stand-in for the host API (not the real product): the host as the host's COM objects see it — a
// disposable wrapper whose underlying object is the page host (IAMExtensionHost) — and its client.
using FenveTor.InnoCielo.Interop.AMOmlUI;
using FenveTor.InnoCielo.Meridian.Scripting;

namespace FenveTor.InnoCielo.Meridian.Extensions
{
  public partial class ExtensionHost : DisposableObject, IAMExtensionHost
  {
    public BCSClient Client { get; } = new BCSClient();
  }
}
