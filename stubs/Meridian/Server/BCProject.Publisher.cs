// Stand-in for the host API (not the real product): the project a project belongs to, the folder
// named by its project scope.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCProject
  {
    public BCProject ParentProject => string.IsNullOrEmpty(Data.ProjectScope) ? null : new BCProject(Repository, Repository.Vault.FindObject(Data.ProjectScope));
  }
}
