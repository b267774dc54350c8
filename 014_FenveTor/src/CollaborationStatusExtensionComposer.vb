' Adds collaboration commands and lifecycle hooks to vault documents: removing a document from
' collaboration, retracting it from a web portal share, and transferring its ownership to another
' share. It also sends delete, revoke and document-type changes to the other shares listed in the
' document's Custom.ALLALIOCollaboratingShares property. CommandLoad decides whether each command
' is visible, and for retract it fills the spShares and kronoShare fields that CommandExecute
' later reads, so retract depends on load having run first for the same document. Revoke handling
' is split in two: the Before handlers save the share list and path in Vault.Arguments and set
' class fields, and the After handlers read them, send remote commands and clear the arguments.
' Registration creates the privileges and custom properties that the rest of the code reads.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web.Services.Protocols
Imports FenveTor.My.Resources
Imports FenveTor.InnoCielo.Meridian
Imports FenveTor.InnoCielo.Meridian.Design
Imports FenveTor.InnoCielo.Meridian.Server
Imports FenveTor.InnoCielo.Meridian.Scripting

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CollaborationStatusExtensionComposer
    Inherits BCExtension

#Region "General extension references"

    ''' <summary>
    ''' Semicolon-terminated list of the portal shares found by the last retract CommandLoad, e.g.
    ''' "P1;P2;". It is reset on every load and fills the share picker when retract runs.
    ''' </summary>
    Dim spShares As String = String.Empty
    ''' <summary>
    ''' Last share in spShares that also passes IsKronodocShare. When it is set, retract goes
    ''' straight to this share without asking the user.
    ''' </summary>
    Dim kronoShare As String = String.Empty
    ''' <summary>
    ''' Set by BeforeRevoke when the revoked document has a single version that is under revision.
    ''' AfterRevoke then sends deletes instead of revokes and cleans the tables.
    ''' </summary>
    Dim bRevokeInitialCopy As Boolean = False

    ''' <summary>
    ''' InitializeComponent runs first so the three command objects exist before their captions are
    ''' taken from the resources.
    ''' </summary>
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        BcExtensionCommand1.Caption = ALLALIOCollaborationStatusResources.CMD_CAPTION_RemoveFromCollaboratio
        BcExtensionCommand2.Caption = ALLALIOCollaborationStatusResources.CMD_CAPTION_Retract
        BcExtensionCommand3.Caption = ALLALIOCollaborationStatusResources.CMD_CAPTION_TransferOwner

    End Sub

    Public Overrides ReadOnly Property Pages() As List(Of BCExtensionPageControl)
        Get
            ' Builds new page instances on every read: the status page first, then the management
            ' page.
            Return New List(Of BCExtensionPageControl) From { _
                New CollaborationStatusPage(), _
                New frmALLALIOManagement() _
                }
        End Get
    End Property

    Public Overrides ReadOnly Property WizardPages() As List(Of BCExtensionPageControl)
        Get
            ' No wizard pages; a new empty list is returned each time.
            Return New List(Of BCExtensionPageControl)
        End Get
    End Property

    Private Sub CollaborationStatusExtensionComposer_CommandExecute(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CommandItemEventArgs) Handles MyBase.CommandExecute
        ' Dispatches on the command's Tag text. CommandLoad matches the same strings, so a changed
        ' tag must be changed in both handlers.
        Select Case e.Command.Tag.ToString

            Case "RemovefromCollaboration"

                Dim doc As BCDocument = ExtensionHost.CurrentObject
                ' Only a lock whose ID contains "$ALLALIO\" is cleared. Other locks are left in place.
                If doc.LockID.ToString.Contains("$ALLALIO\") Then
                    doc.LockID = ""
                End If
                ' CleanTables gets True here, unlike the False used after delete and revoke. The
                ' three collaboration properties are then blanked, and the Using block disposes
                ' the metadata object after the writes.
                CleanTables(ExtensionHost, True)
                Using EH As BCSMetadata = ExtensionHost.ScriptObjects
                    EH.Document.Properties("Custom.ALLALIOCollaboratingShares") = ""
                    EH.Document.Properties("Custom.ALLALIOSpInfo") = ""
                    EH.Document.Properties("Custom.ALLALIOTempLock") = ""
                End Using

            Case "RetractfromSharePointSite"

                ' Only CommandLoad fills spShares, and only when it finds a portal share. Without
                ' a prior load for this document, the command does nothing.
                If String.IsNullOrEmpty(spShares) Then Exit Sub

                Dim sharename As String = String.Empty
                sharename = kronoShare

                ' When a Kronodoc share is known, retract goes to it directly. Otherwise the user
                ' picks one of spShares, and nothing happens unless the dialog returns OK.
                If Not String.IsNullOrEmpty(sharename) Then
                    DoRetract(sharename)
                Else
                    Dim dialogForm As New frmDelistVault
                    dialogForm.SetShareNames(spShares)
                    dialogForm.Text = "Retracting from Web Portal"
                    dialogForm.Label1.Text = "Retract document from collaboration on the site:"
                    If dialogForm.ShowDialog() = DialogResult.OK Then
                        sharename = dialogForm.cmbTargetShare.Text
                        DoRetract(sharename)
                    End If
                End If

            Case "TransferOwnership"
                ' Passes the batch so TransferOwner can ask once on the first item and reuse the
                ' answers for the rest.
                TransferOwner(ExtensionHost.BatchOperation)
        End Select
    End Sub

    Private Sub CollaborationStatusExtensionComposer_CommandLoad(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CommandItemEventArgs) Handles MyBase.CommandLoad
        Select Case e.Command.Tag.ToString

            Case "RemovefromCollaboration"
                ' The command is hidden by default and stays hidden for revisions, which are
                ' detected by Vault.Moment having a value. Otherwise visibility follows the
                ' ManageCollaboration privilege.
                e.Command.Visible = False
                Dim vaultDate As Date? = ExtensionHost.ScriptObjects.Vault.Moment
                If vaultDate.HasValue Then Exit Sub 'it is a revision

                e.Command.Visible = ExtensionHost.ScriptObjects.User.HasPrivilege("ManageCollaboration")

            Case "RetractfromSharePointSite"
                e.Command.Visible = False
                ' Both fields are reset before any early exit, so a hidden command leaves them
                ' empty for CommandExecute.
                spShares = ""
                kronoShare = ""
                Dim vaultDate As Date? = ExtensionHost.ScriptObjects.Vault.Moment
                If vaultDate.HasValue Then Exit Sub 'it is a revision

                If Not ExtensionHost.ScriptObjects.User.HasPrivilege("ManageCollaboration") Then Exit Sub


                Dim listprops As Object = ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")
                If String.IsNullOrEmpty(listprops) Then Exit Sub
                ' Split keeps empty items: "V1;P1;" gives "V1", "P1" and "", and the Len check
                ' below skips the last one.
                Dim sShares() = Split(listprops, ";")


                ' For "V1;P1;P2;" where P1 and P2 are portal shares, the command becomes visible
                ' and spShares becomes "P1;P2;". If both are also Kronodoc shares, kronoShare ends
                ' as P2, because later matches overwrite earlier ones.
                For Each sharename As String In sShares
                    If Len(sharename) > 0 AndAlso IsPortalShare(ExtensionHost, sharename) Then
                        e.Command.Visible = True
                        spShares &= sharename & ";"
                        If IsKronodocShare(ExtensionHost, sharename) Then
                            kronoShare = sharename
                        End If
                    End If
                Next


            Case "TransferOwnership"
                e.Command.Visible = False

                Dim sharesAsString As String = GetCollaboratingSharesAsString(ExtensionHost)

                ' True when the list is not empty and is not just this vault's own entry. With
                ' this vault named V1, "V1;" gives False and "V1;V2;" gives True; the comparison
                ' ignores case.
                Dim anyRemoteShares As Boolean = (sharesAsString.Length > 0) And _
                  (StrComp(sharesAsString, GetThisVaultShareName(ExtensionHost) & ";", CompareMethod.Text) <> 0)
                ' True when the workflow state shares any bit with the mask 1057.
                Dim isLC As Boolean = (CInt(ExtensionHost.ScriptObjects.Document.WorkFlowState) And 1057) <> 0
                Dim inTheWP As Boolean = CType(ExtensionHost.CurrentObject, BCDocument).Versionable.InCurrentWorkPackage
                Dim lockID As String = GetLockID(ExtensionHost)
                ' True when there is no lock, or when the lock equals "$ALLALIO\" followed by this
                ' vault's share name, ignoring case.
                Dim isVaultLocked As Boolean = (Len(lockID) = 0) Or lockID.Equals("$ALLALIO\" & GetThisVaultShareName(ExtensionHost), StringComparison.OrdinalIgnoreCase)

                ' When the document's ownership-locked flag is set, the transfer command stays
                ' hidden.
                Dim ownershipLocked As Boolean = BooleanWithNull(GetDocumentProperty(ExtensionHost, "Custom.ALLALIOOwnershipLocked"))
                ' Every condition must hold. Since Len(lockID) = 0 is also required, a document
                ' locked by this vault's ALLALIO ID is still hidden.
                e.Command.Visible = isLC AndAlso anyRemoteShares AndAlso inTheWP AndAlso isVaultLocked AndAlso (Len(lockID) = 0) AndAlso Not (ownershipLocked) AndAlso HasPrivilege(ExtensionHost, "TransferOwnership")
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Reads the share's RootURL and credentials from its share parameters, then calls the
    ''' ALLALIORetract web service for this document's GlobalID, with this vault's share name as the
    ''' first parameter. Every error, including a Nothing reply, ends in an error message box
    ''' instead of propagating, so the share loop in InitiateRemoteDelete goes on to the next share.
    ''' </summary>
    Private Sub DoRetract(ByVal sharename As String)
        Try
            Dim RootURL = GetShareParameter(ExtensionHost, sharename, "RootURL")
            Dim UserName As String = GetShareParameter(ExtensionHost, sharename, "UserName")
            Dim UserPassword As String = PlainTextPassword(GetShareParameter(ExtensionHost, sharename, "UserPassword"))

            Dim RemoteVaultName As String = GetThisVaultShareName(ExtensionHost)
            Dim LocalPathDest As String = String.Empty
            Dim Version As String = String.Empty
            Dim aparams() As Object = {RemoteVaultName, LocalPathDest, Version, Nothing, _
                           True}

            Dim DocumentGID As String = ExtensionHost.ScriptObjects.Document.GlobalID
            Dim retval As Object = CallALLALIOWebService(RootURL, UserName, UserPassword, DocumentGID, "ALLALIORetract", aparams)
            If retval Is Nothing Then Throw New ApplicationException(String.Format("Error on attempt to retract the site"))

            ' An array reply is reported by its first element, and any other reply by its text.
            Dim strRes As String = If(IsArray(retval), retval(0), retval.ToString)

            ' A single-item batch shows the reply in a message box. In a larger batch the reply
            ' goes to the batch details, prefixed with the file name, so there is no dialog per
            ' document.
            If ExtensionHost.BatchOperation.BatchSize.Equals(1) Then
                MessageBox.Show(strRes, "Retract", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Else
                ExtensionHost.BatchOperation.PrintDetails(String.Format("{0}: {1}", ExtensionHost.ScriptObjects.Document.FileName, strRes))
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Retract", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub TransferOwner(ByVal batch As BCSBatchOperation)
        Try
            Dim RemoteVaultName As String = GetThisVaultShareName(ExtensionHost)
            Dim sharesAsString As String = GetCollaboratingSharesAsString(ExtensionHost)
            ' The list given to the dialog and to the lookup is the collaborating list after
            ' RemoveFromTheListOfShares with this vault's name. If nothing remains, no dialog
            ' opens and nothing is scheduled.
            sharesAsString = RemoveFromTheListOfShares(sharesAsString, RemoteVaultName)

            If Len(sharesAsString) > 0 Then
                ' Adds a trailing ";" so the list has the same form for the dialog and for
                ' ThereIsInTheListOfShares.
                If Not sharesAsString.EndsWith(";") Then sharesAsString &= ";"
                Dim foundIt As Boolean = False
                Dim shareName As String = String.Empty
                ' Only the first batch item asks the user. The chosen share, e-mail address and
                ' text are stored in batch.Arguments for the later items.
                If batch.IsFirstInBatch Then
                    Dim dialogForm As New frmTransferOwnership
                    dialogForm.SetShareNames(sharesAsString)
                    dialogForm.SetDesigner(ExtensionHost)
                    dialogForm.rbtnStandaloneDoc.Checked = True
                    dialogForm.rbtnWholeAssy.Enabled = False
                    dialogForm.ShowDialog(ExtensionHost)
                    If dialogForm.OK = True Then
                        shareName = dialogForm.cmbTargetShare.Text
                        ' The choice is accepted only when a share was picked and it differs from
                        ' this vault's name, compared without case. Otherwise foundIt stays False
                        ' and nothing is scheduled for this item.
                        If Len(shareName) > 0 And StrComp(shareName, RemoteVaultName, CompareMethod.Text) <> 0 Then
                            batch.Arguments("EMailAddress") = dialogForm.txtEMail.Text
                            batch.Arguments("EMailText") = dialogForm.txtNotificationText.Text
                            batch.Arguments("TransferTo") = shareName
                            foundIt = True
                        End If

                    End If
                    ' Clears the designer reference before the form is disposed.
                    dialogForm.SetDesigner(Nothing)
                    dialogForm.Dispose()
                    dialogForm = Nothing
                Else    'batch command not the first
                    ' Later items reuse the stored target, but proceed only when that share is in
                    ' this document's own list. Documents not shared with the target are skipped.
                    shareName = batch.Arguments("TransferTo")
                    foundIt = False
                    If ThereIsInTheListOfShares(sharesAsString, shareName) Then
                        foundIt = True
                    End If
                End If

                If foundIt Then
                    If String.IsNullOrEmpty(shareName) Then Throw New NullReferenceException("No share name defined.")
                    Dim email As Object = batch.Arguments("EMailAddress")
                    Dim EmailText As Object = batch.Arguments("EMailText")

                    Dim NotificationList As String = "NOREFS CRITICALUPD"
                    ' The server time becomes the critical update time. It is written to the
                    ' document and passed with the briefcase record, so both carry the same value.
                    Dim CriticalUpdatesDate As Date = ExtensionHost.Repository.ServerTime
                    Using EH As InnoCielo.Meridian.Scripting.BCSMetadata = ExtensionHost.ScriptObjects
                        EH.Document.Properties("Custom.ALLALIOCriticalUpdateDT") = CriticalUpdatesDate
                    End Using

                    Dim starData = New StarInfo(ExtensionHost)
                    ' In a spoke configuration, a target other than the hub is routed through the
                    ' hub. For target S2 and hub H, NotificationList becomes "NOREFS CRITICALUPD
                    ' NEXTOWNER=S2" and the briefcase record goes to H.
                    If starData.Config.Equals(Star.Spoke) AndAlso Not String.Equals(starData.HubShareName, shareName, StringComparison.InvariantCultureIgnoreCase) Then
                        NotificationList &= If(String.IsNullOrEmpty(NotificationList), "", " ") & "NEXTOWNER=" & shareName
                        shareName = starData.HubShareName
                    End If
                    AddRecordToCreateBriefcase(ExtensionHost, GetCurrentObjectID(ExtensionHost), shareName, True, False, False, email, EmailText, NotificationList, CriticalUpdatesDate, False)
                    ' Re-reads the full list, including this vault, for the scheduling call,
                    ' unlike the trimmed list used above.
                    Dim allShares As String = GetCollaboratingSharesAsString(ExtensionHost)
                    TransferOwnershipScheduled(ExtensionHost, shareName, False, RemoteVaultName, allShares, False)
                    batch.PrintDetails(String.Format("Transfer ownership initiated for '{0}'", ExtensionHost.ScriptObjects.Document.FileName))
                End If
                ' The last item clears the stored arguments, so the next batch starts with no
                ' target.
                If batch.IsLastInBatch Then
                    batch.Arguments("EMailAddress") = String.Empty
                    batch.Arguments("EMailText") = String.Empty
                    batch.Arguments("TransferTo") = String.Empty
                End If
            End If
        Catch ex As Exception
            ' Every failure, including the missing-share exception above, is reported with the
            ' full exception text instead of being raised.
            MsgBox("Exception in TransferOwnership: " & ex.ToString)
        End Try
    End Sub

#End Region

#Region "AfterDelete"

    Private Sub CollaborationStatusExtensionComposer_AfterDelete(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CurrentObjectEventArgs) Handles MyBase.AfterDelete
        ' Deleting the document asks the other shares to delete their copies as well.
        InitiateRemoteDelete()
    End Sub

#End Region

#Region "AfterRevoke"

    ''' <summary>
    ''' Set by BeforeRevoke only for documents with more than one version. IsDocumentSent counts
    ''' only transfers recorded after this date. Before it is set, it holds the Date default, so any
    ''' recorded transfer date compares as later.
    ''' </summary>
    Private WorkflowStartDate As Date

    Private Sub CollaborationStatusExtensionComposer_BeforeRevokeWF(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CancelDocumentEventArgs) Handles MyBase.BeforeRevokeWF
        ' Only ALLALIO documents get their share list saved, so AfterRevoke is skipped for all
        ' others.
        If Not IsAllalioDocument(ExtensionHost) Then Exit Sub
        BeforeRevoke()
    End Sub

    Private Sub CollaborationStatusExtensionComposer_AfterRevokeWF(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.DocumentEventArgs) Handles MyBase.AfterRevokeWF
        ' Runs only when BeforeRevoke stored a share list, which it skips for non-ALLALIO documents.
        If String.IsNullOrEmpty(ExtensionHost.ScriptObjects.Vault.Arguments("RevokeWFDocumentShares")) Then Exit Sub
        AfterRevoke()
    End Sub

#End Region

#Region "AfterDiscardFromProject"

    Private Sub CollaborationStatusExtensionComposer_AfterDiscardFromProject(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.DocumentEventArgs) Handles MyBase.AfterDiscardFromProject
        ' Discarding a document from a project is handled the same way as a delete.
        InitiateRemoteDelete()
    End Sub

#End Region

#Region "AfterRevokeWorkingCopy"

    Private Sub CollaborationStatusExtensionComposer_BeforeRevokeWorkingCopy(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CancelReassignEventArgs) Handles MyBase.BeforeRevokeWorkingCopy
        If Not IsAllalioDocument(ExtensionHost) Then Exit Sub
        BeforeRevoke()
    End Sub

    Private Sub CollaborationStatusExtensionComposer_AfterRevokeWorkingCopy(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.ReassignEventArgs) Handles MyBase.AfterRevokeWorkingCopy
        ' Uses the same RevokeWFDocumentShares key as the workflow revoke, so both revoke paths
        ' share BeforeRevoke and AfterRevoke.
        If String.IsNullOrEmpty(ExtensionHost.ScriptObjects.Vault.Arguments("RevokeWFDocumentShares")) Then Exit Sub
        AfterRevoke()
    End Sub

#End Region

#Region "AfterChangeDocumentType"

    Private Sub CollaborationStatusExtensionComposer_AfterChangeDocumentType(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.DocumentTypeChangeEventArgs) Handles MyBase.AfterChangeDocumentType
        ' The name from the event's document is passed as the old type, and the name from
        ' e.DocumentType as the new one.
        Dim oldtype As String = e.Document.DocumentType.Name
        Dim newtype As String = e.DocumentType.Name
        ChangeDocumentType(oldtype, newtype)
    End Sub

    Private Sub InitiateRemoteDelete()
        Try
            Dim RemoteVaultName As String = GetThisVaultShareName(ExtensionHost)
            ' The list is sorted, this vault's entry is removed, and a trailing ";" is trimmed, so
            ' "V2;V3;" becomes "V2;V3".
            Dim sharesAsString As String = SortDelimitedString(WithNull(ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")))
            sharesAsString = RemoveFromTheListOfShares(sharesAsString, RemoteVaultName)
            If Microsoft.VisualBasic.Right(sharesAsString, 1) = ";" Then
                sharesAsString = Left(sharesAsString, Len(sharesAsString) - 1)
            End If
            ' When no other share is left, the method returns before asking the user and before
            ' CleanTables runs.
            If String.IsNullOrEmpty(sharesAsString) Then Exit Sub
            Dim confirmed As Boolean = True
            ' The prompt appears only when the script expression allows it. A No answer skips all
            ' remote commands, but CleanTables still runs below.
            If Script_ALLALIOShowRemoteDeletionConfirmation() = True Then
                Dim ANSWER As MsgBoxResult = MsgBox(("Copies of the document '" & ExtensionHost.ScriptObjects.Document.Path & "' may exist on the following ALLALIO sites: " & sharesAsString & ".") & vbCrLf _
                        & vbCrLf & "Do you want them to be deleted as well?", _
                        MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                        "Confirm Remote Delete")
                If ANSWER = MsgBoxResult.No Then
                    confirmed = False
                End If
            End If

            If confirmed = True Then
                Dim shares() = Split(sharesAsString, ";")
                Dim starData = New StarInfo(ExtensionHost)
                ' A spoke sends a single GLOBALDELETE to its hub, and only when a transfer to the
                ' hub is recorded after WorkflowStartDate. The per-share loop is not used for
                ' spokes.
                If starData.Config.Equals(Star.Spoke) Then
                    Dim HubShareName As String = starData.HubShareName

                    If IsDocumentSent(ExtensionHost, ExtensionHost.ScriptObjects.Document.ID, HubShareName, "", WorkflowStartDate) Then
                        InitializeRemoteCommand(ExtensionHost, "GLOBALDELETE", ExtensionHost.ScriptObjects.Document.Path, ExtensionHost.ScriptObjects.Document.GlobalID, HubShareName)
                    End If
                Else
                    For Each sharename As String In shares
                        If String.IsNullOrEmpty(sharename) Then Continue For
                        ' Portal shares are retracted through the web service. Other shares get a
                        ' DELETEDOC command only when IsInLastTransferDate holds for them and the
                        ' name is not this vault's.
                        If Not IsPortalShare(ExtensionHost, sharename) Then
                            Dim canDelete As Boolean = True
                            If Not IsInLastTransferDate(ExtensionHost, sharename, ExtensionHost.ScriptObjects.Document.ID) Then
                                canDelete = False
                            End If
                            If StrComp(sharename, RemoteVaultName, CompareMethod.Text) <> 0 And canDelete Then
                                InitializeRemoteCommand(ExtensionHost, "DELETEDOC", ExtensionHost.ScriptObjects.Document.Path, ExtensionHost.ScriptObjects.Document.GlobalID, sharename)
                            End If
                        Else
                            DoRetract(sharename)
                        End If
                    Next
                End If
            End If
            'Clean fields
            CleanTables(ExtensionHost, False)
        Catch ex As Exception
            MsgBox(String.Format("Exception on remote delete '{0}'", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Evaluates the ALLALIOShowRemoteDeletionConfirmation script expression. A Nothing result or
    ''' any evaluation error gives False, which means no prompt; any other value is converted to
    ''' Boolean on return.
    ''' </summary>
    Private Function Script_ALLALIOShowRemoteDeletionConfirmation() As Boolean
        Try
            Dim retval = ExtensionHost.ScriptObjects.EvaluateScriptExpression("ALLALIOShowRemoteDeletionConfirmation")
            If retval IsNot Nothing Then
                Return retval
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A single-version document under revision is treated as an initial copy; otherwise the
    ''' version's effectivity start becomes WorkflowStartDate. The sorted share list and the path
    ''' are stored in Vault.Arguments, and AfterRevoke takes the path from there.
    ''' </summary>
    Private Sub BeforeRevoke()
        Dim doc As BCVersionable = CType(ExtensionHost.CurrentObject, BCDocument).Versionable
        bRevokeInitialCopy = False
        If doc.VersionCount = 1 Then
            If ExtensionHost.ScriptObjects.Document.IsUnderRevision Then
                bRevokeInitialCopy = True
            End If
        Else
            WorkflowStartDate = doc.EffectivityStart
        End If
        Dim shares As Object = SortDelimitedString(WithNull(ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")))
        ExtensionHost.ScriptObjects.Vault.Arguments("RevokeWFDocumentShares") = shares
        ExtensionHost.ScriptObjects.Vault.Arguments("RevokeWFDocumentPath") = ExtensionHost.ScriptObjects.Document.Path
    End Sub

    Private Sub AfterRevoke()
        Try
            Dim document As BCDocument = ExtensionHost.CurrentObject
            Dim RemoteVaultName As String = GetThisVaultShareName(ExtensionHost)
            ' Reads the list saved by BeforeRevoke, not the document's current property.
            Dim sharesAsString As Object = ExtensionHost.ScriptObjects.Vault.Arguments("RevokeWFDocumentShares")

            sharesAsString = RemoveFromTheListOfShares(sharesAsString, RemoteVaultName)
            If Microsoft.VisualBasic.Right(sharesAsString, 1) = ";" Then
                sharesAsString = Left(sharesAsString, Len(sharesAsString) - 1)
            End If
            If String.IsNullOrEmpty(sharesAsString) Then Exit Sub
            Dim starData = New StarInfo(ExtensionHost)
            ' A spoke sends one GLOBALREVOKE to its hub, and only when a transfer to the hub is
            ' recorded after WorkflowStartDate.
            If starData.Config.Equals(Star.Spoke) Then
                Dim HubShareName As String = starData.HubShareName
                If IsDocumentSent(ExtensionHost, document.ID, HubShareName, "", WorkflowStartDate) Then
                    InitializeRemoteCommand(ExtensionHost, "GLOBALREVOKE", ExtensionHost.ScriptObjects.Vault.Arguments("RevokeWFDocumentPath"), ExtensionHost.ScriptObjects.Document.GlobalID, HubShareName)
                End If
            Else
                Dim shares() = Split(sharesAsString, ";")
                For Each sharename As String In shares
                    If Len(sharename) > 0 AndAlso StrComp(sharename, RemoteVaultName, CompareMethod.Text) <> 0 Then
                        ' An initial copy gets DELETEDOC on each other share. Otherwise
                        ' REVOKEDOCUMENT goes only to shares with a transfer recorded after
                        ' WorkflowStartDate, and the last-transfer record for that share and the
                        ' current work area is then reset.
                        If bRevokeInitialCopy Then
                            'initiate delete
                            InitializeRemoteCommand(ExtensionHost, "DELETEDOC", ExtensionHost.ScriptObjects.Vault.Arguments("RevokeWFDocumentPath"), ExtensionHost.ScriptObjects.Document.GlobalID, sharename)
                        Else
                            Dim WorkAreaName As String = GetCurrentWorkAreaName(ExtensionHost)
                            If IsDocumentSent(ExtensionHost, document.ID, sharename, "", WorkflowStartDate) Then
                                InitializeRemoteCommand(ExtensionHost, "REVOKEDOCUMENT", ExtensionHost.ScriptObjects.Vault.Arguments("RevokeWFDocumentPath"), ExtensionHost.ScriptObjects.Document.GlobalID, sharename)
                                ALLALIOSetLastTransferDate(ExtensionHost, sharename, WorkAreaName, False, False, 0)
                            End If
                        End If
                    End If
                Next
            End If
            ' Tables are cleaned only when an initial copy was revoked.
            If bRevokeInitialCopy Then
                CleanTables(ExtensionHost, False)
            End If
        Catch ex As Exception
            MsgBox(String.Format("Exception on after revoke '{0}'", ex.Message))
        End Try

        ' These are cleared after the Try block, so even a failed run leaves no list behind. The
        ' After handlers test this key, so a leftover value would start another run.
        ExtensionHost.ScriptObjects.Vault.Arguments("RevokeWFDocumentShares") = ""
        ExtensionHost.ScriptObjects.Vault.Arguments("RevokeWFDocumentPath") = ""
    End Sub

    Private Sub ChangeDocumentType(ByVal oldtype As String, ByVal newtype As String)
        Try
            Dim RemoteVaultName As String = GetThisVaultShareName(ExtensionHost)
            Dim doc = ExtensionHost.ScriptObjects.Document
            Dim sharesAsString As String = SortDelimitedString(WithNull(doc.Properties("Custom.ALLALIOCollaboratingShares")))
            sharesAsString = RemoveFromTheListOfShares(sharesAsString, RemoteVaultName)
            If Microsoft.VisualBasic.Right(sharesAsString, 1) = ";" Then
                sharesAsString = Left(sharesAsString, Len(sharesAsString) - 1)
            End If
            If String.IsNullOrEmpty(sharesAsString) Then Exit Sub
            ' For old type Drawing and new type Part, the command is CHANGEDOCUMENTTYPE "Drawing"
            ' "Part", with each name in double quotes.
            Dim szCommand As String = "CHANGEDOCUMENTTYPE" & " """ & oldtype & """ """ & newtype & """"

            Dim shares() = Split(sharesAsString, ";")
            ' Sent to every other listed share without the spoke-to-hub routing used for delete
            ' and revoke. The document is identified by its file name rather than its path.
            For Each sharename As String In shares
                If Len(sharename) > 0 AndAlso StrComp(sharename, RemoteVaultName, CompareMethod.Text) <> 0 Then
                    InitializeRemoteCommand(ExtensionHost, szCommand, doc.FileName, doc.GlobalID, sharename)
                End If
            Next
        Catch ex As Exception
            MsgBox(String.Format("Exception on remote delete '{0}'", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Looks up ALLALIOLastTransferDate rows that match the document ID, work package ID and target
    ''' share, reading [TransferDate]. Returns True only when a row exists and its first value is
    ''' later than CurrentDate. The callers in this class pass "" as the work package ID.
    ''' </summary>
    Private Overloads Function IsDocumentSent(ByVal ext As InnoCielo.Meridian.Extensions.IBCExtensionHost, ByVal DocID As String, ByVal ShareName As String, ByVal WorkPackageID As String, ByVal CurrentDate As Date) As Boolean
        Dim sqlresults As Object(,) = ext.ScriptObjects.Vault.Table("ALLALIOLastTransferDate").GetValues( _
                            New String() {"[DocumentID]", "[WorkPackageID]", "[TargetShare]"}, _
                            New Object() {DocID, WorkPackageID, ShareName}, "[TransferDate]")
        If sqlresults.Length > 0 Then
            If CType(sqlresults(0, 0), Date).CompareTo(CurrentDate) > 0 Then Return True
        End If
        Return False
    End Function

#End Region

#Region "Environment"

    Private Sub CollaborationStatusExtensionComposer_ExtensionRegister(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.ExtensionRegisterEventArgs) Handles MyBase.ExtensionRegister
        ' Attaches the extension to every document type whose name does not start with "_", then
        ' to the Documents class.
        For Each typo As Server.BCDocumentType In e.Environment.DocumentTypes
            If Not typo.Name.StartsWith("_") Then
                AddExtensionToDocumentType(e.Environment, e.ExtensionRef, typo)
            End If
        Next
        AddExtensionToClass(e.Environment, e.ExtensionRef, ObjectKind.Documents)

        ' These privilege names are the ones the commands check, such as ManageCollaboration and
        ' TransferOwnership.
        CreateALLALIOPrivilege(e.Environment, "EnlistVault", "Enlist Vault")
        CreateALLALIOPrivilege(e.Environment, "ClaimOwnership", "Claim Ownership")
        CreateALLALIOPrivilege(e.Environment, "LockOwnership", "Lock Ownership")
        CreateALLALIOPrivilege(e.Environment, "TransferOwnership", "Transfer Ownership")
        CreateALLALIOPrivilege(e.Environment, "GetLatestRevision", "Get Latest Revision")
        CreateALLALIOPrivilege(e.Environment, "Distribute", "Distribute")
        CreateALLALIOPrivilege(e.Environment, "ManageCollaboration", "Manage Collaboration")
        CreateALLALIOPrivilege(e.Environment, "EditLockedDocument", "Edit Locked Document")

        ' Each property is created with the value kind the code reads later, for example the
        ' shares list as String and the ownership lock as Boolean.
        CreateALLALIOProperty(e.Environment, "ALLALIOCollaboratingShares", "ALLALIO Collaborating Shares", Server.PropertyValueKind.String)
        CreateALLALIOProperty(e.Environment, "ALLALIOLastPropertyUpdate", "ALLALIO LastPropertyUpdate", Server.PropertyValueKind.DateTime)
        CreateALLALIOProperty(e.Environment, "ALLALIOOwnershipLocked", "ALLALIO Ownership Locked", Server.PropertyValueKind.Boolean)
        CreateALLALIOProperty(e.Environment, "ALLALIOTempLock", "ALLALIO Temporary Lock", Server.PropertyValueKind.String)
        CreateALLALIOProperty(e.Environment, "ALLALIOCreationDateDbl", "ALLALIOCreationDate Briefcase Field", Server.PropertyValueKind.Number)
        CreateALLALIOProperty(e.Environment, "ALLALIOLog", "ALLALIOLog Briefcase Field", Server.PropertyValueKind.Text)
        CreateALLALIOProperty(e.Environment, "ALLALIOCriticalUpdateDT", "ALLALIOCriticalUpdateDT", Server.PropertyValueKind.DateTime)
        'ALLALIO Common parts
        CreateALLALIOProperty(e.Environment, "ALLALIOSpInfo", "ALLALIO WebPortal Info", Server.PropertyValueKind.String)
        CreateALLALIOProperty(e.Environment, "ALLALIOReferenceSrc", "ALLALIO Reference Info", Server.PropertyValueKind.String)
        CreateALLALIOProperty(e.Environment, "ALLALIOMasterCopyLock", "ALLALIO MasterCopy LockID", Server.PropertyValueKind.String)
        CreateALLALIOProperty(e.Environment, "ALLALIODisableSync", "ALLALIO Disable Synchronization", Server.PropertyValueKind.Boolean)
    End Sub

    ''' <summary>
    ''' Creates the privilege in the "Global Collaboration" category. A MeridianException is
    ''' swallowed, so the remaining privileges and properties are still attempted.
    ''' </summary>
    Private Sub CreateALLALIOPrivilege(ByVal env As Server.BCEnvironment, ByVal name As String, ByVal displayname As String)
        Try
            Dim priv = env.NewPrivilege(name, displayname)
            priv.Category = "Global Collaboration"
        Catch ex As MeridianException
            'for debug purposes
        End Try
    End Sub

    ''' <summary>
    ''' Adds the property definition and sets its type and display name. A MeridianException is
    ''' swallowed, so registration continues with the next property.
    ''' </summary>
    Private Sub CreateALLALIOProperty(ByVal env As Server.BCEnvironment, ByVal name As String, ByVal displayname As String, ByVal type As Server.PropertyValueKind)
        Try
            ' Properties go into the "Custom" set, matching the "Custom.ALLALIO..." names read
            ' elsewhere.
            Dim prop As BCPropertyDef = env.PropertySets.Item("Custom").NewPropertyDef(name, CType(2, Server.PropertyEffectivityKind))
            prop.Type = type
            prop.DisplayName = displayname
        Catch ex As MeridianException
            'for debug purposes
        End Try
    End Sub

#End Region

End Class
