// Stand-in for the host API (not the real product): a document's workflow — its state, to-do person,
// manager, comment and log, kept as the document's workflow properties.
using System;
using System.Globalization;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum DocumentWorkflowFlags
  {
    DOCWF_RELEASED = 0,
    Completed = 0,
    DOCWF_RESTRICTED = 1,
    UnderChange = 2,
    Declined = 3,
    Rejected = 4,
    CriticalToDo = 5,
    CriticalUpdate = 6,
    ConfidentialCriticalToDo = 7,
  }

  public enum WorkflowStateKind
  {
    Released = 0,
    Co = 1,
  }

  public partial class BCDocumentWorkflow
  {
    readonly BCDocument document;

    internal BCDocumentWorkflow(BCDocument document)
    {
      this.document = document;
    }

    VaultObject Data => document.Data;

    public DocumentWorkflowFlags State
    {
      get { return (DocumentWorkflowFlags)int.Parse(Data.GetProperty("AMDocumentWorkFlowPropertySet._STATE") ?? "0", CultureInfo.InvariantCulture); }
      set { Data.SetProperty("AMDocumentWorkFlowPropertySet._STATE", ((int)value).ToString(CultureInfo.InvariantCulture)); }
    }

    /// <summary>The workflow status (state) of the document.</summary>
    public DocumentWorkflowFlags Status => State;

    public string StatusText => State == DocumentWorkflowFlags.Completed ? "Released" : State.ToString();

    public bool IsUnderRevision => State != DocumentWorkflowFlags.Completed;

    public string TodoPerson
    {
      get { return Data.GetProperty("AMDocumentWorkFlowPropertySet._TODOPERSON") ?? ""; }
      set { Data.SetProperty("AMDocumentWorkFlowPropertySet._TODOPERSON", value); }
    }

    public string Manager
    {
      get { return Data.GetProperty("AMDocumentWorkFlowPropertySet._MANAGER") ?? ""; }
      set { Data.SetProperty("AMDocumentWorkFlowPropertySet._MANAGER", value); }
    }

    public string Comment
    {
      get { return Data.GetProperty("AMDocumentWorkFlowPropertySet._COMMENT") ?? ""; }
      set { Data.SetProperty("AMDocumentWorkFlowPropertySet._COMMENT", value); }
    }

    public string Log => Data.GetProperty("AMDocumentWorkFlowPropertySet._LOG") ?? "";

    public void ClearLog() => Data.SetProperty("AMDocumentWorkFlowPropertySet._LOG", null);

    public void AddToLog(string text) => Data.SetProperty("AMDocumentWorkFlowPropertySet._LOG", Log + text + "\r\n");

    public void AddToLogWithTimeStamp(string text) => AddToLog(DateTime.Now.ToString("G", CultureInfo.InvariantCulture) + " " + text);

    public void ChangeTodoPerson(string person, string comment)
    {
      TodoPerson = person;
      Comment = comment;
    }

    /// <summary>Starts a new revision: the document goes under change and its version number goes up.</summary>
    public void CreateNewRevision()
    {
      State = DocumentWorkflowFlags.UnderChange;
      Data.Version++;
    }
  }
}
