// Stand-in for the host scripting API (not the real product): the host client and the named
// properties that scripts keep in the vault's metadata.
namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSMetadata
  {
    public BCSClient Client => new BCSClient(this);

    public BCSNamedProperties NamedProperties => new BCSNamedProperties(Services.Repository.Vault);
  }
}
