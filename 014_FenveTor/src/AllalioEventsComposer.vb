Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms

Imports FenveTor.InnoCielo.Meridian.Design
Imports FenveTor.InnoCielo.Meridian.Client
Imports FenveTor.InnoCielo.Meridian.Server
Imports FenveTor.InnoCielo.Meridian.Scripting


''' <summary>
''' Extension class whose Handles clauses attach it to the base extension's document, briefcase,
''' workflow, wizard and release events; its private fields hold values read from one briefcase
''' property event until AfterImportUpdateProperties applies and clears them.
''' </summary>
<ComVisible(False)> _
Public Class AllalioEventsComposer
  Inherits BCExtension

  ''' <summary>
  ''' Disposed together with the extension when Dispose runs with disposing True; it is never handed
  ''' to callers.
  ''' </summary>
  Private components As System.ComponentModel.IContainer

  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Sub New(ByVal container As System.ComponentModel.IContainer)
    ' Runs the parameterless constructor first, so InitializeComponent and Logger.EnableLog run
    ' before the instance is registered with the container.
    MyClass.New()
    ' A Nothing container is allowed; the extension is then simply not tracked for disposal by a
    ' container.
    If container IsNot Nothing Then
      container.Add(Me)
    End If
  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' The Try/Finally makes sure the base class is disposed even if disposing the components
    ' throws.
    Try
      ' Managed components are released only on an explicit Dispose, not when disposing is False.
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      ' Always reached, so the base BCExtension gets its own cleanup after the local components.
      MyBase.Dispose(disposing)
    End Try
  End Sub

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.DisplayName = "AllalioEvents"
  End Sub

  ''' <summary>
  ''' Holds the incoming MODIFIEDBY value from AfterReadPropertyFromBriefcase until
  ''' AfterImportUpdateProperties writes it to the new version and resets it to "".
  ''' </summary>
  Private m_OwnerModifiedBy As String

  ''' <summary>
  ''' Holds the incoming ALLALIOLog text between AfterReadPropertyFromBriefcase and
  ''' AfterImportUpdateProperties, which rebuilds the workflow log from it and then clears it.
  ''' </summary>
  Private m_GCFWFLog As String
#Region " Meridian Event Handlers "

  ''' <summary>
  ''' Result of LockedIn: where the document's ALLALIO lock points relative to the share being
  ''' exported to, and whether a transfer to that share is still pending.
  ''' </summary>
  Public Enum LockedState
    ''' <summary>
    ''' No lock text starting with "$ALLALIO", so this vault owns the document; also the value
    ''' LockedIn returns when only Custom.ALLALIOTempLock has the prefix.
    ''' </summary>
    SOURCE_OWNER
    ''' <summary>
    ''' The lock says a transfer is pending and names the target share.
    ''' </summary>
    PENDING_TO_TARGET
    ''' <summary>
    ''' The lock says a transfer is pending to a share other than the target.
    ''' </summary>
    PENDING_TO_OTHER
    ''' <summary>
    ''' The lock names the target share with no pending transfer, so the target already owns the
    ''' document.
    ''' </summary>
    TARGET_OWNER
    ''' <summary>
    ''' The lock names a share other than the target with no pending transfer.
    ''' </summary>
    OTHER_OWNER
  End Enum

  ''' <summary>
  ''' Kind of briefcase being imported, chosen by IsAllalioImport from the ALLALIOBriefcaseTag vault
  ''' argument.
  ''' </summary>
  Public Enum BrcSource
    ''' <summary>
    ''' Returned when the tag is empty or contains neither "::ICM" nor "::SHAREPOINT"; every import
    ''' handler then returns without doing anything.
    ''' </summary>
    NotAllalio = 0
    ''' <summary>
    ''' The tag contains "::ICM"; this test comes first, so a tag with both markers counts as
    ''' Meridian.
    ''' </summary>
    Meridian = 1
    ''' <summary>
    ''' The tag contains "::SHAREPOINT"; AfterImportFromBriefcase then reads only the source share
    ''' and always forces a property update.
    ''' </summary>
    SharePoint = 2
  End Enum

#End Region

#Region " ALLALIO Deployment "

  ''' <summary>
  ''' Author name from Custom.ALLALIOKronoDocAuthor, kept until AfterImportUpdateProperties passes
  ''' it to SetCreatedBy.
  ''' </summary>
  Private m_CreatedBy As String

#End Region

#Region " ALLALIO Workflow "

  Private m_WorkflowTodoPerson As String

#End Region

#Region " Project Portal "

  ''' <summary>
  ''' Reset to False for every portal target in BeforeIncludeToBriefcase and set True when
  ''' WorkWebPortal throws ALLALIOProjectPortalException; BeforeWritePropertyToBriefcase then writes
  ''' "$GCFNOPROJECT" into Custom.GCFWEBSITEARG2.
  ''' </summary>
  Private m_NoParentProjectPortal As Boolean = False

#End Region

#Region " ALLALIO Folder "

  ''' <summary>
  ''' Set by CheckAllalioFolderProperties on DataInitialize; True only when all three ALLALIO folder
  ''' properties exist, which turns on folder-based enlistment in AfterWizard and the release check
  ''' in BeforeReleaseToMaster.
  ''' </summary>
  Private _allalioFolderDefined As Boolean

#End Region

#Region "AllalioEventsComposerInit"

  ''' <summary>
  ''' integrate with designeditor
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides ReadOnly Property Pages() As System.Collections.Generic.List(Of FenveTor.InnoCielo.Meridian.Design.BCExtensionPageControl)
    Get
      ' A new empty list is returned on each read, so this extension adds no pages to the design
      ' editor.
      Dim pageList As New List(Of BCExtensionPageControl)()
      Return pageList
    End Get
  End Property

  ''' <summary>
  ''' integrate with wizard editor
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides ReadOnly Property WizardPages() As System.Collections.Generic.List(Of FenveTor.InnoCielo.Meridian.Design.BCExtensionPageControl)
    Get
      ' Also empty on each read, so the wizard editor shows no extra pages for this extension.
      Dim wizPageList As New List(Of BCExtensionPageControl)()
      Return wizPageList
    End Get
  End Property

  ''' <summary>
  ''' Sets the display name and turns logging on before any event handler can call Logger.Write.
  ''' </summary>
  Public Sub New()

    InitializeComponent()
    ' Logging must be enabled here, since every handler below writes its progress and exceptions
    ' through Logger.
    Logger.EnableLog()

  End Sub

#End Region

#Region "ALLALIO Methods"

#Region "Document Methods"

  ''' <summary>
  ''' DataInitialize
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub AllalioEventsComposer_DataInitialize(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.InitializeEventArgs) Handles MyBase.DataInitialize
    ' Works out once per data initialization whether ALLALIO folder properties exist; AfterWizard
    ' and BeforeReleaseToMaster later read the cached flag.
    CheckAllalioFolderProperties()
  End Sub

  ''' <summary>
  ''' AfterOpenBriefcase add new audit trial entry on each briefcase service start
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub AllalioEventsComposer_AfterOpenBriefcase(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.BriefcaseEventArgs) Handles MyBase.AfterOpenBriefcase
    ' New audit and star objects for every opened briefcase. The include and import handlers use
    ' AuditAllalio.
    AuditAllalio = New AuditTrials(ExtensionHost)
    ' Star configuration (NoStar, Hub or Spoke) of this vault, refreshed for each briefcase as
    ' well.
    startop = New StarInfo(ExtensionHost)
  End Sub

  ''' <summary>
  ''' IsAllalioExport
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function IsAllalioExport() As Boolean
    Dim tag As String
    ' The tag is set by the caller that builds the briefcase; reading it from vault arguments lets
    ' every handler of the same batch see it.
    tag = ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOBriefcaseTag")
    ' The tag must start with "$ALLALIO::EXPORT". BeforeIncludeToBriefcase accepts any "$ALLALIO" prefix.
    If Not String.IsNullOrEmpty(tag) AndAlso tag.StartsWith("$ALLALIO::EXPORT") Then
      ' Export handlers only go on when this returns True; a Nothing or empty tag gives False.
      Return True
    End If
    Return False
  End Function

  ''' <summary>
  ''' SetVaultArgumentIsAllalio
  ''' </summary>
  ''' <remarks></remarks>
  Sub SetVaultArgumentIsAllalio()
    ' Other handlers read this flag: AfterCreateWorkingCopy uses it to apply briefcase comment and
    ' version, while AfterSubmitWorkingCopy and AfterAssignToDoPersons do nothing while it is
    ' True.
    ExtensionHost.ScriptObjects.Vault.Arguments("IsAllalio") = True
  End Sub

  ''' <summary>
  ''' DeterminateBriefcaseEntries
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks>
  ''' Event handler for DocumentEventBroker.BeforeIncludeToBriefcase.
  ''' </remarks>
  Private Sub AllalioEventsComposer_BeforeIncludeToBriefcase(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CancelIncludeToBriefcaseEventArgs) Handles MyBase.BeforeIncludeToBriefcase
    ' The tag decides whether the package is a LOCK or an EXPORT package and where its transfer
    ' settings come from.
    Dim ALLALIOBriefcaseTag As String
    ALLALIOBriefcaseTag = ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOBriefcaseTag")
    ' Strings.Left returns "" for a Nothing tag, so briefcases without the argument pass through
    ' untouched instead of throwing.
    If Strings.Left(ALLALIOBriefcaseTag, 8).Equals("$ALLALIO") Then

      With ExtensionHost.ScriptObjects.Vault

        ' File Transfer Variables
        Dim args As Object
        ' These stay at their defaults ("" and False) when neither LOCK nor EXPORT appears in the
        ' tag, which then behaves as a plain include with no enlistment or transfer.
        Dim TargetShare As String = ""
        Dim WorkPackage As String = ""
        Dim bEnlistment As Boolean
        Dim bTransferOwnership As Boolean
        Dim ToDoPerson As String
        Dim bTransferToDoPerson As Boolean
        Dim CurrentWorkArea As String = ""
        ' Selects the comparison that follows: 0 leaves the include as it is, 1 compares content
        ' only, 2 also checks whether anything changed since the last transfer.
        Dim result As Integer

        Try
          Logger.Write("_BeforeIncludeToBriefcase")
          ' LOCK packages take their settings from the ALLALIOBriefcaseProp vault argument (indices 1
          ' to 3). EXPORT packages take them from briefcase properties. bTransferToDoPerson is set
          ' only for EXPORT.
          If Strings.Left(ALLALIOBriefcaseTag, 8).Equals("$ALLALIO") AndAlso ALLALIOBriefcaseTag.Contains("LOCK") Then
            ' A package array whose element 0 is not read here; elements 1 to 3 are target share,
            ' enlistment and transfer-ownership flags.
            args = .Arguments("ALLALIOBriefcaseProp")
            If IsArray(args) Then
              TargetShare = args(1)
              bEnlistment = args(2)
              bTransferOwnership = args(3)
            End If
          ElseIf Strings.Left(ALLALIOBriefcaseTag, 8).Equals("$ALLALIO") AndAlso ALLALIOBriefcaseTag.Contains("EXPORT") Then
            ' Briefcase properties come back as objects and are converted implicitly to String and
            ' Boolean here.
            TargetShare = e.Briefcase.Properties("ALLALIOTargetShare")
            bEnlistment = e.Briefcase.Properties("ALLALIOEnlistment")
            bTransferOwnership = e.Briefcase.Properties("ALLALIOTransferOwnership")
            ' Used further down: with transfer ownership, a document under revision keeps CheckOut
            ' only when this flag is True.
            bTransferToDoPerson = .Arguments("ALLALIOTransferToDoPerson")
          End If

          ' Set the Vault Arguments
          SetVaultArgumentIsAllalio()

          ' Start the ALLALIO Sync
          If Not Script_ALLALIOAvailableForCollaboration() Or Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIODisableSync") Then
            ' "SKIP::0" fails only the current document of the batch; the remaining documents are
            ' still processed.
            Me.ExtensionHost.BatchOperation.FailCurrent("SKIP::0")
            Exit Sub
          End If

          ' OK
          If bTransferOwnership = False AndAlso Script_ALLALIOSyncValidating(TargetShare, tableALLALIOShares.IsPortalShare(Me.ExtensionHost, TargetShare)) = False Then
            Me.ExtensionHost.BatchOperation.FailCurrent("SYNCVALIDATE")
            Exit Sub
          End If

          args = .Arguments("CurrentTransfer")
          If IsArray(args) Then
            WorkPackage = args(0)
            ToDoPerson = args(3)
          End If

          ' Passed on to DocumentUpdated as the work package key of the ALLALIOLastTransferDate
          ' lookup.
          CurrentWorkArea = GetCurrentWorkAreaName()

          ' Documents outside the current work area are skipped with "SKIP::1" unless the
          ' IncludeOutOfWA argument asks for them.
          If Me.ExtensionHost.ScriptObjects.Document.IsInCurrentWA = False AndAlso Not .Arguments("IncludeOutOfWA") Then
            Me.ExtensionHost.BatchOperation.FailCurrent("SKIP::1")
            Exit Sub
          End If

          ' Add TargetShare to collabCustomDocProperty
          Dim collabCustomDocProperty As String = Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")

          ' Evaluated once and reused by every branch of the decision table further down.
          Dim retstate As LockedState = LockedIn(TargetShare)

          If retstate = LockedState.OTHER_OWNER Then
            ' The star configuration is read fresh here instead of using the object created in
            ' AfterOpenBriefcase.
            Dim stinfo As New StarInfo(Me.ExtensionHost)

            ' With no star configuration, the owning share is asked to add TargetShare unless the
            ' collaborating list already contains it (case-insensitive, whole names).
            If stinfo.Config.Equals(Star.NoStar) Then
              If Not ThereIsInTheListOfShares(WithNull(collabCustomDocProperty), TargetShare) Then
                Dim shareowner As String = Me.GetOwnerShare
                ' The remote call's result, or an exception message on failure, only overwrites
                ' args and is not checked further.
                args = Me.AllalioCallRemote(shareowner, Me.ExtensionHost.ScriptObjects.Document.GlobalID, "ALLALIOAddShare", TargetShare)
              End If
            End If

          End If

          ' The merge runs only when the stored list and the work package differ ignoring case and
          ' the document is in the current work area.
          If UCase(collabCustomDocProperty) <> UCase(WorkPackage) AndAlso Me.ExtensionHost.ScriptObjects.Document.IsInCurrentWA Then
            Dim collabmergelist As String = MergeDelimitedStrings1(WorkPackage, collabCustomDocProperty)
            ' Writing back only on a real change avoids modifying the document when the merged
            ' list equals the stored one ignoring case.
            If Not collabmergelist.Equals(collabCustomDocProperty, StringComparison.OrdinalIgnoreCase) Then
              Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares") = collabmergelist
            End If
          End If

          Dim sProject As String = String.Empty
          Dim sProjectGUID As String = String.Empty


          ' For a web portal target, the project is resolved first and then the portal data is
          ' checked and appended.
          If tableALLALIOShares.IsPortalShare(Me.ExtensionHost, TargetShare) Then
            m_NoParentProjectPortal = False
            Try
              ' sProject is filled by WorkWebPortal but not used afterwards in this method.
              WorkWebPortal(Me.ExtensionHost, TargetShare, sProject)
            Catch pexp As ALLALIOProjectPortalException
              If (bTransferOwnership) Then
                ' With transfer ownership a missing parent project fails the document with
                ' "SKIP::0", but execution still goes on to the portal check below.
                Me.ExtensionHost.BatchOperation.FailCurrent("SKIP::0")
              End If
              m_NoParentProjectPortal = True
            End Try
            ' When the portal information cannot be checked and appended, the document is skipped
            ' and no lock decision is made.
            If Not CheckAndAppendWebPortalInfo(Me.ExtensionHost, TargetShare) Then
              Me.ExtensionHost.BatchOperation.FailCurrent("SKIP::0")
              Exit Sub
            End If
          End If

          ' Decision table. Example: enlistment only with lock state PENDING_TO_OTHER gives
          ' CheckOut False and result 2, so a full change check follows; enlistment only with
          ' OTHER_OWNER leaves result 0 and the document is included without comparison.
          result = 0
          ' Enlistment without transfer never checks the document out, since ownership stays where
          ' it is.
          If bEnlistment And Not bTransferOwnership Then
            e.CheckOut = False
            If retstate = LockedState.TARGET_OWNER Then
              ' The target already owns the document, so sending it there again is skipped with
              ' "SKIP::3".
              Me.ExtensionHost.BatchOperation.FailCurrent("SKIP::3")
            ElseIf retstate <> LockedState.OTHER_OWNER Then
              result = 2
            End If
          ElseIf bTransferOwnership Then
            ' Transferring ownership checks the document out by default so the receiving share
            ' gets it locked.
            e.CheckOut = True
            If Me.ExtensionHost.ScriptObjects.Document.IsUnderRevision And Not bTransferToDoPerson Then
              e.CheckOut = False
            End If
            If Not bEnlistment Then
              ' Transfer without enlistment: only when this vault owns the document or a transfer
              ' to the target is pending is content compared (result 1); otherwise the document is
              ' included without comparison.
              If retstate = LockedState.SOURCE_OWNER Or retstate = LockedState.PENDING_TO_TARGET Then
                result = 1
              End If
            Else
              If retstate = LockedState.SOURCE_OWNER Or retstate = LockedState.PENDING_TO_TARGET Then
                result = 1
              ElseIf retstate = LockedState.PENDING_TO_OTHER Then
                ' A transfer already pending to another share keeps the document unlocked and gets
                ' the full change check.
                e.CheckOut = False
                result = 2
              ElseIf retstate = LockedState.TARGET_OWNER Then
                Me.ExtensionHost.BatchOperation.FailCurrent("SKIP::3")
              Else
                ' OTHER_OWNER with both flags set: not checked out and no comparison.
                e.CheckOut = False
              End If
            End If
          Else
            ' Neither enlistment nor transfer, so a plain update: a target that owns the document
            ' or is about to own it does not need it again.
            If retstate = LockedState.TARGET_OWNER Or retstate = LockedState.PENDING_TO_TARGET Then
              Me.ExtensionHost.BatchOperation.FailCurrent("SKIP::3")
            ElseIf retstate = LockedState.OTHER_OWNER Then
              Dim stinfo As New StarInfo(Me.ExtensionHost)
              ' A hub passes updates on for documents owned elsewhere; on other configurations
              ' those documents are skipped.
              If stinfo.Config.Equals(Star.Hub) Then
                result = 2
              Else
                Me.ExtensionHost.BatchOperation.FailCurrent("SKIP::3")
              End If
            Else
              result = 2
            End If
          End If

          If result > 0 Then
            Dim retresult As Integer
            If result = 1 Then
              ' bCheckAll False can only answer 1 (metadata only) or -1 (changed), never "no
              ' changes".
              retresult = DocumentUpdated(e.Briefcase, TargetShare, CurrentWorkArea, False)
            ElseIf result = 2 Then
              retresult = DocumentUpdated(e.Briefcase, TargetShare, CurrentWorkArea, True)
            End If
            ' 0 no changes
            ' 1 content not modified
            If retresult = 0 Then
              ' Example: result 2 with the stored modified date equal to the document's and no
              ' property or full-text update after the last transfer makes DocumentUpdated return
              ' 0, so the document is skipped with "SKIP::4".
              Me.ExtensionHost.BatchOperation.FailCurrent("SKIP::4")
            ElseIf retresult = 1 Then
              ' Content is unchanged but metadata changed, so only properties go into the
              ' briefcase; -1 leaves a full include.
              e.SkipContent = True
            End If
          End If

        Catch ex As Exception
          ' Exceptions are only logged; the include then goes on with whatever CheckOut and skip
          ' settings were made before the failure.
          Logger.Write(String.Format("Exception: '{0}' for document: '{1}'", _
              ex.Message, _
              Me.ExtensionHost.ScriptObjects.Document.Path))
        End Try

      End With

    End If
  End Sub

#Region "ALLALIO - AfterIncludeBriefcase Sub"

  ''' <summary>
  ''' AfterIncludetobriefcase
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub AllalioEventsComposer_AfterIncludeToBriefcase(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.IncludeToBriefcaseEventArgs) Handles MyBase.AfterIncludeToBriefcase

    ' Validate whether it is Export
    If IsAllalioExport() Then
      ' IsAllalio is set for every ALLALIO export, even when a LOCK tag resets it right after.
      SetVaultArgumentIsAllalio()

      ' Re-read here because IsAllalioExport only returns a Boolean.
      Dim tag As String = ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOBriefcaseTag")
      ' LOCK packages get no transfer date, log entry or audit record, and IsAllalio is reset.
      If tag.Contains("LOCK") Then
        ExtensionHost.ScriptObjects.Vault.Arguments("IsAllalio") = False
        Exit Sub
      End If
      ' Kept as Object and passed on; the calls below convert it to String.
      Dim tshare As Object = e.Briefcase.Properties("ALLALIOTargetShare")
      ' The script's result is ignored; a script failure returns False without stopping the
      ' remaining bookkeeping.
      Script_ALLALIOAfterSync(tshare, tableALLALIOShares.IsPortalShare(ExtensionHost, tshare))

      Dim ourshare As String
      'Update table for last time transfer
      'For the transferred (targetshare and workpackage)

      ourshare = Me.GetCurrentWorkAreaName

      ' The briefcase file name, without path and extension, carries the timestamp that BrcStamp
      ' extracts; 0 is passed when it cannot be parsed.
      Dim brctimestamp As Long = BrcStamp(IO.Path.GetFileNameWithoutExtension(e.Briefcase.Path))
      ' Records when this document was last sent to the target share, which DocumentUpdated
      ' compares against on the next export.
      tableLastTransferDate.ALLALIOSetLastTransferDate(ExtensionHost, tshare, ourshare, True, False, brctimestamp)

      Dim enlist As Boolean = e.Briefcase.Properties("ALLALIOEnlistment")
      Dim transfer As Boolean = e.Briefcase.Properties("ALLALIOTransferOwnership")

      ' Writes a document log entry only when enlistment or transfer ownership is set.
      LogOnInclude(tshare, Enlistment:=enlist, TransferOwnership:=transfer)
      ' AuditAllalio is created in AfterOpenBriefcase, which must have run for this briefcase.
      AuditAllalio.AuditWrite(ExtensionHost, "ALLALIO Include to Briefcase", Me.ExtensionHost.ScriptObjects.Document, enlist, transfer, tshare)
    End If

  End Sub

#End Region


#End Region

#Region "WriteProperty"

#Region "ALLALIO - BeforeWriteProperty Sub"

  ''' <summary>
  ''' WriteProperty Broker
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub AllalioEventsComposer_BeforeWritePropertyToBriefcase(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CancelBriefcasePropertyEventArgs) Handles MyBase.BeforeWritePropertyToBriefcase
    ' Validate Whether it is a ALLALIO export
    If IsAllalioExport() Then

      ' Every property write of an ALLALIO export marks the batch as ALLALIO, so workflow handlers
      ' triggered by it know to stand aside.
      SetVaultArgumentIsAllalio()
      Select Case e.PropertyName
        ' Sent as an OLE Automation double; on import AfterReadPropertyFromBriefcase compares it
        ' with the local creation date.
        Case "Custom.ALLALIOCreationDateDbl"
          e.PropertyValue = (ExtensionHost.ScriptObjects.Document.Created).ToOADate()
        Case "Custom.ALLALIOLog"
          ' The workflow log is exported only when the SyncWorkflowLog script expression returns
          ' True; otherwise an empty string is sent.
          If Script_IsSyncWorkflowLog() Then
            ' The log is read from the repository object, since the script document is not used
            ' here to reach Workflow.Log.
            Using repobj As BCDocument = Me.ExtensionHost.Repository.GetFSObject(Me.ExtensionHost.ScriptObjects.Document.ID)
              e.PropertyValue = repobj.Workflow.Log
            End Using
          Else
            e.PropertyValue = ""
          End If
        Case "Custom.ALLALIOKronoDocAuthor"
          e.PropertyValue = ExtensionHost.ScriptObjects.Document.CreatedBy.FullName
        Case "Custom.ALLALIOKronoDocAuthorEmail"
          ' "" when the creator's name is not found in the user database.
          e.PropertyValue = getAuthorEmail()
        Case "Custom.ALLALIOCollaboratingShares"
          Dim stdesign As New StarInfo(Me.ExtensionHost)
          ' Only a hub in DesignH mode rewrites the outgoing list; elsewhere the document's own
          ' value is exported unchanged.
          If stdesign.Config.Equals(Star.Hub) AndAlso (stdesign.StarMode And StarModeType.DesignH) = StarModeType.DesignH Then
            Dim targetshare As Object = e.Briefcase.Properties("ALLALIOTargetShare")
            Dim myShare As String = tableThisVaultShareName.GetThisVaultShareName(Me.ExtensionHost)
            ' The receiving share gets a list of just the target and this hub, instead of the
            ' hub's full collaborating list.
            e.PropertyValue = MergeDelimitedStrings1(targetshare, myShare)
          End If
        Case "Custom.GCFWEBSITEARG2"
          ' Set when WorkWebPortal raised ALLALIOProjectPortalException during
          ' BeforeIncludeToBriefcase.
          If m_NoParentProjectPortal Then
            ' When the flag is False the property value is left as it was.
            e.PropertyValue = "$GCFNOPROJECT"
          End If
      End Select

    End If

  End Sub

  ''' <summary>
  ''' getAuthorEmail
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function getAuthorEmail() As String

    ' The user database object is disposed when the Using block ends, also on the early Return.
    Using userdb As BCUserDB = Me.ExtensionHost.Repository.AMServer.UserDB
      Dim kdcauthor As String
      kdcauthor = Me.ExtensionHost.ScriptObjects.Document.CreatedBy.Name
      ' IndexOf is checked first so an unknown author returns "" rather than failing on the
      ' indexer.
      If userdb.Users.IndexOf(kdcauthor) <> -1 Then
        Return userdb.Users(kdcauthor).Email
      End If
    End Using
    Return String.Empty
  End Function

#End Region

#End Region

#Region "ReadProperty"

  ''' <summary>
  ''' IsAllalioImport
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function IsAllalioImport() As BrcSource
    ' Classifies the import from the same ALLALIOBriefcaseTag argument the export handlers read.
    Dim tag As String
    tag = ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOBriefcaseTag")
    If Not String.IsNullOrEmpty(tag) Then
      ' Plain case-sensitive Contains, so "::icm" in lower case does not match.
      If (tag.Contains("::ICM")) Then
        Return BrcSource.Meridian
      ElseIf (tag.Contains("::SHAREPOINT")) Then
        Return BrcSource.SharePoint
      End If
    End If
    Return BrcSource.NotAllalio
  End Function

#Region "ALLALIO - BeforeImportFromBriefcase Sub"
  Private Sub AllalioEventsComposer_BeforeImportFromBriefcase(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CancelImportFromBriefcaseEventArgs) Handles MyBase.BeforeImportFromBriefcase
    ' Non-ALLALIO imports pass through with the import mode the caller chose.
    If IsAllalioImport() = BrcSource.NotAllalio Then
      Exit Sub
    End If
    SetVaultArgumentIsAllalio()
    Try
      Logger.Write(("_BeforeImportFromBriefcase"))
      ' Stays False when the property exists but is False, and when reading it throws
      ' MeridianException.
      Dim ForceImport As Boolean = False
      Try
        ' Briefcases without ALLALIOForceImport raise MeridianException here, which leaves ForceImport
        ' False.
        ForceImport = e.Briefcase.Properties("ALLALIOForceImport")
      Catch ex As FenveTor.InnoCielo.Meridian.MeridianException
        'allalio can always force import of no stars
      End Try
      ' Only the Auto mode is changed; an explicitly chosen mode is kept even when
      ' ALLALIOForceImport is set.
      If e.Mode = SBriefcaseImportMode.Auto Then
        If ForceImport Then
          ' Example: Auto mode with ALLALIOForceImport True becomes DontCheckIn, which then still
          ' has to pass the lock and sync checks below.
          e.Mode = SBriefcaseImportMode.DontCheckIn
        End If
      End If


      ' Make sure the doc is locked in ALLALIO
      If e.Mode <> SBriefcaseImportMode.Force AndAlso Not (IsLockedInALLALIO()) Then
        ' Only Force mode bypasses the lock check; the message becomes the failure reason of this
        ' document in the batch.
        ExtensionHost.BatchOperation.FailCurrent(String.Format("Document '{0}' is not locked in ALLALIO, there might be an owner conflict. " & _
                                                       "Import will be skipped.", ExtensionHost.ScriptObjects.Document.Path))
        Exit Sub
      End If

      ' The same Force-only bypass applies to documents with synchronization disabled.
      If e.Mode <> SBriefcaseImportMode.Force AndAlso IsDisableSync(ExtensionHost) Then
        ExtensionHost.BatchOperation.FailCurrent(String.Format("synchronization is disabled for document '{0}' - skip import.", ExtensionHost.ScriptObjects.Document.Path))
        Exit Sub
      End If

      ' A critical or confidential workflow document under revision may get a new revision first,
      ' controlled by the briefcase's GCFNEWVERSION flag.
      If IsCDWF() AndAlso ExtensionHost.ScriptObjects.Document.IsUnderRevision Then
        CreateNewVersion(e)
      End If

      ' On an ownership transfer, transfer dates for the current work area are updated for every
      ' other registered share.
      If CBool(e.Briefcase.Properties("ALLALIOTransferOwnership")) Then
        Dim thisvault As String = tableThisVaultShareName.GetThisVaultShareName(Me.ExtensionHost)
        Dim sharesource_prop As Object = e.Briefcase.Properties("ALLALIOSourceShare")
        Dim currws As String = Me.GetCurrentWorkAreaName()
        ' GetValues returns a column-by-row array, so vshares(0, i) is the ShareName of row i and
        ' UBound(vshares, 2) is the last row index.
        Dim vshares(,) As Object = ExtensionHost.ScriptObjects.Vault.Table("ALLALIOShares").GetValues(Nothing, Nothing, New String() {"ShareName"})
        For ishare As Integer = 0 To UBound(vshares, 2)
          ' Skips empty names, this vault and the source share; Object.Equals compares
          ' case-sensitively.
          If (String.IsNullOrEmpty(vshares(0, ishare)) = False And Not Object.Equals(vshares(0, ishare), thisvault) And Not Object.Equals(vshares(0, ishare), sharesource_prop)) Then
            ' Call with the flag pair False, True and stamp 0, unlike the True, False pair with a
            ' briefcase stamp written after an export include.
            tableLastTransferDate.ALLALIOSetLastTransferDate(ExtensionHost, vshares(0, ishare), currws, False, True, 0)
          End If
        Next
      End If
    Catch ex As Exception
      ' A failure here does not cancel the import; it is only logged.
      Logger.Write(String.Format("Exception : {0}", ex.Message))
    End Try
  End Sub
#End Region

  ''' <summary>
  ''' AfterImportFromBriefcase Apply Updates
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub AllalioEventsComposer_AfterImportFromBriefcase(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.ImportFromBriefcaseEventArgs) Handles MyBase.AfterImportFromBriefcase

    ' Evaluated once; the same tag drives which briefcase properties are read below.
    Dim BrcType As BrcSource = IsAllalioImport()

    Try

      If Not BrcType.Equals(BrcSource.NotAllalio) Then
        Logger.Write("_AfterImportFromBriefcase")
        'Set the Vault Arguments
        SetVaultArgumentIsAllalio()
        Dim SrcShare As String = ""
        Dim bTransferOwnership As Boolean = False
        Dim bEnlistment As Boolean = False

        If BrcType.Equals(BrcSource.Meridian) Then
          ' Meridian briefcases carry source share, transfer and enlistment flags; SharePoint
          ' briefcases only the source share, so both flags stay False for them.
          SrcShare = e.Briefcase.Properties("ALLALIOSourceShare")
          bTransferOwnership = e.Briefcase.Properties("ALLALIOTransferOwnership")
          bEnlistment = CBool(e.Briefcase.Properties("ALLALIOEnlistment"))
        ElseIf BrcType.Equals(BrcSource.SharePoint) Then
          SrcShare = e.Briefcase.Properties("ALLALIOSourceShare")
        End If

        ' Forward the enlist 
        Dim stinfo As New StarInfo(Me.ExtensionHost)
        Dim strThisVault As String = tableThisVaultShareName.GetThisVaultShareName(Me.ExtensionHost)
        ' Only automatic imports are forwarded; other modes never forward enlistment.
        If e.Mode.Equals(SBriefcaseImportMode.Auto) Then
          If stinfo.Config.Equals(Star.Hub) Then
            ' A hub passes the enlistment on to its other collaborating shares, skipping itself
            ' and the share the briefcase came from.
            ForwardedEnlist(Me.ExtensionHost.ScriptObjects.Document, strThisVault, SrcShare, stinfo)
          End If
        End If


        ' Audit record for every ALLALIO import; AuditAllalio has to exist from
        ' AfterOpenBriefcase.
        AuditAllalio.AuditWrite(Me.ExtensionHost, "ALLALIO Import from Briefcase", _
                              Me.ExtensionHost.ScriptObjects.Document, _
                              bEnlistment, _
                              bTransferOwnership, _
                              SrcShare)

        ' transfer workflow
        Dim updateTodoPerson As Boolean = False
        Dim btransfertodo As Object = Me.ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOTransferToDoPerson")
        ' ALLALIOTransferToDoPerson is a vault argument read as Object, so it must convert to Boolean.
        If bTransferOwnership And btransfertodo Then
          Dim sNextShare As Object = e.Briefcase.Properties("ALLALIONextOwningShare")
          Dim wfToDoPerson As String = e.Briefcase.Properties("ALLALIONextTodoPerson").ToString
          Dim wfManager As String = e.Briefcase.Properties("ALLALIONextManager").ToString
          Dim wfComment As String = e.Briefcase.Properties("ALLALIOComment").ToString
          ' A hub with a next owning share forwards ownership on instead of assigning people
          ' locally.
          If stinfo.Config.Equals(Star.Hub) AndAlso Not String.IsNullOrEmpty(sNextShare) Then
            ' hub site
            ForwardOwner(sNextShare, wfToDoPerson, wfComment)
            updateTodoPerson = False
          Else
            If Me.ExtensionHost.ScriptObjects.Document.WorkFlowState <> SDocumentWorkflowFlags.Completed Then
              SetNextTodoPerson(wfToDoPerson, wfManager, wfComment)
              updateTodoPerson = False
            End If
          End If
        End If

        ' Transfer and Enlistment are forced update
        Dim strWA As String = ""
        ' Ownership transfers and all SharePoint imports stamp ALLALIOLastPropertyUpdate with
        ' server time, which keeps DocumentUpdated from reporting "no changes" on the next export.
        If bTransferOwnership Or BrcType.Equals(BrcSource.SharePoint) Then
          ALLALIOForceUpdate()
          ' Update the Transfer Date in the ALLALIOLastTransferDate Table (used for EXPORT condition)
          strWA = GetCurrentWorkAreaName()
          ' Records the reception time for the source share and current work area, the same table
          ' DocumentUpdated reads on export.
          tableLastTransferDate.ALLALIOSetLastTransferDate(Me.ExtensionHost, SrcShare, strWA, False, False, 0)
        End If

        LogOnImport(SrcShare, Enlistment:=bEnlistment, TransferOwnership:=bTransferOwnership)
        AfterImportUpdateProperties(updateTodoPerson, Import:=e.Mode = SBriefcaseImportMode.Auto)

      End If
    Catch ex As Exception
      ' Import errors are logged only; the imported document stays as the import left it.
      Logger.Write(String.Format("AfterImportFromBriefcase Exception : {0}", ex.Message))
    End Try
  End Sub

  ''' <summary>
  ''' After ReadProperty from Briefcase Property Broker
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub AllalioEventsComposer_AfterReadPropertyFromBriefcase(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CancelBriefcasePropertyEventArgs) Handles MyBase.AfterReadPropertyFromBriefcase

    ' Runs for every property of the briefcase, so the tag is classified again each time.
    Dim BrcType As BrcSource = IsAllalioImport()

    If BrcType <> BrcSource.NotAllalio Then
      ' Set before the Select so that workflow handlers fired while properties are applied see the
      ' import.
      SetVaultArgumentIsAllalio()
      Try
        Logger.Write("_AfterReadPropertyFromBriefcase - " & e.PropertyName)
        Dim datevalue As Double
        Select Case e.PropertyName
          ' On a DesignH hub, a document that already has a collaborating list keeps it; the
          ' incoming list is cancelled rather than applied.
          Case "Custom.ALLALIOCollaboratingShares"
            Dim collabCustomDocProperty As String = Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")
            Dim stdesign As New StarInfo(Me.ExtensionHost)
            If String.IsNullOrEmpty(collabCustomDocProperty) = False Then
              If stdesign.Config.Equals(Star.Hub) AndAlso (stdesign.StarMode And StarModeType.DesignH) = StarModeType.DesignH Then
                ' Cancel is reached through CancelCurrentObjectEventArgs, a type the event
                ' arguments are cast to here.
                CType(e, CancelCurrentObjectEventArgs).Cancel = True
              End If
            End If
          Case "AMVersionablePropertySet._VERSIONNUMBER"
            ' Picked up by AfterCreateWorkingCopy, which applies the version to the new working
            ' copy and clears the argument.
            Me.ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOVersion") = e.PropertyValue
          Case "Custom.ALLALIOCreationDateDbl"
            ' ALLALIOCreationDateDbl holds the creation date as an OLE Automation double. When it
            ' differs, the creation date of the incoming document replaces the local one.
            datevalue = CDate(Me.ExtensionHost.ScriptObjects.Document.Properties("AMFSObjectPropertySet._CREATED")).ToOADate()
            If datevalue.CompareTo(e.PropertyValue) <> 0 Then
              Me.ExtensionHost.ScriptObjects.Document.Properties("AMFSObjectPropertySet._CREATED") = e.PropertyValue
            End If
            ' After the comparison the value applied from the briefcase is zeroed, so the stored
            ' property does not keep the sender's number.
            e.PropertyValue = 0.0
          Case "AMFSObjectPropertySet._MODIFIEDBY"
            'The server will put the MODIFIEDBY property to the document 
            'during an import operation. We therefore should only apply MODIFIEDBY after 
            'the server has created the new version. The MODIFIEDBY is
            'applied to the current version document later in AfterImportUpdateProperties
            m_OwnerModifiedBy = e.PropertyValue
          ' A comment that differs from the local one is added to the document log; either way it
          ' is handed to AfterCreateWorkingCopy through ALLALIOComment.
          Case "AMDocumentWorkFlowPropertySet._COMMENT"
            If Me.ExtensionHost.ScriptObjects.Document.Properties("AMDocumentWorkFlowPropertySet._COMMENT").ToString.CompareTo(e.PropertyValue.ToString) <> 0 Then
              Me.ExtensionHost.ScriptObjects.Document.Log(e.PropertyValue.ToString)
            End If
            Me.ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOComment") = e.PropertyValue
          Case "Custom.ALLALIOLog"
            ' Stored for AfterImportUpdateProperties and blanked so the raw log text is not kept
            ' as a property value.
            m_GCFWFLog = e.PropertyValue
            e.PropertyValue = ""
          Case "Custom.ALLALIOSpInfo"
            Dim SpInfowf As Object
            Dim SpInfoMerge As Object
            SpInfowf = Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOSpInfo")
            SpInfoMerge = SpInfowf
            Dim actsp As Object = GetDocumentProperty(Me.ExtensionHost.ScriptObjects.Document, "Custom.ALLALIOSpInfo")
            ' When the incoming portal info is not already in the local value, the two are merged;
            ' otherwise the local value is kept as it is.
            If Not IsSpInfoAvailable(WithNull(actsp), e.PropertyValue) Then
              SpInfoMerge = MergeDelimitedStrings1(e.PropertyValue, SpInfowf)
              e.PropertyValue = SpInfoMerge
            Else
              e.PropertyValue = SpInfowf
            End If
          Case "Custom.ALLALIOKronoDocAuthor"
            ' Applied after the import by SetCreatedBy, which writes it only when it differs from
            ' the current CREATEDBY ignoring case.
            m_CreatedBy = e.PropertyValue
          Case "AMDocumentWorkFlowPropertySet._TODOPERSON"
            m_WorkflowTodoPerson = e.PropertyValue
        End Select
      Catch ex As Exception
        ' A failure on one property is logged with its name and the remaining properties are still
        ' processed.
        Logger.Write(String.Format("Exception: '{0}' for property: '{1}'", _
            ex.Message, _
            e.PropertyName))
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Returns 0 when nothing changed since the last transfer and 1 when only metadata changed. It
  ''' returns -1 when content changed or no ALLALIOLastTransferDate row exists for this document, work
  ''' area and share. With bCheckAll False, 0 is never returned.
  ''' </summary>
  Function DocumentUpdated(ByVal Briefcase As BCSBriefcase, ByVal TargetShare As String, ByVal WorkPackageID As String, ByVal bCheckAll As Boolean) As Integer
    ' Called from BeforeIncludeToBriefcase with result 1 (bCheckAll False) or 2 (bCheckAll True).
    Logger.Write(String.Format("*DocumentUpdated '{0}'", _
            Me.ExtensionHost.ScriptObjects.Document.Path))
    ' Stays -1 when no row matches, so a never-transferred document is always treated as changed.
    Dim result As Integer = -1
    Dim arrvalues(,) As Object
    ' Looks up the row for this document, work package and target share; returned values are
    ' indexed by column first, then row.
    arrvalues = Me.ExtensionHost.ScriptObjects.Vault.Table("ALLALIOLastTransferDate").GetValues( _
                      {"[DocumentID]", "[WorkPackageID]", "[TargetShare]"}, _
                      {Me.ExtensionHost.ScriptObjects.Document.ID, WorkPackageID, TargetShare}, _
                      {"[ModifiedDate]", "[TransferDate]"})
    If arrvalues.Length > 0 Then
      Dim bmoddatedb As Date
      ' Column 0 is the document's modified date as stored at the last transfer.
      bmoddatedb = arrvalues(0, 0)

      Dim btransferdate As Date
      ' Column 1 is the time that transfer was recorded.
      btransferdate = arrvalues(1, 0)

      ' Time from document modification
      Dim bmoddatedo As Date
      bmoddatedo = Me.ExtensionHost.ScriptObjects.Document.Modified

      Dim CustomALLALIOLastPropertyUpdate As Date
      ' Set by ALLALIOForceUpdate and SetLastPropertyUpdate with server time whenever metadata
      ' changes need to travel.
      CustomALLALIOLastPropertyUpdate = Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOLastPropertyUpdate")

      Dim ftupdate As Date
      ' Full-text update time of the repository object; a newer value counts as a change as well.
      ftupdate = FTUpdated()

      Logger.Write(String.Format("Modified: '{1}' at last: '{0}'; Last Transfer: '{2}' Updated: '{3}' FTUpdated: '{4}'", bmoddatedb.ToString, _
                                 bmoddatedo.ToString, btransferdate.ToString, CustomALLALIOLastPropertyUpdate.ToString, ftupdate.ToString))

      ' Document has not changed
      If bCheckAll Then

        ' ALLALIOForceUpdate stamps Custom.ALLALIOLastPropertyUpdate with server time. A forced update on
        ' import therefore stops this test from reporting "no changes" on the next export.
        If (Date1IsLessOrEqualsDate2(bmoddatedo, bmoddatedb) And _
            Date1IsLessOrEqualsDate2(CustomALLALIOLastPropertyUpdate, btransferdate) And _
            Date1IsLessOrEqualsDate2(ftupdate, btransferdate)) Then
          ' Example: stored modified date equal to the current one, last property update and
          ' full-text update both at or before the transfer time gives 0, "no changes".
          result = 0
        ElseIf Date1IsEqualsDate2(bmoddatedo, bmoddatedb) Then
          ' Document content has not changed but metadata have changed after last version was imported
          result = 1
        End If
      Else
        ' With bCheckAll False only content is compared: an equal modified date means metadata
        ' only (1), any other gives -1.
        If Date1IsEqualsDate2(bmoddatedo, bmoddatedb) Then
          ' Document content has not changed but metadata have changed after last version was imported
          result = 1
        End If

      End If
    End If
    ' The log text mirrors the three outcomes: 0 no changes, 1 content not modified, anything else
    ' updated.
    Logger.Write(String.Format("result: {0}", IIf(result = 0, "no changes", IIf(result = 1, "content not modified", "updated"))))
    Return result
  End Function


  ''' <summary>
  ''' Date1 is less or equals date2
  ''' </summary>
  ''' <param name="Date1"></param>
  ''' <param name="Date2"></param>
  ''' <returns></returns>
  ''' <remarks>
  ''' Used to compare dates with tolerance of 1 second because in case of VC the 
  ''' modifed date get milliseconds that are typically higher than milliseconds 
  ''' saved in table ALLALIOLastTransferDate.TransferDate.
  ''' This tolerance may happen because we are not saving milliseconds into the table.
  ''' </remarks>
  Private Function Date1IsLessOrEqualsDate2(ByVal Date1 As Date, ByVal Date2 As Date) As Boolean
    ' A DateDiff of 0 seconds counts as equal and so as less-or-equal, whichever date is later
    ' within that second.
    If Math.Abs(DateDiff(DateInterval.Second, Date1, Date2)) < 1 Then
      Return True
    ElseIf Date1.CompareTo(Date2) < 0 Then
      ' Beyond that tolerance it is a plain chronological comparison.
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Date1 equals date2
  ''' </summary>
  ''' <param name="Date1"></param>
  ''' <param name="Date2"></param>
  ''' <returns></returns>
  ''' <remarks>
  ''' </remarks>
  Private Function Date1IsEqualsDate2(ByVal Date1 As Date, ByVal Date2 As Date) As Boolean
    ' Same tolerance as Date1IsLessOrEqualsDate2, without the ordering: only a DateDiff of 0
    ' seconds counts as equal.
    If Math.Abs(DateDiff(DateInterval.Second, Date1, Date2)) < 1 Then
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' LogOnInclude
  ''' </summary>
  ''' <param name="TargetShare"></param>
  ''' <param name="Enlistment"></param>
  ''' <param name="TransferOwnership"></param>
  ''' <remarks></remarks>
  Private Sub LogOnInclude(ByVal TargetShare As String, ByVal Enlistment As Boolean, ByVal TransferOwnership As Boolean)
    ' Stays empty when neither flag is set, and then nothing is logged.
    Dim Details As String = ""
    If Enlistment Then
      If TransferOwnership Then
        ' Example: Enlistment True and TransferOwnership True gives "ALLALIO Export to 'SiteB' :
        ' 'Enlistment with transferring ownership.'" for target SiteB.
        Details = "Enlistment with transferring ownership."
      Else
        Details = "Enlistment."
      End If
    Else
      If TransferOwnership Then
        Details = "Transferring ownership."
      End If
    End If
    If Not String.IsNullOrEmpty(Details) Then
      ' Change detection is switched off around the log write so that adding a log line does not
      ' mark the document as changed; it is switched back on afterwards.
      Me.ExtensionHost.Repository.DetectChangedDocuments = False
      Me.ExtensionHost.ScriptObjects.Document.Log(String.Format("ALLALIO Export to '{0}' : '{1}'", TargetShare, Details))
      Me.ExtensionHost.Repository.DetectChangedDocuments = True
    End If
  End Sub

  ''' <summary>
  ''' LogOnImport
  ''' </summary>
  ''' <param name="Source"></param>
  ''' <param name="Enlistment"></param>
  ''' <param name="TransferOwnership"></param>
  ''' <remarks></remarks>
  Private Sub LogOnImport(ByVal Source As String, ByVal Enlistment As Boolean, ByVal TransferOwnership As Boolean)
    ' Same flag mapping as LogOnInclude, but with import wording and without switching change
    ' detection off.
    Dim Details As String = ""
    If Enlistment Then
      If TransferOwnership Then
        Details = "Enlisted with transferring ownership"
      Else
        Details = "Enlisted"
      End If
    Else
      If TransferOwnership Then
        Details = "Ownership received"
      End If
    End If
    If Not String.IsNullOrEmpty(Details) Then
      Me.ExtensionHost.ScriptObjects.Document.Log(String.Format("ALLALIO Import from '{0}' : '{1}'", Source, Details))
    End If
  End Sub

  ''' <summary>
  ''' Used by the export writer to decide whether the workflow log travels; a missing script result
  ''' or any exception counts as False.
  ''' </summary>
  Private Function Script_IsSyncWorkflowLog() As Boolean
    'this function only works on the server
    Try
      Dim resval As Object = ExtensionHost.ScriptObjects.EvaluateScriptExpression(("SyncWorkflowLog"))
      If Not resval Is Nothing Then
        ' The script result converts implicitly to Boolean here.
        Return resval
      Else
        Return False
      End If
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' AfterImportUpdateProperties
  ''' </summary>
  ''' <param name="updateTodoPerson"></param>
  ''' <param name="Import"></param>
  ''' <remarks></remarks>
  Private Sub AfterImportUpdateProperties(ByVal updateTodoPerson As Boolean, ByVal Import As Boolean)
    ' Rebuilds the workflow log from the briefcase text only when some was received; the field is
    ' then cleared in any case.
    If Not String.IsNullOrEmpty(m_GCFWFLog) Then
      SetWorkflowLog(Me.ExtensionHost.ScriptObjects.Document.ID, m_GCFWFLog)
    End If
    m_GCFWFLog = ""

    ' MODIFIEDBY is applied only after the import has produced the new version, so the server's
    ' own value on that version is replaced.
    If ((Me.ExtensionHost.ScriptObjects.Document.Properties("AMFSObjectPropertySet._MODIFIEDBY").ToString.CompareTo(m_OwnerModifiedBy) <> 0)) Then
      SetModifiedBy(m_OwnerModifiedBy)
    End If
    ' Fields are cleared after use so the next document in the batch does not inherit them.
    m_OwnerModifiedBy = ""

    If Not String.IsNullOrEmpty(m_CreatedBy) Then
      SetCreatedBy()
      m_CreatedBy = String.Empty
    End If

    If updateTodoPerson AndAlso Not String.IsNullOrEmpty(m_WorkflowTodoPerson) Then
      SetWorkflowTodoPerson()
      m_WorkflowTodoPerson = String.Empty
    End If

  End Sub

#Region "ALLALIO - SetModifiedBy"

  ''' <summary>
  ''' SetModifiedBy
  ''' </summary>
  ''' <param name="Person"></param>
  ''' <remarks></remarks>
  Private Sub SetModifiedBy(ByVal Person As String)
    Try
      ' A document under revision is updated through its script properties; otherwise the database
      ' attribute is set directly on the repository object.
      If Me.ExtensionHost.ScriptObjects.Document.IsUnderRevision Then
        Me.ExtensionHost.ScriptObjects.Document.Properties("AMFSObjectPropertySet._MODIFIEDBY") = Person
      Else
        Using repobj As BCDocument = CType(Me.ExtensionHost.Repository.GetFSObject(Me.ExtensionHost.ScriptObjects.Document.ID), BCDocument)
          ' Written as a Db/Used attribute, bypassing the normal property path.
          repobj.Extendable.SetAttribute(PropertyLocationKind.Db, PropertyEffectivityKind.Used, "AMFSOBJECTPROPERTYSET._MODIFIEDBY", Person)
        End Using

      End If
    Catch ex As Exception
      ' Failures are logged and swallowed, so the import result stays as it is.
      Logger.Write(String.Format("Exception in SetModifiedBy: '{0}' for document: {1}", ex.Message, Me.ExtensionHost.ScriptObjects.Document.Path))
    End Try
  End Sub

#End Region

  ''' <summary>
  ''' SetWorkflowLog
  ''' </summary>
  ''' <param name="DocumentID"></param>
  ''' <param name="Log"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function SetWorkflowLog(ByVal DocumentID As String, ByVal Log As String) As String
    Try
      ' The repository object is disposed when the block ends, after all log lines have been
      ' added.
      Using doc As BCDocument = CType(Me.ExtensionHost.Repository.GetFSObject(DocumentID), BCDocument)

        Dim wf As BCDocumentWorkflow = doc.Workflow
        ' The log is cleared first, so the result exactly matches the received text instead of
        ' being appended to.
        wf.ClearLog()

        ' Example: "line1" & vbCrLf & "line2" becomes two log entries; a trailing vbCrLf adds one
        ' empty entry.
        Dim loglines() As String = Split(Log, vbCrLf)
        For Each line As String In loglines
          wf.AddToLog(line)
        Next

      End Using
      ' "" means success; on failure the exception message is returned instead.
      Return ""
    Catch ex As Exception
      Logger.Write(String.Format("Exception in SetWorkflowLog: '{0}' for document: '{1}'", _
          ex.Message, _
          Me.ExtensionHost.ScriptObjects.Document.Path))
      Return ex.Message
    End Try

  End Function

#Region "ALLALIO - SetCreatedBy"

  ''' <summary>
  ''' SetCreatedBy
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub SetCreatedBy()
    ' Nothing is written when the creator already matches ignoring case, which avoids a needless
    ' commit.
    If String.Equals(CType(Me.ExtensionHost.ScriptObjects.Document.Properties("AMFSObjectPropertySet._CREATEDBY"), String), m_CreatedBy, StringComparison.InvariantCultureIgnoreCase) = False Then
      Try
        ' A cloned repository gives this write its own commit, separate from the import's pending
        ' changes.
        Using repository As BCRepository = Me.ExtensionHost.Repository.Clone
          Using doc As BCDocument = CType(repository.GetFSObject(Me.ExtensionHost.ScriptObjects.Document.ID), BCDocument)
            repository.SavePropertyValue(doc, "AMFSObjectPropertySet._CREATEDBY", m_CreatedBy)
          End Using

          repository.Commit()
        End Using
      Catch ex As Exception
        Logger.Write(String.Format("Exception in SetCreatedBy: '{0}' for document: '{1}'", _
         ex.Message, _
         Me.ExtensionHost.ScriptObjects.Document.Path))
      End Try

    End If
  End Sub

#End Region

#Region "ALLALIO - SetWorkflowTodoPerson"

  ''' <summary>
  ''' SetWorkflowTodoPerson
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub SetWorkflowTodoPerson()
    Try
      Using repository As BCRepository = Me.ExtensionHost.Repository.Clone
        Using doc As BCDocument = CType(repository.GetFSObject(Me.ExtensionHost.ScriptObjects.Document.ID), BCDocument)
          ' The lock is cleared for the save and then put back, so the document keeps its ALLALIO
          ' lock afterwards.
          Dim DocLockID As String = doc.LockID
          doc.LockID = ""
          repository.SavePropertyValue(doc, "AMDocumentWorkFlowPropertySet._TODOPERSON", m_WorkflowTodoPerson)
          doc.LockID = DocLockID
        End Using

        repository.Commit()
      End Using
    Catch ex As Exception
      Logger.Write(String.Format("Exception in SetWorkflowTodoPerson: '{0}' for document: '{1}'", _
          ex.Message, _
          Me.ExtensionHost.ScriptObjects.Document.Path))
    End Try
  End Sub

#End Region

#Region "ALLALIO - SetLOCKID"

  ''' <summary>
  ''' SetLockID
  ''' </summary>
  ''' <param name="LockID"></param>
  ''' <remarks></remarks>
  Private Sub SetLockID(ByVal LockID As String)
    ' Sets the lock on the host's current object; a Nothing current object is ignored.
    Dim doc As BCDocument = Me.ExtensionHost.CurrentObject
    If Not doc Is Nothing Then
      doc.LockID = LockID
    End If
  End Sub

#End Region

#Region "ALLALIO - ForwardOwner"

  ''' <summary>
  ''' ForwardOwner
  ''' </summary>
  ''' <param name="NewOwner"></param>
  ''' <param name="TodoPerson"></param>
  ''' <param name="Comment"></param>
  ''' <remarks>forward ownership to new owning share in case of hub vault</remarks>
  Private Sub ForwardOwner(ByVal NewOwner As String, ByVal TodoPerson As String, ByVal Comment As String)

    If Len(TodoPerson) > 0 Then
      TransferWorkflow(TodoPerson, NewOwner, Comment, False, "")
    Else
      tableTransfers.InitiateTransfer(Me.ExtensionHost, Me.ExtensionHost.ScriptObjects.Document.ID, NewOwner, True, False, False, "", "", Me.ExtensionHost.ScriptObjects.Document.FileName, "NOREFS", "", "", "")
    End If
    Dim doc As BCDocument = Me.ExtensionHost.CurrentObject
    ' Pending-transfer lock in the format LockedIn reads back, for example
    ' "$ALLALIO\SiteC:Transfer Pending" when forwarding to SiteC.
    doc.LockID = String.Format("$ALLALIO\{0}:Transfer Pending", NewOwner)
    ' Every other collaborating share is told about the new owner by a remote command.
    SetOwnerInShares(NewOwner)

  End Sub

#Region "ALLALIO - SetOwnerInShares"

  ''' <summary>
  ''' SetOwnerInShares
  ''' </summary>
  ''' <param name="NewOwner"></param>
  ''' <remarks></remarks>
  Private Sub SetOwnerInShares(ByVal NewOwner As String)
    Dim doc As BCSDocument = Me.ExtensionHost.ScriptObjects.Document
    ' Splits the collaborating list on ";" with text comparison; empty entries from a trailing ";"
    ' are skipped in the loop.
    Dim sharelist() As String = Split(doc.Properties("Custom.ALLALIOCollaboratingShares"), ";", , CompareMethod.Text)
    If sharelist.Length = 0 Then
      Exit Sub
    End If
    Dim thisvault As String = tableThisVaultShareName.GetThisVaultShareName(Me.ExtensionHost)
    ' Example: NewOwner "SiteC" gives the command text GCFSETOWNER "SiteC", with the name in
    ' double quotes.
    Dim newfunc As String = "GCFSETOWNER " & Chr(34) & NewOwner & Chr(34)
    Dim ishare As Integer
    For ishare = 0 To sharelist.Length - 1
      Dim targetshare As String = sharelist(ishare)
      If String.IsNullOrEmpty(targetshare) Then
        Continue For
      End If
      ' Case-sensitive comparison, so this vault and the new owner are skipped only when spelled
      ' exactly the same.
      If String.Equals(targetshare, thisvault) Then
        Continue For
      End If
      If String.Equals(targetshare, NewOwner) Then
        Continue For
      End If
      ' One queued remote command per remaining share, addressed by file name and global ID.
      tableAllalioCommands.InitializeRemoteCommand(Me.ExtensionHost, newfunc, doc.FileName, doc.GlobalID, targetshare)
    Next
  End Sub

#End Region

#End Region

#End Region

#Region "ALLALIO Transfer"

  ''' <summary>
  ''' CreateNewVersion
  ''' </summary>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub CreateNewVersion(ByVal e As FenveTor.InnoCielo.Meridian.Design.CancelImportFromBriefcaseEventArgs)
    ' Stays False when the briefcase has no GCFNEWVERSION property, because the read error is
    ' swallowed.
    Dim newversion As Boolean = False
    Try
      newversion = CType(e.Briefcase.Properties("GCFNEWVERSION"), Boolean)
    Catch ex As Exception
    End Try
    If newversion Then
      ' Create a new version - disable the Lockid otherwise it fails
      Try
        ' The revision is created on the repository object, not on the script document.
        Using repobj As BCDocument = CType(Me.ExtensionHost.Repository.GetFSObject(Me.ExtensionHost.ScriptObjects.Document.ID), BCDocument)
          Dim lockID As String = repobj.LockID
          ' The ALLALIO lock is cleared for the call and restored afterwards, as revision creation
          ' fails while it is set.
          repobj.LockID = String.Empty
          repobj.Workflow.CreateNewRevision()
          repobj.LockID = lockID
        End Using
      Catch ex As Exception

      End Try
    End If
  End Sub


#Region "ALLALIO - AllalioCallRemote"

  ''' <summary>
  ''' AllalioCallRemote
  ''' </summary>
  ''' <param name="ShareName"></param>
  ''' <param name="GlobalID"></param>
  ''' <param name="FunctionName"></param>
  ''' <param name="FunctionArguments"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function AllalioCallRemote(ByVal ShareName As String, ByVal GlobalID As String, ByVal FunctionName As String, ByVal FunctionArguments As Object) As Object

    Dim RootURL As String
    Dim UserName As String
    Dim UserPassword As String
    Dim VaultName As String
    Dim theresult As Object

    Try

      ' 1. Find share information
      Dim sharerow() As String = New String() {"[ShareName]"}
      Dim sharevalue() As Object = New Object() {ShareName}
      Dim resultcolumns() As String = {"RootURL", "UserName", "UserPassword", "VaultName"}
      Dim resultvalues(,) As Object

      ' Connection details come from the ALLALIOShares row with this share name; no row gives an
      ' "Unknown share name" error.
      resultvalues = Me.ExtensionHost.ScriptObjects.Vault.Table("ALLALIOShares").GetValues(sharerow, sharevalue, resultcolumns)
      If resultvalues.Length = 0 Then
        Throw New ApplicationException(String.Format("Unknown share name: '{0}'", ShareName))
      End If

      ' Values are read column first: 0 RootURL, 1 UserName, 2 UserPassword, 3 VaultName, all from
      ' the first matching row.
      RootURL = resultvalues(0, 0).ToString
      UserName = resultvalues(1, 0).ToString
      ' The stored password is turned into plain text by PlainTextPassword before it is passed to
      ' CallRemote.
      UserPassword = PlainTextPassword(resultvalues(2, 0).ToString)
      VaultName = resultvalues(3, 0).ToString

      ' The remote function receives the document's global ID context and FunctionArguments as
      ' given.
      theresult = Me.ExtensionHost.ScriptObjects.Document.CallRemote(RootURL, UserName, UserPassword, VaultName, FunctionName, FunctionArguments)

    Catch ex As Exception
      ' Any failure, including an unknown share, comes back as the exception message, so the
      ' caller gets a string rather than an exception.
      theresult = ex.Message
    End Try

    Return theresult

  End Function

#End Region

#End Region

#Region "ALLALIO Sync methods"

  Private Sub ALLALIOForceUpdate()
    Using scriptObjects As BCSMetadata = Me.ExtensionHost.ScriptObjects
      ' Server time, not local time, so the value is comparable with transfer dates in
      ' DocumentUpdated.
      scriptObjects.Document.Properties("Custom.ALLALIOLastPropertyUpdate") = Me.ExtensionHost.Repository.ServerTime
    End Using
  End Sub

  Private Sub SetLastPropertyUpdate()
    ' Same stamp as ALLALIOForceUpdate, but saved and committed through a cloned repository
    ' instead of the script properties.
    Using repository As BCRepository = Me.ExtensionHost.Repository.Clone
      Using doc As BCDocument = CType(repository.GetFSObject(Me.ExtensionHost.ScriptObjects.Document.ID), BCDocument)
        repository.SavePropertyValue(doc, "Custom.ALLALIOLastPropertyUpdate", Me.ExtensionHost.Repository.ServerTime)
      End Using

      repository.Commit()
    End Using
  End Sub

  Private Sub SetReferenceSrc(ByVal DocumentID As String, ByVal value As String)
    ' Saves the reference source on any document by ID in a separate commit.
    Using repository As BCRepository = Me.ExtensionHost.Repository.Clone
      Using doc As BCDocument = CType(repository.GetFSObject(DocumentID), BCDocument)
        repository.SavePropertyValue(doc, "Custom.ALLALIOReferenceSrc", value)
      End Using
      repository.Commit()
    End Using
  End Sub

  Private Function IsLockedInALLALIO() As Boolean
    ' Either property starting with "$ALLALIO" counts as locked; Strings.Left returns "" for an
    ' empty value.
    Return (Strings.Left(Me.ExtensionHost.ScriptObjects.Document.Properties("AMDocumentPropertySet._DOCLOCKID"), 8) = "$ALLALIO") Or _
           (Strings.Left(Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOTempLock"), 8) = "$ALLALIO")
    'compare on first eight characters
  End Function

  Private Function IsLockedInALLALIO(ByVal ShareName As String) As Boolean
    Dim teststring As String = "$ALLALIO" & "\" & ShareName
    ' Compares the first Len(ShareName)+9 characters, the length of "$ALLALIO\" plus the name,
    ' ignoring case. For share "B1" the first 11 characters must be "$ALLALIO\B1".
    Return (Strings.Left(Me.ExtensionHost.ScriptObjects.Document.Properties("AMDocumentPropertySet._DOCLOCKID"), Len(ShareName) + 9).Equals(teststring, StringComparison.InvariantCultureIgnoreCase)) Or _
           (Strings.Left(Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOTempLock"), Len(ShareName) + 9).Equals(teststring, StringComparison.InvariantCultureIgnoreCase))
  End Function

  Private Function LockedIn(ByVal ShareName As String) As LockedState
    ' Only DOCLOCKID decides the share and pending state; ALLALIOTempLock only counts towards the
    ' prefix test.
    Dim stemplock As Object = Me.ExtensionHost.ScriptObjects.Document.Properties("AMDocumentPropertySet._DOCLOCKID")
    Dim sdocauthor As Object = Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOTempLock")

    ' Custom.ALLALIOTempLock is read here only for the "$ALLALIO" prefix test. When only that property
    ' carries the prefix, no branch returns, so the function yields the enum default,
    ' SOURCE_OWNER.
    If Strings.Left(stemplock, 8) <> "$ALLALIO" And _
       Strings.Left(sdocauthor, 8) <> "$ALLALIO" Then
      Return LockedState.SOURCE_OWNER
    ElseIf Strings.Left(stemplock, 8) = "$ALLALIO" Then
      ' The lock text looks like "$ALLALIO\SiteB:Transfer Pending", the format written by ForwardOwner
      ' and DoCrossSiteWorkflow. With ShareName "SiteB" this gives PENDING_TO_TARGET; with "SiteC"
      ' it gives PENDING_TO_OTHER. Both tests are case-insensitive substring searches.
      If Strings.InStr(stemplock, ":Transfer Pending", CompareMethod.Text) > 0 Then
        If Strings.InStr(stemplock, "\" & ShareName, CompareMethod.Text) > 0 Then
          Return LockedState.PENDING_TO_TARGET
        Else
          Return LockedState.PENDING_TO_OTHER
        End If
      Else
        If Strings.InStr(stemplock, "\" & ShareName, CompareMethod.Text) > 0 Then
          Return LockedState.TARGET_OWNER
        Else
          Return LockedState.OTHER_OWNER
        End If
      End If
    End If
  End Function

  ''' <summary>
  ''' FTUpdated
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function FTUpdated() As Date
    ' The full-text update time comes from the repository object's extendable attribute
    ' _FTUPDATED.
    Using Document As BCDocument = Me.ExtensionHost.Repository.GetFSObject(Me.ExtensionHost.ScriptObjects.Document.ID)
      Return CType(Document.Extendable.GetAttribute("_FTUPDATED"), Date)
    End Using
  End Function

  ''' <summary>
  ''' GetCurrentWorkAreaName
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function GetCurrentWorkAreaName() As String
    ' Returns "" when no work package is current, which then acts as an empty key in the transfer
    ' tables.
    If Not Me.ExtensionHost.Repository.CurrentWorkPackage Is Nothing Then
      Return Me.ExtensionHost.Repository.CurrentWorkPackage.Name
    End If
    Return ""
  End Function

  ''' <summary>
  ''' No script result means collaboration is allowed; only an exception disables it.
  ''' </summary>
  Private Function Script_ALLALIOAvailableForCollaboration() As Boolean
    Try
      Dim resval As Object = Me.ExtensionHost.ScriptObjects.EvaluateScriptExpression("ALLALIOAvailableForCollaboration")
      If Not resval Is Nothing Then
        Return CBool(resval)
      Else
        ' The default True lets vaults without this script expression export normally.
        Return True
      End If
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' The target and whether it is a portal are passed to ALLALIOExport_SyncValidating; a Nothing
  ''' result allows the export and an exception refuses it.
  ''' </summary>
  Private Function Script_ALLALIOSyncValidating(ByVal targetshare As String, ByVal IsWebPortal As Boolean) As Boolean
    Try
      Dim theparams() As Object = New Object() {targetshare, IsWebPortal}
      Dim resval As Object = Me.ExtensionHost.ScriptObjects.EvaluateScriptExpression("ALLALIOExport_SyncValidating", theparams)
      If Not resval Is Nothing Then
        Return CBool(resval)
      Else
        Return True
      End If
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Same defaults as Script_ALLALIOSyncValidating: Nothing gives True, an exception gives False.
  ''' </summary>
  Private Function Script_ALLALIOAfterSync(ByVal targetshare As String, ByVal IsWebPortal As Boolean) As Boolean
    Try
      Dim theparams() As Object = New Object() {targetshare, IsWebPortal}
      Dim resval As Object = Me.ExtensionHost.ScriptObjects.EvaluateScriptExpression("ALLALIOExport_AfterSync", theparams)
      If Not resval Is Nothing Then
        Return CBool(resval)
      Else
        Return True
      End If
    Catch ex As Exception
      Return False
    End Try
  End Function

  Function GetOwnerShare() As String
    Dim doc As BCSDocument
    Dim lockid As String
    doc = Me.ExtensionHost.ScriptObjects.Document
    lockid = doc.Properties("AMDocumentPropertySet._DOCLOCKID")
    If (Strings.Left(lockid, 8) = "$ALLALIO") Then
      ' Only "$ALLALIO\" is removed, so a pending lock yields "SiteB:Transfer Pending" rather than the
      ' bare share name. DOCLOCKID wins over Custom.ALLALIOTempLock. The result is "" when neither
      ' starts with "$ALLALIO".
      Return Replace(doc.Properties("AMDocumentPropertySet._DOCLOCKID"), "$ALLALIO\", "")
    End If
    lockid = doc.Properties("Custom.ALLALIOTempLock")
    If (Strings.Left(lockid, 8) = "$ALLALIO") Then
      Return Replace(doc.Properties("Custom.ALLALIOTempLock"), "$ALLALIO\", "")
    End If
    Return ""
  End Function

#Region "ALLALIO - IsAllalioDocument"

  Function IsAllalioDocument()
    ' A document counts as ALLALIO once it has any collaborating-shares value; workflow handlers
    ' use this to decide whether to act.
    If Not String.IsNullOrEmpty(Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")) Then
      Return True
    End If
    Return False
  End Function

#End Region

#End Region

#Region "ALLALIO Event handlers"

#Region "ALLALIO - AfterChangeWFPerson Sub"

  Private Sub AllalioEventsComposer_AfterChangeWFPerson(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.WorkflowPersonChangeEventArgs) Handles MyBase.AfterChangeWFPerson
    ' wftype -1 marks a direct person change; the current workflow status goes along as wfinfo.
    ManageChangeTodoPerson(e.Person, e.Document.Workflow.Comment, False, -1, e.Document.Workflow.Status)
  End Sub

#End Region

#Region "ALLALIO - AfterCreateWorkingCopy Sub"

  Private Sub AllalioEventsComposer_AfterCreateWorkingCopy(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.DocumentEventArgs) Handles MyBase.AfterCreateWorkingCopy
    ' During a ALLALIO import the comment and version from the briefcase are applied to the working
    ' copy and their vault arguments are cleared.
    If ExtensionHost.ScriptObjects.Vault.Arguments("IsAllalio") Then
      Logger.Write("_AfterCreateWorkingCopy")
      Dim commentbriefcase As Object = ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOComment")
      ' Comment and version are applied only when they are non-empty and differ from the working
      ' copy's values.
      If e.Document.Workflow.Comment.ToString.CompareTo(commentbriefcase) <> 0 And Not String.IsNullOrEmpty(commentbriefcase) Then
        e.Document.Workflow.Comment = commentbriefcase
      End If
      ' Cleared after use so a later working copy does not take an old comment or version.
      ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOComment") = ""
      Dim versionbriefcase As Object = ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOVersion")
      If e.Document.Versionable.VersionNr.ToString.CompareTo(versionbriefcase) <> 0 And Not String.IsNullOrEmpty(versionbriefcase) Then
        e.Document.Versionable.VersionNr = versionbriefcase
      End If
      ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOVersion") = ""

    ElseIf IsAllalioDocument() Then
      ManageChangeTodoPerson(e.Document.Workflow.TodoPerson, e.Document.Workflow.Comment, False, 0, e.Document.Workflow.Status)
    End If
  End Sub

#End Region

#Region "ALLALIO - AfterSubmitWorkingCopy Sub"

  Private Sub AllalioEventsComposer_AfterSubmitWorkingCopy(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.ReassignEventArgs) Handles MyBase.AfterSubmitWorkingCopy
    ' Only changes made outside a ALLALIO import push an update to collaborating shares.
    If IsAllalioDocument() AndAlso (Not ExtensionHost.ScriptObjects.Vault.Arguments("IsAllalio")) Then
      ' Rerouted by user or project admin
      ForceImmediateUpdate()
    End If
  End Sub

#End Region

#Region "ALLALIO - AfterChangeWFState Sub"

  Private Sub AllalioEventsComposer_AfterChangeWFState(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.WorkflowStateChangeEventArgs) Handles MyBase.AfterChangeWFState
    If IsAllalioDocument() Then
      ' A completed workflow is pushed to all collaborating shares instead of starting a transfer.
      If e.Target = DocumentWorkflowFlags.Completed Then
        ForceImmediateUpdate()
      Else
        Dim person As String = e.Person
        ' For declined or rejected workflows the manager, not the acting person, decides where
        ' ownership goes.
        If e.Document.Workflow.Status = DocumentWorkflowFlags.Declined Or e.Document.Workflow.Status = DocumentWorkflowFlags.Rejected Then
          person = e.Document.Workflow.Manager
        End If
        ManageChangeTodoPerson(person, e.Document.Workflow.Comment, False, 0, e.Target)
      End If
    End If
  End Sub

#End Region

#Region "ALLALIO - AfterExecuteTransition Sub"

  Private Sub AllalioEventsComposer_AfterExecuteTransition(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.WorkflowTransitionExecuteEventArgs) Handles MyBase.AfterExecuteTransition
    If IsAllalioDocument() Then
      ' Transitions into a Co-type state are pushed as an update instead of starting a transfer.
      If e.Transition.TargetState.Type = WorkflowStateKind.Co Then
        ' This case should be covered by AfterChangeWFState
        ForceImmediateUpdate()
      Else
        Dim todo As Object
        Dim multipleToDo As Boolean = False
        If e.ToDoPersons.Count = 0 Then
          todo = ExtensionHost.ScriptObjects.User.Name
        ElseIf e.ToDoPersons.Count = 1 Then
          todo = e.ToDoPersons(0)
        Else
          todo = e.ToDoPersons
          multipleToDo = True
        End If
        ' wftype 1 marks a transition, and its name goes along as wfinfo.
        ManageChangeTodoPerson(todo, e.Document.Workflow.Comment, multipleToDo, 1, e.Transition.Name)
      End If
    End If
  End Sub

#End Region

#Region "ALLALIO - AfterAssignToDoPerson Sub"

  Private Sub AllalioEventsComposer_AfterAssignToDoPersons(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.WorkflowPersonsAssignEventArgs) Handles MyBase.AfterAssignToDoPersons
    ' Skipped while IsAllalio is True, including reassignments made by DoCrossSiteWorkflow.
    If Not ExtensionHost.ScriptObjects.Vault.Arguments("IsAllalio") Then
      Dim multipleToDo As Boolean = False
      ' Starts as the whole collection and is replaced by the single person when there is exactly
      ' one.
      Dim person As Object = e.Persons
      If e.Persons.Count > 1 Then
        multipleToDo = True
      ElseIf e.Persons.Count = 1 Then
        person = e.Persons(0)
      End If
      ManageChangeTodoPerson(person, e.Document.Workflow.Comment, multipleToDo, -1, e.Document.Workflow.Status)
    End If
  End Sub

#End Region

#Region "ALLALIO - AfterReroute Sub"

  Private Sub AllalioEventsComposer_AfterReroute(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.WorkflowRerouteEventArgs) Handles MyBase.AfterReroute
    ' Reroutes into a Co-type state are left out; the rest are handled like an assignment with
    ' wftype 2 and the target state name.
    If IsAllalioDocument() AndAlso e.Target.Type <> WorkflowStateKind.Co Then
      'ReassignToDo AfterAssignToDoPersons is not firing with brokers 
      Dim multipleToDo As Boolean = False
      Dim person As Object = e.Persons
      If e.Persons.Count > 1 Then
        multipleToDo = True
      ElseIf e.Persons.Count = 1 Then
        person = e.Persons(0)
      End If
      ManageChangeTodoPerson(person, e.Document.Workflow.Comment, multipleToDo, 2, e.Target.Name)

    End If

  End Sub

#End Region

#Region "CollectionToArray"

  ''' <summary>
  ''' Turns a workflow person collection into a String array for the script expression and
  ''' String.Join.
  ''' </summary>
  Public Function CollectionToArray(ByVal col As Object) As Object

    ' Nothing gives an empty array, and empty names are dropped; each element must be a String for
    ' the For Each to succeed.
    Dim arry As New List(Of String)
    If Not col Is Nothing Then
      For Each obj As String In col
        If Not String.IsNullOrEmpty(obj) Then
          arry.Add(obj)
        End If
      Next
    End If

    Return arry.ToArray()

  End Function

#End Region

#Region "ALLALIO - ManageChangeTodoPerson Sub"


  Sub ManageChangeTodoPerson(ByVal Person As Object, ByVal Comment As String, ByVal MultipleToDo As Boolean, ByVal wftype As Integer, ByVal wfinfo As Object)
    Try

      ' Needed to tell whether the share chosen by the script is this vault.
      Dim thisVaultShareName As String = tableThisVaultShareName.GetThisVaultShareName(Me.ExtensionHost)
      ' CollectionToArray function is added to process collections

      Dim tmpPerson As Object = Person
      If MultipleToDo Then
        ' Several persons are passed to the script as an array; a single person is passed
        ' unchanged.
        tmpPerson = CollectionToArray(Person)
      End If

      ' The script returns the share that should own the document next; "" or this vault means no
      ' transfer.
      Dim targetShare As String = Script_InitiateTransferOwnershipOnWorkFlow(tmpPerson, wftype, wfinfo)

      If Not Me.IsKnownShare(targetShare) Then
        Dim stinfo As New StarInfo(Me.ExtensionHost)
        ' An unknown share is accepted only on a spoke in DesignH mode; anywhere else it raises an
        ' "Unknown share name" error shown to the user.
        If Not stinfo.Config.Equals(Star.Spoke) OrElse (stinfo.StarMode And StarModeType.DesignH) <> StarModeType.DesignH Then
          Throw New ApplicationException(String.Format("Unknown share name: '{0}'", targetShare))
        End If
      End If

      ' Example: script answers "SiteB" and this vault is "SiteA", so a transfer starts; "sitea"
      ' matches this vault because both sides are upper-cased.
      If Not String.IsNullOrEmpty(targetShare) And UCase(targetShare) <> UCase(thisVaultShareName) Then
        ' Raises Exception if the project portal trying to access is the Portal associated with the Vault Location
        CheckDocumentOutOfProjectPortal(Me.ExtensionHost, targetShare)

        Dim bShowBalloon As Boolean = True
        bShowBalloon = Not Script_HideTransferOwnershipNotifyDialog()

        Dim lpersons As String
        If MultipleToDo Then
          ' Example: persons {"Ann", "Bob"} become "Ann;Bob", the same separator SetNextTodoPerson
          ' splits on when importing.
          lpersons = String.Join(";", DirectCast(tmpPerson, String()))
        Else
          lpersons = Person
        End If
        If bShowBalloon Then
          ' The notice is shown unless the HideTransferOwnershipNotifyDialog script returns True.
          MessageBox.Show(String.Format("This will transfer ownership to the ALLALIO site '{0}'", targetShare), "ALLALIO", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        DoCrossSiteWorkflow(lpersons, targetShare, thisVaultShareName, Comment)
      End If

    Catch pexp As ALLALIOProjectPortalException
      ' Portal failures get a warning; any other failure, including from DoCrossSiteWorkflow,
      ' shows an error box, and neither is rethrown.
      MessageBox.Show(String.Format("Ownership cannot be transferred for the selected document because '{0}'", pexp.Message, vbCrLf), "Transfer Ownership", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    Catch ex As Exception
      MessageBox.Show(String.Format("Failed to initiate transfer : '{0}'", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try

  End Sub

#End Region

#Region "ALLALIO - DoCrossSiteWorkflow Sub"

  ''' <summary>
  ''' DoCrossSiteWorkflow
  ''' </summary>
  ''' <param name="Person"></param>
  ''' <param name="TodoPersonSite"></param>
  ''' <param name="ThisSite"></param>
  ''' <param name="comments"></param>
  ''' <remarks></remarks>
  Sub DoCrossSiteWorkflow(ByVal Person As String, ByVal TodoPersonSite As String, ByVal ThisSite As String, ByVal comments As String)

    Dim transoptions As New StringBuilder
    Dim bCriticalUpd As Boolean = False
    ' A share that is not yet enlisted is added to the collaborating list and the transfer is
    ' flagged as a critical update with enlistment.
    Dim collabshares As Object = Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")
    If Not (IsEnlisted(TodoPersonSite)) Then
      transoptions.Append("CRITICALUPD")
      bCriticalUpd = True
      If String.IsNullOrEmpty(collabshares) Then
        ' An empty list starts with this site, so it is not lost when the new share is merged in.
        collabshares = ThisSite
      End If
      Using scriptObjects As BCSMetadata = Me.ExtensionHost.ScriptObjects
        scriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares") = MergeDelimitedStrings1(TodoPersonSite, collabshares)
      End Using

    Else
      ' enlisted
      transoptions.Append("NOREFS CRITICALUPD")
    End If

    If String.IsNullOrEmpty(comments) Then
      comments = ""
    End If

    ' A space separates the fixed options from the portal project and NEXTOWNER parts appended
    ' next.
    transoptions.Append(" ")

    If tableALLALIOShares.IsPortalShare(Me.ExtensionHost, TodoPersonSite) Then
      Dim sProject As String = String.Empty
      WorkWebPortal(Me.ExtensionHost, TodoPersonSite, sProject)

      transoptions.Append(sProject)
    End If

    Dim stinfo As New StarInfo(Me.ExtensionHost)
    ' A spoke sends the transfer to its hub and names the real destination with NEXTOWNER.
    ' Example: hub "H", target "C" gives options ending in "NEXTOWNER=C" and the transfer goes to
    ' H.
    If stinfo.Config.Equals(Star.Spoke) AndAlso Not String.Equals(stinfo.HubShareName, TodoPersonSite, StringComparison.InvariantCultureIgnoreCase) Then
      transoptions.Append("NEXTOWNER=" & TodoPersonSite)
      TodoPersonSite = stinfo.HubShareName
    End If

    ' Records the transfer with the possibly replaced site, so a spoke always hands over to its
    ' hub.
    TransferWorkflow(Person, TodoPersonSite, comments, bCriticalUpd, transoptions.ToString)
    ' While IsAllalio is True, AfterAssignToDoPersons ignores the reassignments below, so they do not
    ' start another transfer through ManageChangeTodoPerson.
    Me.ExtensionHost.ScriptObjects.Vault.Arguments("IsAllalio") = True
    If Not IsCDWF() Then
      ' When a group workflow is used the todoperson must be changed here,
      ' which avoids a request to enlist if the document is screened in.
      If Me.ExtensionHost.ScriptObjects.Document.WorkFlowTodoPerson.Name <> Person Then
        Me.ExtensionHost.ScriptObjects.Document.ChangeTodoPerson(Person, "")
      End If
      ' The manager becomes the site name, the owning share of the pending transfer.
      Me.ExtensionHost.ScriptObjects.Document.ChangeManager(TodoPersonSite)
    Else
      Me.ExtensionHost.ScriptObjects.Document.ReassignToDoPersons(New String() {Person})
    End If
    If Not String.IsNullOrEmpty(comments) Then
      Me.ExtensionHost.Repository.DetectChangedDocuments = False
      Me.ExtensionHost.ScriptObjects.Document.Log(comments)
      Me.ExtensionHost.Repository.DetectChangedDocuments = True
    End If
    ' Reset so later assignments outside the transfer are handled again by AfterAssignToDoPersons.
    Me.ExtensionHost.ScriptObjects.Vault.Arguments("IsAllalio") = False
    Dim doc As BCDocument = Me.ExtensionHost.CurrentObject
    ' The pending lock names the site that actually receives the transfer, the hub for a spoke;
    ' LockedIn later reports PENDING_TO_TARGET for exports to it.
    doc.LockID = String.Format("$ALLALIO\{0}:Transfer Pending", TodoPersonSite)

    ' Change detection is switched off only for the log entry, so logging does not count as a
    ' document change.
    Me.ExtensionHost.Repository.DetectChangedDocuments = False
    Me.ExtensionHost.ScriptObjects.Document.Log(String.Format("Transfer ownership initiated to '{0} by {1}", TodoPersonSite, Me.ExtensionHost.ScriptObjects.User.FullName))
    Me.ExtensionHost.Repository.DetectChangedDocuments = True

  End Sub

#End Region

#Region "ALLALIO - CDWF Functions"

#Region "ALLALIO - IsCDWF"

  Function IsCDWF()
    ' CriticalToDo, CriticalUpdate and ConfidentialCriticalToDo count as critical workflows; the
    ' result is Boolean but returned as Object.
    Return ExtensionHost.ScriptObjects.Document.WorkFlowState = DocumentWorkflowFlags.CriticalToDo _
           Or ExtensionHost.ScriptObjects.Document.WorkFlowState = DocumentWorkflowFlags.CriticalUpdate _
           Or ExtensionHost.ScriptObjects.Document.WorkFlowState = DocumentWorkflowFlags.ConfidentialCriticalToDo
  End Function

#End Region

#Region "ALLALIO - TransferWorkflow Sub"

  ''' <summary>
  ''' TransferWorkflow Transfers the workflow to cross site user
  ''' </summary>
  ''' <param name="TodoPerson"></param>
  ''' <param name="TodoPersonSite"></param>
  ''' <param name="Comment"></param>
  ''' <param name="bEnlist"></param>
  ''' <param name="Options"></param>
  ''' <remarks></remarks>
  Sub TransferWorkflow(ByVal TodoPerson As String, ByVal TodoPersonSite As String, ByVal Comment As String, ByVal bEnlist As Boolean, ByVal Options As String)
    ' The same server time goes into the transfer record and Custom.ALLALIOCriticalUpdateDT.
    Dim dtnow As Date = Me.ExtensionHost.Repository.ServerTime
    Dim CurrentWorkArea As String

    CurrentWorkArea = GetCurrentWorkAreaName()


    tableTransfers.InitTransferToDoPerson(Me.ExtensionHost.ScriptObjects.Vault, Me.ExtensionHost.ScriptObjects.Document.ID, _
                   Me.ExtensionHost.ScriptObjects.Document.FileName, CurrentWorkArea, TodoPersonSite, Options, TodoPerson, _
                   Me.ExtensionHost.ScriptObjects.Document.WorkFlowManager.Name, Comment, dtnow, bEnlist, String.Empty, String.Empty)

    Using scriptObjects As BCSMetadata = Me.ExtensionHost.ScriptObjects
      ' The same server time as the transfer record lets both be matched later.
      scriptObjects.Document.Properties("Custom.ALLALIOCriticalUpdateDT") = dtnow
    End Using

  End Sub

#End Region

#End Region

#Region "ALLALIO Workflow related Functions"

  ''' <summary>
  ''' Script_AllowCrossSiteWorkFlow
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function Script_AllowCrossSiteWorkFlow() As Boolean
    Try
      ' False when the script gives no result or fails, so cross-site workflow is off unless the
      ' script enables it.
      Dim resval As Object = Me.ExtensionHost.ScriptObjects.EvaluateScriptExpression("AllowCrossSiteWorkFlow")
      If Not resval Is Nothing Then
        Return CBool(resval)
      Else
        Return False
      End If
    Catch ex As Exception
      Return False
    End Try
  End Function

#Region "ALLALIO - GetALLALIOSiteByPerson1"
  ''' <summary>
  ''' Script_GetALLALIOSiteByPerson
  ''' </summary>
  ''' <param name="Person"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function Script_GetALLALIOSiteByPerson(ByVal Person As Object) As String
    Try
      Dim theparams() As Object = New Object() {Person}
      ' No result gives ""; a script failure is rethrown as an ApplicationException without the
      ' original message.
      Dim resval As Object = Me.ExtensionHost.ScriptObjects.EvaluateScriptExpression("GetALLALIOSiteByPerson", theparams)
      If Not resval Is Nothing Then
        Return resval
      Else
        Return ""
      End If
    Catch ex As Exception
      Throw New ApplicationException(String.Format("Exception when getting site for todo person"))
    End Try
  End Function
#End Region

#Region "ALLALIO - InitiateTransferOwnershipOnWorkflow"

  ''' <summary>
  ''' Script_InitiateTransferOwnershipOnWorkFlow
  ''' </summary>
  ''' <param name="Person"></param>
  ''' <param name="wfInfo"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function Script_InitiateTransferOwnershipOnWorkFlow(ByVal Person As Object, ByVal wfType As Object, ByVal wfInfo As Object) As String
    Try
      Dim Params() As Object = New Object() {Person, wfType, wfInfo}
      ' Person, workflow type (-1, 0, 1 or 2 from the event handlers) and workflow info go to the
      ' script.
      Dim resval As Object = Me.ExtensionHost.ScriptObjects.EvaluateScriptExpression("InitiateTransferOwnershipOnWorkFlow", Params)
      If Not resval Is Nothing Then
        Return resval
      Else
        Return ""
      End If
    Catch ex As Exception
      ' The script error's message is kept in the new exception, which ManageChangeTodoPerson
      ' shows to the user.
      Throw New ApplicationException(String.Format("Exception when getting site to transfer ownership to '{0}'", ex.Message.ToString))
    End Try
  End Function

#End Region

#Region "ALLALIO - HideTransferOwnershipNotifyDialog"

  ''' <summary>
  ''' Script_HideTransferOwnershipNotifyDialog
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function Script_HideTransferOwnershipNotifyDialog() As Boolean
    Try
      ' Defaults to False, so the transfer notice is shown unless the script hides it.
      Dim resval As Object = Me.ExtensionHost.ScriptObjects.EvaluateScriptExpression("HideTransferOwnershipNotifyDialog")
      If Not resval Is Nothing Then
        Return CBool(resval)
      Else
        Return False
      End If
    Catch ex As Exception
      Return False
    End Try
  End Function

#End Region

#Region "ALLALIO - IsKnownShare Sub"

  ''' <summary>
  ''' IsKnownShare
  ''' </summary>
  ''' <param name="sharename"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function IsKnownShare(ByVal sharename As String) As Boolean
    ' An empty name counts as known, since empty means no transfer in ManageChangeTodoPerson.
    If String.IsNullOrEmpty(sharename) Then
      Return True
    End If
    Dim featuresdata(,) As Object
    ' Known means at least one ALLALIOShares row with exactly this ShareName.
    featuresdata = Me.ExtensionHost.ScriptObjects.Vault.Table("ALLALIOShares").GetValues(
                    {"[ShareName]"}, {sharename})

    If featuresdata.Length = 0 Then
      Return False
    End If
    Return True
  End Function

#End Region

#Region "ALLALIO - SetNextTodoPerson Sub"

  ''' <summary>
  ''' SetNextTodoPerson
  ''' </summary>
  ''' <param name="WfTodoPerson"></param>
  ''' <param name="WfManager"></param>
  ''' <param name="WfComment"></param>
  ''' <remarks></remarks>
  Sub SetNextTodoPerson(ByVal WfTodoPerson As String, ByVal WfManager As String, ByVal WfComment As String)

    Dim doc As BCSDocument = Me.ExtensionHost.ScriptObjects.Document
    Logger.Write("*SetNextTodoPerson")
    If String.IsNullOrEmpty(WfTodoPerson) Then
      Throw New ApplicationException(String.Format("There is no todo person passed in briefcase. Document will be assigned to ALLALIO Import processor account"))
    End If

    If doc.WorkFlowState = DocumentWorkflowFlags.Declined Or doc.WorkFlowState = DocumentWorkflowFlags.Rejected Then
      doc.ChangeManager(WfTodoPerson)
      Return
    End If


    If Not IsCDWF() Then
      doc.ChangeTodoPerson(WfTodoPerson, WfComment)
      If Not String.IsNullOrEmpty(WfManager) Then
        doc.ChangeManager(WfManager)
      End If
    Else
      ' cdwf
      Dim persons() As String = {""}
      ' Example: "Ann;Bob" becomes {"Ann", "Bob"}; a name without ";" becomes a one-element array.
      If InStr(1, WfTodoPerson, ";", CompareMethod.Text) > 0 Then
        persons = Split(WfTodoPerson, ";", , CompareMethod.Text)
      Else
        persons(0) = WfTodoPerson
      End If
      doc.ReassignToDoPersons(persons, WfComment)
      If Not String.IsNullOrEmpty(WfManager) Then
        ' Critical workflows take the manager as a one-element list.
        doc.ReassignManagers(New String() {WfManager}, WfComment)
      End If
    End If

  End Sub

#End Region

#End Region

#Region "ALLALIO Transfer events"

#Region "ALLALIO - ForceImmediateUpdate Sub"

  ''' <summary>
  ''' ForceImmediateUpdates
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub ForceImmediateUpdate()

    ' Updates the Property 
    Dim collabsharelist As String
    ' Stays "" for a single-document operation, so transfers then get no option text.
    Dim strCustomALLALIOCriticalUpdateDT As String = ""
    Dim docID As String
    Dim finame As String
    Using scriptObjects As BCSMetadata = Me.ExtensionHost.ScriptObjects
      collabsharelist = scriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")
      docID = scriptObjects.Document.ID
      finame = scriptObjects.Document.FileName
      ' Only batch operations of more than one document stamp Custom.ALLALIOCriticalUpdateDT and pass
      ' the "CRITICALUPD" option.
      If Me.ExtensionHost.BatchOperation.BatchSize > 1 Then
        ' Only multi-document batches stamp the critical-update time on the document.
        scriptObjects.Document.Properties("Custom.ALLALIOCriticalUpdateDT") = Me.ExtensionHost.Repository.ServerTime
        strCustomALLALIOCriticalUpdateDT = "CRITICALUPD"
      End If
    End Using

    ' Empty entries, for example after a trailing ";", are skipped inside the loop.
    Dim sharelist() As String = Split(collabsharelist, ";", , CompareMethod.Text)
    If sharelist.Length = 0 Then
      Exit Sub
    End If
    Dim thisvault As String = tableThisVaultShareName.GetThisVaultShareName(Me.ExtensionHost)
    Dim StInfo1 As New StarInfo(Me.ExtensionHost)
    Dim ishare As Integer
    For ishare = 0 To sharelist.Length - 1
      Dim targetshare As String = sharelist(ishare)
      ' AndAlso binds tighter than OrElse: on a non-spoke every non-empty, non-portal share other
      ' than this vault gets a transfer; on a spoke only the share equal to the hub name does.
      ' Example: spoke with hub "H" and list "A;H;" starts one transfer, to H.
      If (String.IsNullOrEmpty(targetshare) = False) AndAlso _
         (Not String.Equals(targetshare, thisvault)) AndAlso _
         (tableALLALIOShares.IsPortalShare(Me.ExtensionHost, targetshare) = False) AndAlso _
         (Not StInfo1.Config.Equals(Star.Spoke)) OrElse _
          (StInfo1.Config.Equals(Star.Spoke) AndAlso String.Equals(StInfo1.HubShareName, targetshare, StringComparison.InvariantCultureIgnoreCase)) Then
        ' A plain update transfer carrying the document file name and the batch option.
        tableTransfers.InitiateTransfer(Me.ExtensionHost, docID, targetshare, False, False, False, String.Empty, String.Empty, finame, strCustomALLALIOCriticalUpdateDT, String.Empty, String.Empty, String.Empty)
      End If
    Next
  End Sub

#End Region

#End Region

#End Region

#End Region

#Region "AllalioFolder"

  ' ALLALIO after wizard
  ''' <summary>
  ''' ALLALIOAfter Wizard
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub AllalioEventsComposer_AfterWizard(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CurrentObjectEventArgs) Handles MyBase.AfterWizard

    ' A script that drives the wizard sets this flag to skip the logic below once; it is reset
    ' here so the next wizard run is handled normally.
    If Me.ExtensionHost.ScriptObjects.Vault.Arguments("GCFCONTROLFROMSCRIPT") Then
      Me.ExtensionHost.ScriptObjects.Vault.Arguments("GCFCONTROLFROMSCRIPT") = False
    Else

      ' Link imports get no master-copy lock and no enlistment.
      If Me.ExtensionHost.ImportDetails.Details = ImportDetailsFlags.Link Then
        Exit Sub
      End If

      Dim importType As SImportFlags = Me.ExtensionHost.ScriptObjects.Client.ImportType

      ' Project copies made from a master get their reference source and master lock before
      ' enlistment is decided.
      SetALLALIOMasterCopyLock(importType, Me.ExtensionHost.ImportDetails.Details)

      Dim bautoenlistdoc As Boolean = False
      Dim doccollabshares As String = String.Empty


      ' The parent folder's shares are used when its auto-enlist setting applies to this import
      ' type.
      If ImportToAllalioFolder(importType, Me.ExtensionHost.ImportDetails.Details, doccollabshares) Then
        ' A matching ALLALIO folder enlists only when the folder properties exist in this vault.
        If Me._allalioFolderDefined Then
          ' The folder route ignores the AutoEnlistAllSites script; it enlists whenever the folder
          ' gave a non-empty list.
          bautoenlistdoc = Not String.IsNullOrEmpty(doccollabshares)
        End If
      Else
        ' Project, subproject and work-area imports take the collaborating list carried in from
        ' their source.
        If importType = SImportFlags.Project Or importType = SImportFlags.SubProject Or importType = SImportFlags.WorkArea Then
          Dim folderprop As Object
          folderprop = Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")
          ' Project and work-area copies arrive with the source's ALLALIO properties. These are
          ' cleared and the copied list is enlisted again as new.
          If Not String.IsNullOrEmpty(folderprop) Then
            doccollabshares = folderprop
            CleanALLALIOPoperties()
            bautoenlistdoc = True
          End If
        ElseIf importType = SImportFlags.Link Or importType = SImportFlags.Document Or importType = SImportFlags.MonitoredDocument Or importType = SImportFlags.FormsDocument Then
          ' Plain document imports are offered every share registered in ALLALIOShares, subject to
          ' the script below.
          bautoenlistdoc = True
          ' add all collab shares from vault here
          Dim vshares(,) As Object = Me.ExtensionHost.ScriptObjects.Vault.Table("ALLALIOShares").GetValues(Nothing, Nothing, New String() {"ShareName"})
          Dim ishare As Integer
          For ishare = 0 To UBound(vshares, 2)
            If Not String.IsNullOrEmpty(vshares(0, ishare)) Then
              ' The list grows one share at a time from each non-empty row.
              doccollabshares = AppendToTheListOfShares(doccollabshares, vshares(0, ishare))
            End If
          Next
        End If
        ' Outside the folder route, nothing is enlisted unless the AutoEnlistAllSites script
        ' returns True.
        bautoenlistdoc = bautoenlistdoc AndAlso Script_AutoEnlistAllSites()
      End If
      If bautoenlistdoc AndAlso Not String.IsNullOrEmpty(doccollabshares) Then
        Dim thissite As String = tableThisVaultShareName.GetThisVaultShareName(Me.ExtensionHost)
        ' This site is merged into the list so EnlistShares can skip it and store it among the
        ' collaborating shares.
        doccollabshares = MergeDelimitedStrings1(doccollabshares, thissite)
        ' False means the transfers are not scheduled.
        EnlistShares(False, doccollabshares, thissite)
      End If

    End If
  End Sub

  Private Sub CleanALLALIOPoperties()
    Using scriptObjects As BCSMetadata = Me.ExtensionHost.ScriptObjects
      ' Resets every ALLALIO property a copy can carry over from its source.
      scriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares") = ""
      ' Ownership lock, temporary lock, reference source, master lock and portal info all return
      ' to empty or False.
      scriptObjects.Document.Properties("Custom.ALLALIOOwnershipLocked") = False
      scriptObjects.Document.Properties("Custom.ALLALIOTempLock") = ""
      scriptObjects.Document.Properties("Custom.ALLALIOReferenceSrc") = ""
      scriptObjects.Document.Properties("Custom.ALLALIOMasterCopyLock") = ""
      scriptObjects.Document.Properties("Custom.ALLALIOSpInfo") = ""

    End Using
  End Sub

  Private Function ImportToAllalioFolder(ByVal type As SImportFlags, ByVal details As ImportDetailsFlags, ByRef shares As String) As Boolean
    Dim sImportAllalioToThisFolder As Boolean = False
    Dim folderCollabShares As String = String.Empty
    Dim bAutoEnlistFolder As Boolean = False

    ' Reads the collaborating shares and auto-enlist flag from the parent folder's ALLALIO
    ' properties.
    Dim allalioFolderProperties As modFolder.AllalioFolderProperties = modFolder.GetParentFolderAllalioProperties(Me.ExtensionHost)

    folderCollabShares = allalioFolderProperties.collabshares
    bAutoEnlistFolder = allalioFolderProperties.autoenlistshares

    If type = SImportFlags.WorkArea Then
      ' Only master-to-project copies and links, and project-to-project copies, take the folder's
      ' shares in a work-area import.
      If Me.ExtensionHost.ImportDetails.Details = ImportDetailsFlags.DocumentCopy_Master_To_Project_Folder Or _
         Me.ExtensionHost.ImportDetails.Details = ImportDetailsFlags.DocumentLink_Master_To_Project_Folder Or _
         Me.ExtensionHost.ImportDetails.Details = ImportDetailsFlags.DocumentCopy_Project_Folder_To_Project_Folder Then

        ' Here the folder's list is taken even when it is empty; AfterWizard then enlists nothing.
        If bAutoEnlistFolder Then
          shares = folderCollabShares
          sImportAllalioToThisFolder = True
        End If
      End If
    ElseIf type = SImportFlags.Document Or type = SImportFlags.MonitoredDocument Or type = SImportFlags.FormsDocument Or type = SImportFlags.Link Then
      'Specifically, enlist in shares selected when creating the folder.

      If Not String.IsNullOrEmpty(folderCollabShares) Then
        ' Document-type imports need both a non-empty folder list and the auto-enlist flag.
        If bAutoEnlistFolder Then
          shares = folderCollabShares
          sImportAllalioToThisFolder = True
        End If
      End If
    End If

    ' True only when shares was replaced from the folder; otherwise the caller's value is kept.
    Return sImportAllalioToThisFolder
  End Function

  ''' <summary>
  ''' Sets Custom Attribute values for New Document ( When New Document created from "Imports" in ALLALIO Folder )
  ''' </summary>
  ''' <param name="type"></param>
  ''' <param name="details"></param>
  ''' <returns></returns>
  ''' <remarks>The reference source holds the Guid of the corresponding master copy in "Custom.ALLALIOReferenceSrc"</remarks>
  Private Function SetALLALIOMasterCopyLock(ByVal type As SImportFlags, ByVal details As ImportDetailsFlags) As Boolean
    Dim result As Boolean
    If type = SImportFlags.WorkArea Then
      If (details = ImportDetailsFlags.DocumentCopy_Master_To_Project_Folder Or _
         details = ImportDetailsFlags.DocumentLink_Master_To_Project_Folder Or _
         details = ImportDetailsFlags.DocumentCopy_Project_Folder_To_Project_Folder) Then
        ' Set by BeforeCopy from the master copy before the wizard ends.
        Dim mcDoc As Object = Me.ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOMasterCopyDoc")
        If Not String.IsNullOrEmpty(mcDoc) Then
          Using scriptObjects As BCSMetadata = Me.ExtensionHost.ScriptObjects
            ' "P" before the master copy's ID marks this document as a project copy.
            scriptObjects.Document.Properties("Custom.ALLALIOReferenceSrc") = "P" & mcDoc
            Dim thisvault As String = tableThisVaultShareName.GetThisVaultShareName(Me.ExtensionHost)
            ' MasterLockID returns only the site, so the lock holds this vault's share name;
            ' GetDocumentMasterLockSite reads it back in BeforeReleaseToMaster.
            scriptObjects.Document.Properties("Custom.ALLALIOMasterCopyLock") = MasterLockID(thisvault, mcDoc)
            ' Cleared so the next import does not reuse the same master copy.
            scriptObjects.Vault.Arguments("ALLALIOMasterCopyDoc") = ""
          End Using
        End If
      End If
    End If
    Return result
  End Function


  ''' <summary>
  ''' getParentManagedFolderProperty
  ''' </summary>
  ''' <param name="propertydef"></param>
  ''' <param name="folder"></param>
  ''' <param name="value"></param>
  ''' <remarks></remarks>
  Private Sub getParentManagedFolderProperty(ByVal propertydef As String, ByVal folder As BCSFolder, ByRef value As Object)
    ' The Using disposes every folder visited, including the caller's, once its value has been
    ' read.
    Using folder
      value = modFolder.GetFolderProperty(folder, propertydef)
      ' Climbs to the parent while the value is empty; the first non-empty value found on the way
      ' up is kept.
      If String.IsNullOrEmpty(value) AndAlso Not folder.ParentFolder Is Nothing Then
        getParentManagedFolderProperty(propertydef, folder.ParentFolder, value)
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Before Release to Master Revision Broker
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub AllalioEventsComposer_BeforeReleaseToMaster(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CancelReleaseToMasterEventArgs) Handles MyBase.BeforeReleaseToMaster

    ' Non-ALLALIO documents are released without these checks.
    If Me.IsAllalioDocument Then
      Try
        ' Check if release to Master is allowed for the Current ALLALIO Project Folder . Notify if not allowed.
        Dim boolresult As Boolean
        boolresult = True
        ' Without the folder properties, release is allowed by default.
        If Me._allalioFolderDefined Then

          Dim gcffolderprop As modFolder.AllalioFolderProperties = modFolder.GetParentFolderAllalioProperties(Me.ExtensionHost)
          boolresult = gcffolderprop.allowrelease

        End If
        If Not boolresult Then
          MessageBox.Show("Release as Master Revision is not allowed for this project.", "Meridian ALLALIO", MessageBoxButtons.OK, MessageBoxIcon.Stop)
          ' Cancelling the event stops the release after the user has been told.
          e.Cancel = True
          Exit Sub
        End If

        'Check if (this) Project copy currently being released to Master has already a Master copy in ALLALIO environment
        'If Yes -> Do not Relation , Else check Lock Status.
        Me.ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOMasterCopyExist") = False
        If ProjectCopyHasMasterCopy(Me.ExtensionHost.ScriptObjects.Document.ID) Then
          ' AfterReleaseToMaster sees this flag, clears it and skips enlisting a second master.
          Me.ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOMasterCopyExist") = True
          Exit Sub
        End If

        'Check Lock Status for current Project copy if it is locked by Master copy : Disallow Release to Master 
        Dim mslocksite As String
        ' A non-empty master lock means the project copy belongs to a master copy elsewhere and
        ' must not be released.
        mslocksite = GetDocumentMasterLockSite()
        If Not String.IsNullOrEmpty(mslocksite) Then
          MessageBox.Show(String.Format("Release as Master Revison is not allowed for this Project Copy. It is locked by Master Copy in the ALLALIO site '{0}'.", mslocksite), "Meridian ALLALIO", MessageBoxButtons.OK, MessageBoxIcon.Stop)
          e.Cancel = True
          Exit Sub
        End If
      Catch ex As Exception
        ' Exceptions only show a message; the release then goes ahead because Cancel was not set.
        MessageBox.Show(String.Format("Release to Master failed: '{0}'", ex.Message))
      End Try
    End If

  End Sub

  ''' <summary>
  ''' After Release to Master Revision Broker ( to enlist shares and assign ALLALIOReferenceSource) of new Master copy created
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub AllalioEventsComposer_AfterReleaseToMaster(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.ReleaseToMasterEventArgs) Handles MyBase.AfterReleaseToMaster

    Dim collabshares As Object
    ' Read from the project copy, which stays the script document during this event.
    collabshares = Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")

    If Not String.IsNullOrEmpty(collabshares) Then
      ' Releases flagged by BeforeReleaseToMaster as already having a master copy are not enlisted
      ' again.
      If Me.ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOMasterCopyExist") Then
        Me.ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOMasterCopyExist") = False
        Exit Sub
      End If

      Dim thissite As String

      thissite = tableThisVaultShareName.GetThisVaultShareName(Me.ExtensionHost)
      ' Sorting keeps the stored list stable whatever order the shares were merged in.
      collabshares = SortDelimitedString(MergeDelimitedStrings1(collabshares, thissite))

      'set collabshares property to document properties of master copy
      EnlistShares(e.Master, False, collabshares, thissite)

      ' Adds custom.ALLALIOReferenceSrc to the Master copy at Project Copy site
      Using props As BCPropertyCollection = e.Master.LoadProperties("Custom")
        ' "M" before the project copy's global ID marks the new document as the master of that
        ' copy.
        props("ALLALIOReferenceSrc").Value = "M" & Me.ExtensionHost.ScriptObjects.Document.GlobalID
        e.Master.SaveProperties(props)
      End Using

      Dim bapplyexp As Boolean = False

      ' Adds custom.ALLALIOReferenceSrc to the Project Copy at Master Copy site and Does a Fully Qualified Save .
      ' Ignoring specific expected exception families that occur due to running this code even in Master Copy document.
      Try
        Using scriptObjects As BCSMetadata = Me.ExtensionHost.ScriptObjects
          ' The project copy points back to the master with "P" and the master's global ID.
          scriptObjects.Document.Properties("Custom.ALLALIOReferenceSrc") = "P" & e.Master.GlobalID
          ' Avoid Fully Qualified Save Fail 
          scriptObjects.Document.ApplyPropertyValues()
        End Using
      Catch ex As FenveTor.InnoCielo.Meridian.MeridianException
        If TypeOf ex.InnerException Is COMException Then

          Dim comex As COMException = ex.InnerException
          'Expected Exception "Unable to Save changes." because this code will run on both Master and Project Copy Documents (Unable to Save changes at Master Copy)
          If comex.Source = "IC Meridian Object Manager" AndAlso comex.ErrorCode = -2147217368 Then 'Too Late to Save Changes 
            bapplyexp = True
          Else
            Throw
          End If
        Else
          Throw
        End If
      End Try
      If bapplyexp Then
        ' The pending property values are reset after the tolerated failure so they are not saved
        ' later.
        Me.ExtensionHost.ScriptObjects.Document.ResetPropertyValues()
      End If
    End If
  End Sub

  ''' <summary>
  ''' removeNotFolderShares
  ''' </summary>
  ''' <param name="documentshares"></param>
  ''' <param name="foldershares"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function RemoveNotFolderShares(ByVal documentshares As String, ByVal foldershares As String) As String
    ' Starts from the full list and removes each name the folder list lacks. Example: document
    ' "A;B;C" and folder "A;C" remove B.
    Dim sfilteredshares As String = documentshares
    Dim sshares() As String = Split(documentshares, ";", , CompareMethod.Text)
    Dim ishare As Integer
    For ishare = 0 To sshares.Length - 1
      Dim shname As String = sshares(ishare)
      If Not ThereIsInTheListOfShares(foldershares, shname) Then
        sfilteredshares = RemoveFromTheListOfShares(sfilteredshares, shname)
      End If
    Next
    Return sfilteredshares
  End Function

  Private Function Script_AutoEnlistAllSites() As Boolean
    Try
      ' False when the script gives no result or fails, so automatic enlistment of all sites is
      ' off by default.
      Dim resval As Object = Me.ExtensionHost.ScriptObjects.EvaluateScriptExpression("AutoEnlistAllSites")
      If Not resval Is Nothing Then
        Return CBool(resval)
      Else
        Return False
      End If
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' EnlistShares
  ''' </summary>
  ''' <param name="OnSchedule"></param>
  ''' <param name="shares"></param>
  ''' <param name="ThisSite"></param>
  ''' <remarks></remarks>
  Private Sub EnlistShares(ByVal OnSchedule As Boolean, ByVal shares As String, ByVal ThisSite As String)
    ' Empty entries and this site are skipped in the loop.
    Dim arshares() As String = Split(shares, ";", , CompareMethod.Text)
    If arshares.Length = 0 Then
      Exit Sub
    End If
    'Import collaborating share removed since import "shares" are derived from collaborating share
    Dim collabshares As Object
    collabshares = Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")
    If String.IsNullOrEmpty(collabshares) Then
      ' An empty stored list starts with this site, so this site appears in it from the first
      ' enlistment.
      collabshares = AppendToTheListOfShares("", ThisSite)
    End If
    Dim ishare As Integer
    For ishare = 0 To arshares.Length - 1
      Dim targetshare As String = arshares(ishare)
      ' Shares already in the list are skipped, which makes repeated calls with the same list
      ' start no new transfers.
      If (String.IsNullOrEmpty(targetshare) = False) And _
         (Not String.Equals(targetshare, ThisSite)) AndAlso _
         Not ThereIsInTheListOfShares(collabshares, targetshare) Then

        Dim transaction_options As New StringBuilder
        If tableALLALIOShares.IsPortalShare(Me.ExtensionHost, targetshare) Then
          Dim sProject As String = String.Empty
          ' Portal targets get their project added as transfer options.
          WorkWebPortal(Me.ExtensionHost, targetshare, sProject)

          transaction_options.Append(sProject)

        End If

        collabshares = AppendToTheListOfShares(collabshares, targetshare)
        Using scriptObjects As BCSMetadata = Me.ExtensionHost.ScriptObjects
          ' The list is saved after each new share, so a failure later in the loop keeps the
          ' shares enlisted so far.
          scriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares") = collabshares
        End Using
        Dim stInfo As New StarInfo(Me.ExtensionHost)
        ' A spoke starts transfers only to its hub; NoStar and Hub vaults start one for each new
        ' share.
        If stInfo.Config.Equals(Star.NoStar) Or _
           stInfo.Config.Equals(Star.Hub) Or
           (stInfo.Config.Equals(Star.Spoke) AndAlso String.Equals(targetshare, stInfo.HubShareName, StringComparison.InvariantCultureIgnoreCase)) Then

          ' True marks the transfer as an enlistment; OnSchedule comes from the caller.
          tableTransfers.InitiateTransfer(Me.ExtensionHost, Me.ExtensionHost.ScriptObjects.Document.ID, targetshare, False, OnSchedule, True, String.Empty, String.Empty, String.Empty, transaction_options.ToString, String.Empty, String.Empty, String.Empty)
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' EnlistShares
  ''' </summary>
  ''' <param name="Document"></param>
  ''' <param name="OnSchedule"></param>
  ''' <param name="shares"></param>
  ''' <param name="ThisSite"></param>
  ''' <remarks></remarks>
  Private Sub EnlistShares(ByVal Document As BCDocument, ByVal OnSchedule As Boolean, ByVal shares As String, ByVal ThisSite As String)
    Dim arshares() As String = Split(shares, ";", , CompareMethod.Text)
    If arshares.Length = 0 Then
      Exit Sub
    End If
    'Import collaborating share removed since import "shares" are derived from collaborating share
    Dim collabshares As String = ""
    With Document
      ' This overload works on a repository document, used for the new master copy, and reads its
      ' list through the Custom property set.
      Using props As BCPropertyCollection = .LoadProperties("Custom")
        collabshares = props("ALLALIOCollaboratingShares").Value.ToString
      End Using
    End With

    If String.IsNullOrEmpty(collabshares) Then
      collabshares = AppendToTheListOfShares("", ThisSite)
    End If
    Dim ishare As Integer
    For ishare = 0 To arshares.Length - 1
      Dim targetshare As String = arshares(ishare)
      If (String.IsNullOrEmpty(targetshare) = False) And _
         (Not String.Equals(targetshare, ThisSite)) AndAlso _
         Not ThereIsInTheListOfShares(collabshares, targetshare) Then

        Dim targetportal As String = ""
        If tableALLALIOShares.IsPortalShare(Me.ExtensionHost, targetshare) Then
          ' Portal targets get transfer options built from the share's web portal information.
          targetportal = MakeWebTransferOptions(WebPortalInfo(Me.ExtensionHost, targetshare))
        End If
        collabshares = AppendToTheListOfShares(collabshares, targetshare)
        With Document
          Using props As BCPropertyCollection = .LoadProperties("Custom")
            ' The stored list is set to the whole shares argument, and portal info is written only
            ' for portal targets.
            props("ALLALIOCollaboratingShares").Value = shares
            If tableALLALIOShares.IsPortalShare(Me.ExtensionHost, targetshare) Then
              props("ALLALIOSpInfo").Value = targetportal
            End If

            .SaveProperties(props)
          End Using
        End With
        ' Unlike the script-document overload, this one starts a transfer for each new share
        ' regardless of star configuration.
        tableTransfers.InitiateTransfer(Me.ExtensionHost, Document.ID, targetshare, False, OnSchedule, True, String.Empty, String.Empty, String.Empty, targetportal, String.Empty, String.Empty, String.Empty)
      End If
    Next

  End Sub

  Private Sub ForwardedEnlist(ByVal Document As BCSDocument, ByVal ThisSite As String, ByVal SiteToSkip As String, ByVal star1 As StarInfo)

    Dim collabshares As String = String.Empty
    ' A DesignH hub replaces the document's list with every known collaborating vault, but only
    ' when AutoEnlistAllSites allows it.
    If (star1.StarMode And StarModeType.DesignH) = StarModeType.DesignH Then
      If Not Script_AutoEnlistAllSites() Then
        Exit Sub
      End If
      collabshares = tableALLALIOShares.GetAllKnownCollaboratingVaults(Me.ExtensionHost)
      Using scriptObjects As BCSMetadata = Me.ExtensionHost.ScriptObjects
        scriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares") = collabshares
      End Using
    Else
      collabshares = Document.Properties("Custom.ALLALIOCollaboratingShares")
    End If

    Dim sShares() As String = Split(collabshares, ";", , CompareMethod.Text)

    For ishare As Integer = 0 To sShares.Length - 1
      Dim targetShare As String = sShares(ishare)

      ' Case-insensitive, so the hub itself and the share the briefcase came from are never sent
      ' the enlistment back.
      If Not String.IsNullOrEmpty(targetShare) AndAlso Not String.Equals(targetShare, ThisSite, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(targetShare, SiteToSkip, StringComparison.InvariantCultureIgnoreCase) Then
        ' Each remaining share gets an immediate enlistment transfer with no options.
        tableTransfers.InitiateTransfer(Me.ExtensionHost, Document.ID, targetShare, False, False, True, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
      End If
    Next
  End Sub

  ''' <summary>
  ''' IsEnlisted
  ''' </summary>
  ''' <param name="TheSite"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function IsEnlisted(ByVal TheSite As Object) As Object
    ' Case-insensitive search for the whole name TheSite in Custom.ALLALIOCollaboratingShares. In
    ' "SiteA;SiteB;" both names are found, in "XSiteA;" SiteA is not.
    Return ThereIsInTheListOfShares(WithNull(Me.ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")), TheSite)
  End Function

  Private Function ProjectCopyHasMasterCopy(ByVal DocID As String) As Boolean
    ' Looks at the outgoing master/project copy document references of the current document.
    Dim result As Boolean = False

    With Me.ExtensionHost
      ' Reads the repository object of the current document; the DocID argument is not used for
      ' the lookup.
      Using document As BCDocument = CType(.Repository.GetFSObject(.ScriptObjects.Document.ID), BCDocument)
        ' Any outgoing MasterProjectCopy reference means a master copy already exists.
        If Not document.OutgoingDocRefs(.Repository.Environment.DocRefTypes("MasterProjectCopy")).Count.Equals(0) Then
          result = True
        End If
      End Using
    End With

    Return result

  End Function

  Private Sub AllalioEventsComposer_BeforeCopy(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CancelCopyEventArgs) Handles MyBase.BeforeCopy

    ' Stored in Vault Argument to ALLALIOMasterCopyDoc for Project Copy Import
    If Me.ExtensionHost.ImportDetails.Details = ImportDetailsFlags.DocumentCopy_Master_To_Project_Folder Or _
       Me.ExtensionHost.ImportDetails.Details = ImportDetailsFlags.DocumentLink_Master_To_Project_Folder Then

      ' Picked up by SetALLALIOMasterCopyLock in AfterWizard.
      Me.ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOMasterCopyDoc") = Me.ExtensionHost.ScriptObjects.Document.GlobalID

    ElseIf (Me.ExtensionHost.ImportDetails.Details = ImportDetailsFlags.DocumentCopy_Project_Folder_To_Project_Folder) Then
      With Me.ExtensionHost
        Using props As BCReadOnlyCollection(Of BCDocument) = e.Document.GetReferencedDocuments(.Repository.Environment.DocRefTypes("MasterProjectCopy"), False, False)
          If props.Count.Equals(1) Then
            ' Only a single referenced master is passed on; none or several leave the argument
            ' unset.
            Me.ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIOMasterCopyDoc") = props(0).ID
          End If
        End Using
      End With
    End If

  End Sub

  ''' <summary>
  ''' GetFolderCollaborativeSharesAsString
  ''' </summary>
  ''' <param name="Folder"></param>
  ''' <returns></returns>
  ''' <remarks>returns sorted delimited list</remarks>
  Private Function GetFolderCollaboratingSharesAsString(ByVal Folder As BCSFolder) As String

    ' Empty folder values are passed through WithNull before sorting.
    Return SortDelimitedString(WithNull(modFolder.GetFolderProperty(Folder, "ALLALIOFolderPropertySet.ALLALIOCollaboratingShares")))

  End Function

  ''' <summary>
  ''' Checks if ALLALIO Project Folder Enabled or Not
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub CheckAllalioFolderProperties()

    ' All three folder properties must exist for the ALLALIO folder logic to apply.
    Me._allalioFolderDefined = _
            modFolder.IsFolderPropertyExist(Me.ExtensionHost, "ALLALIOCollaboratingShares") And _
            modFolder.IsFolderPropertyExist(Me.ExtensionHost, "AllowReleaseAsMasterRevision") And _
            modFolder.IsFolderPropertyExist(Me.ExtensionHost, "EnlistProjectSharesForProjectCopies")
  End Sub

  Private Function MasterLockID(ByVal Site As String, ByVal ID As String) As String
    ' The lock value is only the site name; the ID argument is not part of it.
    Return Site
  End Function

  Private Function GetDocumentMasterLockSite() As String
    Dim mstarlockval As Object
    ' Read through modExtensionCommon on the host, as opposed to the direct property reads used
    ' elsewhere.
    mstarlockval = modExtensionCommon.GetDocumentProperty(Me.ExtensionHost, "Custom.ALLALIOMasterCopyLock")
    If Not String.IsNullOrEmpty(mstarlockval) Then
      Return mstarlockval
    End If
    Return ""
  End Function


#End Region
  Private Function BrcStamp(ByVal brcname As String) As Long
    Try
      ' Takes the text between the first and second "-" and the text after the last "_". Example:
      ' "pkg-12-x_34" gives "12" and "34", so 1234 is returned.
      Dim presplit() As String = Split(brcname, "-")
      Dim postsplit() As String = Split(StrReverse(brcname), "_")
      ' A name without "-" or with non-numeric parts throws, and the Catch turns that into 0.
      Return CLng(presplit(1) + StrReverse(postsplit(0)))
    Catch ex As Exception

    End Try
    Return 0
  End Function

#Region "Extension register"

  ''' <summary>
  ''' Extension Register - Register the Extension to client and exception window
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub AllalioEventsComposer_ExtensionRegister(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.ExtensionRegisterEventArgs) Handles MyBase.ExtensionRegister
    Dim doctype As BCDocumentType
    ' Every document type except those whose name starts with "_" gets this extension.
    For Each doctype In e.Environment.DocumentTypes
      If Not doctype.Name.StartsWith("_") Then
        BCExtension.AddExtensionToDocumentType(e.Environment, e.ExtensionRef, doctype)
      End If
    Next
    ' Registered for file-system objects and repository objects too, so non-document events also
    ' reach the handlers.
    BCExtension.AddExtensionToClass(e.Environment, e.ExtensionRef, ObjectKind.Fs)
    BCExtension.AddExtensionToClass(e.Environment, e.ExtensionRef, ObjectKind.RepositoryObject)
  End Sub
#End Region

End Class
