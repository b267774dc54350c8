' Queues transfers of the current folder to each share it collaborates with. Both the
' collaborating-shares property and the web project property must be set. The share list is split
' on semicolons and one transfer is added per share. Portal shares also get a comment built from
' the share's vault name and the project's workspace and folder IDs. Any failure is reported in a
' message box.
Imports FenveTor.InnoCielo.Meridian.Extensions
Imports FenveTor.InnoCielo.Meridian.Server
Module modFolderUtils

    Public Sub InitiateFolderTransfer(ByVal ext As IBCExtensionHost)
        Try
            Using folder = ext.ScriptObjects.Folder
                'Get collaborators and project from the folder
                Dim folderColOnFolder = folder.Properties( _
                    "ALLALIOFolderPropertySet.ALLALIOCollaboratingShares")
                Dim wsNameOnFolder = GetFolderProperty(folder, _
                                                       "ALLALIOFolderPropertySet.WebProject")

                If Not String.IsNullOrEmpty(folderColOnFolder) And _
                    Not String.IsNullOrEmpty(wsNameOnFolder) Then

                    Dim thisShare = GetThisVaultShareName(ext)

                    For Each share As String In _
                        Split(CType(folderColOnFolder, String), _
                                      ";")

                        ' Empty entries from doubled or trailing semicolons are skipped, as is
                        ' this vault's own share (compared ignoring case). So "A;;B;" yields
                        ' transfers for A and B only, when neither is this vault.
                        If Not String.IsNullOrEmpty(share) AndAlso _
                            String.Compare(share, thisShare, True) <> 0 Then

                            Dim transferComment As String = String.Empty

                            If IsPortalShare(ext, share) Then
                                Dim allalioWebPrjProp = New AllalioWebPrjProperties
                                Dim wsInfo = GetProject(ext, CType(wsNameOnFolder, String))
                                Dim drbPath = GetShareParameter(ext, share, "VaultName")

                                ' For example, share P, vault name V, workspace 12 and folder 34
                                ' give P#V#12#34, which is then quoted and prefixed with GCFSP=.
                                transferComment = _
                                    String.Format("{0}#{1}#{2}#{3}", share, _
                                                  drbPath, wsInfo.Workspaceid, _
                                                  wsInfo.Folderid)

                                If Not String.IsNullOrEmpty(transferComment) Then _
                                    transferComment = String.Format("{0}={1}", _
                                                                    "GCFSP", Quote(transferComment, """"))
                            End If

                            ' Non-portal shares get a transfer with an empty comment.
                            AddTransfer(ext, folder.ID, folder.Path, share, _
                                        transferComment)
                        End If
                    Next
                End If
            End Using

        Catch ex As Exception
            ' An exception ends the loop, so shares after the failing one get no transfer.
            MessageBox.Show(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Initiate_transfer_folder_error, ex.Message), KronodocWorkspacePanel.KdString.DialogCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Module
