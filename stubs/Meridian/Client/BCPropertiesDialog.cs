// Stand-in for the host client API (not the real product): a document's properties dialog. The
// stand-in shows no window: it closes as if the user changed nothing.
using System;
using System.Windows.Forms;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCPropertiesDialog : IDisposable
  {
    public BCPropertiesDialog(Server.BCDocument document, BCServiceProvider services)
    {
      Document = document ?? throw new ArgumentNullException(nameof(document));
    }

    public Server.BCDocument Document { get; private set; }

    public CommonDialogFlags Options { get; set; }

    public DialogResult ShowDialog(IWin32Window owner)
    {
      return DialogResult.Cancel;
    }

    public void Dispose() { }
  }
}
