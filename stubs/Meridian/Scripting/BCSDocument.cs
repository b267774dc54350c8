// Stand-in for the host's scripting API (not the real product): a document as vault scripts and extensions
// see it, over the stand-in vault.
using System;
using System.Linq;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSDocument : IDisposable
  {
    internal readonly BCRepository Repository;
    internal readonly VaultObject Data;

    public BCSDocument(BCRepository repository, string id)
    {
      Repository = repository;
      Data = repository.Vault.Documents.FirstOrDefault(d => d.Id == id) ?? throw new ArgumentException("Document not found: " + id);
      Properties = new BCSPropertyValues(repository, Data);
    }

    BCDocument Document => new BCDocument(Repository, Data);

    /// <summary>The document's property values by full name (Set.Property).</summary>
    public BCSPropertyValues Properties { get; private set; }

    public string ID => Data.Id;
    public string GlobalID => PropertyValues.GlobalID(Repository.Vault, Data);
    public string Path => Document.Path;
    public string FileName => Data.Name;
    public string DisplayName => Data.Name;
    public int Revision => Data.Version;
    public BCSUser CreatedBy => new BCSUser(Repository, Data.GetProperty("AMFSObjectPropertySet._CREATEDBY"));
    public DateTime Created => (DateTime?)PropertyValues.Get(Repository.Vault, Data, "AMFSObjectPropertySet._CREATED") ?? DateTime.MinValue;
    public DateTime Modified => Document.Modified;
    public bool IsUnderRevision => Document.Workflow.IsUnderRevision;
    public bool IsInCurrentWA => Document.Versionable.InCurrentWorkPackage;
    public int WorkFlowState => (int)Document.Workflow.Status;
    public BCSUser WorkFlowTodoPerson => new BCSUser(Repository, Document.Workflow.TodoPerson);
    public BCSUser WorkFlowManager => new BCSUser(Repository, Document.Workflow.Manager);

    public BCSFolder ParentFolder => Data.Parent == null ? null : new BCSFolder(Repository, Data.Parent);

    /// <summary>The nearest project folder above the document, or Nothing.</summary>
    public BCSProject ParentProject => BCSFolder.ProjectAbove(Repository, Data);

    public void Log(string text) => Document.Workflow.AddToLog(text);
    public void ChangeTodoPerson(string person, string comment) => Document.Workflow.ChangeTodoPerson(person, comment);
    public void ChangeManager(string manager) => Document.Workflow.Manager = manager;
    public void ReassignToDoPersons(object persons, string comment = null) => Document.Workflow.ChangeTodoPerson(BCSQuery.Names(persons).FirstOrDefault(), comment);
    public void ReassignManagers(object managers, string comment = null) => Document.Workflow.Manager = BCSQuery.Names(managers).FirstOrDefault();

    /// <summary>Releases the document's lock in the user's local workspace (a lock held under the user's
    /// name); other locks stay.</summary>
    public void UnlockLWS()
    {
      var document = Document;
      if (string.Equals(document.LockID, Repository.Vault.User, StringComparison.OrdinalIgnoreCase))
      {
        document.LockID = null;
      }
    }

    /// <summary>Drops the property values set in this session that are not applied yet; values here are applied at once.</summary>
    public void ResetPropertyValues() { }

    public void ApplyPropertyValues() => Save();

    /// <summary>Runs a vault script function on the remote vault for the document with the same global ID.</summary>
    public object CallRemote(string url, string userName, string password, string vaultName, string functionName, object arguments = null)
    {
      return Client.RemoteVaults.Call(url, userName, password, vaultName, GlobalID, functionName, arguments);
    }

    void Save()
    {
      if (Repository.Vault.FilePath != null)
      {
        Repository.Vault.Save();
      }
    }

    public void Dispose() { }
  }

  /// <summary>Property values of a vault object by full name (the default member Item).</summary>
  public partial class BCSPropertyValues
  {
    readonly BCRepository repository;
    readonly VaultObject data;

    internal BCSPropertyValues(BCRepository repository, VaultObject data)
    {
      this.repository = repository;
      this.data = data;
    }

    public object this[string name]
    {
      get { return PropertyValues.Get(repository.Vault, data, name); }
      set
      {
        PropertyValues.Set(repository.Vault, data, name, value);
        if (repository.Vault.FilePath != null)
        {
          repository.Vault.Save();
        }
      }
    }
  }
}
