// Stand-in for the host API (not the real product): making and deleting documents in a folder.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCFolder
  {
    /// <summary>A new, unnamed document of the type in this folder; the new-document wizard names it.</summary>
    public BCDocument NewDocument(BCDocumentType type)
    {
      var data = new VaultObject { Id = Repository.Vault.NewId("D"), Name = string.Empty, Parent = ID, Type = type.Name };
      Repository.Vault.Documents.Add(data);
      return new BCDocument(Repository, data);
    }

    /// <summary>Deletes a document of this folder and the references from and to it.</summary>
    public void DeleteFSObjectWithID(string id)
    {
      if (Repository.Vault.Documents.RemoveAll(d => d.Id == id && (d.Parent ?? Vault.RootId) == ID) == 0)
      {
        throw new MeridianException("The folder holds no document '" + id + "'.");
      }
      Repository.Vault.References.RemoveAll(r => r.Source == id || r.Destination == id);
    }
  }
}
