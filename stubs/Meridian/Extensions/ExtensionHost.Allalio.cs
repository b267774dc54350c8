// Stand-in for the host API (not the real product): the host as the host's COM objects see it — a
// disposable wrapper whose underlying object is the page host (IAMExtensionHost) — and how the object
// it creates came in.
using FenveTor.InnoCielo.Interop.AMOmlUI;
using FenveTor.InnoCielo.Meridian.Scripting;

namespace FenveTor.InnoCielo.Meridian.Extensions
{
  public partial class ExtensionHost : DisposableObject, IAMExtensionHost
  {
    /// <summary>How the object being created came in (the client's ImportType).</summary>
    public SImportFlags ImportType { get; set; }
  }
}
