// Stand-in for the host scripting API (not the real product): how the object being created came in
// (the host's ImportType) and refreshing the client's views.
using FenveTor.InnoCielo.Meridian.Extensions;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSClient
  {
    /// <summary>How the object being created came in (from a file, as a project, ...).</summary>
    public SImportFlags ImportType => (metadata.Host as ExtensionHost)?.ImportType ?? SImportFlags.None;

    /// <summary>Refreshes the client's views; the stand-in client shows the vault as it is.</summary>
    public void Refresh(SRefreshFlags flags) { }
  }
}
