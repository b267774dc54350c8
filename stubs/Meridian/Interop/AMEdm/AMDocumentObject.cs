// Stand-in for the host's COM object model (not the real product): a document of the stand-in vault, with
// its properties (kept as Set.Name), its outgoing references and its workflow state.
using System;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  class AMDocumentObject : AMDocument, IAMDocumentWorkFlow
  {
    /// <summary>The host's error for a name that another object of the folder has.</summary>
    internal const int DuplicateName = unchecked((int)0x8004201F);

    internal readonly AMDocumentRepositoryClass Repository;
    internal readonly VaultObject Data;

    internal AMDocumentObject(AMDocumentRepositoryClass repository, VaultObject data)
    {
      Repository = repository;
      Data = data;
    }

    Vault Vault
    {
      get { return Repository.Opened; }
    }

    public string ID
    {
      get { return Data.Id; }
    }

    object IAMDocument.Repository => Repository;

    string IAMDocument.Path => Repository.IDToPath(Data.Id);

    public string DisplayName
    {
      get { return Data.Name; }
      set
      {
        if (Vault.Documents.Concat(Vault.Folders).Any(o => o != Data && o.Parent == Data.Parent && string.Equals(o.Name, value, StringComparison.OrdinalIgnoreCase)))
        {
          throw new COMException("The folder holds " + value + " already.", DuplicateName);
        }
        Data.Name = value;
      }
    }

    public bool IsFolder
    {
      get { return false; }
    }

    public IAMFolder ParentFolder
    {
      get { return new AMFolderObject(Repository, Vault.Folders.FirstOrDefault(f => f.Id == Data.Parent)); }
    }

    public DateTime Modified
    {
      set { Data.SetProperty("Modified", value.ToString("s", CultureInfo.InvariantCulture)); }
    }

    public string ModifiedBy
    {
      set { Data.SetProperty("ModifiedBy", value); }
    }

    public string ImportedFrom
    {
      set { Data.SetProperty("ImportedFrom", value); }
    }

    public AMPropertyCollection LoadProperties(string propertySet)
    {
      return new AMPropertyCollectionObject(Data, propertySet);
    }

    /// <summary>Values set on the collection are written to the document at once: nothing is left to save.</summary>
    public void SaveProperties(AMPropertyCollection properties)
    {
    }

    public AMTableViewCollection OutgoingDocRefs(AMDocRefType refType, bool recursive)
    {
      var type = (AMTypeObject)refType;
      return new AMTableViewCollectionObject(Vault.References.Where(r => r.Source == Data.Id && (type == null || r.Type == type.Name))
        .Select(r => AMTableViewCollectionObject.Entry(r.Id, r.Id, new AMDocRefObject(Vault, r))));
    }

    public void DeleteOutGoingDocRefWithID(string id)
    {
      Vault.References.RemoveAll(r => r.Source == Data.Id && r.Id == id);
    }

    public AMDocRef NewDocRef(ref object target, AMDocRefType refType)
    {
      var reference = new VaultReference { Id = Vault.NewId("R"), Type = ((AMTypeObject)refType).Name, Source = Data.Id, Destination = ((AMDocumentObject)target).ID };
      Vault.References.Add(reference);
      return new AMDocRefObject(Vault, reference);
    }

    /// <summary>The document in the .NET API stand-in's one workflow (new → released → retired).</summary>
    BCDocumentWorkflow Workflow
    {
      get { return new BCDocument(new BCRepository(Vault), Data).Workflow; }
    }

    /// <summary>New (state 0), released, or in work for any other state of the workflow.</summary>
    public DWF_STATES Status
    {
      get
      {
        var state = Workflow.Status;
        return state == 0 ? DWF_STATES.DWF_STATE_ATTRIBUTE_NEW
          : state == DocumentWorkflowFlags.dwfReleased ? DWF_STATES.DWF_STATE_ATTRIBUTE_RELEASED : DWF_STATES.DWF_STATE_ATTRIBUTE_INWORK;
      }
    }

    /// <summary>The extenders' change of state: the workflow takes the document to released only.</summary>
    internal void ChangeState(DWF_STATES state, string comment, string user)
    {
      if (state != DWF_STATES.DWF_STATE_ATTRIBUTE_RELEASED)
      {
        throw new NotSupportedException("The stand-in's workflow goes to released only.");
      }
      Workflow.ChangeState(DocumentWorkflowFlags.dwfReleased, comment, user);
    }
  }
}
