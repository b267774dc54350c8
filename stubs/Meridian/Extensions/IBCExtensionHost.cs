// Stand-in for the host API (not the real product): what the host client hands an extension. It is
// also the owner window of the extension's dialogs.
using System.Windows.Forms;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Scripting;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Extensions
{
  public partial interface IBCExtensionHost : IWin32Window
  {
    BCRepository Repository { get; }
    BCSMetadata ScriptObjects { get; }
    BCServiceProvider Services { get; }
    /// <summary>The document, folder or environment the user works on.</summary>
    object CurrentObject { get; }
    BCSBatchOperation BatchOperation { get; }
    BCImportDetails ImportDetails { get; }
    object UnderlyingObject { get; }
  }
}
