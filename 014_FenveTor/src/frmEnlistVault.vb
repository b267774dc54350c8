' Collects email addresses and a vault share to enlist, saving new addresses to the vault's
' GCFEMails table. SetDesigner has to run before the other members: it stores the host and loads
' the known addresses into m_EmailsArray, which later duplicate checks and the picker read.
' AddEmail_Click fills a picker with those addresses and the current user's address, then appends
' the choice to the ";"-separated text box. On OK, every address typed there that is not already
' known is written to the table and appended to the array. CheckSpShare looks the selected share
' up in the ALLALIOShares table and flags it when its root URL contains ".asmx".
Imports FenveTor.InnoCielo.Meridian.Extensions
Public Class frmEnlistVault

    ''' <summary>
    ''' Set to True only on the OK path; Cancel leaves it unchanged.
    ''' </summary>
    Public OK As Boolean
    ''' <summary>
    ''' Addresses already in GCFEMails plus those added in this session; it grows by one slot for
    ''' each address that is saved.
    ''' </summary>
    Dim m_EmailsArray() As String
    Public m_ExtensionHost As IBCExtensionHost = Nothing
    Private bSpShareSelected As Boolean
    ''' <summary>
    ''' Two-dimensional result of ALLALIOShares: index 0 holds share names and index 1 holds root
    ''' URLs, with one column per share. It is kept between calls, so CheckSpShare can be called
    ''' with bGetShares False after a first load.
    ''' </summary>
    Private Shares As Object
    Public SpInfo As Object

#Region "Utilities"

    Private Function AlreadyInArray(ByVal str As String) As Boolean
        Dim i As Integer

        For i = 0 To UBound(m_EmailsArray)
            If StrComp(m_EmailsArray(i), str, vbTextCompare) = 0 Then
                Return True
            End If
        Next i

        Return False

    End Function

    Private Sub AddSingleEMail(ByVal str As String)
        ' Checks the addresses read in SetDesigner; addresses added here are appended to
        ' that list.
        If (Not String.IsNullOrEmpty(str) AndAlso Not AlreadyInArray(str)) Then
            ' The address is written to the table first, then appended to the array. A repeat
            ' later in the same text, such as "a@x;A@X", is then found by AlreadyInArray and
            ' skipped.
            m_ExtensionHost.ScriptObjects.Vault.Table("GCFEMails").AddValues("EMail", str)
            ReDim Preserve m_EmailsArray(UBound(m_EmailsArray) + 1)
            m_EmailsArray(UBound(m_EmailsArray)) = str
        End If
    End Sub

    Private Function EmailInText(ByVal s As String) As Boolean
        ' Each part is trimmed before the case-insensitive compare, so " b@y " in the box matches
        ' "b@y".
        For Each part As String In Split(txtEMail.Text, ";")
            If StrComp(Trim(part), s, vbTextCompare) = 0 Then Return True
        Next
        Return False
    End Function

    Private Sub AddEmailsToTable()
        Dim emails() As String, i As Integer

        ' Parts are not trimmed here, so "a@x; b@y" passes " b@y", with its leading space, to
        ' AddSingleEMail.
        emails = Split(txtEMail.Text, ";")
        For i = LBound(emails) To UBound(emails)
            If Len(emails(i)) > 0 Then
                AddSingleEMail(emails(i))
            End If
        Next i

    End Sub

    Public Sub SetDesigner(ByVal ExtensionHost As IBCExtensionHost)
        Dim i As Long

        m_ExtensionHost = ExtensionHost

        ' Read emails from database
        If (m_ExtensionHost Is Nothing = False) Then
            ' The result is read as (column, row), so the address of row i is emlInfo(0, i).
            Dim emlInfo As Array = m_ExtensionHost.ScriptObjects.Vault.Table("GCFEMails").GetValues(Nothing, Nothing, "EMail")
            If (emlInfo.Length > 0) Then
                ' Sized to the last row index, giving one slot per stored address.
                ReDim m_EmailsArray(UBound(emlInfo, 2))
                For i = LBound(emlInfo, 2) To UBound(emlInfo, 2)
                    m_EmailsArray(i) = emlInfo(0, i)
                Next i
            Else
                ReDim m_EmailsArray(1)
            End If
        End If
    End Sub
    Public Sub SetShareNames(ByVal SharesList As String)
        For Each str As String In Split(SharesList, ";")
            ' Empty segments from leading, trailing or doubled ";" are skipped.
            If (Len(str) > 0) Then cmbVaultToEnlist.Items.Add(str)
        Next
        ' Needs at least one non-empty name; on an empty combo, index 0 raises
        ' ArgumentOutOfRangeException.
        cmbVaultToEnlist.SelectedIndex = 0
    End Sub
#End Region

#Region "From & To Button states"

    Private Sub SelectSpLocationVisible(ByVal state As Boolean)
        btnSelectSPLocation.Visible = state
        btnSelectSPLocation.Enabled = True
        If CheckNoLocations() Then btnSelectSPLocation.Visible = False
    End Sub
    Private Function CheckNoLocations() As Boolean
        Return True
    End Function

    Public Sub CheckSpShare(ByVal selectedshare As String, Optional ByVal bGetShares As Boolean = False)
        If bGetShares Then
            Shares = m_ExtensionHost.ScriptObjects.Vault.Table("ALLALIOShares").GetValues(Nothing, Nothing, New String() {"ShareName", "RootURL"})
        End If
        ' State is reset before the scan, so a share that does not match leaves the flag False and
        ' both buttons hidden.
        bSpShareSelected = False
        SelectSpLocationVisible(False)
        btnSelecSPList.Visible = False
        If IsArray(Shares) Then
            For i As Integer = 0 To UBound(Shares, 2)
                ' Share names are compared exactly. The first matching share whose URL contains
                ' ".asmx" sets the flag and ends the scan.
                If selectedshare = Shares(0, i) Then
                    If InStr(1, CStr(Shares(1, i)), ".asmx") > 0 Then
                        bSpShareSelected = True
                        SelectSpLocationVisible(True)
                        Exit Sub
                    End If
                End If
            Next i
        End If
    End Sub
#End Region

#Region "Click Event Handlers"
    'handlers
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Addresses are saved before the confirmation prompt. Answering No keeps the dialog open,
        ' but the addresses are already in the table.
        AddEmailsToTable()
        If bSpShareSelected Then
            SetShareNameInCombo()   'fix share name before returning to main form
            If Not CheckNoLocations() AndAlso Not IsArray(SpInfo) AndAlso MsgBox("You have selected the SharePoint ALLALIO Share without pointing a Location." & vbNewLine & _
                                        "The document will be sent to Site/Library defined in configuration. Are you sure you want to continue?", _
                                        MsgBoxStyle.YesNo + MsgBoxStyle.Question, "ALLALIO-SharePoint") = MsgBoxResult.No Then Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        OK = True
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub AddEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddEmail.Click

        Dim frm As New frmSelectEmail
        Dim i As Long, UserEmail As String

        'populate list with existing email addresses
        If IsArray(m_EmailsArray) Then
            For i = LBound(m_EmailsArray) To UBound(m_EmailsArray)
                If (Len(m_EmailsArray(i)) > 0) Then
                    frm.listEmails.Items.Add(m_EmailsArray(i))
                End If
            Next i
        End If

        'add current vault user email 
        UserEmail = m_ExtensionHost.ScriptObjects.User.EmailAddress
        If (Len(UserEmail) > 0) Then
            If Not AlreadyInArray(UserEmail) Then
                frm.listEmails.Items.Add(UserEmail)
            End If
        End If

        'ask user to select from the list
        If (frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then

            'insert new email to the existing list
            Dim s As String
            ' The picker's selected item is read by its index once the picker returns OK.
            s = CStr(frm.listEmails.Items(frm.listEmails.SelectedIndex))

            'remove any trailing/leading spaces
            txtEMail.Text = Trim(txtEMail.Text)

            'based on text box content, decide what to do
            If Len(txtEMail.Text) = 0 Then
                txtEMail.Text = s
            Else
                'check if already in the list
                If EmailInText(s) Then
                    MsgBox(s & " is already in the list")
                Else
                    ' Example: "a@x;" becomes "a@x;b@y", and "a@x" also becomes "a@x;b@y", so
                    ' exactly one separator is placed between addresses.
                    If txtEMail.Text.EndsWith(";") Then
                        txtEMail.Text &= s
                    Else
                        txtEMail.Text &= ";" & s
                    End If
                End If
            End If
        End If
        frm.Dispose()
        frm = Nothing
    End Sub
#End Region

#Region "Share Name - library name"

    ''' <summary>
    ''' Example: "Docs" and "Lib" give "Docs   &lt;Lib&gt;".
    ''' </summary>
    Private Function MakeShareDisplayName(ByVal ShareName As String, ByVal libName As String) As String

        Dim s As String

        s = ShareName & "   <" & libName & ">"
        Return s
    End Function

    Private Function GetShareFromDisplayName(ByVal comboshare As String) As String

        Dim s As String

        If InStr(1, comboshare, "<", vbTextCompare) = 0 Then
            s = comboshare.Trim
        Else
            ' InStr is 1-based, so the length passed to Substring is one less than the position.
            ' For "Docs   <Lib>", "<" is at 8, Substring(0, 7) gives "Docs   ", and Trim gives
            ' "Docs".
            s = comboshare.Substring(0, InStr(1, comboshare, "<", vbTextCompare) - 1).Trim
        End If

        Return s
    End Function
    Private Sub SetShareNameInCombo()
        ' Replaces the selected item's text in place with the bare share name, dropping any
        ' "<library>" suffix.
        cmbVaultToEnlist.Items(cmbVaultToEnlist.SelectedIndex) = GetShareFromDisplayName(cmbVaultToEnlist.Text)
    End Sub
#End Region

End Class
