' Shows and edits a document's collaboration settings on an extension page: which known vaults it
' is shared with, which vault owns it, its lock ID, and its ownership-locked and disable-sync
' flags. DataInitialize fills the controls from document properties and the table of known vaults,
' and DataValidated writes the control state back. The bGo flag is set by DataInitialize and also
' gates ReadOnlyChanged. VisibilityCheck hides the page while a Moment is set or when the user
' lacks ManageCollaboration. It disables the page when a "$ALLALIO\" lock is held and the user
' cannot edit locked documents. The Delist button removes another vault from the collaborating
' shares through a separately committed repository, then cleans tables and runs the DelistVault
' script expression.
Imports FenveTor.InnoCielo.Meridian
Imports FenveTor.InnoCielo.Meridian.Design
Imports FenveTor.InnoCielo.Interop.AMOmlUI


<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class frmALLALIOManagement
    Inherits BCExtensionPageControl

    ''' <summary>
    ''' Set by DataInitialize only when the current object is a persistable item. ReadOnlyChanged
    ''' does nothing while it is False.
    ''' </summary>
    Private bGo As Boolean
    ''' <summary>
    ''' Raised while DataInitialize fills the controls and cleared again in its Finally block, so an
    ''' exception never leaves it True.
    ''' </summary>
    Private m_Initializing As Boolean = False
    ''' <summary>
    ''' Cache for LocalVaultShareName. An empty value means the share name has not been looked up
    ''' yet.
    ''' </summary>
    Private m_strThisVaultShareName As String = String.Empty

    ''' <summary>
    ''' The table lookup runs once and its result is cached. If the lookup returns an empty name,
    ''' the next call looks it up again.
    ''' </summary>
    Private Function LocalVaultShareName() As String
        If String.IsNullOrEmpty(m_strThisVaultShareName) Then
            m_strThisVaultShareName = tableThisVaultShareName.GetThisVaultShareName(ExtensionHost)
        End If
        Return m_strThisVaultShareName
    End Function

    ''' <summary>
    ''' The property value goes through WithNull and SortDelimitedString. A missing property raises
    ''' ALLALIOPropertyNotDefinedException through GetDocumentProperty.
    ''' </summary>
    Private Function GetCollaboratingSharesAsString() As String
        Return SortDelimitedString(WithNull(GetDocumentProperty("Custom.ALLALIOCollaboratingShares")))
    End Function
    ''' <summary>
    ''' A missing property surfaces as ArgumentException. It is rethrown as
    ''' ALLALIOPropertyNotDefinedException naming the property.
    ''' </summary>
    Private Function GetDocumentProperty(ByVal propName As String) As Object
        Try
            Return ExtensionHost.ScriptObjects.Document.Properties.Item(propName)
        Catch ex As ArgumentException
            Throw New ALLALIOPropertyNotDefinedException(propName)
        End Try
    End Function

    ''' <summary>
    ''' Writes only to the current document object and does nothing when there is none.
    ''' Custom.ALLALIOTempLock, which GetLockID falls back to, is left unchanged.
    ''' </summary>
    Private Sub SetLockID(ByVal LockID As String)
        Dim x As Server.BCDocument
        x = ExtensionHost.CurrentObject
        If x IsNot Nothing Then
            x.LockID = LockID
        End If
    End Sub

    ''' <summary>
    ''' The document object's own LockID takes precedence. Custom.ALLALIOTempLock is read only when that
    ''' is empty or there is no current object.
    ''' </summary>
    Private Function GetLockID() As String
        Dim LockID As String = "", x As Server.BCDocument
        x = ExtensionHost.CurrentObject
        If x IsNot Nothing Then
            LockID = x.LockID
        End If
        If Len(LockID) = 0 Then
            LockID = WithNull(GetDocumentProperty("Custom.ALLALIOTempLock"))
        End If
        Return LockID
    End Function

    Private Sub frmALLALIOManagement_DataInitialize(ByVal sender As Object, ByVal e As InitializeEventArgs) Handles MyBase.DataInitialize
        bGo = True
        'intercept any erroneous setting of Empty current object by Meridian
        'WARNING - RISK used by Meridian during Dialog's CloseIt method
        Dim oCurrentObject As Object = CType(e.Host.UnderlyingObject, IAMExtensionHost).CurrentObject
        ' Initialization continues only for an IPersistAMObject. Nothing or any other type shows a
        ' message and clears bGo, which also turns ReadOnlyChanged into a no-op.
        If TypeOf oCurrentObject Is InnoCielo.Interop.AMOm.IPersistAMObject Then
            Dim i = e.Host.CurrentObject
        ElseIf oCurrentObject Is Nothing Then
            MessageBox.Show("ALLALIOManagement_DataInitialize: Current object is nothing")
            bGo = False
        Else
            MessageBox.Show("ALLALIOManagement_DataInitialize: Current object is unknown to Meridian Interop")
            bGo = False
        End If

        If bGo Then

            ' non-intrusively change the caption of the page
            Caption = My.Resources.ALLALIOCollaborationStatusResources.CAPTION_ALLALIO_MANAGEMENT
            Try
                'Currently, when a doc is being replicated, DataInitialized is called. (???)
                'Visibility check does not cancel the DataInitialization.
                If IsDocument(ExtensionHost) Then
                    ' Both lists are cleared before refilling, so a repeated DataInitialize does
                    ' not duplicate entries.
                    cmbLastKnownOwner.Items.Clear()
                    m_Initializing = True

                    Dim strItemLockID As String = GetLockID()
                    txtLockID.Text = strItemLockID

                    Dim strAllKnownCollaboratingVaults As String = tableALLALIOShares.GetAllKnownCollaboratingVaults(ExtensionHost)
                    Dim strThisVaultShareName As String = LocalVaultShareName()
                    Dim strCollaboratingShares As String = GetCollaboratingSharesAsString()

                    ' Makes sure a non-empty list ends in a separator before membership tests; for
                    ' example, "VaultA;VaultB" becomes "VaultA;VaultB;".
                    If strCollaboratingShares.Length > 0 AndAlso Not strCollaboratingShares.EndsWith(";") Then strCollaboratingShares &= ";"

                    LV_EnlistedVaults.Items.Clear()
                    Dim strOwner As String = ""

                    ' Each known vault becomes a list view row and an owner combo entry. The row
                    ' is checked when the vault appears in the collaborating shares. Empty
                    ' segments from a trailing or doubled ";" are skipped.
                    For Each vShareName As Object In Split(strAllKnownCollaboratingVaults, ";")
                        If Len(vShareName) > 0 Then
                            Dim oItem = LV_EnlistedVaults.Items.Add(vShareName)
                            If ThereIsInTheListOfShares(strCollaboratingShares, vShareName) Then
                                oItem.Checked = True
                            End If
                            cmbLastKnownOwner.Items.Add(vShareName)
                            ' A vault is the owner when the lock ID equals "$ALLALIO\" plus its share
                            ' name, ignoring case. For example, lock "$ALLALIO\VaultB" makes "VaultB"
                            ' the owner.
                            If (Len(strItemLockID) <> 0) And (StrComp("$ALLALIO\" & vShareName, strItemLockID, CompareMethod.Text) = 0) Then
                                strOwner = vShareName
                            End If
                        End If
                    Next
                    ' With no vault-style lock match, this vault is shown as owner. For example,
                    ' an empty lock ID, or a lock that does not start with "$ALLALIO\", selects
                    ' the local share name.
                    If strOwner.Length = 0 Then
                        strOwner = strThisVaultShareName
                    End If
                    ' Selection is cleared first, so an owner name not among the known vaults
                    ' leaves the combo blank.
                    cmbLastKnownOwner.SelectedIndex = -1
                    For i As Integer = 0 To cmbLastKnownOwner.Items.Count - 1
                        If cmbLastKnownOwner.Items(i) = strOwner And strOwner.Length > 0 Then
                            cmbLastKnownOwner.SelectedIndex = i
                            Exit For
                        End If
                    Next

                    Dim bOwnershipLocked As Boolean = False

                    ' Only a value that CBool converts to True ticks the box. A missing property
                    ' raises ALLALIOPropertyNotDefinedException, which the ALLALIOException
                    ' handler reports.
                    If CBool(GetDocumentProperty("Custom.ALLALIOOwnershipLocked")) Then
                        bOwnershipLocked = True
                    End If
                    chkOwnershipLocked.Checked = bOwnershipLocked
                    ' Assigned directly, so the property value is converted implicitly to Boolean.
                    chkDisableSync.Checked = GetDocumentProperty("Custom.ALLALIODisableSync")

                    ' The _FTUPDATED attribute read by FTUpdated, shown in local time.
                    lbFTUPDATED.Text = FTUpdated.ToLocalTime.ToString
                End If
                ' The handlers run from the most specific to the most general. Table exceptions
                ' show their message, other ALLALIOExceptions show an exclamation box, and
                ' anything else shows full details. No exception leaves the handler.
                m_Initializing = False
            Catch ex As ALLALIOTableNotDefinedException
                MessageBox.Show(ex.Message)
            Catch ex As ALLALIOTableAccessDeniedException
                MessageBox.Show(ex.Message)
            Catch ex As ALLALIOException
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ALLALIO Management: ALLALIO Exception")
            Catch ex As Exception
                MessageBox.Show("Exception in frmALLALIOManagement_DataInitialize:" & ex.ToString)
            Finally
                m_Initializing = False
            End Try
        End If
    End Sub

    Private Sub frmALLALIOManagement_VisibilityCheck(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.VisibilityCheck
        ' Setting Cancel hides the page. Later checks only ever set Cancel to True, so any one
        ' failing condition is enough to hide it.
        If ExtensionHost.ScriptObjects.Vault.Moment Is Nothing = False Then
            e.Cancel = True
        End If
        Try
            ' Using disposes ThisDoc at the end of the block.
            Using ThisDoc As Server.BCDocument = ExtensionHost.CurrentObject
                If Not ExtensionHost.ScriptObjects.User.HasPrivilege("ManageCollaboration", ThisDoc) Then
                    'not allowed to Manage Collaboration
                    e.Cancel = True
                End If
                Dim strItemLockID As String = GetLockID()
                ' A lock ID starting with "$ALLALIO\" is one held on behalf of a vault, as matched in
                ' DataInitialize.
                If (Len(strItemLockID) <> 0) And strItemLockID.StartsWith("$ALLALIO\") Then
                    If Not ExtensionHost.ScriptObjects.User.HasPrivilege("EditLockedDocument", ThisDoc) Then
                        ' the doc is locked by another entity
                        ' make the tab disabled 
                        Dim serviceID As Guid = GetType(IAMPagesFrame).GUID
                        If ExtensionHost.Services.ContainsKey(serviceID) Then
                            Dim pageFrame As IAMPagesFrame = CType(ExtensionHost.Services.Item(serviceID), IAMPagesFrame)
                            pageFrame.State(AMPP_BUTTONS.AMPP_HIDDEN) = AMPP_BUTTONSM.AMPPM_OFF
                            pageFrame.State(AMPP_BUTTONS.AMPP_DISABLED) = AMPP_BUTTONSM.AMPPM_ON
                        End If
                    End If
                End If
            End Using
        Catch Ex As Exception
            MessageBox.Show("Exception in frmALLALIOManagement_VisibilityCheck:" & Ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Checked rows are joined as "A;B;" and written with the two flags through ScriptObjects. The
    ''' lock ID is written only when it differs from the current one ignoring case, so a change in
    ''' case alone is not saved.
    ''' </summary>
    Private Sub frmALLALIOManagement_DataValidated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataValidated
        Try
            Dim strEnlistedVaults As String = String.Empty
            For Each oItm As ListViewItem In LV_EnlistedVaults.Items
                If oItm.Checked Then
                    strEnlistedVaults &= (oItm.Text & ";")
                End If
            Next
            Using oMetaData As Scripting.BCSMetadata = ExtensionHost.ScriptObjects
                oMetaData.Document.Properties().Item("Custom.ALLALIOOwnershipLocked") = chkOwnershipLocked.Checked
                oMetaData.Document.Properties().Item("Custom.ALLALIODisableSync") = chkDisableSync.Checked
                oMetaData.Document.Properties().Item("Custom.ALLALIOCollaboratingShares") = SortDelimitedString(strEnlistedVaults)
            End Using
            If StrComp(WithNull(GetLockID()), txtLockID.Text, CompareMethod.Text) <> 0 Then
                SetLockID(txtLockID.Text)
            End If
        Catch ex As Exception
            MessageBox.Show("Exception in frmALLALIOManagement_DataValidated:" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Every editable control follows the read-only state first, then the delist button's state is
    ''' worked out again.
    ''' </summary>
    Private Sub frmALLALIOManagement_ReadOnlyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ReadOnlyChanged
        If bGo Then
            Try
                Dim bEnabled As Boolean = Not [ReadOnly]

                Me.LV_EnlistedVaults.Enabled = bEnabled
                chkOwnershipLocked.Enabled = bEnabled
                cmbLastKnownOwner.Enabled = bEnabled
                txtLockID.Enabled = bEnabled
                chkDisableSync.Enabled = bEnabled
                btnDelist.Enabled = bEnabled

                ' Delist is disabled when the lock ID starts with "$" or when removing the local
                ' share leaves no other share. For example, shares "VaultA;VaultB;" with local
                ' share VaultA leaves "VaultB", so the inner Else branch decides.
                If Not GetLockID.StartsWith("$") Then
                    If String.IsNullOrEmpty(RemoveFromTheListOfShares(GetCollaboratingSharesAsString, LocalVaultShareName())) Then
                        btnDelist.Enabled = False
                    Else
                        btnDelist.Enabled = Not bEnabled
                    End If
                Else
                    btnDelist.Enabled = False
                End If
            Catch ex As ALLALIOException
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ALLALIO Management: ALLALIO Exception")
            Catch ex As Exception
                MessageBox.Show("Exception in frmALLALIOManagement_ReadOnlyChanged:" & ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Used by ForcedSetPropertyValue to reopen the same item in a cloned repository.
    ''' </summary>
    Private Function GetCurrentObjectID() As String
        Return CType(ExtensionHost.CurrentObject, Server.BCDocument).ID
    End Function

    ''' <summary>
    ''' Loads the named property set from a fresh copy of the item in a cloned repository, sets one
    ''' value, saves it and commits that clone. The write therefore does not go through the
    ''' ScriptObjects path used by DataValidated.
    ''' </summary>
    Private Sub ForcedSetPropertyValue(ByVal PropSetName As String, ByVal PropName As String, ByVal value As Object)
        Using oRes As Server.BCRepository = ExtensionHost.Repository.Clone()
            Using oDoc As Server.BCDocument = oRes.GetFSObject(GetCurrentObjectID)
                Using oProps As Server.BCPropertyCollection = oDoc.LoadProperties(PropSetName)
                    oProps.Item(PropName).Value = value
                    oDoc.SaveProperties(oProps)
                End Using
            End Using
            oRes.Commit()
        End Using

    End Sub

    Private Sub btnDelist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelist.Click
        Try
            Dim strItemLockID As String = GetLockID()
            Dim strThisVaultShareName As String = LocalVaultShareName()

            ' Delisting is allowed only when the document is unlocked or locked by this vault's
            ' own "$ALLALIO\" entry.
            If (Len(strItemLockID) = 0) Or (StrComp(strItemLockID, "$ALLALIO\" & strThisVaultShareName, CompareMethod.Text) = 0) Then
                ' The candidates are the collaborating shares other than this vault. When only the
                ' local share is listed, no dialog is shown.
                Dim strPossibleTargetShares As String = RemoveFromTheListOfShares(GetCollaboratingSharesAsString, strThisVaultShareName)
                If strPossibleTargetShares.Length > 0 Then
                    If Not strPossibleTargetShares.EndsWith(";") Then strPossibleTargetShares &= ";"
                    Dim oDlg As New frmDelistVault
                    oDlg.SetShareNames(strPossibleTargetShares)
                    If oDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Dim strTargetShareName As String = oDlg.cmbTargetShare.Text
                        ' A blank target, or one equal to this vault ignoring case, is ignored
                        ' even after OK.
                        If strTargetShareName.Length > 0 And StrComp(strTargetShareName, strThisVaultShareName, CompareMethod.Text) <> 0 Then
                            ' The new list is re-read from the property rather than taken from the
                            ' dialog. It is written first, and only then are the tables cleaned,
                            ' DelistVault run with the target name, and the open panes refreshed.
                            Dim strNewList As String = RemoveFromTheListOfShares(GetCollaboratingSharesAsString, strTargetShareName)
                            ForcedSetPropertyValue("Custom", "ALLALIOCollaboratingShares", strNewList)

                            CleanTables(ExtensionHost, True)

                            Dim objArgs = New Object() {strTargetShareName}

                            ExtensionHost.ScriptObjects.EvaluateScriptExpression("DelistVault", objArgs)
                            ExtensionHost.ScriptObjects.Client.Refresh(Scripting.SRefreshFlags.VCRF_REFRESH_OPEN_PANES)
                        End If
                    End If
                End If
            ElseIf strItemLockID.StartsWith("$ALLALIO\") Then
                ' The prefix is stripped for display: "$ALLALIO\VaultB" shows as "VaultB".
                MsgBox("The document is not owned locally. Last known owner is '" & _
                    Replace(strItemLockID, "$ALLALIO\", "", 1, -1, CompareMethod.Binary) & "'.")
            Else
                ' Any other non-empty lock, such as one held by a user rather than a vault.
                MsgBox("The document is locked.")
            End If
        Catch ex As Exception
            MessageBox.Show("Exception in Delistment:" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the item again by the document's ID and converts its _FTUPDATED attribute with
    ''' CDate. A value CDate cannot convert raises an exception, which the general handler in
    ''' DataInitialize reports.
    ''' </summary>
    Private Function FTUpdated() As Date
        Using oDoc As Server.BCDocument = ExtensionHost.Repository.GetFSObject(ExtensionHost.ScriptObjects.Document.ID)
            Return CDate(oDoc.Extendable.GetAttribute("_FTUPDATED"))
        End Using
    End Function

End Class
