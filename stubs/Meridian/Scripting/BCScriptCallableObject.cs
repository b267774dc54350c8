// Stand-in for the host scripting API (not the real product): the base of the .NET objects vault scripts
// create (CreateObject by ProgId); the host hands it the repository the script runs in.
namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCScriptCallableObject
  {
    /// <summary>The repository of the vault whose script created the object.</summary>
    public Server.BCRepository Repository { get; set; }
  }
}
