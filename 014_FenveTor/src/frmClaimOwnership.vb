''' <summary>
''' Dialog that asks whether to claim ownership and whether to do so for the whole assembly,
''' reporting both through read-only properties.
''' </summary>
Public Class frmClaimOwnership

    Private _OK As Boolean = False
    Private _wholeAssembly As Boolean = False

    Public ReadOnly Property OK() As Boolean
        Get
            Return Me._OK
        End Get
    End Property
    Public ReadOnly Property WholeAssembly() As Boolean
        Get
            Return Me.rbtnWholeAssy.Checked
        End Get
    End Property

    Private Sub rbtnWholeAssy_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbtnWholeAssy.CheckedChanged
        Me._wholeAssembly = Me.rbtnWholeAssy.Checked
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Me._OK = True
        ' Hiding rather than closing keeps the form and its radio button alive, so the caller can
        ' still read OK and WholeAssembly afterwards.
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me._OK = False
    End Sub
End Class
