' Transfer-ownership dialog that offers target shares and builds a semicolon-separated
' notification e-mail list. SetShareNames fills the share combo box, and SetDesigner stores the
' extension host and caches the GCFEMails vault table. The e-mail handlers rely on that host and
' cache, so SetDesigner must be called with a host first. AddEmail_Click opens frmSelectEmail and
' appends the chosen address to the text box.
Imports FenveTor.InnoCielo.Meridian.Scripting
Public Class frmTransferOwnership

    Private _OK As Boolean = False
    Private m_ExtensionHost As InnoCielo.Meridian.Extensions.IBCExtensionHost = Nothing
    Private m_EmailsArray() As String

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


    Sub SetShareNames(ByVal SharesList As String)
        Dim tmpSplit() As String
        Dim item As String

        ' A trailing or doubled ";" produces empty pieces, which are skipped, so "A;B;" adds two
        ' shares.
        tmpSplit = Split(SharesList, ";")
        For Each item In tmpSplit
            If item.Length > 0 Then
                Me.cmbTargetShare.Items.Add(item)
            End If
        Next
        ' Assumes at least one non-empty share name was added; otherwise no index 0 exists.
        Me.cmbTargetShare.SelectedIndex = 0
    End Sub

    Sub SetDesigner(ByVal ExtensionHost As InnoCielo.Meridian.Extensions.IBCExtensionHost)
        Dim retval As Array
        Dim index As Long

        m_ExtensionHost = ExtensionHost
        If m_ExtensionHost Is Nothing = False Then
            'read the e-mail table
            retval = m_ExtensionHost.ScriptObjects.Vault.Table("GCFEMails").GetValues(Nothing, Nothing, "EMail")
            'get the data to fill the array
            If retval.Length > 0 Then
                ' The table values come back two-dimensional, with the addresses in row 0; three
                ' values give UBound 2 and a three-slot array, indexed from the same bounds.
                m_EmailsArray = New String(UBound(retval, 2)) {}
                For index = LBound(retval, 2) To UBound(retval, 2)
                    m_EmailsArray(index) = CStr(retval(0, index))
                Next
            Else
                ' With no stored addresses, this still creates a two-slot array of Nothing
                ' entries, so AlreadyInArray and AddEmail_Click can loop without a null array.
                ReDim m_EmailsArray(1)
            End If

        End If

    End Sub


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Setting DialogResult lets a caller using ShowDialog see OK as well as the OK property.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._OK = True
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._OK = False
        Me.Close()
    End Sub

    '--------------------NOTIFICATION LIST HANDLERS -------------------------------------------------
    Private Sub AddSingleEMail(ByVal str As String)
        If Me.AlreadyInArray(str) = False Then
            ' Writes only to the vault table; the duplicate check uses the list cached by
            ' SetDesigner.
            m_ExtensionHost.ScriptObjects.Vault.Table("GCFEMails").AddValues("EMail", str)
        End If
    End Sub

    Private Function AlreadyInArray(ByVal str As String) As Boolean
        Dim index As Integer

        For index = 0 To UBound(m_EmailsArray, 1)
            If StrComp(m_EmailsArray(index), str, vbTextCompare) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub AddEmailsToTable()
        Dim tmpSplit() As String, index As Integer
        'This method split the txtEmail.text into partial items and add it to the table.
        'the string is something like email@companyname.com;email@otherone.com;email@other.com;
        tmpSplit = Split(Me.txtEMail.Text, ";")
        For index = LBound(tmpSplit) To UBound(tmpSplit)
            If Len(tmpSplit(index)) > 0 Then Me.AddSingleEMail(tmpSplit(index))
        Next

    End Sub

    Private Sub AddEmail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddEmail.Click

        Dim dlg As New frmSelectEmail
        Dim selection As String
        Dim index As Long
        Dim tmpStr As String

        'Fill the list with the emails from the table
        If IsArray(m_EmailsArray) Then
            'insert all the emails from the table
            For index = LBound(m_EmailsArray) To UBound(m_EmailsArray)
                If Len(m_EmailsArray(index)) > 0 Then dlg.listEmails.Items.Add(m_EmailsArray(index))
            Next
        End If

        'add also the email of user which calls the dialog
        tmpStr = m_ExtensionHost.ScriptObjects.User.EmailAddress
        ' The caller's own address is offered only when it is not already among the table entries.
        If Len(tmpStr) > 0 And Me.AlreadyInArray(tmpStr) = False Then
            dlg.listEmails.Items.Add(tmpStr)
        End If


        If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            selection = CStr(dlg.listEmails.Items(dlg.listEmails.SelectedIndex))
            ' Trimming first lets whitespace-only text count as empty, so the selection replaces
            ' it instead of being appended after a separator.
            Me.txtEMail.Text = Trim(Me.txtEMail.Text)
            If Len(Me.txtEMail.Text) = 0 Then
                Me.txtEMail.Text = selection
            Else
                If ThereIsInTheListOfShares(Me.txtEMail.Text, selection) Then
                    MsgBox(selection + " is already in the list")
                ElseIf Me.txtEMail.Text.EndsWith(";") Then
                    Me.txtEMail.Text = Me.txtEMail.Text & selection
                Else
                    Me.txtEMail.Text = Me.txtEMail.Text & ";" & selection
                End If
            End If

        End If

        ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
        dlg.Dispose()
        dlg = Nothing

    End Sub


End Class
