// Stand-in for the host API (not the real product): a document's workflow people and log — to-do person,
// manager, comment and log, kept as the document's workflow properties — and its revisions.
using System;
using System.Globalization;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCDocumentWorkflow
  {
    VaultObject Data => document.Data;

    DocumentWorkflowFlags State
    {
      get { return (DocumentWorkflowFlags)Data.WorkflowState; }
      set { Data.WorkflowState = (int)value; }
    }

    public string StatusText => State == DocumentWorkflowFlags.dwfReleased ? "Released" : State == 0 ? "New" : "Under change";

    /// <summary>True while a new revision of the document is being made (not released).</summary>
    public bool IsUnderRevision => State != DocumentWorkflowFlags.dwfReleased && State != 0;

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

    /// <summary>Starts a new revision: the document goes to be approved and its version number goes up.</summary>
    public void CreateNewRevision()
    {
      State = DocumentWorkflowFlags.dwfToApprove;
      Data.Version++;
    }
  }
}
