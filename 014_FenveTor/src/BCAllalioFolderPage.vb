' Backs a property page where a user picks which collaborating vault shares a folder or project
' works with, and sets three related folder flags. DataInitialize fills the share list and
' checkboxes from folder properties and records the checkbox states in the page fields.
' DataValidated later compares the controls with those recorded states, writes back only changed
' flags, saves the share list when it differs and adds a transfer for each remote non-portal
' share. ReadOnlyChanged allows editing only for users with the EnlistVault privilege and rebuilds
' the list without this vault's own share. VisibilityCheck can hide the whole page through a
' script expression.
Imports FenveTor.InnoCielo.Meridian.Scripting
Imports FenveTor.InnoCielo.Meridian.Server

Public Class BCAllalioFolderPage

    ''' <summary>
    ''' Checkbox states as loaded by DataInitialize. DataValidated writes a folder property only
    ''' when its checkbox differs from the matching field, so DataInitialize must have run first.
    ''' </summary>
    Dim m_SyncRolesChecked As Boolean
    Dim m_AllowReleaseAsMasterChecked As Boolean
    Dim m_EnlistProjectSharesCheked As Boolean
    Private Sub BCAllalioFolderPage_VisibilityCheck(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.VisibilityCheck
        'The document and project extension pages are put on all objects which datamember is BCdocument and BCproject as well !!!!
        Try
            ' The page is cancelled (hidden) only when the expression yields True. Nothing or any
            ' other value leaves it shown, and a failing evaluation only shows an error box, so
            ' the page stays visible.
            Dim objHide As Object = ExtensionHost.ScriptObjects.EvaluateScriptExpression("ALLALIOHideCollaborationStatus")
            If Not objHide Is Nothing Then
                If objHide = True Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.ALLALIOCollaborationStatusResources.An_error_occured_format, ex.Message), My.Resources.ALLALIOCollaborationStatusResources.CAPTION_COLLABORATION_STATUS, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BCAllalioFolderPage_DataInitialize(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.InitializeEventArgs) Handles Me.DataInitialize
        Try
            ' Folders get a different label text, while projects keep the designer's text.
            If Not TypeOf ExtensionHost.CurrentObject Is BCProject Then
                Label1.Text = My.Resources.ALLALIOCollaborationStatusResources.Select_collaborating_shares      'for folder , not for project
            End If

            LV_FolderShares.Items.Clear()      'well , the items are added from scratch everytime
            Dim ThisVaultShareName As String = GetThisVaultShareName(ExtensionHost)
            Dim AllKnownShares As String = GetAllKnownCollaboratingVaults(ExtensionHost)
            Dim UsedShares As String = GetFolderCollaboratingSharesAsString()
            ' With no known collaborating vaults the list stays empty. FillShareNames checks each
            ' share found in the folder's saved list and paints this vault's own share red.
            If Not String.IsNullOrEmpty(AllKnownShares) Then
                FillShareNames(AllKnownShares, UsedShares, ThisVaultShareName)
            End If

            ' Convert.ToBoolean returns False for Nothing, so an unset property leaves the box
            ' cleared.
            cbSyncRoles.Checked = False      'in case we are not having admin role on this vault !!
            If Convert.ToBoolean(modFolder.GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.SynchronizeRoleAssignments")) Then
                cbSyncRoles.Checked = True
            End If
            ' Snapshot used by DataValidated to detect a change to this box.
            m_SyncRolesChecked = cbSyncRoles.Checked

            If TypeOf ExtensionHost.CurrentObject Is BCProject Then  'clearly for project ..
                cbAllowReleaseAsMaster.Checked = False
                If Convert.ToBoolean(modFolder.GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.AllowReleaseAsMasterRevision")) Then
                    cbAllowReleaseAsMaster.Checked = True
                End If
                m_AllowReleaseAsMasterChecked = cbAllowReleaseAsMaster.Checked
            Else    'clearly for folder ..
                ' On folders the box is hidden and its field is not refreshed here, so
                ' DataValidated compares the untouched box against the old field value.
                cbAllowReleaseAsMaster.Hide()
            End If

            If Not TypeOf ExtensionHost.CurrentObject Is BCProject Then   'for folder , not for project
                cbEnlistProjectShares.Text = My.Resources.ALLALIOCollaborationStatusResources.Enlist_folder_for_new_documents
            End If
            cbEnlistProjectShares.Checked = False      'in case we are not having admin role on this vault !!
            If Convert.ToBoolean(modFolder.GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.EnlistProjectSharesForProjectCopies")) Then
                cbEnlistProjectShares.Checked = True
            End If
            m_EnlistProjectSharesCheked = cbEnlistProjectShares.Checked
        Catch ex As ALLALIOTableNotDefinedException
            MessageBox.Show(ex.Message)
        Catch ex As ALLALIOTableAccessDeniedException
            MessageBox.Show(ex.Message)
        Catch ex As Exception
            MessageBox.Show(String.Format("Exception on DataInitialize '{0}'", ex.Message))
        End Try
    End Sub

    Private Sub BCAllalioFolderPage_DataValidated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataValidated
        Dim lvi As ListViewItem
        Try
            Dim SharesListString As String = ""
            ' Builds a semicolon-terminated list of checked shares. For example, checking B and
            ' then A gives "B;A;" before sorting.
            For Each lvi In LV_FolderShares.Items
                If lvi.Checked Then
                    SharesListString = SharesListString + lvi.Text + ";"
                End If
            Next
            SharesListString = SortDelimitedString(SharesListString)
            Dim ExistingSharesListString As String = GetFolderCollaboratingSharesAsString()
            Dim ThisVaultShareName As String = ""
            Dim AllSharesList As String

            ' Taken only when the user unchecked everything on a folder that already had shares.
            ' The saved list is emptied and all three flags are forced to False regardless of the
            ' snapshots. ThisVaultShareName stays empty in this branch.
            If String.IsNullOrEmpty(SharesListString) AndAlso Not String.IsNullOrEmpty(ExistingSharesListString) Then
                'If we do uncheck everything it's clearly intended to terminate collaboration ! This happens on a collaborating folder's non-default share.
                'If we activated this code on the original share we would be stuck permanently in collaboration mode, because no ALLALIO shares would be displayed to terminate collaboration !
                AllSharesList = ""
                Using folder As BCSFolder = ExtensionHost.ScriptObjects.Folder
                    folder.Properties("ALLALIOFolderPropertySet.SynchronizeRoleAssignments") = False
                    folder.Properties("ALLALIOFolderPropertySet.AllowReleaseAsMasterRevision") = False
                    folder.Properties("ALLALIOFolderPropertySet.EnlistProjectSharesForProjectCopies") = False
                End Using
            Else
                ThisVaultShareName = GetThisVaultShareName(ExtensionHost)
                If String.IsNullOrEmpty(SharesListString) Then
                    AllSharesList = ""
                Else
                    ' This vault's share name goes through AppendToTheListOfShares together with
                    ' the checked shares, and the result is sorted again. The transfer loop below
                    ' skips that name.
                    AllSharesList = SortDelimitedString(AppendToTheListOfShares(SharesListString, ThisVaultShareName))
                End If
                Dim bRolesReplicationNeeded As Boolean = False
                Using folder As BCSFolder = ExtensionHost.ScriptObjects.Folder
                    ' Boolean CompareTo is nonzero only when the box differs from its snapshot, so
                    ' untouched flags are not rewritten.
                    If cbSyncRoles.Checked.CompareTo(m_SyncRolesChecked) <> 0 Then
                        folder.Properties("ALLALIOFolderPropertySet.SynchronizeRoleAssignments") = cbSyncRoles.Checked
                        bRolesReplicationNeeded = True
                    End If
                    If cbAllowReleaseAsMaster.Checked.CompareTo(m_AllowReleaseAsMasterChecked) <> 0 Then
                        folder.Properties("ALLALIOFolderPropertySet.AllowReleaseAsMasterRevision") = cbAllowReleaseAsMaster.Checked
                    End If
                    If cbEnlistProjectShares.Checked.CompareTo(m_EnlistProjectSharesCheked) <> 0 Then
                        folder.Properties("ALLALIOFolderPropertySet.EnlistProjectSharesForProjectCopies") = cbEnlistProjectShares.Checked
                    End If
                End Using
                If bRolesReplicationNeeded Then
                    ' This cast assumes the current object is a BCFolder; any failure lands in the
                    ' catch below.
                    Dim bcf As BCFolder = ExtensionHost.CurrentObject
                    ' The roles command receives only the shares the user checked, not the list
                    ' that also holds this vault's share.
                    CreateReplicateRolesCommand(ExtensionHost, SharesListString, bcf, True)
                End If
            End If

            ' Both strings are sorted and compared ignoring case, so the property is rewritten
            ' only when the set of shares or their spelling changes beyond letter case.
            If String.Compare(AllSharesList, ExistingSharesListString, True) <> 0 Then
                SetFolderCollaboratingSharesAsString(ExtensionHost, AllSharesList)
            End If

            'Also add transfers if needed
            Dim CurrentOBj As BCFolder = ExtensionHost.CurrentObject
            ' Split of an empty list yields one empty item, which the emptiness test skips, so
            ' clearing collaboration adds no transfers. Every other share except this vault's and
            ' portal shares gets one transfer for this folder's ID and path.
            For Each ShareName As String In Split(AllSharesList, ";")
                If Not String.IsNullOrEmpty(ShareName) AndAlso String.Compare(ShareName, ThisVaultShareName, True) <> 0 Then
                    If Not IsPortalShare(ExtensionHost, ShareName) Then
                        AddTransfer(ExtensionHost, CurrentOBj.ID, CurrentOBj.Path, ShareName, "")
                    End If
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(String.Format("Exception on DataValidated '{0}'", ex.Message))
        End Try
    End Sub

    Private Sub BCAllalioFolderPage_ReadOnlyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReadOnlyChanged
        ' Controls first follow the page's read-only state, then are disabled again for users
        ' without the EnlistVault privilege.
        Dim bTempUnlock As Boolean = Not Me.ReadOnly 'if the Me.ReadonlyChange relates to this page only
        LV_FolderShares.Enabled = bTempUnlock
        cbSyncRoles.Enabled = bTempUnlock
        cbAllowReleaseAsMaster.Enabled = bTempUnlock
        cbEnlistProjectShares.Enabled = bTempUnlock
        If Not Me.ReadOnly Then
            If Not ExtensionHost.ScriptObjects.User.HasPrivilege("EnlistVault") Then
                LV_FolderShares.Enabled = False
                cbSyncRoles.Enabled = False
                cbAllowReleaseAsMaster.Enabled = False
                cbEnlistProjectShares.Enabled = False
            End If


            Try
                ' In edit mode the list is rebuilt without this vault's own share, so that share
                ' can never be unchecked here. In read-only mode the list built by DataInitialize,
                ' with the red own share, stays as it is.
                LV_FolderShares.Items.Clear()      'well , the items are added from scratch everytime
                Dim ThisVaultShareName As String = GetThisVaultShareName(ExtensionHost)
                Dim AllKnownShares As String = GetAllKnownCollaboratingVaults(ExtensionHost)
                Dim UsedShares As String = GetFolderCollaboratingSharesAsString()
                If Not String.IsNullOrEmpty(AllKnownShares) Then
                    FillShareNamesHideThisVault(AllKnownShares, UsedShares, ThisVaultShareName)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Exception on ReadOnlyChanged '{0}'", ex.Message))
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads the folder's saved share list in sorted form. Both DataInitialize and DataValidated
    ''' compare against this value.
    ''' </summary>
    Private Function GetFolderCollaboratingSharesAsString() As String 'returns a sorted string
        Return SortDelimitedString(WithNull(GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.ALLALIOCollaboratingShares")))
    End Function

    Private Sub FillShareNames(ByVal SharesList As String, ByVal UsedShares As String, ByVal ThisVaultShareName As String)
        For Each ShareName As String In Split(SharesList, ";")
            If Not String.IsNullOrEmpty(ShareName) Then
                Dim lvi As ListViewItem = LV_FolderShares.Items.Add(ShareName)
                If ThereIsInTheListOfShares(UsedShares, ShareName) Then
                    lvi.Checked = True
                End If
                ' The own-share match ignores case. The share is still listed and can be checked
                ' like any other.
                If String.Equals(ShareName, ThisVaultShareName, StringComparison.OrdinalIgnoreCase) Then
                    lvi.ForeColor = Drawing.Color.Red
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works like FillShareNames but leaves out this vault's own share (ignoring case) and applies
    ''' no colour.
    ''' </summary>
    Private Sub FillShareNamesHideThisVault(ByVal SharesList As String, ByVal UsedShares As String, ByVal ThisVaultShareName As String)
        For Each ShareName As String In Split(SharesList, ";")
            If (Not String.IsNullOrEmpty(ShareName)) AndAlso (Not String.Equals(ShareName, ThisVaultShareName, StringComparison.OrdinalIgnoreCase)) Then
                Dim lvi As ListViewItem = LV_FolderShares.Items.Add(ShareName)
                If ThereIsInTheListOfShares(UsedShares, ShareName) Then
                    lvi.Checked = True
                End If
            End If
        Next
    End Sub

End Class
