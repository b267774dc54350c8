// Stand-in for the host API (not the real product): the folder an object is in.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public abstract partial class BCFSObject
  {
    public BCFolder ParentFolder => (BCFolder)Repository.GetFSObject(Data.Parent ?? Vault.RootId);
  }
}
