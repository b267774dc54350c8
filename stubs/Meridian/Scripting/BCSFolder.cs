// Stand-in for the host's scripting API (not the real product): a folder or project as vault scripts see it.
using System;
using System.Linq;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSFolder : IDisposable
  {
    internal readonly BCRepository Repository;
    internal readonly VaultObject Data;

    public BCSFolder(BCRepository repository, string id)
    {
      Repository = repository;
      Data = repository.Vault.Folders.FirstOrDefault(f => f.Id == id) ?? throw new ArgumentException("Folder not found: " + id);
      Properties = new BCSPropertyValues(repository, Data);
    }

    public BCSPropertyValues Properties { get; private set; }
    public string ID => Data.Id;
    public string Name => Data.Name;
    public string Path => new BCFolder(Repository, Data).Path;
    public BCSFolder ParentFolder => Data.Parent == null ? null : new BCSFolder(Repository, Data.Parent);

    /// <summary>The nearest project above the folder, or Nothing.</summary>
    public BCSProject ParentProject => ProjectAbove(Repository, Data);

    internal static BCSProject ProjectAbove(BCRepository repository, VaultObject data)
    {
      for (var f = repository.Vault.Folders.FirstOrDefault(x => x.Id == data.Parent); f != null; f = repository.Vault.Folders.FirstOrDefault(x => x.Id == f.Parent))
      {
        if (f.IsProject)
        {
          return new BCSProject(repository, f.Id);
        }
      }
      return null;
    }

    public void Dispose() { }
  }

  public partial class BCSProject : BCSFolder
  {
    public BCSProject(BCRepository repository, string id) : base(repository, id) { }
  }
}
