// Stand-in for the host client API (not the real product): commands on a document's items, such as
// listing its external references (xrefs). The stand-in vault keeps no xrefs, so a command yields no
// result.
using System;

namespace FenveTor.InnoCielo.Meridian.Client
{
  [Flags]
  public enum ItemOptionFlags
  {
    result2Enable = 1,
    symbolic = 2,
    managed = 4,
  }

  public enum ItemCommand
  {
    SYSITEMCMD_XREF_IN = 1,
  }

  public partial class BCEdmItemsUI : IDisposable
  {
    public BCEdmItemsUI(Server.BCDocument document)
    {
      Document = document ?? throw new ArgumentNullException(nameof(document));
    }

    public Server.BCDocument Document { get; private set; }

    public ItemOptionFlags Options { get; private set; }

    /// <summary>The items the last command gave; null when it gave none.</summary>
    public object[] LastResult { get; private set; }

    public void SetOptions(ItemOptionFlags options)
    {
      Options = options;
    }

    public void InvokeCommand(object owner, ItemCommand command)
    {
      LastResult = null;
    }

    public void Dispose() { }
  }
}
