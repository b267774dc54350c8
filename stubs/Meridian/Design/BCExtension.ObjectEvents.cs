// Stand-in for the host API (not the real product): the document, briefcase, workflow and folder
// events of an extension's composer. The host raises them with BCExtension.RaiseEvent(name, args).
using System;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class BCExtension
  {
    public event EventHandler<BriefcaseEventArgs> AfterOpenBriefcase;
    public event EventHandler<CancelIncludeToBriefcaseEventArgs> BeforeIncludeToBriefcase;
    public event EventHandler<IncludeToBriefcaseEventArgs> AfterIncludeToBriefcase;
    public event EventHandler<CancelBriefcasePropertyEventArgs> BeforeWritePropertyToBriefcase;
    public event EventHandler<CancelBriefcasePropertyEventArgs> AfterReadPropertyFromBriefcase;
    public event EventHandler<CancelImportFromBriefcaseEventArgs> BeforeImportFromBriefcase;
    public event EventHandler<ImportFromBriefcaseEventArgs> AfterImportFromBriefcase;
    public event EventHandler<WorkflowPersonChangeEventArgs> AfterChangeWFPerson;
    public event EventHandler<WorkflowStateChangeEventArgs> AfterChangeWFState;
    public event EventHandler<WorkflowTransitionExecuteEventArgs> AfterExecuteTransition;
    public event EventHandler<WorkflowPersonsAssignEventArgs> AfterAssignToDoPersons;
    public event EventHandler<WorkflowRerouteEventArgs> AfterReroute;
    public event EventHandler<CancelDocumentEventArgs> BeforeRevokeWF;
    public event EventHandler<DocumentEventArgs> AfterRevokeWF;
    public event EventHandler<DocumentEventArgs> AfterCreateWorkingCopy;
    public event EventHandler<ReassignEventArgs> AfterSubmitWorkingCopy;
    public event EventHandler<CancelReassignEventArgs> BeforeRevokeWorkingCopy;
    public event EventHandler<ReassignEventArgs> AfterRevokeWorkingCopy;
    public event EventHandler<DocumentEventArgs> AfterDiscardFromProject;
    public event EventHandler<CancelReleaseToMasterEventArgs> BeforeReleaseToMaster;
    public event EventHandler<ReleaseToMasterEventArgs> AfterReleaseToMaster;
    public event EventHandler<CancelCopyEventArgs> BeforeCopy;
    public event EventHandler<DocumentTypeChangeEventArgs> AfterChangeDocumentType;
    public event EventHandler<ReassignToWorkAreaEventArgs> AfterReleaseDocument;
    public event EventHandler<AssignToWorkAreaEventArgs> AfterAssignToWP;
    public event EventHandler<CancelReassignToWorkAreaEventArgs> BeforeCancelDocument;
    public event EventHandler<ReassignToWorkAreaEventArgs> AfterCancelDocument;
    public event EventHandler<CancelCurrentObjectEventArgs> BeforeDelete;
    public event EventHandler<CurrentObjectEventArgs> AfterDelete;
    public event EventHandler<CurrentObjectEventArgs> AfterWizard;
    public event EventHandler<CancelAssignRolesOpenEventArgs> OpenAssignRoles;
    public event EventHandler<CancelAssignRolesCloseEventArgs> CloseAssignRoles;
  }
}
