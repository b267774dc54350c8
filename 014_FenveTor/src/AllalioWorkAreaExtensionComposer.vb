Imports FenveTor.InnoCielo.Meridian.Design
Imports FenveTor.InnoCielo.Meridian.Scripting
Imports FenveTor.InnoCielo.Meridian.Server

Partial Public Class AllalioWorkAreaExtensionComposer
    Inherits BCExtension

    Public Sub New()

        MyBase.New()

        'This call is required by the Component Designer.
        Me.InitializeComponent()

    End Sub

#Region " Pages - Public Properties"

#Region " Pages "

    ''' <summary>
    ''' Gets the Pages.
    ''' </summary>
    ''' <value>the Pages.</value>
    Public Overrides ReadOnly Property Pages() As List(Of BCExtensionPageControl)
        Get
            ' A new empty list on each call means the extension offers no configuration pages.
            Return New List(Of BCExtensionPageControl)
        End Get
    End Property

#End Region

#Region " Wizard Pages "

    ''' <summary>
    ''' Gets the collection of wizard next pages .
    ''' </summary>
    ''' <value>collection of wizard next pages </value>
    Public Overrides ReadOnly Property WizardPages() As List(Of BCExtensionPageControl)
        Get
            ' A new empty list on each call means the extension adds no wizard pages.
            Return New List(Of BCExtensionPageControl)
        End Get
    End Property

#End Region

#End Region

#Region " Document Events "

    Private Sub AllalioWorkAreaExtension_AfterReleaseDocument(ByVal sender As Object, _
                                    ByVal e As ReassignToWorkAreaEventArgs) _
                                    Handles MyBase.AfterReleaseDocument

        If Not e.Reassign And Not IsAllalioProcessorInternalOperation() Then
        End If

    End Sub

    Private Sub AllalioWorkAreaExtension_AfterAssignToWP(ByVal sender As Object, _
                                    ByVal e As AssignToWorkAreaEventArgs) _
                                    Handles MyBase.AfterAssignToWP

        If IsAllalioProcessorInternalOperation() Then
        End If

    End Sub

    Private Sub AllalioWorkAreaExtensionComposer_BeforeCancelDocument(ByVal sender As Object, _
                                            ByVal e As CancelReassignToWorkAreaEventArgs) _
                                            Handles MyBase.BeforeCancelDocument
        'remember the collaborating shares of the document so that the remote copies can be handled after the cancel
        Dim gcfremoteinfo As String = ""
        Using properties As BCPropertyCollection = e.Document.LoadProperties("Custom")
            gcfremoteinfo = SortDelimitedString(properties.Item("ALLALIOCollaboratingShares").Value.ToString)
        End Using

        If Not String.IsNullOrEmpty(gcfremoteinfo) Then
            ' The vault arguments carry the shares and path from the before-cancel handler to
            ' the after-cancel handler; when the document has no collaborating shares, none of
            ' them are set here.
            ExtensionHost.ScriptObjects.Vault.Arguments.Item("CancelALLALIODocument") = True
            ExtensionHost.ScriptObjects.Vault.Arguments.Item("CancelDocumentShares") = gcfremoteinfo
            ExtensionHost.ScriptObjects.Vault.Arguments.Item("CancelDocumentPath") = DirectCast(e.Document, BCFSObject).Path
        End If
    End Sub


    Private Sub AllalioWorkAreaExtension_AfterCancelDocument(ByVal sender As Object, _
                                     ByVal args As ReassignToWorkAreaEventArgs) _
                                     Handles MyBase.AfterCancelDocument
        'Cancel document from workpackage

        'when a file has cancel protection you cannot delete the incorporated initial revision in the ALLALIO file server
        'that's why we need to check if the unincorporated revision in the system workarea has been deleted and do the necessary
        'cleanup for these documents
        If CBool(ExtensionHost.ScriptObjects.Vault.Arguments.Item("CancelALLALIODocument")) Then
            If String.IsNullOrEmpty(DirectCast(args.Document, BCFSObject).Path) Then 'this is not a Allalio document or it is a primary and we should delete the remote copies too
                'delete the document remotely
                Try
                    Dim thisvaultsharename As String = tableThisVaultShareName.GetThisVaultShareName(ExtensionHost)
                    Dim CancelSharesList As Object = ExtensionHost.ScriptObjects.Vault.Arguments.Item("CancelDocumentShares")
                    'build a list of shares minus the one corresponding to this vault
                    CancelSharesList = RemoveFromTheListOfShares(CancelSharesList, thisvaultsharename)
                    ' A trailing separator is dropped so that the message lists clean names
                    ' and a list holding only ";" counts as empty, e.g. "SiteA;SiteB;" becomes
                    ' "SiteA;SiteB".
                    If Right(CancelSharesList, 1) = ";" Then CancelSharesList = Left(CancelSharesList, Len(CancelSharesList) - 1)
                    If Not String.IsNullOrEmpty(CancelSharesList) Then
                        Dim deleteremotefiles As Boolean = True
                        ' Answering No only skips queuing the deletes; the table cleanup below
                        ' still runs.
                        If MsgBox("You just discarded from work area an initial revision of the document '" & _
                                  ExtensionHost.ScriptObjects.Vault.Arguments.Item("CancelDocumentPath") & _
                                  "'. Its replicas may exist on the following ALLALIO sites: " & _
                                  CancelSharesList & "." & vbCrLf & vbCrLf & _
                                  "Do you want them to be deleted as well?", _
                                  MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Confirm Remote Delete") = MsgBoxResult.No Then
                            deleteremotefiles = False
                        End If
                        If deleteremotefiles Then
                            'loop the list of shares to delete
                            Dim shares As String() = Split(CancelSharesList, ";")
                            Dim listelement As String
                            For Each listelement In shares
                                ' Empty entries are skipped, and this vault's own share is
                                ' excluded with a case-insensitive comparison, so no delete
                                ' command targets the local vault.
                                If Len(listelement) > 0 AndAlso StrComp(listelement, thisvaultsharename, CompareMethod.Text) <> 0 Then
                                    ' One DELETEDOC command is queued per remote share, using
                                    ' the path captured before the cancel together with the
                                    ' document's GlobalID.
                                    tableAllalioCommands.InitializeRemoteCommand(ExtensionHost, "DELETEDOC", _
                                                    CStr(ExtensionHost.ScriptObjects.Vault.Arguments.Item("CancelDocumentPath")), args.Document.GlobalID, _
                                                    listelement)
                                End If
                            Next
                        End If

                        'cleanup stale records in tables
                        CleanTables(ExtensionHost, False)
                    End If
                Catch ex As Exception
                    ' The exception is reported to the user and not rethrown, so shares not
                    ' reached yet are not queued and the table cleanup is skipped.
                    MsgBox(String.Format("Exception on remote delete '{0}'", ex.Message))
                End Try
                ExtensionHost.ScriptObjects.Vault.Arguments.Item("CancelALLALIODocument") = False
                ExtensionHost.ScriptObjects.Vault.Arguments.Item("CancelDocumentShares") = ""
                ExtensionHost.ScriptObjects.Vault.Arguments.Item("CancelDocumentPath") = ""
            Else 'this is a remote undeleted version of the document that we want to delete. Set back the old property values in the remote file
                'force update the properties of the original file so that the ALLALIO scan happens immediately
                ALLALIOForceUpdate()
                'we need to set CancelALLALIODocument argument to false
                'so we avoid a recursive call in AllalioWorkAreaExtension_AfterCancelDocument method.
                Using metadata As BCSMetadata = ExtensionHost.ScriptObjects
                    metadata.Document.Properties("Custom.ALLALIOTempLock") = String.Empty
                End Using
                ' The shares and path are cleared along with the flag so that a later cancel
                ' cannot reuse values from this document.
                ExtensionHost.ScriptObjects.Vault.Arguments.Item("CancelALLALIODocument") = False
                ExtensionHost.ScriptObjects.Vault.Arguments.Item("CancelDocumentShares") = ""
                ExtensionHost.ScriptObjects.Vault.Arguments.Item("CancelDocumentPath") = ""
            End If
        End If
    End Sub
#End Region

    Private Function IsAllalioProcessorInternalOperation() As Boolean
        ' True only when the document is a ALLALIO document and the ALLALIOInternalOperation argument
        ' is set; both operands are evaluated because And does not short-circuit.
        Return IsAllalioDocument(ExtensionHost) And ExtensionHost.ScriptObjects.Vault.Arguments.Item("ALLALIOInternalOperation")
    End Function

    Private Sub ALLALIOForceUpdate()
        ' The server time differs on each call, so the property always counts as changed.
        ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOLastPropertyUpdate") = ExtensionHost.Repository.ServerTime
    End Sub

    Public Function GetParentWorkAreaName() As String
        ' A name is returned only when the current work package's parent itself has a parent;
        ' otherwise the result is an empty string.
        If ExtensionHost.Repository.CurrentWorkPackage.ParentWorkPackage.ParentWorkPackage IsNot Nothing Then
            Return ExtensionHost.Repository.CurrentWorkPackage.ParentWorkPackage.Name
        Else
            Return ""
        End If
    End Function


    Private Sub InitiateUpdate(ByVal wa As String)
        Try
            ' This vault's share name is read from the first cell of the ThisVaultShareName
            ' table.
            Dim thisvaultsharename As Object = ExtensionHost.ScriptObjects.Vault.Table("ThisVaultShareName").GetValues()(0, 0)
            Dim mainDocument As BCSDocument = ExtensionHost.ScriptObjects.Document


            ' Empty entries from leading, trailing or doubled separators, or from an empty
            ' property, are skipped in the loop below.
            Dim arr As String() = Split(CStr(ExtensionHost.ScriptObjects.Document.Properties("Custom.ALLALIOCollaboratingShares")), ";", -1, CompareMethod.Text)
            Dim i As Integer

            'queue a transfer to each of the remote shares
            For i = 0 To UBound(arr)
                Dim share As String = arr(i)
                ' This vault's own share is skipped, so transfers are queued only to remote
                ' shares.
                If Not String.IsNullOrEmpty(share) And share <> thisvaultsharename Then
                    AddTransfer(ExtensionHost.ScriptObjects.Vault, mainDocument.ID, mainDocument.Path, share, wa)
                End If
            Next

            ' Only rows for this document and work area that are not in transit have their
            ' ModifiedDate set to 0.0.
            ExtensionHost.ScriptObjects.Vault.Table("ALLALIOLastTransferDate").UpdateValues({ _
               "[DocumentID]", _
               "[WorkPackageID]", _
               "[InTransit]"}, _
                   {ExtensionHost.ScriptObjects.Document.ID, wa, False}, _
                   {"[ModifiedDate]"}, _
                   {0.0})

        Catch ex As Exception
            ' Failures are logged rather than raised, so a failing share stops the remaining
            ' transfers and the date update without interrupting the caller.
            Logger.Write(String.Format("Exception in InitiateUpdate: '{0}' for document: '{1}'", ex.Message, ExtensionHost.ScriptObjects.Document.Path))
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a transfer row was added or requeued, and False when a matching row
    ''' exists and is left untouched.
    ''' </summary>
    Public Function AddTransfer(ByVal vault As BCSVault, ByVal DocumentID As String, ByVal DocumentName As String, ByVal RemoteShare As String, ByVal WorkPackgeID As String) As Boolean
        Dim pendingrecord As Boolean = False
        Dim onschedule As Boolean = False
        Dim TransferOwnerShipspecified As Boolean = False

        Dim querycommands As Object(,) = DirectCast(vault.Table("Transfers").Select( _
                "[Pending],[OnSchedule],[TransferOwnership]", _
                           "MainDocumentID=? AND WorkPackageID=? AND TargetShare=?", Nothing, Nothing, Nothing, _
                            New Object() {DocumentID, WorkPackgeID, RemoteShare}), Object(,))


        If querycommands.Length > 0 Then
            ' Select returns fields by rows, so (0,0), (1,0) and (2,0) are Pending, OnSchedule
            ' and TransferOwnership of the first matching row.
            pendingrecord = querycommands(0, 0)
            'record exists
            'UPDATE THE RECORD, IF NOT RUNNING
            'force run of the commands
            onschedule = querycommands(1, 0)
            TransferOwnerShipspecified = querycommands(2, 0)
            ' An existing row is requeued only when it is not pending, or when it is pending
            ' on a schedule without an ownership transfer; any other pending row is left as is
            ' and the function returns False.
            If (pendingrecord = False) Or (pendingrecord = True And onschedule = True And TransferOwnerShipspecified = False) Then
                ' Requeuing sets Pending, clears OnSchedule, TransferOwnership, Enlist and
                ' Success, and stamps ActionDate with the vault's GMT time, so the transfer
                ' runs at once rather than on its schedule.
                vault.Table("Transfers").UpdateValues( _
                   {"MainDocumentID", _
                    "WorkPackageID", _
                    "TargetShare"}, _
                        {DocumentID, WorkPackgeID, RemoteShare}, _
                       {"[Pending]", _
                        "TransferOwnership", _
                        "Enlist", _
                        "OnSchedule", _
                        "ActionDate", _
                        "Success"}, _
                        {True, False, False, False, _
                         vault.ServerTimeGMT, False})
                Return True
            End If
            'CAN'T ADD A RECORD ALREADY EXISTS AND IT IS BEING EXPORTED
        Else
            'ADD A NEW RECORD TO THE TABLE
            Dim fields As String() = { _
                                "MainDocumentID", _
                                "WorkPackageID", _
                                "TargetShare", _
                                "Pending", _
                                "OnSchedule", _
                                "TransferOwnership", _
                                "Enlist", _
                                "DocName", _
                                "ActionDate", _
                                "Success"}
            Dim values As Object() = {DocumentID, _
                                     WorkPackgeID, _
                                     RemoteShare, _
                                     True, _
                                     False, _
                                     False, _
                                     False, _
                                     DocumentName, _
                                     vault.ServerTimeGMT, _
                                     False}

            vault.Table("Transfers").AddValues(fields, values)
            Return True
        End If
        Return False
    End Function

    Private Sub AllalioWorkAreaExtensionComposer_ExtensionRegister(ByVal sender As Object, ByVal e As ExtensionRegisterEventArgs) Handles MyBase.ExtensionRegister
        'The extension is registered in two ways:
        '1) with the workpackage templates: this way, the extension is related to
        'the process and will be activated when documents are in the related workarea.

        For Each wpTemplate As BCWorkPackageTemplate In e.Environment.WorkPackageTemplates
            'find sub workareas only
            If Not wpTemplate.Name.StartsWith("_") Then
                'Method AddExtension associates the current extension with the current workpackage template.
                AddExtensionToWPTemplate(e.Environment, e.ExtensionRef, wpTemplate)
            End If
        Next

        '2) at class level; this way, the extension will always be active.
        AddExtensionToClass(e.Environment, e.ExtensionRef, ObjectKind.bcFSDocument)
    End Sub
End Class
