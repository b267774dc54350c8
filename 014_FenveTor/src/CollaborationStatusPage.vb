' Shows, for the current document, which vault shares collaborate on it, which share owns it and
' what each remote share reports about it, and offers enlist, transfer, claim, lock, distribute
' and get-latest actions. DataInitialize fills the share list, Shown queries every listed share
' through UpdateStatus and builds the remarks, and ReadOnlyChanged sets which buttons are enabled
' from the lock ID, workflow state, ownership lock and user privileges. Ownership is read from the
' document lock ID: an empty lock means local ownership, and a "$ALLALIO\" prefix names the owning
' share. Remote requests first go through a local script function and fall back to CallRemote with
' the URL and credentials stored in the ALLALIOShares table. In hub-and-spoke setups, a spoke
' sends requests to its hub instead of the real target.
Imports System.Text


Imports FenveTor.InnoCielo.Meridian.Scripting
Imports FenveTor.InnoCielo.Meridian.Interop.Server.Scripting
Imports FenveTor.InnoCielo.Meridian.Server
Imports FenveTor.InnoCielo.Meridian.Server.Scripting
Imports FenveTor.InnoCielo.Interop.AMOm
Imports FenveTor.InnoCielo.Interop.AMOmlUI

''' <summary>
''' Extension page whose handlers all go through ExtensionHost. The bGo field, set in
''' DataInitialize, decides whether ReadOnlyChanged does anything. m_NotAvailableShares and
''' m_bNoRefs keep their values for the life of the page instance.
''' </summary>
Public Class CollaborationStatusPage
    Inherits InnoCielo.Meridian.Design.BCExtensionPageControl

    'this is a useful feature - one can easily get script results from the CollaborationStatusPage
    Private Function EvaluateScriptExpr(ByVal FuncName As String, ByVal vArg As Object) As Object
        ' Evaluates a named script expression with an argument array and returns the raw result.
        ' The CallRemote* helpers below treat a Nothing result as "script route unavailable", and
        ' their callers then fall back to a direct CallRemote.
        Return Me.ExtensionHost.ScriptObjects.EvaluateScriptExpression(FuncName, vArg)
    End Function

    ''' <summary>
    ''' Cache for the local share name, filled lazily by LocalVaultShareName. An empty value means
    ''' the name has not been found yet.
    ''' </summary>
    Private m_strThisVaultShareName As String = String.Empty
    Private Function LocalVaultShareName() As String
        ' Only a non-empty result stays cached, so a lookup that returns an empty name is repeated
        ' on every later call.
        If String.IsNullOrEmpty(m_strThisVaultShareName) Then
            m_strThisVaultShareName = tableThisVaultShareName.GetThisVaultShareName(ExtensionHost)
        End If
        Return m_strThisVaultShareName
    End Function

    ''' <summary>
    ''' Returns "" when no ALLALIOShares row matches ShareName. Returns Nothing when there is no host or
    ''' the lookup throws, after showing a message.
    ''' </summary>
    Private Function GetShareParameter(ByVal ShareName As String, ByVal ParamName As String) As Object
        ' Reads one column of the ALLALIOShares row whose ShareName matches. GetValues returns a
        ' two-dimensional array, and the first cell (0,0) is the value. Callers wrap the result in
        ' CStr and test it for Nothing or empty.
        Try
            If Me.ExtensionHost IsNot Nothing Then
                Dim values As Array = Me.ExtensionHost.ScriptObjects.Vault.Table("ALLALIOShares").GetValues(New String() {"ShareName"}, New String() {ShareName}, ParamName)
                ' An empty array means no row matched, for example a share that was never
                ' registered in the table.
                If values.Length < 1 Then
                    Return ""
                End If
                Return values(0, 0)
            End If
        Catch ex As Exception
            ' After the message, execution falls through to Return Nothing. Callers can therefore
            ' tell a failed lookup (Nothing) from a missing row ("").
            MsgBox("Error in GetShareParameter:" + ex.ToString)
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Gives "" for an unregistered share and Nothing when the lookup failed, as described for
    ''' GetShareParameter.
    ''' </summary>
    Private Function GetTransferAddress(ByVal ShareName As String) As String
        Return CStr(GetShareParameter(ShareName, "TransferAddress"))
    End Function

    Private Function IsOffLineShare(ByVal url As String) As Boolean
        Return Not (url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Or url.StartsWith("https://", StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Each time the page's data validates, writes the repository server time into
    ''' Custom.ALLALIOLastPropertyUpdate on the current document. The Using block disposes the
    ''' script-objects wrapper after the single write. Any failure is shown only as a warning, and
    ''' the handler returns normally.
    ''' </summary>
    Private Sub CollaborationStatusPage_DataValidated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataValidated
        Try
            Dim ctime As DateTime = ExtensionHost.Repository.ServerTime
            Using s As BCSMetadata = Me.ExtensionHost.ScriptObjects
                s.Document.Properties("Custom.ALLALIOLastPropertyUpdate") = ctime
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("Error in DataValidated: {0}", ex.Message), My.Resources.ALLALIOCollaborationStatusResources.CAPTION_COLLABORATION_STATUS, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' A missing property surfaces as ALLALIOPropertyNotDefinedException instead of ArgumentException.
    ''' </summary>
    Private Function GetDocumentProperty(ByVal propName As String) As Object

        Try
            Return Me.ExtensionHost.ScriptObjects.Document.Properties(propName)
        Catch ex As ArgumentException
            Throw New ALLALIOPropertyNotDefinedException(propName)
        End Try
    End Function

    ''' <summary>
    ''' The live lock on the current object wins. Custom.ALLALIOTempLock is read only when that lock is
    ''' empty.
    ''' </summary>
    Private Function GetLockID() As String
        Dim fsoDoc As BCDocument
        Dim strLockID As String


        strLockID = ""
        ' The live lock comes from the current object. If there is no current object, strLockID
        ' stays empty and the temp-lock property decides.
        fsoDoc = Me.ExtensionHost.CurrentObject
        If fsoDoc IsNot Nothing Then
            strLockID = fsoDoc.LockID
        End If
        If Len(strLockID) = 0 Then
            ' GetDocumentProperty raises ALLALIOPropertyNotDefinedException when the temp-lock
            ' property does not exist, so callers see that exception instead of an empty ID.
            strLockID = WithNull(GetDocumentProperty("Custom.ALLALIOTempLock"))
        End If
        Return strLockID

    End Function

    'the boolean variable is used to work around a bug:
    '1. ReadOnlyChanged is called when DataInitialize and DataValidate methods are executed with unsaved property extension page 
    '2. Sometimes when the extension page data is valid, ReadOnlyChanged is called before ExtensionPage's DataInitialize method
    'In this situation, the bool value prevents breaking ourselves.
    Private bGo As Boolean
    Private Sub CollaborationStatusPage_ReadOnlyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ReadOnlyChanged
        ' Until DataInitialize has run successfully, bGo is False and the page leaves its buttons
        ' as they are.
        If bGo Then
            Try
                ' When the vault has a Moment value, every action button and the share list are
                ' disabled and a remark explains why. None of the lock or remote checks below run
                ' in that case.
                If Me.ExtensionHost.ScriptObjects.Vault.Moment.HasValue Then
                    btnEnlistSite.Enabled = False
                    LV_EnlistedVaults.Enabled = False
                    btnDistributeNow.Enabled = False
                    btnClaimOwnership.Enabled = False
                    btnGetLatestRevision.Enabled = False
                    btnLockOwnership.Enabled = False
                    btnTransferOwnership.Enabled = False
                    lblRemarks.Text = My.Resources.ALLALIOCollaborationStatusResources.NOT_FULLY_FUNCTIONAL

                Else

                    Dim strLockID As String = GetLockID()
                    ' True for any "$ALLALIO\" lock, including one that names the local share. It
                    ' gates only the Enlist button.
                    Dim lockedByALLALIO As Boolean = strLockID.Length <> 0 And strLockID.StartsWith("$ALLALIO\")
                    ' A bitwise mask test. It is true when any of the bits in &H421 is set in
                    ' WorkFlowState, and it is used only to allow Transfer.
                    Dim checkedOut As Boolean = (Me.ExtensionHost.ScriptObjects.Document.WorkFlowState And &H421&) <> 0 'in The Working or Suspended state
                    Dim readOnly1 As Boolean = Me.ReadOnly
                    Dim documentOwnershipLocked As Boolean = BooleanWithNull(GetDocumentProperty("Custom.ALLALIOOwnershipLocked"))
                    Dim strSharesString As String = GetCollaboratingSharesAsString()
                    ' False when the sorted list is empty or holds only the local share. For
                    ' example, "SiteA;" read on SiteA gives False. StrComp with CompareMethod.Text
                    ' ignores case.
                    Dim HasSharestoCollaborate As Boolean = strSharesString.Length > 0 And StrComp(strSharesString, LocalVaultShareName() & ";", CompareMethod.Text) <> 0
                    'since readonly property cannot be relied upon, fall back onto more reliable WorkIsolation property
                    Dim currentDocument As BCDocument = Me.ExtensionHost.CurrentObject
                    ' From here on, readOnly1 acts as the combined enable flag: the page's
                    ' ReadOnly value and membership in the current work package must both hold.
                    readOnly1 = readOnly1 And currentDocument.Versionable.InCurrentWorkPackage
                    Dim AllalioDisableSync As Boolean = BooleanWithNull(GetDocumentProperty("Custom.ALLALIODisableSync"))

                    ' Enlist is evaluated before the collaborating-shares condition is folded in,
                    ' so the first share can be enlisted on a document that has no collaborators
                    ' yet. It is blocked by any "$ALLALIO\" lock, by a missing EnlistVault
                    ' privilege or by disabled sync.
                    btnEnlistSite.Enabled = Not lockedByALLALIO AndAlso readOnly1 AndAlso HasPrivilege("EnlistVault") AndAlso Not AllalioDisableSync
                    readOnly1 = readOnly1 And HasSharestoCollaborate
                    readOnly1 = readOnly1 AndAlso Not (AllalioDisableSync)
                    ' The list itself stays enabled even when every button is switched off, so its
                    ' rows can still be selected for Refresh.
                    LV_EnlistedVaults.Enabled = True
                    ' Example on SiteA: lock "" or "$ALLALIO\sitea" gives True. "$ALLALIO\SiteB"
                    ' or a plain user lock gives False. The comparison ignores case.
                    Dim bCanWorkHere As Boolean = (Len(strLockID) = 0 Or strLockID.Equals("$ALLALIO\" & LocalVaultShareName(), StringComparison.OrdinalIgnoreCase))
                    btnDistributeNow.Enabled = readOnly1 And bCanWorkHere And HasPrivilege("Distribute")

                    ' Locked by another site means a ALLALIO lock naming a different share, without
                    ' "Transfer Pending" in it. Only this state enables Claim and Get Latest
                    ' Revision.
                    Dim LockedByAnotherVault As Boolean = Not bCanWorkHere And strLockID.StartsWith("$ALLALIO\", System.StringComparison.InvariantCultureIgnoreCase) And InStr(1, strLockID, "Transfer Pending", CompareMethod.Text) <= 0
                    btnClaimOwnership.Enabled = readOnly1 And LockedByAnotherVault And HasPrivilege("ClaimOwnership")
                    btnGetLatestRevision.Enabled = readOnly1 And LockedByAnotherVault And HasPrivilege("GetLatestRevision")

                    ' Lock uses the same bCanWorkHere test as Distribute. The button caption
                    ' switches between Lock and Unlock, and btnLockOwnership_Click reads that
                    ' caption to decide which way to toggle.
                    btnLockOwnership.Enabled = readOnly1 And bCanWorkHere And HasPrivilege("LockOwnership")
                    If documentOwnershipLocked Then
                        btnLockOwnership.Text = My.Resources.ALLALIOCollaborationStatusResources.Unlock
                    Else
                        btnLockOwnership.Text = My.Resources.ALLALIOCollaborationStatusResources.Lock
                    End If
                    ' Transfer needs a strictly empty lock. A "$ALLALIO\<local>" lock still allows
                    ' Distribute and Lock, but not Transfer. An ownership lock also blocks it.
                    btnTransferOwnership.Enabled = checkedOut And readOnly1 And bCanWorkHere And Len(strLockID) = 0 And Not documentOwnershipLocked And HasPrivilege("TransferOwnership")

                    ' When the ALLALIODisableClaimForOfflineOwner script returns true, Claim and
                    ' Get Latest Revision are switched off again if the owning share's RootURL is
                    ' offline. Only buttons that are still enabled are checked, which avoids
                    ' needless table lookups.
                    Dim OfflineFunctionsHidden As Boolean = Me.Script_HideButtonsForOffline()
                    If btnClaimOwnership.Enabled Then
                        If OfflineFunctionsHidden Then Me.OfflineClaimOwnership()
                    End If

                    If btnGetLatestRevision.Enabled Then
                        If OfflineFunctionsHidden Then Me.OfflineGetLatestRevision()
                    End If
                End If
            Catch ex As ALLALIOException
                ' ALLALIO exceptions, such as an undefined property raised by GetDocumentProperty,
                ' show only their message. Any other exception shows its full text.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Collaboration Status: ALLALIO exception")
            Catch ex As Exception
                MsgBox("Error in CollaborationStatusPage_ReadOnlyChanged: " & ex.ToString, MsgBoxStyle.Exclamation, My.Resources.ALLALIOCollaborationStatusResources.CAPTION_COLLABORATION_STATUS)

            End Try
        End If


    End Sub


    ''' <summary>
    ''' Maps the lock ID to the owning share. Empty lock gives the local share. "$ALLALIO\SiteB" gives
    ''' "SiteB". "$ALLALIO\SiteB:Transfer Pending" gives "SiteB:Transfer Pending", and UpdateStatus
    ''' looks for that suffix. A "$BRC\" lock gives the unknown-owner text. Any other lock counts as
    ''' local.
    ''' </summary>
    Private Function GetOwningShareName() As String
        Dim strLocalShareName As String = LocalVaultShareName()
        Dim strLockID As String = GetLockID()
        If Len(strLockID) = 0 Then
            Return strLocalShareName
        ElseIf strLockID.StartsWith("$ALLALIO\", StringComparison.OrdinalIgnoreCase) Then
            Return strLockID.Replace("$ALLALIO\", "")
        ElseIf strLockID.StartsWith("$BRC\", StringComparison.OrdinalIgnoreCase) Then
            Return My.Resources.ALLALIOCollaborationStatusResources.Owner_is_unknown
        Else
            Return strLocalShareName
        End If
    End Function

    Private Function GetCollaboratingSharesAsString() As String
        ' An undefined Custom.ALLALIOCollaboratingShares property surfaces here as
        ' ALLALIOPropertyNotDefinedException. The text is sorted by SortDelimitedString before
        ' anyone uses it.
        Return SortDelimitedString(WithNull(GetDocumentProperty("Custom.ALLALIOCollaboratingShares")))
    End Function

    'sorted
    Private Function GetCollaboratingShares() As String()
        ' Split keeps empty entries, so "SiteA;SiteB;" becomes {"SiteA","SiteB",""}. Callers skip
        ' the trailing empty element by checking its length.
        Return Split(GetCollaboratingSharesAsString(), ";")
    End Function

    Private Function GetCollaboratingSharesCollection() As System.Collections.Specialized.StringDictionary
        Dim collaboratingshareArray() As String
        Dim strALLALIOCollaboratingShares As System.Collections.Specialized.StringDictionary
        ' StringDictionary keys are case-insensitive and stored in lower case, while the value
        ' keeps the original spelling. A share listed twice, even in different case, makes Add
        ' throw ArgumentException.
        collaboratingshareArray = Split(GetCollaboratingSharesAsString(), ";")


        strALLALIOCollaboratingShares = New System.Collections.Specialized.StringDictionary
        For Each s As String In collaboratingshareArray
            ' Empty entries, such as the one after a trailing ";", are skipped.
            If Len(s) > 0 Then
                strALLALIOCollaboratingShares.Add(s, s)
            End If
        Next

        Return strALLALIOCollaboratingShares


    End Function


    Private Sub PopulateEnlisted()
        Dim strALLALIOCollaboratingShares As System.Collections.Specialized.StringDictionary


        ' Rebuilds the list from scratch: one row for each collaborating share, plus the local
        ' share.
        LV_EnlistedVaults.Items.Clear()
        Dim LocalShareName As String = LocalVaultShareName()
        Dim owningShareName As String = GetOwningShareName()

        strALLALIOCollaboratingShares = GetCollaboratingSharesCollection()

        ' ContainsKey ignores case, so "sitea" in the property and a local name of "SiteA" produce
        ' a single row.
        If Not strALLALIOCollaboratingShares.ContainsKey(LocalShareName) Then
            strALLALIOCollaboratingShares.Add(LocalShareName, LocalShareName)
        End If

        'sort it
        Dim a(strALLALIOCollaboratingShares.Keys.Count - 1) As String
        ' Keys come back in lower case. The sort therefore runs on the keys, and each display name
        ' is read back from the dictionary value.
        strALLALIOCollaboratingShares.Keys.CopyTo(a, 0)
        Array.Sort(a, New CaseInsensitiveComparer)


        For Each s As String In a
            Dim cname As String = strALLALIOCollaboratingShares(s)
            Dim lvi As ListViewItem = LV_EnlistedVaults.Items.Add(cname, cname, "")
            ' The local share is shown in red and the owning share in bold. An owner name such as
            ' "SiteB:Transfer Pending" matches no row, so no row is bold while a transfer is
            ' pending.
            If StrComp(cname, LocalShareName, CompareMethod.Text) = 0 Then lvi.ForeColor = Color.Red
            If StrComp(cname, owningShareName, CompareMethod.Text) = 0 Then lvi.Font = New Font(lvi.Font, lvi.Font.Style Or FontStyle.Bold)
            ' Five empty subitems create columns 1 to 5, which UpdateStatus later writes by index.
            lvi.SubItems.AddRange(New String() {"", "", "", "", ""})
        Next
    End Sub


    Private Sub CollaborationStatusPage_DataInitialize(ByVal sender As System.Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.InitializeEventArgs) Handles MyBase.DataInitialize
        Dim AMHost As InnoCielo.Interop.AMOmlUI.IAMExtensionHost
        ' bGo starts as True and is cleared only when the host's underlying current object is
        ' missing or is not an IPersistAMObject. In that case the caption is not set, the list is
        ' not filled, and ReadOnlyChanged stays inactive.
        bGo = True

        ' The designer host is cast to DisposableObject to reach UnderlyingObject, the interop
        ' extension host, which exposes the persistent current object.
        AMHost = CType(e.Host, InnoCielo.Meridian.DisposableObject).UnderlyingObject

        Dim PersistentObject As Object
        PersistentObject = AMHost.CurrentObject

        If TypeOf PersistentObject Is IPersistAMObject Then
            Dim amo As Object = e.Host.CurrentObject
        ElseIf PersistentObject Is Nothing Then
            MessageBox.Show("CollaborationStatusPage_DataInitialize: Current object is nothing")
            bGo = False
        Else
            MessageBox.Show("CollaborationStatusPage_DataInitialize: Current object is unknown to Meridian Interop")
            bGo = False
        End If

        If bGo Then
            Caption = My.Resources.ALLALIOCollaborationStatusResources.CAPTION_COLLABORATION_STATUS

            Try

                ' Only documents get rows. For any other object the list stays empty, so Shown has
                ' nothing to query.
                If IsDocument(Me.ExtensionHost) Then

                    PopulateEnlisted()
                End If
            Catch ex As ALLALIOTableNotDefinedException
                ' Missing or inaccessible share tables are reported as errors. The page stays up
                ' with an empty or partial list.
                MessageBox.Show(ex.Message, My.Resources.ALLALIOCollaborationStatusResources.CAPTION_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex As ALLALIOTableAccessDeniedException
                MessageBox.Show(ex.Message, My.Resources.ALLALIOCollaborationStatusResources.CAPTION_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex As ALLALIOException
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, My.Resources.ALLALIOCollaborationStatusResources.CAPTION_COLLABORATION_STATUS & ": " & My.Resources.ALLALIOCollaborationStatusResources.ALLALIO_exception)
            Catch ex As Exception
                MsgBox("Error in CollaborationStatusPage_DataInitialize: " & ex.ToString, MsgBoxStyle.Exclamation, My.Resources.ALLALIOCollaborationStatusResources.CAPTION_COLLABORATION_STATUS)
            End Try
        End If
    End Sub


    Private Sub btnTransferOwnership_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTransferOwnership.Click
        Try
            Dim sTargetVault As String
            Dim strShares As String

            ' Transfer proceeds only when the document is unlocked or locked by the local share.
            ' Any other "$ALLALIO\" lock names the current owner in a message, and every other
            ' lock gets a generic "locked" message.
            Dim strLockID As String = GetLockID()

            Dim strLocalVault As String = LocalVaultShareName()
            If Len(strLockID) = 0 Or StrComp(strLockID, "$ALLALIO\" & strLocalVault) = 0 Then
                strShares = GetCollaboratingSharesAsString()
                ' The local share is removed so it cannot be chosen as the target. If no other
                ' share remains, no dialog appears and nothing changes.
                strShares = RemoveFromTheListOfShares(strShares, strLocalVault)
                If Len(strShares) > 0 Then

                    ' The dialog receives a list that ends with ";", the same form produced
                    ' elsewhere in this page.
                    If Not strShares.EndsWith(";") Then strShares &= ";"


                    If Len(strShares) > 0 Then
                        Dim frmTO As New frmTransferOwnership
                        frmTO.SetShareNames(strShares)
                        frmTO.SetDesigner(ExtensionHost)
                        If m_bNoRefs Then 'this script-level variable set the default state for all newly created dialogs
                            frmTO.rbtnStandaloneDoc.Checked = True
                        Else
                            frmTO.rbtnWholeAssy.Checked = True
                        End If
                        frmTO.ShowDialog(Me)
                        If frmTO.OK Then
                            ' The standalone-or-whole-assembly choice is remembered in m_bNoRefs.
                            ' The same field also preselects the claim dialog.
                            m_bNoRefs = frmTO.rbtnStandaloneDoc.Checked
                            sTargetVault = frmTO.cmbTargetShare.Text
                            ' An empty target, or one equal to the local share (case ignored),
                            ' schedules nothing. The dialog is still cleaned up and the document
                            ' refreshed.
                            If Len(sTargetVault) > 0 And StrComp(sTargetVault, strLocalVault, CompareMethod.Text) <> 0 Then

                                ' The local workspace lock is released before the transfer is
                                ' recorded.
                                UnlockFromLWS()

                                Dim sEmail As String = frmTO.txtEMail.Text, sNotificationText As String = frmTO.txtNotificationText.Text, sSubClient As String = ""
                                ' sSubClient carries the transfer options as text: "NOREFS" for a
                                ' standalone document, and possibly a "NEXTOWNER=" entry added
                                ' below.
                                If frmTO.rbtnStandaloneDoc.Checked Then sSubClient = "NOREFS"
                                'if the document is checked out in a Partner Portal project, it should be checked-in and checked-out to the admin user
                                CheckDocumentOutOfProjectPortal(ExtensionHost, sTargetVault)
                                Dim starData As New StarInfo(ExtensionHost)
                                ' A spoke sends a transfer to any share other than its hub by way
                                ' of the hub. For example, spoke SiteS with hub SiteH transferring
                                ' to SiteT as a standalone document yields sSubClient "NOREFS
                                ' NEXTOWNER=SiteT" and a record addressed to SiteH. A transfer
                                ' straight to the hub is left unchanged.
                                If starData.Config.Equals(Star.Spoke) AndAlso Not String.Equals(starData.HubShareName, sTargetVault, StringComparison.InvariantCultureIgnoreCase) Then
                                    sSubClient &= If(String.IsNullOrEmpty(sSubClient), "", " ") & "NEXTOWNER=" & sTargetVault
                                    sTargetVault = starData.HubShareName
                                End If
                                ' The transfer record is created for the current object ID, using
                                ' the repository server time as its timestamp.
                                tableTransfers.AddRecordToCreateBriefcase(Me.ExtensionHost, GetCurrentObjectID(), sTargetVault, True, _
                                    False, False, sEmail, sNotificationText, sSubClient, _
                                    ExtensionHost.Repository.ServerTime, False)
                                Dim strShares1 As String = GetCollaboratingSharesAsString()
                                ' The collaborating shares are read again after the record is
                                ' added. The third argument is True unless NOREFS was chosen.
                                TransferOwnershipScheduled(ExtensionHost, sTargetVault, IIf(sSubClient.Contains("NOREFS"), False, True), strLocalVault, strShares1, False)
                            End If
                        End If
                        ' The designer is detached and the dialog disposed whether or not the user
                        ' confirmed. RefreshCurrentDocument then reloads the view so the page
                        ' reflects the new lock state.
                        frmTO.SetDesigner(Nothing)
                        frmTO.Dispose()
                        frmTO = Nothing
                        RefreshCurrentDocument()

                    End If
                End If
            ElseIf strLockID.StartsWith("$ALLALIO\") Then
                MsgBox(String.Format(My.Resources.ALLALIOCollaborationStatusResources.The_document_is_not_owned_locally, Replace(strLockID, "$ALLALIO\", "")))
            Else
                MsgBox(My.Resources.ALLALIOCollaborationStatusResources.The_document_is_locked)

            End If

        Catch ex As ALLALIOTableAccessDeniedException
            MessageBox.Show(ex.Message, My.Resources.ALLALIOCollaborationStatusResources.CAPTION_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As ALLALIOTableNotDefinedException
            MessageBox.Show(ex.Message, My.Resources.ALLALIOCollaborationStatusResources.CAPTION_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As ALLALIOProjectPortalException
            ' A project-portal exception from CheckDocumentOutOfProjectPortal is shown inside the
            ' Ownership_cannot_be_transferred text as a warning, not as a generic error.
            MessageBox.Show(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Ownership_cannot_be_transferred, ex.Message, vbNewLine), My.Resources.ALLALIOCollaborationStatusResources.CAPTION_TRANSFER_OWNERSHIP, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            MsgBox("Exception in TransferOwnership: " & ex.ToString)
        End Try
    End Sub

    Private Sub RefreshCurrentDocument()
        Dim currentDocument As BCDocument
        ' The current object is captured before the refresh, because Goto uses its ID afterwards
        ' to return the selection to the same document.
        currentDocument = Me.ExtensionHost.CurrentObject
        Me.ExtensionHost.ScriptObjects.Client.Refresh(SRefreshFlags.refreshBC_BRIEFCASE)
        ' With no current object, only the briefcase refresh happens.
        If currentDocument IsNot Nothing Then Me.ExtensionHost.ScriptObjects.Client.Goto(currentDocument.ID)
    End Sub

    Private Sub btnLockOwnership_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLockOwnership.Click
        Try
            ' The direction is taken from the button caption set in ReadOnlyChanged, not from the
            ' property, so the two must stay in step.
            If btnLockOwnership.Text = My.Resources.ALLALIOCollaborationStatusResources.Lock Then
                Dim strLockID As String = GetLockID()
                ' Locking is allowed under the same rule as bCanWorkHere: an empty lock, or one
                ' naming the local share. Transfer is disabled at once, matching ReadOnlyChanged,
                ' where an ownership lock blocks Transfer.
                If Len(strLockID) = 0 Or strLockID.Equals("$ALLALIO\" & LocalVaultShareName(), StringComparison.OrdinalIgnoreCase) Then
                    ForcedSetPropertyValue("Custom", "ALLALIOOwnershipLocked", True)
                    btnTransferOwnership.Enabled = False
                    btnLockOwnership.Text = My.Resources.ALLALIOCollaborationStatusResources.Unlock
                ElseIf strLockID.StartsWith("$ALLALIO\", StringComparison.OrdinalIgnoreCase) Then
                    MsgBox(String.Format(My.Resources.ALLALIOCollaborationStatusResources.THE_OWNER_OF_THE_DOCUMENT, Replace(strLockID, "$ALLALIO\", "")))
                Else
                    MsgBox(My.Resources.ALLALIOCollaborationStatusResources.The_document_is_locked_in_a_briefcase)
                End If
                RefreshCurrentDocument()
            Else
                ' The unlock path reads the property directly. If it is already False the user is
                ' told so, and the caption is reset to Lock either way.
                If CBool(GetDocumentProperty("Custom.ALLALIOOwnershipLocked")) Then
                    ForcedSetPropertyValue("Custom", "ALLALIOOwnershipLocked", False)
                Else
                    MsgBox(My.Resources.ALLALIOCollaborationStatusResources.OWNERSHIP_NOT_LOCKED)
                End If
                btnLockOwnership.Text = My.Resources.ALLALIOCollaborationStatusResources.Lock
                RefreshCurrentDocument()
            End If
        Catch ex As Exception
            MsgBox(My.Resources.ALLALIOCollaborationStatusResources.Unexpected_error_at_ALLALIO_ownership & " " & ex.ToString)
        End Try
    End Sub

    Private Function GetCurrentObjectID() As String
        Dim sPath As String
        Dim currentDocument As BCDocument

        ' Throws NullReferenceException when there is no current object. The ID serves as the
        ' document key for transactions and transfer records, and as the fallback global ID.
        currentDocument = Me.ExtensionHost.CurrentObject
        sPath = currentDocument.ID

        Return sPath

    End Function

    'here we save a property value to repository w/o checking if document is in LWS or UOW or BC
    'for this reason this function is non-reusable
    Private Sub ForcedSetPropertyValue(ByVal PropSetName As String, ByVal PropName As String, ByVal value As Object)
        ' Opens a separate transaction, loads the whole named property set, changes one item,
        ' saves the set and commits. If anything throws before Commit, the Using blocks dispose
        ' the transaction without committing it.
        Using WpRep As BCRepository = ExtensionHost.Repository.NewTransaction()
            Using doc As BCDocument = WpRep.GetFSObject(GetCurrentObjectID)
                Using Props As BCPropertyCollection = doc.LoadProperties(PropSetName)
                    Props.Item(PropName).Value = value
                    doc.SaveProperties(Props)
                End Using
            End Using
            WpRep.Commit()
        End Using
    End Sub


    Private Sub UnlockFromLWS()
        ' Releases the local workspace lock through the script Document object. Transfer, enlist
        ' and distribute call this before reading or changing the lock.
        ExtensionHost.ScriptObjects.Document.UnlockLWS()
    End Sub

    Private Function GetDocumentGlobalID() As String
        Dim GlobalID As String
        ' An empty global ID falls back to the object ID. GetLatestRevision applies the same rule
        ' inline.
        GlobalID = WithNull(GetDocumentProperty("AMDocumentPropertySet._GlobalID"))

        If GlobalID.Length = 0 Then
            GlobalID = GetCurrentObjectID()
        End If
        Return GlobalID
    End Function

    Private Function CallRemoteDocStatus(ByVal RemoteShare As String, ByVal LocalShare As String, ByVal GlobalID As String, ByRef vRes As Object) As Boolean
        ' Argument order: remote share, global ID, local share.
        Dim vArg(2) As Object

        vArg(0) = RemoteShare
        vArg(1) = GlobalID
        vArg(2) = LocalShare
        vRes = EvaluateScriptExpr("CollaborationStatusS2S", vArg)
        ' Nothing means the script route is unavailable, and the caller then tries CallRemote. A
        ' non-array reply is replaced by a four-element array whose index 2 holds "Document or
        ' server not found", which UpdateStatus treats as an error status.
        If vRes Is Nothing Then
            Return False
        Else
            If Not IsArray(vRes) Then
                vRes = New Object() {"", "", "Document or server not found", ""}
            End If
            Return True
        End If
    End Function

    Private Function CallRemoteWpIDEx(ByVal RemoteShare As String, ByVal GlobalID As String, ByRef vRes As Object) As Boolean
        ' Asks the remote share, through DocumentWpIDS2S, for the work-area ID of the document
        ' with the given global ID. It returns False only when the script gives Nothing.
        Dim vArg(1) As Object

        vArg(0) = RemoteShare
        vArg(1) = GlobalID
        vRes = EvaluateScriptExpr("DocumentWpIDS2S", vArg)
        If vRes Is Nothing Then Return False
        Return True

    End Function

    Private Function CallRemoteOwnershipEx(ByVal scriptfunc As String, ByVal RemoteShare As String, ByVal LocalShare As String, ByVal GlobalID As String, ByVal WpID As String, ByVal EMail As String, ByVal MessageText As String, ByVal NoRefs As Boolean, ByRef vRes As Object) As Boolean
        ' Argument order for the script: remote share, local share list, e-mail, message text,
        ' work-area ID, no-refs flag.
        Dim vArg(5) As Object
        vArg(0) = RemoteShare
        vArg(1) = LocalShare
        vArg(2) = EMail
        vArg(3) = MessageText
        vArg(4) = WpID
        vArg(5) = NoRefs
        vRes = EvaluateScriptExpr(scriptfunc, vArg)
        If vRes Is Nothing Then Return False
        Return True
    End Function

    Private Function CallRemoteRequestToSendEx(ByVal scriptfunc As String, ByVal RemoteShare As String, ByVal LocalShare As String, ByVal WpID As String, ByRef vRes As Object) As Boolean
        ' Argument order: remote share, local share, work-area ID.
        Dim vArg(2) As Object
        vArg(0) = RemoteShare
        vArg(1) = LocalShare
        vArg(2) = WpID
        vRes = EvaluateScriptExpr(scriptfunc, vArg)
        If vRes Is Nothing Then Return False
        Return True
    End Function

    Private Sub AddInformationalRemark(ByVal message As String)
        ' Remarks are separated by CRLF. The first remark gets no leading line break.
        If Len(lblRemarks.Text) > 0 Then lblRemarks.Text &= vbCrLf
        lblRemarks.Text &= message
    End Sub
    ''' <summary>
    ''' Set by AddRemark. Shown reads it after all rows are processed, to append the "inform
    ''' administrator" text and turn the remarks red.
    ''' </summary>
    Private m_InformAdministrator As Boolean = False
    Private Sub AddRemark(ByVal message As String, Optional ByRef informadmin As Boolean = True)
        ' Each call overwrites the flag with its own argument instead of combining values, so the
        ' last AddRemark before Shown's check decides. The default of True asks for the
        ' administrator unless the caller passes False.
        AddInformationalRemark(message)
        m_InformAdministrator = informadmin
    End Sub

    Private Function TimeAsString(ByVal dblDays As Double) As String
        ' The input is a duration in days, and Int truncates. 0.05 days is 1.2 hours, which is
        ' under 2, so it shows 72 minutes. 1.5 days shows 36 hours. 3.7 days shows 3 days.
        If Int(dblDays) < 2 Then
            If dblDays * 24 < 2 Then
                Return String.Format(My.Resources.ALLALIOCollaborationStatusResources.FORMAT_minutes, CStr(Int(dblDays * 24 * 60)))
            Else
                Return String.Format(My.Resources.ALLALIOCollaborationStatusResources.FORMAT_HOURS, CStr(Int(dblDays * 24)))
            End If
        Else
            Return String.Format(My.Resources.ALLALIOCollaborationStatusResources.FORMAT_DAYS, CStr(Int(dblDays)))
        End If
    End Function

    ''' <summary>
    ''' A ";"-separated list of shares that failed to answer during this page instance. UpdateStatus
    ''' does not contact them again, and btnRefresh removes one from the list so it can be retried.
    ''' </summary>
    Private m_NotAvailableShares As String = String.Empty
    ''' <summary>
    ''' The last standalone-or-whole-assembly choice. It preselects the next transfer or claim
    ''' dialog and persists only as long as the page instance.
    ''' </summary>
    Private m_bNoRefs As Boolean = False
    Private Sub UpdateStatus(ByVal i As Integer, ByVal OwningShareName As String, ByRef IsLockedByALLALIO As Boolean, ByVal ThresholdPassed As Boolean)
        ' Fills row i from the remote share's answer, adds remarks and sets IsLockedByALLALIO,
        ' which Shown counts. OwningShareName is this site's view of the owner, compared against
        ' the remote's view.
        Try
            Dim sPropText As String = ""
            Dim dblPropTime As Double


            ' After an earlier update the row text may read "share/file", so only the part before
            ' "/" is used. For example, "SiteB/file.ext" gives "SiteB".
            Dim rmtShare As String = Split(LV_EnlistedVaults.Items(i).Text, "/")(0)

            If Len(rmtShare) > 0 Then
                Dim sRootURL As String = CStr(GetShareParameter(rmtShare, "RootURL"))
                Dim VaultName As String = CStr(GetShareParameter(rmtShare, "VaultName"))
                ' A share without VaultName or RootURL in ALLALIOShares is not contacted at all.
                If String.IsNullOrEmpty(VaultName) Or String.IsNullOrEmpty(sRootURL) Then
                    LV_EnlistedVaults.Items(i).SubItems(2).Text = My.Resources.ALLALIOCollaborationStatusResources.Unknown_share
                    LV_EnlistedVaults.Refresh()
                ElseIf IsOffLineShare(sRootURL) Then
                    ' Offline shares are labelled offline and never contacted.
                    LV_EnlistedVaults.Items(i).SubItems(2).Text = My.Resources.ALLALIOCollaborationStatusResources.Offline_share
                    LV_EnlistedVaults.Refresh()
                Else
                    Dim sUser As String = CStr(GetShareParameter(rmtShare, "UserName"))
                    ' The stored password column is passed through PlainTextPassword before it is
                    ' used in CallRemote.
                    Dim sPwd As String = PlainTextPassword(CStr(GetShareParameter(rmtShare, "UserPassword")))
                    Dim vRes As Object = Nothing
                    Dim sGlobalID As String = GetDocumentGlobalID()
                    ''keep telling us we can't contact the partner server
                    If Not ThereIsInTheListOfShares(m_NotAvailableShares, rmtShare) Then
                        ' "Retrieving" is shown and the list repainted before the blocking remote
                        ' call, so the user sees which row is being queried.
                        LV_EnlistedVaults.Items(i).SubItems(2).Text = My.Resources.ALLALIOCollaborationStatusResources.Retrieving
                        LV_EnlistedVaults.Refresh()
                        ' The fallback ALLALIODocumentStatus call takes the global ID followed by
                        ' the local share. CallRemoteDocStatus receives the same two values as
                        ' separate parameters.
                        Dim vArg As Object() = New Object(1) {}
                        vArg(0) = sGlobalID
                        vArg(1) = LocalVaultShareName()

                        If Not CallRemoteDocStatus(rmtShare, vArg(1), vArg(0), vRes) Then
                            vRes = CallRemote(ExtensionHost, sRootURL, VaultName, sUser, sPwd, "", 1, "ALLALIODocumentStatus", vArg)

                        End If

                        ' When both routes return Nothing, the row gets the "not accessible" text
                        ' as a plain string. The non-array branch below then records the share in
                        ' m_NotAvailableShares.
                        If vRes Is Nothing Then
                            vRes = My.Resources.ALLALIOCollaborationStatusResources.ALLALIO_Site_not_accessible
                            IsLockedByALLALIO = True
                        End If
                    Else
                        ' Shares already known to be unavailable get the same text and lock flag
                        ' without a remote call.
                        vRes = My.Resources.ALLALIOCollaborationStatusResources.ALLALIO_Site_not_accessible
                        IsLockedByALLALIO = True
                    End If
                    ' Layout of the result array as read below: (1) and (3) fill columns 1 and 3,
                    ' (2) is the raw status text, (4) the remote ALLALIO lock flag, (5) the pending
                    ' transfer target, (6) the elapsed days, (7) the remote lock ID, (8) a path,
                    ' and (9) a date. Each element is read only when UBound reaches it, so a
                    ' shorter array leaves the later columns as they were and the date column
                    ' shows Unknown.
                    If IsArray(vRes) Then
                        Dim sText As String = vRes(2)
                        ' For shares that the table helper selects, the raw status is mapped
                        ' through CheckPPStatus for display only. The comparisons below still use
                        ' the raw vRes(2).
                        If tableALLALIOShares.IsKronodocShare(ExtensionHost, rmtShare) Then
                            sText = CheckPPStatus(sText, rmtShare)
                        End If
                        LV_EnlistedVaults.Items(i).SubItems(1).Text = vRes(1)
                        LV_EnlistedVaults.Items(i).SubItems(2).Text = sText
                        LV_EnlistedVaults.Items(i).SubItems(3).Text = vRes(3)
                        LV_EnlistedVaults.Refresh()


                        ' Three exact error statuses skip all field parsing and go to the Else
                        ' branch, where they count as locked.
                        If Not (vRes(2).Equals("Document not found") OrElse vRes(2).Equals("Document or server not found") OrElse vRes(2).Equals("An unexpected error occurred.")) Then
                            If UBound(vRes) > 3 Then
                                IsLockedByALLALIO = vRes(4)
                                sPropText = vRes(5)
                                dblPropTime = vRes(6)
                                ' With no pending target, a reply that is not ALLALIO-locked sets
                                ' ThresholdPassed. With a target, ThresholdPassed means the target
                                ' has been pending for more than one sixth of a day.
                                If sPropText = "" Then
                                    If Not IsLockedByALLALIO Then ThresholdPassed = True
                                Else
                                    ' 0.1666… days is 4 hours. A reply of 0.25 days (6 hours)
                                    ' passes and produces an "in transit … for 6 hours" remark. A
                                    ' reply of 0.1 days (2.4 hours) does not pass.
                                    ThresholdPassed = (dblPropTime > 0.16666666666666666)
                                    If ThresholdPassed Then
                                        Dim sText1 As String
                                        ' The wording depends on whether the reporting share is
                                        ' the local one; the remote share is named only in the
                                        ' other case.
                                        If StrComp(rmtShare, LocalVaultShareName(), CompareMethod.Text) = 0 Then
                                            sText1 = String.Format(My.Resources.ALLALIOCollaborationStatusResources.In_transit_to_for, sPropText, TimeAsString(dblPropTime))
                                        Else
                                            sText1 = String.Format(My.Resources.ALLALIOCollaborationStatusResources.In_transit_from_to_for, rmtShare, sPropText, TimeAsString(dblPropTime))
                                        End If
                                        AddRemark(sText1)
                                    ElseIf StrComp(rmtShare, LocalVaultShareName(), CompareMethod.Text) <> 0 AndAlso StrComp(sPropText, LocalVaultShareName(), CompareMethod.Text) = 0 Then
                                        Dim sText1 As String
                                        If dblPropTime > 0 Then
                                            sText1 = String.Format(My.Resources.ALLALIOCollaborationStatusResources.STR_Update_pending_from_to_for, rmtShare, sPropText, TimeAsString(dblPropTime))
                                        Else
                                            sText1 = String.Format(My.Resources.ALLALIOCollaborationStatusResources.Update_pending_from_to, rmtShare, sPropText)
                                        End If
                                        AddInformationalRemark(sText1)
                                    End If

                                End If
                            End If

                            If UBound(vRes) > 6 Then
                                ' A "$ALLALIO\X" lock on the remote site means the remote side sees X
                                ' as owner. Any other lock means the remote side considers itself
                                ' the owner.
                                If Not String.IsNullOrEmpty(CStr(vRes(7))) AndAlso CStr(vRes(7)).StartsWith("$ALLALIO\") Then
                                    LV_EnlistedVaults.Items(i).SubItems(4).Text = Replace(CStr(vRes(7)), "$ALLALIO\", "")
                                Else
                                    LV_EnlistedVaults.Items(i).SubItems(4).Text = rmtShare

                                End If
                                ' When the remote's owner differs from the local view, the row
                                ' turns green. The tooltip says a transfer is pending if either
                                ' name contains "Transfer Pending"; otherwise it names the owner
                                ' the row must have. A match clears the tooltip.
                                If (StrComp(LV_EnlistedVaults.Items(i).SubItems(4).Text, OwningShareName, CompareMethod.Text) <> 0) Then
                                    If InStr(1, LV_EnlistedVaults.Items(i).SubItems(4).Text, "Transfer Pending", CompareMethod.Text) > 0 Or InStr(1, OwningShareName, "Transfer Pending", CompareMethod.Text) > 0 Then
                                        LV_EnlistedVaults.Items(i).ForeColor = Color.Green
                                        LV_EnlistedVaults.Items(i).ToolTipText = My.Resources.ALLALIOCollaborationStatusResources.Transfer_ownership_is_pending
                                    Else
                                        LV_EnlistedVaults.Items(i).ForeColor = Color.Green
                                        LV_EnlistedVaults.Items(i).ToolTipText = String.Format(My.Resources.ALLALIOCollaborationStatusResources.STR_Owner_must_be, OwningShareName)
                                    End If
                                Else
                                    LV_EnlistedVaults.Items(i).ToolTipText = ""
                                End If
                            End If
                            If UBound(vRes) > 7 Then
                                ' Only the last segment of the path after "\" is appended. For
                                ' example, "Docs\Sub\file.ext" on SiteB gives "SiteB/file.ext",
                                ' which the split at the top of this method turns back into
                                ' "SiteB".
                                If vRes(8) = "" Then
                                    LV_EnlistedVaults.Items(i).Text = rmtShare
                                Else
                                    LV_EnlistedVaults.Items(i).Text = rmtShare & "/" & Split(vRes(8), "\")(UBound(Split(vRes(8), "\")))
                                End If
                            End If


                            If UBound(vRes) > 8 Then
                                ' A Double is read as an OLE Automation date and any other value
                                ' goes through CDate. ToLocalTime then converts the value and "G"
                                ' formats it as a general date and time.
                                If TypeOf vRes(9) Is Double Then
                                    LV_EnlistedVaults.Items(i).SubItems(5).Text = DateTime.FromOADate(CDbl(vRes(9))).ToLocalTime.ToString("G")
                                Else
                                    LV_EnlistedVaults.Items(i).SubItems(5).Text = CDate(vRes(9)).ToLocalTime.ToString("G")
                                End If
                            Else
                                LV_EnlistedVaults.Items(i).SubItems(5).Text = My.Resources.ALLALIOCollaborationStatusResources.Unknown
                            End If
                        Else
                            ' Error statuses count as locked in Shown's tally.
                            IsLockedByALLALIO = True
                            'check whether the owning vault is standalone
                            If StrComp(rmtShare, OwningShareName, CompareMethod.Text) = 0 Then
                                LV_EnlistedVaults.Items(i).ForeColor = Color.Green
                                AddRemark(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Owning_vault_doesnot_have, OwningShareName))
                                'disable functions
                                btnTransferOwnership.Enabled = False
                                'upgrading from a standalone trunk
                                btnGetLatestRevision.Enabled = False
                            ElseIf (vRes(2).Equals("Document not found")) AndAlso Not tableLastTransferDate.IsInLastTransferDate(ExtensionHost, rmtShare, ExtensionHost.ScriptObjects.Document.ID) Then
                                If Not BooleanWithNull(GetDocumentProperty("Custom.ALLALIODisableSync")) Then
                                    AddRemark(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Remark_WaitingFirstTimeSync, rmtShare), False)
                                Else
                                    AddRemark("Synchronization has been disabled for the document", False)
                                End If
                            End If
                        End If
                    Else
                        ' A non-array reply is shown as status text. The share is added to
                        ' m_NotAvailableShares once, so later updates skip it, and the Refresh
                        ' button is shown.
                        LV_EnlistedVaults.Items(i).SubItems(1).Text = ""
                        LV_EnlistedVaults.Items(i).SubItems(2).Text = vRes.ToString
                        LV_EnlistedVaults.Items(i).SubItems(3).Text = ""
                        LV_EnlistedVaults.Refresh()
                        If Not ThereIsInTheListOfShares(m_NotAvailableShares, rmtShare) Then
                            m_NotAvailableShares &= rmtShare & ";"
                            btnRefresh.Visible = True
                        End If
                        IsLockedByALLALIO = True

                    End If
                End If
            End If
        Catch ex As Exception
            ' On any exception the row shows the error text. IsLockedByALLALIO keeps whatever value it
            ' had when the exception occurred.
            LV_EnlistedVaults.Items(i).SubItems(1).Text = ""
            ' Err.Description holds the caught exception's message, so the row shows what went
            ' wrong.
            LV_EnlistedVaults.Items(i).SubItems(2).Text = Err.Description
            LV_EnlistedVaults.Items(i).SubItems(3).Text = ""
            LV_EnlistedVaults.Refresh()
        End Try
    End Sub

    Private Function CheckPPStatus(ByVal statusText As String, ByVal ShareName As String) As String
        ' Only these three exact, case-sensitive English statuses are replaced with resource
        ' texts. Any other text is returned unchanged.
        If statusText.Equals("Unlocked") Then
            statusText = My.Resources.ALLALIOCollaborationStatusResources.Status_Unlocked
        ElseIf statusText.Equals("Locked by Meridian Integration") Then
            statusText = My.Resources.ALLALIOCollaborationStatusResources.Status_LockedByMeridianIntegration
        ElseIf statusText.Equals("Document not found") Then
            statusText = My.Resources.ALLALIOCollaborationStatusResources.Status_DocumentNotFound
        End If

        Return statusText

    End Function

    Private Sub btnClaimOwnership_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClaimOwnership.Click
        ' The default request functions go straight to the owner. They are replaced by the hub
        ' variants when the request is routed through the hub.
        Dim AllalioRequestOwnershipFunction As String = scriptfunction.REQUEST_OWNER
        Dim AllalioRequestOwnershipFunction_S2S As String = scriptfunction.REQUEST_OWNER_S2S

        Try
            Dim strLockID As String

            Dim sVaultName As String
            Dim strLocalVaultShareName As String 'short

            Dim rmtShare As String
            Dim sRootUrl As String
            Dim bIsOffline As Boolean


            strLockID = GetLockID()


            ' An empty lock, or one without the "$ALLALIO\" prefix (such as a plain user lock), is
            ' treated here as local ownership, and nothing is requested.
            If strLockID.Length = 0 Or Not strLockID.StartsWith("$ALLALIO\") Then
                MsgBox(My.Resources.ALLALIOCollaborationStatusResources.The_document_is_owned_locally)
                Exit Sub
            End If

            ' A lock ending in ":Transfer Pending" cannot be claimed. The suffix is stripped only
            ' for the message, so "$ALLALIO\SiteB:Transfer Pending" reports SiteB.
            Dim TransferPending As String = ":Transfer Pending"

            rmtShare = strLockID.Replace("$ALLALIO\", "")

            If rmtShare.EndsWith(TransferPending, StringComparison.OrdinalIgnoreCase) Then
                ' The text ":Transfer Pending" is 17 characters long, so "SiteB:Transfer Pending"
                ' (22 characters) becomes Remove(5), which is "SiteB".
                rmtShare = rmtShare.Remove(rmtShare.Length - TransferPending.Length)
                MsgBox(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Pending_ownership_transfer, rmtShare))
                Exit Sub
            End If
            strLocalVaultShareName = LocalVaultShareName()


            sRootUrl = String.Empty


            Dim transferWithinHubAndSpokes As Boolean = False
            Dim TransferToHubOffline As Boolean = False


            Dim starData As New StarInfo(ExtensionHost)
            ' On a spoke with the DesignH bit set in StarMode, an owner other than the hub is
            ' reached through the hub, and the owner's own URL is not consulted. The bit test is
            ' (StarMode And DesignH) = DesignH.
            If starData.Config.Equals(Star.Spoke) AndAlso (starData.StarMode And StarModeType.DesignH) = StarModeType.DesignH AndAlso Not String.Equals(starData.HubShareName, rmtShare, StringComparison.InvariantCultureIgnoreCase) Then
                transferWithinHubAndSpokes = True
            Else
                sRootUrl = CStr(GetShareParameter(rmtShare, "RootURL"))
                ' Nothing from GetShareParameter, from a missing host or a failed lookup, counts
                ' as an unknown share. A share absent from the table yields "" instead, which
                ' IsOffLineShare treats as offline.
                If sRootUrl Is Nothing Then
                    Throw New ApplicationException(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Is_an_unknown_share, rmtShare, vbNewLine))
                Else
                    bIsOffline = IsOffLineShare(sRootUrl)
                End If
            End If


            ' Routing through the hub replaces rmtShare with the hub and switches to the hub
            ' script functions. An offline hub is an error. An offline owner on a site that is not
            ' a spoke is also an error.
            If transferWithinHubAndSpokes Or (bIsOffline AndAlso starData.Config.Equals(Star.Spoke)) Then
                rmtShare = starData.HubShareName
                sRootUrl = CStr(GetShareParameter(rmtShare, "RootURL"))
                If IsOffLineShare(sRootUrl) Then
                    Throw New ApplicationException(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Is_an_offline_share, rmtShare, vbNewLine))
                Else
                    AllalioRequestOwnershipFunction = scriptfunction.REQUEST_OWNER_HUB
                    AllalioRequestOwnershipFunction_S2S = scriptfunction.REQUEST_OWNER_S2SHub
                End If
            ElseIf bIsOffline Then
                Throw New ApplicationException(String.Format(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Is_an_offline_share, rmtShare, vbNewLine)))
            End If


            Dim sUserName As String
            Dim sPassword As String
            Dim sGlobalID As String

            ' Credentials and vault name are read for rmtShare after any hub substitution, so a
            ' routed request authenticates against the hub.
            sUserName = CStr(GetShareParameter(rmtShare, "UserName"))
            sPassword = PlainTextPassword(CStr(GetShareParameter(rmtShare, "UserPassword")))
            sVaultName = CStr(GetShareParameter(rmtShare, "VaultName"))

            sGlobalID = GetDocumentGlobalID()

            Dim sEMail As String
            Dim sName As String
            Dim sMessageText As String

            sEMail = ExtensionHost.ScriptObjects.User.EmailAddress
            sName = ExtensionHost.ScriptObjects.User.Name & "(" & ExtensionHost.ScriptObjects.User.FullName & ")"
            ' The message includes the local time from Now, as well as the user's name and full
            ' name.
            sMessageText = String.Format(My.Resources.ALLALIOCollaborationStatusResources.STR_User_at_site_requested_ownership, sName, LocalVaultShareName(), rmtShare, Now)

            Dim sWorkAreaID As String = Nothing
            ' Portal shares skip the work-area lookup, so sWorkAreaID stays Nothing.
            Dim portaldoc As Boolean = tableALLALIOShares.IsPortalShare(ExtensionHost, rmtShare)
            If Not portaldoc Then
                Dim svresid As Object = Nothing
                If Not CallRemoteWpIDEx(rmtShare, sGlobalID, svresid) Then
                    svresid = CallRemote(ExtensionHost, sRootUrl, sVaultName, sUserName, sPassword, "", 0, "ALLALIODocumentWpID", sGlobalID)
                End If
                ' Only a non-empty string counts. It is kept and appended to the vault name for
                ' CallRemote, so a vault "Vault" with work-area ID "42" becomes
                ' "Vault&workarea=42".
                If TypeOf (svresid) Is String And Len(svresid) <> 0 Then


                    sWorkAreaID = svresid
                    sVaultName &= "&workarea=" & sWorkAreaID
                End If

            End If


            'SHOW A DIALOG HERE
            Dim cod As New frmClaimOwnership
            ' The dialog's radio buttons start from the last choice made in this page instance.
            If m_bNoRefs Then
                cod.rbtnStandaloneDocument.Checked = True
            Else
                cod.rbtnWholeAssy.Checked = True
            End If

            Dim goClaimOwnership As Boolean = False

            ' Non-portal shares show the dialog, and the outcome is taken from cod.OK. Portal
            ' shares are forced to standalone and proceed without a dialog.
            If Not portaldoc Then
                If cod.ShowDialog(Me) = DialogResult.OK Then
                    goClaimOwnership = cod.OK
                End If

                goClaimOwnership = cod.OK
            Else
                cod.rbtnStandaloneDocument.Checked = True
                goClaimOwnership = True
            End If


            If goClaimOwnership Then
                ' The confirmed choice is stored for the next dialog.
                m_bNoRefs = cod.rbtnStandaloneDocument.Checked
                Dim collaborationList As String = strLocalVaultShareName
                ' The list sent is "local;user" for non-portal shares, for example "SiteA;user1",
                ' and just the local share for portal shares.
                If Not tableALLALIOShares.IsPortalShare(ExtensionHost, rmtShare) Then
                    collaborationList = String.Format("{0};{1}", strLocalVaultShareName, ExtensionHost.ScriptObjects.User.Name)
                End If
                Dim reply As Object = Nothing

                ' The script route is tried first. The fallback CallRemote sends {list, e-mail,
                ' text, work area, no-refs} together with the global ID.
                If Not CallRemoteOwnershipEx(AllalioRequestOwnershipFunction_S2S, rmtShare, collaborationList, sGlobalID, sWorkAreaID, sEMail, sMessageText, m_bNoRefs, reply) Then
                    reply = CallRemote(ExtensionHost, sRootUrl, sVaultName, sUserName, sPassword, sGlobalID, 1, AllalioRequestOwnershipFunction, _
                            New Object() {collaborationList, sEMail, sMessageText, sWorkAreaID, m_bNoRefs})
                End If

                Dim Caption As String = My.Resources.ALLALIOCollaborationStatusResources.CAPTION_Claim_ownership
                ' An array reply shows its first element, any other non-Nothing reply is shown as
                ' it is, and Nothing shows the request-failed text.
                If Not reply Is Nothing And IsArray(reply) Then
                    MsgBox(reply(0), , Caption)
                ElseIf Not reply Is Nothing Then
                    MsgBox(reply, , Caption)
                Else
                    MsgBox(My.Resources.ALLALIOCollaborationStatusResources.Error_on_attempt_to_request_ownership, MsgBoxStyle.Exclamation, Caption)
                End If

            End If


        Catch ex As Exception
            ' Routing errors raised above as ApplicationException also end up here and are shown
            ' with their full text.
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub TestRemoteCallExceptions()
        ' Runs CallRemote checks in a fixed order. Most raise ApplicationException when the
        ' expected outcome does not occur, and because nothing is caught here the sequence stops
        ' at the first such failure.
        TestServerCannotBeContacted()
        TestServerExistsButThereIsNoMeridian()
        TestWrongCredentials()
        TestVaultNotPublished()
        TestCorrectScriptFunction()
        TestScriptFunctionNotDefined()
        TestScriptFunctionExecutionError()
        TestScriptFunctionPerformance()
    End Sub

    Private Sub TestServerCannotBeContacted()
        Dim sRootUrl As String
        Dim vRes As Object
        ' Passes only when CallRemote to an unreachable server throws FileNotFoundException with
        ' no FileName. A FileName, or a normal return, raises ApplicationException. Other
        ' exceptions propagate.
        Try
            sRootUrl = "http://unreachable.example/Meridian"
            vRes = ExtensionHost.ScriptObjects.Document.CallRemote(sRootUrl, "TESTDOMAIN\testuser", "wrongpassword", "TestVault", "notDefinedExpression")
        Catch ex As System.IO.FileNotFoundException
            If ex.FileName Is Nothing Then
                'OK
            Else
                Throw New ApplicationException("Wrong server address was not caught!")
            End If
            Exit Sub
        End Try
        Throw New ApplicationException("Wrong server address was not caught! (2)")
    End Sub

    Private Sub TestServerExistsButThereIsNoMeridian()
        Dim sRootUrl As String
        Dim vRes As Object

        ' Passes only when the host library's exception wraps a COMException with the expected
        ' source and error code. Anything else falls through to the ApplicationException at the
        ' end, or propagates.
        Try
            sRootUrl = "http://www.microsoft.com/Meridian"
            vRes = ExtensionHost.ScriptObjects.Document.CallRemote(sRootUrl, "TESTDOMAIN\testuser", "wrongpassword", "TestVault", "notDefinedExpression")

        Catch ex As InnoCielo.Meridian.MeridianException
            If TypeOf ex.InnerException Is Runtime.InteropServices.COMException Then
                Dim ex1 As Runtime.InteropServices.COMException = ex.InnerException
                If ex1.Source = "InnoCielo Upload/Download Control" AndAlso ex1.ErrorCode = -2147204716 Then
                    Return
                End If
            End If
        End Try
        Throw New ApplicationException("Server without Meridian was not caught! (2)")
    End Sub
    Private Sub TestScriptFunctionNotDefined()
        Dim vRes As Object = Nothing
        Dim sRootUrl As String
        ' Passes when calling an undefined function returns Nothing without throwing. Any
        ' exception is shown and rethrown.
        Try
            sRootUrl = "http://testserver.example/Meridian"
            vRes = ExtensionHost.ScriptObjects.Document.CallRemote(sRootUrl, "TESTDOMAIN\testuser", "YOUR_PASSWORD", "GCFdotNET", "notdefined")
        Catch ex As System.Exception
            MsgBox("unexpected Exception in TestScriptFunctionNotDefined: " & ex.ToString)
            Throw
        End Try
        If vRes IsNot Nothing Then Throw New ApplicationException("ScriptFunctionNotDefined was not caught! (2)")
    End Sub
    Private Sub TestVaultNotPublished()
        Dim sRootUrl As String
        Dim vRes As Object
        ' Passes only when the inner COMException carries ErrorCode &H80004005 together with the
        ' expected source.
        Try
            sRootUrl = "http://testserver.example/Meridian"
            vRes = ExtensionHost.ScriptObjects.Document.CallRemote(sRootUrl, "TESTDOMAIN\testuser", "YOUR_PASSWORD", "_GCFdotNET", "notDefinedExpression")

        Catch ex As InnoCielo.Meridian.MeridianException
            If TypeOf ex.InnerException Is Runtime.InteropServices.COMException Then
                Dim ex1 As Runtime.InteropServices.COMException = ex.InnerException
                If ex1.ErrorCode = &H80004005 And ex1.Source = "InnoCielo WebAccess" Then
                    Return ' vault not published
                End If
            End If
        End Try
        Throw New ApplicationException("VaultNotPublished was not caught! (2)")
    End Sub

    Private Sub TestWrongCredentials()
        Dim sRootUrl As String
        Dim vRes As Object

        sRootUrl = "http://testserver.example/Meridian"
        ' Any exception counts as a pass and is shown. A normal return fails the check.
        Try
            vRes = ExtensionHost.ScriptObjects.Document.CallRemote(sRootUrl, "TESTDOMAIN\testuser", "wrongpassword", "GCFdotNET", "notDefinedExpression")
        Catch ex As System.Exception
            MsgBox("Exception in TestWrongCredentials: " & ex.ToString)
            Exit Sub
        End Try
        Throw New ApplicationException("TestWrongCredentials was not caught! (2)")
    End Sub


    Private Sub GetRemoteDimstonString()
        Dim sRootUrl As String
        Dim vRes As Object

        sRootUrl = "http://testserver.example/Meridian"
        ' Calls TestFunction remotely and discards the result. It serves as the unit of work for
        ' timing.
        vRes = ExtensionHost.ScriptObjects.Document.CallRemote(sRootUrl, "TESTDOMAIN\testuser", "YOUR_PASSWORD", "GCFdotNET", "TestFunction")

    End Sub
    Private Sub GetLocalDimstonString()
        Dim vRes As Object

        ' Evaluates the same TestFunction locally, for comparison with the remote timing.
        vRes = ExtensionHost.ScriptObjects.EvaluateScriptExpression("TestFunction")

    End Sub

    Private Function CalculateTimeOfRemoteCall() As Double
        Dim D0 As Double
        Dim i As Long
        ' Timer counts seconds since midnight. Elapsed seconds divided by 100 calls and multiplied
        ' by 1000 gives milliseconds per call, so 2.5 s gives 25 ms.
        D0 = DateAndTime.Timer
        For i = 1 To 100
            GetRemoteDimstonString()
        Next
        Return (DateAndTime.Timer - D0) / 100 * 1000
    End Function
    Private Function CalculateTimeOfLocalCall() As Double
        Dim D0 As Double
        Dim i As Long
        ' 1000 local calls. Dividing by 1000 and multiplying by 1000 leaves the elapsed seconds as
        ' milliseconds per call, so 0.8 s gives 0.8 ms.
        D0 = DateAndTime.Timer
        For i = 1 To 1000
            GetLocalDimstonString()
        Next
        Return (DateAndTime.Timer - D0) / 1000 * 1000

    End Function

    Private Sub TestScriptFunctionPerformance()
        Dim dblRemote As Double
        Dim dblLocal As Double
        ' Reports both averages. Exceptions are shown and not rethrown.
        Try
            dblRemote = CalculateTimeOfRemoteCall()
            dblLocal = CalculateTimeOfLocalCall()
            MsgBox("Remote = " + dblRemote.ToString + " msec / Local =" + dblLocal.ToString)
        Catch ex As System.Exception
            MsgBox("unexpected Exception in TestScriptFunctionPerformance: " & ex.ToString)
        End Try
    End Sub
    Private Sub TestCorrectScriptFunction()
        Dim vRes As Object = Nothing
        Dim sRootUrl As String
        Try
            sRootUrl = "http://testserver.example/Meridian"
            ' The TestFunction reply is read, but its value does not affect the outcome.
            vRes = ExtensionHost.ScriptObjects.Document.CallRemote(sRootUrl, "TESTDOMAIN\testuser", "YOUR_PASSWORD", "GCFdotNET", "TestFunction")
            If Not vRes Is Nothing Then
                If vRes <> "Hello Tester!" Then
                End If
            End If

            Dim vvArg(2) As Object
            vvArg(0) = "first"
            vvArg(1) = 2
            vvArg(2) = 3.0
            ' The same three arguments go to ArrayXYZ remotely and, further down, through local
            ' evaluation. The results are compared only when both are three-element arrays that
            ' start with a string.
            vRes = ExtensionHost.ScriptObjects.Document.CallRemote(sRootUrl, "TESTDOMAIN\testuser", "YOUR_PASSWORD", "GCFdotNET", "ArrayXYZ", vvArg)

            If Not vRes Is Nothing Then
                If IsArray(vRes) Then
                    Dim a2 As Array
                    a2 = vRes
                    If a2.GetLength(0) <> 3 Then
                    ElseIf TypeOf a2(0) Is String Then

                        Dim vvRes As Object = ExtensionHost.ScriptObjects.EvaluateScriptExpression("ArrayXYZ", vvArg)
                        If Not vvRes Is Nothing Then
                            If IsArray(vvRes) Then
                                Dim vvvRes As Array
                                vvvRes = vvRes
                                If vvvRes.GetLength(0) <> 3 Then
                                ElseIf TypeOf vvvRes(0) Is String Then
                                    ' The non-short-circuit And compares all three elements before
                                    ' the result is reported.
                                    If a2(0) = vvvRes(0) And a2(1) = vvvRes(1) And a2(2) = vvvRes(2) Then
                                        MsgBox("eval script IS equal to remote call ! Cool!")
                                    Else
                                        MsgBox("evalscript not equal to remote call !!!!!!!!!!!")
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If
            End If
        Catch ex As System.Exception
            MsgBox("unexpected Exception in TestCorrectScriptFunction: " & ex.ToString)
            ' Any exception is shown and then wrapped in an ApplicationException, which stops the
            ' sequence.
            Throw New ApplicationException("TestCorrectScriptFunction error was not caught! (2)", ex)
        End Try
    End Sub
    Private Sub TestScriptFunctionExecutionError()
        Dim vRes As Object = Nothing
        Dim sRootUrl As String
        Try
            sRootUrl = "http://testserver.example/Meridian"
            Dim vvArg(1) As Object
            vvArg(0) = "2"
            vvArg(1) = 0.0
            ' Calls DivideXbyY with a divisor of 0.0. Only an exception counts as a pass, and a
            ' normal return fails.
            vRes = ExtensionHost.ScriptObjects.Document.CallRemote(sRootUrl, "TESTDOMAIN\testuser", "YOUR_PASSWORD", "GCFdotNET", "DivideXbyY", vvArg)
            If Not vRes Is Nothing Then
                If IsArray(vRes) Then
                    Dim a2 As Array
                    a2 = vRes
                    If a2.GetLength(0) <> 3 Then
                    ElseIf TypeOf a2(0) Is String Then
                    End If
                End If
            End If
        Catch ex As System.Exception
            MsgBox("expected Exception in TestScriptFunctionExecutionError: " & ex.ToString)
            Exit Sub
        End Try
        Throw New ApplicationException("An expected Exception was not caught in TestScriptFunctionExecutionError!")
    End Sub
    ''' <summary>
    ''' Lists every share in ALLALIOShares except the local one. Column 0 of each row is the share name,
    ''' rows run along dimension 2, and the result ends with ";".
    ''' </summary>
    Private Function GetListOfForeignVaults() As String
        Dim sList As String
        Dim i As Integer

        Dim Shares As Array
        Dim sOwningShare As String

        sList = ""

        sOwningShare = LocalVaultShareName()

        ' GetValues without a filter returns the whole table. The comparison below ignores case.
        Shares = ExtensionHost.ScriptObjects.Vault.Table("ALLALIOShares").GetValues()

        For i = LBound(Shares, 2) To UBound(Shares, 2)
            If StrComp(Shares(0, i), sOwningShare, CompareMethod.Text) <> 0 Then
                sList = sList & Shares(0, i) & ";"
            End If
        Next

        Return sList
    End Function

    Private Function GetListOfForeignVaults(ByVal strShares As String) As String

        ' Reads the local share name directly from the table helper, not from the
        ' m_strThisVaultShareName cache.
        Dim strThisShareName As String = tableThisVaultShareName.GetThisVaultShareName(ExtensionHost)
        Dim sb As New Text.StringBuilder


        Dim shares() As String = Split(strShares, ";")
        For Each aShare As String In shares
            ' Empty entries and the local share (case ignored) are dropped, and the kept names are
            ' trimmed. On SiteA, "SiteA;SiteB;;" gives "SiteB;".
            If Not String.IsNullOrEmpty(aShare) AndAlso String.Compare(aShare, strThisShareName, True) <> 0 Then
                sb.Append(Trim(aShare)) : sb.Append(";")
            End If
        Next

        Return sb.ToString
    End Function

    Private Sub EnlistSite(ByVal VaultToEnlist As String, ByVal bImmediately As Boolean, ByVal bTransferOwnership As Boolean, ByVal EMailAddress As String, ByVal EMailText As String, ByVal info As Object)
        Dim sList As String

        ' The current list is read once and extended in memory. It is written back only by
        ' SetALLALIOCollaboratingShares or passed on to TransferOwnershipScheduled.
        sList = GetCollaboratingSharesAsString()

        ' A trailing ";" is added before the membership test, as the list helpers use that form.
        If sList.Length > 0 And Not sList.EndsWith(";") Then sList &= ";"

        ' A share that is already enlisted produces only a message. No record is created and no
        ' list changes.
        If ThereIsInTheListOfShares(sList, VaultToEnlist) Then
            MsgBox(String.Format(My.Resources.ALLALIOCollaborationStatusResources.STR_Vault_is_already_enlisted, VaultToEnlist))
            Exit Sub
        End If
        ' The target and the local share are both added, so enlisting SiteB from SiteA on an empty
        ' list gives "SiteA;SiteB" after sorting.
        sList = AppendToTheListOfShares(sList, VaultToEnlist)
        'add locals to the collaboration list automatically
        Dim LocalVaultShare As String = LocalVaultShareName()
        If Not ThereIsInTheListOfShares(sList, LocalVaultShare) Then
            sList = AppendToTheListOfShares(sList, LocalVaultShare)

        End If
        sList = SortDelimitedString(sList)


        'this extract private info from Sharepoint portal. it is expected only for those doc that will be transferred to sharepoint
        Dim portalContent As String = String.Empty
        Dim publishedVault As String = String.Empty
        ' For portal shares, WorkWebPortal returns the published vault and fills portalContent. On
        ' a portal exception the user decides: No raises a message-less ALLALIOException, which
        ' btnEnlistSite_Click ends silently, and Yes continues with empty values.
        If tableALLALIOShares.IsPortalShare(ExtensionHost, VaultToEnlist) Then
            Try
                publishedVault = WorkWebPortal(ExtensionHost, VaultToEnlist, portalContent)
            Catch ex As ALLALIOProjectPortalException
                If MessageBox.Show(String.Format(My.Resources.ALLALIOCollaborationStatusResources.STR_You_have_selected_PP & vbNewLine & My.Resources.ALLALIOCollaborationStatusResources.You_have_selected_PP_2, ex.Message), My.Resources.ALLALIOCollaborationStatusResources.CAPTION_Enlist_Share, MessageBoxButtons.YesNo, MessageBoxIcon.Warning,
                    MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Throw New ALLALIOException
                End If
            End Try

        End If

        ' When ownership is being transferred, the property is not written here; the new list is
        ' passed to TransferOwnershipScheduled instead.
        If Not bTransferOwnership Then
            SetALLALIOCollaboratingShares(sList)
        End If
        UnlockFromLWS()

        ' The record flags ownership transfer, is deferred when not immediate (Not bImmediately),
        ' and carries portalContent in the subclient text slot.
        tableTransfers.AddRecordToCreateBriefcase(Me.ExtensionHost, Me.ExtensionHost.ScriptObjects.Document.ID, VaultToEnlist, bTransferOwnership, Not bImmediately, True, EMailAddress, EMailText, portalContent, ExtensionHost.Repository.ServerTime, False)

        If bTransferOwnership Then
            'here we should set transfer address
            setVaultArgumentWebInfo(ExtensionHost, publishedVault)
            ' The vault web info is set to the published vault only for the duration of this call,
            ' then cleared to "".
            TransferOwnershipScheduled(ExtensionHost, VaultToEnlist, True, LocalVaultShare, sList, True)
            setVaultArgumentWebInfo(ExtensionHost, "")
        End If


        'DO NOT call DataInitialize here. don't - it destroys everything. instead, call PopulateEnlisted.

        Call PopulateEnlisted()
    End Sub

    Private Sub SetALLALIOCollaboratingShares(ByVal shares As String)
        ' Writes the shares property through a cloned repository and commits. Both EnlistSite and
        ' the spoke path in btnEnlistSite_Click use it.
        Using wpRep As BCRepository = ExtensionHost.Repository.Clone()
            Using fso As BCDocument = wpRep.GetFSObject(ExtensionHost.ScriptObjects.Document.ID)
                wpRep.SavePropertyValue(fso, "Custom.ALLALIOCollaboratingShares", shares)
            End Using
            wpRep.Commit()
        End Using
    End Sub

    Private Sub btnEnlistSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnlistSite.Click
        Try
            Dim sList As String
            Dim frmEV As frmEnlistVault


            sList = String.Empty
            ' If the parent folder defines collaborating shares, they limit the candidates for
            ' every object below it. Otherwise the candidates are all shares in the table except
            ' the local one.
            Dim collab As String = GetParentFolderAllalioProperties(ExtensionHost).collabshares


            'application level filtering
            'If there is any collaborating share in the parent folder, it's  
            'applied whatever the current object is.
            If String.IsNullOrEmpty(collab) Then
                sList = GetListOfForeignVaults()
            Else
                sList = GetListOfForeignVaults(collab)
            End If

            If sList.Length > 0 Then 'LoadEnlistVault

                If Not sList.EndsWith(";") Then sList &= ";"

                'remove already enlisted  vaults from the enlist VAult list
                Dim collaboratingShares() As String = GetCollaboratingShares()


                ' Shares already enlisted are removed from the candidates. Empty entries from
                ' GetCollaboratingShares are skipped by their length.
                For Each aShare As String In collaboratingShares
                    If aShare.Length > 0 AndAlso ThereIsInTheListOfShares(sList, aShare) Then
                        sList = RemoveFromTheListOfShares(sList, aShare)
                    End If
                Next

                ' If every candidate is already enlisted, no dialog appears and no refresh
                ' happens.
                If sList.Length > 0 Then
                    frmEV = New frmEnlistVault
                    frmEV.SetShareNames(sList)
                    frmEV.SetDesigner(Me.ExtensionHost)

                    frmEV.CheckSpShare(frmEV.cmbVaultToEnlist.Text, True)
                    ' The transfer-ownership option is disabled unless a bit of the same &H421
                    ' mask that ReadOnlyChanged uses for checkedOut is set.
                    If (ExtensionHost.ScriptObjects.Document.WorkFlowState And &H421) = 0 Then
                        frmEV.chkTransferOwnership.Checked = False
                        frmEV.chkTransferOwnership.Enabled = False
                    End If
                    frmEV.ShowDialog(Me)
                    If frmEV.OK Then
                        Dim strShareAddObj As Object
                        Dim sShare As String
                        strShareAddObj = Nothing
                        sShare = frmEV.cmbVaultToEnlist.Text


                        ' For portal shares, the dialog's SpInfo is passed on as the info
                        ' argument.
                        If tableALLALIOShares.IsPortalShare(ExtensionHost, sShare) Then
                            strShareAddObj = frmEV.SpInfo
                        End If


                        Dim alreadyThere As String = GetCollaboratingSharesAsString()
                        ' firstOne records whether the list was empty before this enlistment. It
                        ' decides which path the spoke branch takes.
                        Dim firstOne As Boolean = String.IsNullOrEmpty(alreadyThere)

                        Dim bi As StarInfo = New StarInfo(ExtensionHost)
                        ' Sites without a star setup, and hubs, enlist the chosen share directly.
                        If bi.Config.Equals(Star.NoStar) Or bi.Config.Equals(Star.Hub) Then
                            EnlistSite(sShare, frmEV.radImmediately.Checked, frmEV.chkTransferOwnership.Checked, frmEV.txtEMail.Text, frmEV.txtNotificationText.Text, strShareAddObj)


                        ElseIf bi.Config.Equals(Star.Spoke) AndAlso Not String.Equals(sShare, bi.HubShareName, StringComparison.InvariantCultureIgnoreCase) Then
                            ' A spoke enlisting a share other than its hub writes that share into
                            ' the property, but sends the actual transfer to the hub. For example,
                            ' spoke SiteS with hub SiteH and an empty list, enlisting SiteT,
                            ' stores SiteT; EnlistSite(SiteH) then adds SiteH and SiteS. Later
                            ' enlistments only initiate a transfer to the hub.
                            alreadyThere = MergeDelimitedStrings1(alreadyThere, sShare)
                            SetALLALIOCollaboratingShares(alreadyThere)

                            If firstOne Then
                                EnlistSite(bi.HubShareName, frmEV.radImmediately.Checked, frmEV.chkTransferOwnership.Checked, frmEV.txtEMail.Text, frmEV.txtNotificationText.Text, strShareAddObj)
                            Else
                                'transfer pending, just initiate
                                With ExtensionHost.ScriptObjects.Document
                                    tableTransfers.InitiateTransfer(ExtensionHost, .ID, bi.HubShareName, False, False, False, "", "", .FileName, "", "", "", "")
                                End With

                            End If
                        ElseIf bi.Config.Equals(Star.Spoke) AndAlso String.Equals(sShare, bi.HubShareName, StringComparison.InvariantCultureIgnoreCase) Then
                            ' A spoke enlisting its own hub takes the direct path.
                            EnlistSite(bi.HubShareName, frmEV.radImmediately.Checked, frmEV.chkTransferOwnership.Checked, frmEV.txtEMail.Text, frmEV.txtNotificationText.Text, strShareAddObj)
                        End If
                    End If

                    ' The designer is detached whether or not the user confirmed, and the view is
                    ' then refreshed.
                    frmEV.SetDesigner(Nothing)
                    frmEV = Nothing


                    'DO NOT call DataInitialize here. don't - it destroys everything. instead, call PopulateEnlisted.

                    RefreshCurrentDocument()
                End If

            End If

        Catch ex As ALLALIOTableNotDefinedException
            MessageBox.Show(ex.Message, My.Resources.ALLALIOCollaborationStatusResources.CAPTION_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As ALLALIOTableAccessDeniedException
            MessageBox.Show(ex.Message, My.Resources.ALLALIOCollaborationStatusResources.CAPTION_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As ALLALIOException
            ' An ALLALIOException with an empty message, such as the one raised when the portal
            ' warning is declined, ends the action without a message box.
            If Not String.IsNullOrEmpty(ex.Message) Then MessageBox.Show(ex.Message, My.Resources.ALLALIOCollaborationStatusResources.CAPTION_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(My.Resources.ALLALIOCollaborationStatusResources.Enlist_site_error & " " & ex.ToString)
        End Try
    End Sub

    Private Sub CollaborationStatusPage_Shown(ByVal sender As System.Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.PageShowEventArgs) Handles MyBase.Shown
        ' Shown queries remote shares only when the vault has no Moment value.
        If Not Me.ExtensionHost.ScriptObjects.Vault.Moment.HasValue Then
            Dim owningShareName As String
            Dim Item As ListViewItem
            Dim IsLockedByALLALIO As Boolean

            owningShareName = GetOwningShareName()
            lblRemarks.Text = ""
            ' Remarks and the administrator flag start fresh on each showing, before any row adds
            ' to them.
            m_InformAdministrator = False

            Dim TotalShares As Integer = 0
            Dim LockedByAnotherUser As Integer = 0
            Dim bMustSendAnyway As Boolean = False

            ' Rows are queried one at a time on the UI thread, and each may block on a remote
            ' call. Rows whose status column reads "Offline share" are left out of the counts.
            For Each Item In LV_EnlistedVaults.Items
                UpdateStatus(Item.Index, owningShareName, IsLockedByALLALIO, bMustSendAnyway)
                If Not Item.SubItems(2).Text = "Offline share" Then
                    TotalShares += 1
                    If bMustSendAnyway Then
                        bMustSendAnyway = True
                    End If
                    If IsLockedByALLALIO Then
                        LockedByAnotherUser += 1
                    End If
                End If
            Next
            ' With 4 counted shares, 2 locked is editable (2 < 3). 3 locked adds no remark. 4
            ' locked adds the "locked on all sites" remark only when bMustSendAnyway is set.
            If TotalShares > 0 Then
                If LockedByAnotherUser < TotalShares - 1 Then
                    AddRemark(My.Resources.ALLALIOCollaborationStatusResources.This_document_is_editable)
                ElseIf LockedByAnotherUser = TotalShares Then
                    If bMustSendAnyway Then
                        AddRemark(My.Resources.ALLALIOCollaborationStatusResources.This_document_is_locked_on_all_sites)
                    End If
                End If
            End If

            Dim documentId As String = ExtensionHost.ScriptObjects.Document.ID
            ' Looks up ALLALIOLastTransferDate rows for this document with InTransit True, taking
            ' the TargetShare and TransferDate columns. Each row adds one line with the date
            ' converted from UTC to local time.
            Dim values As Array = ExtensionHost.ScriptObjects.Vault.Table("ALLALIOLastTransferDate").GetValues(New String() {"DocumentID", "InTransit"}, New Object() {documentId, True}, New String() {"TargetShare", "TransferDate"})
            If values.Length > 0 Then
                Dim remark As String = My.Resources.ALLALIOCollaborationStatusResources.The_document_is_in_transit & " "
                For i As Integer = 0 To UBound(values, 2)
                    Dim date1 As Date = values(1, i) 'UTC date
                    remark += String.Format("to {0} since {1}", values(0, i), date1.ToLocalTime) & vbNewLine

                Next
                AddInformationalRemark(remark)
            End If

            ' Without remarks, a black placeholder is shown. If the administrator flag is set, the
            ' request to inform the administrator is appended and the text turns red.
            If Len(lblRemarks.Text) = 0 Then
                lblRemarks.Text = My.Resources.ALLALIOCollaborationStatusResources.No_remarks
                lblRemarks.ForeColor = Color.Black
            End If
            If m_InformAdministrator Then
                AddRemark(My.Resources.ALLALIOCollaborationStatusResources.Please_inform_your_administrator)
                lblRemarks.ForeColor = Color.Red

            End If

            ' The Refresh button is visible only while some shares are marked unavailable.
            btnRefresh.Visible = m_NotAvailableShares.Length > 0
        End If


    End Sub

    Private Sub btnDistributeNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDistributeNow.Click
        Try
            ' Any failure while distributing is shown with its full exception text.
            DistributeNow()
        Catch ex As Exception
            MessageBox.Show("Exception in DistributeNow: " & ex.ToString())
        End Try
    End Sub

    Private Sub DistributeNow()
        Dim vaultwithlock As String, collab As String
        ' The local workspace lock is released first, so the lock read next reflects only other
        ' holders.
        UnlockFromLWS()
        vaultwithlock = GetLockID()
        Dim strLocalVaultShareName As String
        strLocalVaultShareName = LocalVaultShareName()
        ' Any "$ALLALIO\" lock, a "$BRC\" briefcase lock and any other non-empty lock each stop
        ' the distribution with a message. Only an empty lock distributes.
        If vaultwithlock.StartsWith("$ALLALIO\", System.StringComparison.OrdinalIgnoreCase) Then
            MsgBox(String.Format(My.Resources.ALLALIOCollaborationStatusResources.The_document_is_owned_by, vaultwithlock.Replace("$ALLALIO\", "")))
        ElseIf vaultwithlock.StartsWith("$BRC\", System.StringComparison.OrdinalIgnoreCase) Then
            MsgBox(My.Resources.ALLALIOCollaborationStatusResources.The_document_is_locked_in_a_briefcase)

        ElseIf Len(vaultwithlock) > 0 Then
            MsgBox(String.Format(My.Resources.ALLALIOCollaborationStatusResources.The_document_is_being_worked_on_by, vaultwithlock))
        Else
            Dim dictionary As Specialized.StringDictionary
            dictionary = Me.GetCollaboratingSharesCollection()


            ' One record is created for each non-local collaborating share, passing True as the
            ' last argument, where transfer and enlist pass False. A single message then reports
            ' all of them.
            For Each collab In dictionary.Values
                'And not a local vault
                If Len(collab) > 0 AndAlso StrComp(collab, strLocalVaultShareName, CompareMethod.Text) <> 0 Then
                    Dim sPortalContent As String = ""
                    tableTransfers.AddRecordToCreateBriefcase(Me.ExtensionHost, GetCurrentObjectID(), collab, False, _
                                False, False, "", "", sPortalContent, _
                                ExtensionHost.Repository.ServerTime, True)
                End If
            Next
            MsgBox(My.Resources.ALLALIOCollaborationStatusResources.Transfer_initiated_for_all, , My.Resources.ALLALIOCollaborationStatusResources.CAPTION_Distribute_Now)
        End If
    End Sub

    Private Sub btnGetLatestRevision_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetLatestRevision.Click
        Try
            ' Errors, including routing ApplicationExceptions, are shown with their full text.
            GetLatestRevision()
        Catch ex As System.Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub


    Private Sub GetLatestRevision()
        ' The default request functions address the owner directly. They are swapped for the hub
        ' variants below when routing through the hub.
        Dim AllalioRequestToSendNotifyFunction As String = scriptfunction.REQUEST_SEND
        Dim AllalioRequestToSendNotifyFunction_S2S As String = scriptfunction.REQUEST_SEND_S2S
        Dim sRootUrl As String
        Dim rmtShare As String
        Dim sLockID As String


        Dim callArgument As Object

        Dim sShare As String

        Dim bIsOffline As Boolean


        sLockID = GetLockID()

        ' An empty lock, or one that is not an ALLALIO lock, is treated as local ownership, and
        ' nothing is requested.
        If sLockID.Length = 0 Or Not sLockID.StartsWith("$ALLALIO\", System.StringComparison.OrdinalIgnoreCase) Then
            MsgBox(My.Resources.ALLALIOCollaborationStatusResources.Already_owned_locally)
            Exit Sub
        End If

        sShare = LocalVaultShareName()

        rmtShare = sLockID.Replace("$ALLALIO\", "")

        sRootUrl = String.Empty
        Dim transferWithinHubAndSpokes As Boolean = False
        Dim bIsOfflineAndHasHub As Boolean = False


        Dim starData As New StarInfo(ExtensionHost)
        ' Same routing rules as btnClaimOwnership_Click: a DesignH spoke goes through the hub, an
        ' offline owner on a spoke also goes through the hub, and an offline hub or an offline
        ' owner elsewhere is an error.
        If starData.Config.Equals(Star.Spoke) AndAlso (starData.StarMode And StarModeType.DesignH) = StarModeType.DesignH AndAlso Not String.Equals(starData.HubShareName, rmtShare, StringComparison.InvariantCultureIgnoreCase) Then
            transferWithinHubAndSpokes = True
        Else
            sRootUrl = CStr(GetShareParameter(rmtShare, "RootURL"))
            If sRootUrl Is Nothing Then
                Throw New ApplicationException(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Is_an_unknown_share, rmtShare, vbNewLine))
            Else
                bIsOffline = IsOffLineShare(sRootUrl)
            End If
        End If
        If transferWithinHubAndSpokes Or (bIsOffline AndAlso starData.Config.Equals(Star.Spoke)) Then
            rmtShare = starData.HubShareName
            sRootUrl = CStr(GetShareParameter(rmtShare, "RootURL"))
            If IsOffLineShare(sRootUrl) Then
                Throw New ApplicationException(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Is_an_offline_share, rmtShare, vbNewLine))
            Else
                AllalioRequestToSendNotifyFunction = scriptfunction.REQUEST_SEND_HUB
                AllalioRequestToSendNotifyFunction_S2S = scriptfunction.REQUEST_SEND_S2SHub

            End If
        ElseIf bIsOffline Then
            Throw New ApplicationException(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Is_an_offline_share, rmtShare, vbNewLine))
        End If


        Dim userName As Object


        Dim vaultName As Object
        Dim password As String

        ' Credentials and vault name are read for rmtShare after any hub substitution.
        userName = GetShareParameter(rmtShare, "UserName")
        password = PlainTextPassword(CStr(GetShareParameter(rmtShare, "UserPassword")))
        vaultName = GetShareParameter(rmtShare, "VaultName")

        callArgument = GetDocumentProperty("AMDocumentPropertySet._GlobalID")
        ' A missing or empty global ID falls back to the object ID, the same rule as
        ' GetDocumentGlobalID.
        If callArgument Is Nothing Or callArgument = "" Then
            callArgument = GetCurrentObjectID()
        End If
        Dim globalID As String = callArgument

        Dim reply As Object = Nothing
        ' Gets the work-area ID through the script route or CallRemote. A non-empty ID is appended
        ' to the vault name as "&workarea=".
        If Not CallRemoteWpIDEx(rmtShare, globalID, reply) Then
            reply = CallRemote(ExtensionHost, sRootUrl, vaultName, userName, password, "", 0, "ALLALIODocumentWpID", globalID)
        End If


        If Not reply Is Nothing AndAlso CStr(reply).Length > 0 Then
            vaultName = vaultName & "&workarea=" & CStr(reply)

        End If
        ' wpid is Nothing when no work-area reply arrived, and it is still sent in the request.
        Dim wpid As String = reply

        ' The fallback call sends {local share, work area} together with the global ID. The script
        ' route receives the same values as separate parameters.
        callArgument = New Object() {sShare, wpid}

        If CallRemoteRequestToSendEx(AllalioRequestToSendNotifyFunction_S2S, rmtShare, sShare, wpid, reply) Then

        Else
            reply = CallRemote(ExtensionHost, sRootUrl, vaultName, userName, password, globalID, 1, AllalioRequestToSendNotifyFunction, callArgument)

        End If
        Dim Caption As String = My.Resources.ALLALIOCollaborationStatusResources.CAPTION_Get_Latest_Revision
        ' The reply is displayed as in the claim path: the first element of an array, the value
        ' itself otherwise, and an error text for Nothing.
        If Not reply Is Nothing And IsArray(reply) Then
            MsgBox(reply(0), , Caption)
        ElseIf Not reply Is Nothing Then
            MsgBox(reply, , Caption)
        Else
            MsgBox(My.Resources.ALLALIOCollaborationStatusResources.Error_on_attempt_to_get_latest_revision, MsgBoxStyle.Exclamation, Caption)
        End If

    End Sub

    Private Sub CollaborationStatusPage_VisibilityCheck(ByVal sender As Object, ByVal e1 As System.ComponentModel.CancelEventArgs) Handles MyBase.VisibilityCheck
        Try
            ''''''meridian check
            If ExtensionHost.ScriptObjects.Vault.WorkIsolationMode And Not ExtensionHost.Repository.RequireChangeThroughSubWP AndAlso IsInitialCopy(ExtensionHost) Then
                e1.Cancel = True

                Exit Sub
            End If
            ' If the availability script returns Nothing, collaboration counts as available. If it
            ' throws, the page is hidden.
            If Not Me.Script_ALLALIOAvailableForCollaboration() Then
                'ALLALIO is not available
                e1.Cancel = True


            ElseIf ExtensionHost.ScriptObjects.EvaluateScriptExpression("ALLALIOHideCollaborationStatus") Then
                ' A true result from ALLALIOHideCollaborationStatus also hides the page. That
                ' script is evaluated only when collaboration is available.
                e1.Cancel = True
            End If

        Catch ex As System.Exception
            ' After an error the page stays visible, because Cancel is not set.
            MessageBox.Show("An error occured in VisibilityCheck: " & ex.ToString, My.Resources.ALLALIOCollaborationStatusResources.CAPTION_COLLABORATION_STATUS, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Re-queries only the selected row. Its name is first removed from m_NotAvailableShares so
        ' that UpdateStatus contacts it again.
        If LV_EnlistedVaults.SelectedItems.Count > 0 Then
            Dim CurrentShareName As String = LV_EnlistedVaults.SelectedItems(0).Text
            If ThereIsInTheListOfShares(m_NotAvailableShares, CurrentShareName) Then
                m_NotAvailableShares = RemoveFromTheListOfShares(m_NotAvailableShares, CurrentShareName)
            End If
            btnRefresh.Visible = Len(m_NotAvailableShares) > 0
            Dim s As String
            Dim f As Boolean
            Dim bIsGlobalFX As Boolean = Nothing
            s = GetOwningShareName()
            UpdateStatus(LV_EnlistedVaults.SelectedItems(0).Index, s, f, bIsGlobalFX)
        End If
    End Sub

    Private Sub OfflineClaimOwnership()
        ' Disables Claim when the owning share's RootURL is non-empty and not http(s). An empty
        ' URL leaves the button as it is.
        Dim owningShareName As String = GetOwningShareName()
        Dim url As String = CStr(GetShareParameter(owningShareName, "RootURL"))
        If Not String.IsNullOrEmpty(url) AndAlso IsOffLineShare(url) Then btnClaimOwnership.Enabled = False
    End Sub

    Private Sub OfflineGetLatestRevision()
        ' Same rule as OfflineClaimOwnership, applied to the Get Latest Revision button.
        Dim owningShareName As String = GetOwningShareName()
        Dim url As String = CStr(GetShareParameter(owningShareName, "RootURL"))
        If Not String.IsNullOrEmpty(url) AndAlso IsOffLineShare(url) Then btnGetLatestRevision.Enabled = False
    End Sub

    Public Function Script_HideButtonsForOffline() As Boolean
        Try
            ' A Nothing result or any exception gives False, so the buttons stay as
            ' ReadOnlyChanged set them.
            Dim result As Object = Me.ExtensionHost.ScriptObjects.EvaluateScriptExpression("ALLALIODisableClaimForOfflineOwner")
            If result IsNot Nothing Then
                Return CBool(result)
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function Script_ALLALIOAvailableForCollaboration() As Boolean
        Try
            ' Defaults differ from Script_HideButtonsForOffline: Nothing gives True (available),
            ' and an exception gives False.
            Dim result As Object = Me.ExtensionHost.ScriptObjects.EvaluateScriptExpression("ALLALIOAvailableForCollaboration")
            If result IsNot Nothing Then
                Return CBool(result)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Script function names. The S2S names are evaluated locally through CallRemoteOwnershipEx and
    ''' CallRemoteRequestToSendEx, and the others are named in the fallback CallRemote. The Hub
    ''' variants are chosen when a spoke routes a request through its hub.
    ''' </summary>
    Public Class scriptfunction
        Public Const REQUEST_OWNER As String = "ALLALIORequestOwnership"
        Public Const REQUEST_OWNER_HUB As String = "ALLALIORequestOwnershipHub"
        Public Const REQUEST_OWNER_S2S As String = "RequestOwnershipS2S"
        Public Const REQUEST_OWNER_S2SHub As String = "RequestOwnershipS2SHub"
        Public Const REQUEST_SEND As String = "ALLALIORequestToSend"
        Public Const REQUEST_SEND_HUB As String = "ALLALIORequestToSendHub"
        Public Const REQUEST_SEND_S2S As String = "RequestToSendS2S"
        Public Const REQUEST_SEND_S2SHub As String = "RequestToSendS2SHub"

    End Class

End Class
