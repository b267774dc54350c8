// Stand-in for the host API (not the real product): a document's references, workflow, master copy
// and project scope.
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCDocument
  {
    public bool CanDelete => true;

    public BCDocumentWorkflow Workflow => new BCDocumentWorkflow(this);

    public string MasterCopyID => Data.MasterCopy;

    public BCDocument MasterCopy => string.IsNullOrEmpty(MasterCopyID) ? null : (BCDocument)Repository.GetFSObject(MasterCopyID);

    public string ProjectScopeID => Data.ProjectScope;

    /// <summary>A new reference of the type from this document to the destination.</summary>
    public BCDocRef NewDocRef(string destinationId, BCDocRefType type)
    {
      Repository.GetFSObject(destinationId);
      var reference = new VaultReference { Id = Repository.Vault.NewId("R"), Type = type.ID, Source = ID, Destination = destinationId };
      Repository.Vault.References.Add(reference);
      return new BCDocRef(Repository, reference);
    }

    /// <summary>The references of the type that point to this document.</summary>
    public BCReadOnlyCollection<BCDocRef> IncomingDocRefs(BCDocRefType type, bool allVersions)
    {
      return new BCReadOnlyCollection<BCDocRef>(Repository.Vault.References.Where(r => r.Destination == ID && r.Type == type.ID)
        .Select(r => new BCDocRef(Repository, r)).ToList(), r => r.Row());
    }

    /// <summary>The references of the type from this document; removing one deletes it.</summary>
    public BCCollection<BCDocRef> OutgoingDocRefs(BCDocRefType type, bool allVersions)
    {
      return new BCCollection<BCDocRef>(Repository.Vault.References.Where(r => r.Source == ID && r.Type == type.ID)
        .Select(r => new BCDocRef(Repository, r)).ToList(), r => r.ID, null, r => Repository.Vault.References.Remove(r.Data)) { Row = r => r.Row() };
    }

    public void DeleteOutGoingDocRefWithID(string referenceId)
    {
      if (Repository.Vault.References.RemoveAll(r => r.Id == referenceId && r.Source == ID) == 0)
      {
        throw new MeridianException("The document has no reference '" + referenceId + "'.");
      }
    }
  }
}
