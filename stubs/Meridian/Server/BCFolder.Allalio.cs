// Stand-in for the host API (not the real product): folders and projects — subfolders, folder type, project
// definition and the role assignments of the folder.
using System;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCFolder
  {
    public BCFolder NewFolder(string name)
    {
      if (Repository.Vault.Folders.Any(f => f.Parent == ID && string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase)))
      {
        throw new MeridianException("The folder already exists: " + name);
      }
      var data = new VaultObject { Id = Repository.Vault.NewId("F"), Name = name, Parent = ID, Type = "AMFolder" };
      Repository.Vault.Folders.Add(data);
      return new BCFolder(Repository, data);
    }

    /// <summary>The folder's type; Nothing for a plain folder.</summary>
    public BCFolderType FolderType => string.IsNullOrEmpty(Data.Type) || Data.Type == "AMFolder" ? null : new BCFolderType(Repository, Repository.Vault.FolderTypes.FirstOrDefault(t => t.Id == Data.Type || t.Name == Data.Type) ?? new VaultType { Name = Data.Type });

    public string FolderTypeName => FolderType?.Name;

    public BCEnclosure Enclosure => new BCEnclosure(Repository, Data);
  }

  /// <summary>A folder that is a project, made from a project definition.</summary>
  public partial class BCProject : BCFolder
  {
    public BCProject(BCRepository repository, VaultObject data) : base(repository, data) { }

    public BCFolderType ProjectDefinition => new BCFolderType(Repository, new VaultType { Name = Data.ProjectDefinition });
  }


  /// <summary>The roles users hold on a folder (kept as properties "Role.&lt;role&gt;" = users separated by ';').</summary>
  public partial class BCEnclosure
  {
    readonly BCRepository repository;
    readonly VaultObject data;

    internal BCEnclosure(BCRepository repository, VaultObject data)
    {
      this.repository = repository;
      this.data = data;
    }

    public BCCollection<BCUserRoleAssignment> Assignments =>
      new BCCollection<BCUserRoleAssignment>(data.Properties.Where(p => p.Name.StartsWith("Role."))
        .SelectMany(p => (p.Value ?? "").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries).Select(u => new BCUserRoleAssignment(repository, p.Name.Substring(5), u))),
        a => a.Name);
  }

  public partial class BCUserRoleAssignment
  {
    public BCUserRoleAssignment(BCRepository repository, string role, string user)
    {
      UserRole = new BCUserRole(repository, repository.Vault.Roles.FirstOrDefault(r => r.Name == role) ?? new VaultRole { Name = role });
      Name = user;
    }

    public BCUserRole UserRole { get; private set; }
    public string Name { get; private set; }
  }

}
