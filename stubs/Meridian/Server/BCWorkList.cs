// Stand-in for the host API (not the real product): a user's work list; the stand-in keeps one per
// vault user.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCWorkList : BCObject
  {
    readonly VaultUser user;

    public BCWorkList(BCRepository repository, VaultUser user) : base(repository) { this.user = user; }

    public string User => user.Name;
    public string UserFullName => user.FullName ?? user.Name;
  }
}
