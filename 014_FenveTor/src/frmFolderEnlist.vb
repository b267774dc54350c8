''' <summary>
''' Dialog that shows each share name from a semicolon-separated list as a check box item and
''' prechecks those found in a second list. On OK it rebuilds SelectedShares from the checked items
''' before closing.
''' </summary>
Public Class frmFolderEnlist
    Private checkedCollection As New System.Collections.Generic.List(Of ListViewItem)
    Public SelectedShares As String
    Public Sub FillShareNames(ByVal SharesList As String, ByVal UsedShares As String)
        Dim Share As Object
        Dim aShare() As String
        aShare = Split(SharesList, ";")

        For Each Share In aShare
            If Not String.IsNullOrEmpty(Share) Then
                Dim lvi As ListViewItem = LV_FolderShares.Items.Add(Share)
                ' UsedShares is looked up only when it is non-empty; otherwise every item starts
                ' unchecked.
                If Not String.IsNullOrEmpty(UsedShares) AndAlso ThereIsInTheListOfShares(UsedShares, Share) Then
                    lvi.Checked = True
                End If
            End If
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim MySelectedShares As String = ""
        For Each item As ListViewItem In LV_FolderShares.Items
            If item.Checked Then
                ' Each checked name is followed by a semicolon, so checking A and C gives "A;C;",
                ' and checking none leaves SelectedShares empty.
                MySelectedShares = MySelectedShares & item.Text & ";"
            End If
        Next
        SelectedShares = MySelectedShares
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
