''' <summary>
''' Dialog that shows share names, taken from a semicolon-separated string, in a combo box with the
''' first one preselected. It closes with OK or Cancel as its DialogResult for the caller to read.
''' </summary>
Public Class frmDelistVault

    Public Sub SetShareNames(ByVal SharesList As String)
        Dim Shares() As String
        Dim Share As String
        ' Empty pieces from doubled or trailing semicolons are skipped, so "A;;B;" adds only A and
        ' B.
        Shares = Split(SharesList, ";")
        For Each Share In Shares
            If Share.Length > 0 Then
                Me.cmbTargetShare.Items.Add(Share)
            End If
        Next
        ' If SharesList holds no non-empty name the list is empty, and no item is selected.
        If Me.cmbTargetShare.Items.Count > 0 Then
            Me.cmbTargetShare.SelectedIndex = 0
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
