// Stand-in for the host scripting API (not the real product): the services of the script that created
// the object (none when the host hands only the repository).
namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCScriptCallableObject
  {
    public Client.BCServiceProvider Services { get; set; }
  }
}
