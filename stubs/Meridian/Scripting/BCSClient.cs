// Stand-in for the host scripting API (not the real product): the client the user works in — how the
// current object came in (ImportType), going to an object, refreshing the views.
using System.Collections.Generic;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSClient
  {
    /// <summary>How the object being created came in (from a file, as a project, ...).</summary>
    public SImportFlags ImportType { get; set; }

    /// <summary>The objects the client was sent to, in order.</summary>
    public List<string> Visited { get; } = new List<string>();

    public void Goto(string objectId) => Visited.Add(objectId);

    public void Refresh(SRefreshFlags flags) { }
  }

  public partial class BCSMetadata
  {
    /// <summary>The client of the host; one per host.</summary>
    public BCSClient Client => Host is Extensions.ExtensionHost h ? h.Client : new BCSClient();
  }
}
