// Stand-in for the host API (not the real product): a privilege defined in the vault.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCPrivilege : BCObject
  {
    internal readonly VaultPrivilege Data;

    internal BCPrivilege(BCRepository repository, VaultPrivilege data) : base(repository)
    {
      Data = data;
    }

    public string Name => Data.Name;

    public string DisplayName => Data.DisplayName;

    public string Category
    {
      get { return Data.Category; }
      set { Data.Category = value; }
    }
  }
}
