// Stand-in for the host scripting API (not the real product): the host client as scripts see it.
// Goto makes the object the extension host's current object.
using FenveTor.InnoCielo.Meridian.Extensions;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSClient
  {
    readonly BCSMetadata metadata;

    internal BCSClient(BCSMetadata metadata)
    {
      this.metadata = metadata;
    }

    public void Goto(string objectId)
    {
      var host = (ExtensionHost)metadata.Host;
      var target = host.Repository.GetFSObject(objectId) ?? throw new MeridianException("No object with the ID " + objectId + ".");
      host.Goto(target);
    }
  }
}
