// Stand-in for the host scripting API (not the real product): script metadata for a document with a
// window for the scripts' dialogs, and the evaluation of the vault's server script functions
// (Vault.Scripts, written as ScriptExpression.cs reads them) with arguments.
using System.Linq;
using System.Windows.Forms;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSMetadata
  {
    public BCSMetadata(Client.BCServiceProvider services, Server.BCFSObject fsObject, IWin32Window owner) : this(services, fsObject) { }

    public bool IsDisposed { get; private set; }

    public object EvaluateScriptExpression(string expression, object arguments)
    {
      var script = Services.Repository.Vault.Scripts.FirstOrDefault(s => s.Name == expression);
      if (script == null)
      {
        throw new MeridianException("The vault has no script '" + expression + "'.");
      }
      return ScriptExpression.Evaluate(script.Text, arguments as object[] ?? new[] { arguments });
    }
  }
}
