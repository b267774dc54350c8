Imports FenveTor.InnoCielo.Meridian.Extensions

Public Module modRemoteCalls
    ''' <summary>
    ''' The strings CallRemote puts in its status arrays repeat these texts as literals, so the two
    ''' must be changed together.
    ''' </summary>
    Public Class StatusError
        Public Const SERVERNOTFOUND = "Document or server not found."
        Public Const UNEXECTEDERROR = "An unexpected error occurred."
        Public Const DOCUMENTNOTFOUND = "Document not found."
        Public Const TIMEOUT = "The operation timed out."
        Public Const SERVICEUNAVAILABLE = "Service is unavailable."
    End Class


    ''' <summary>
    ''' Routes by URL. An address containing .asmx after its first character goes to the web
    ''' service. Others go to the vault's CallRemote when DocID is empty, or to the document's
    ''' CallRemote otherwise. Failures come back as return values, so callers may get the remote
    ''' result, a four-element status array, a message string or Nothing, and must check the type.
    ''' </summary>
    Function CallRemote(ByVal ext As IBCExtensionHost,
                        ByVal RemoteBaseURL As String,
                        ByVal RemoteVaultDisplayName As String,
                        ByVal UserName As String,
                        ByVal UserPassword As String,
                        ByVal DocID As String,
                        ByVal CallType As Object,
                        ByVal ScriptExpr As String,
                        ByVal vArg As Object) As Object
        Try
            If (RemoteBaseURL.IndexOf(".asmx") > 0) Then
                Return CallALLALIOWebService(RemoteBaseURL,
                                         UserName,
                                         UserPassword,
                                         DocID,
                                         ScriptExpr,
                                         vArg)
            Else
                If String.IsNullOrEmpty(DocID) Then
                    Return ext.ScriptObjects.Vault.CallRemote(RemoteBaseURL,
                                                              UserName,
                                                              UserPassword,
                                                              RemoteVaultDisplayName,
                                                              ScriptExpr,
                                                              vArg)
                Else
                    Return ext.ScriptObjects.Document.CallRemote(RemoteBaseURL,
                                                                 UserName,
                                                                 UserPassword,
                                                                 RemoteVaultDisplayName,
                                                                 ScriptExpr,
                                                                 vArg)
                End If
            End If
        Catch ex As FenveTor.InnoCielo.Meridian.MeridianException
            ' Only COM errors wrapped in a MeridianException get code-specific handling; any other
            ' MeridianException returns its message.
            If (TypeOf ex.InnerException Is System.Runtime.InteropServices.COMException) Then
                Dim iex = CType(ex.InnerException, System.Runtime.InteropServices.COMException)
                ' Status arrays carry the message in index 2 and empty strings in the other three
                ' slots.
                Dim rtn(3) As Object
                ' This code maps to Document not found for any expression. The next three codes
                ' are mapped only when ScriptExpr names a status function, so other calls with
                ' those codes reach the message box.
                If (iex.ErrorCode = -2147213106) Then
                    rtn(0) = ""
                    rtn(1) = ""
                    rtn(2) = "Document not found."
                    rtn(3) = ""
                    Return rtn
                ElseIf (iex.ErrorCode = -2146697209 And IsStatusFunction(ScriptExpr)) Then
                    rtn(0) = ""
                    rtn(1) = ""
                    rtn(2) = "Document or server not found."
                    rtn(3) = ""
                    Return rtn
                ElseIf (iex.ErrorCode = -2146697214 And IsStatusFunction(ScriptExpr)) Then
                    rtn(0) = ""
                    rtn(1) = ""
                    rtn(2) = "The operation timed out."
                    rtn(3) = ""
                    Return rtn
                ElseIf (iex.ErrorCode = -2147352319 And IsStatusFunction(ScriptExpr)) Then
                    rtn(0) = ""
                    rtn(1) = ""
                    rtn(2) = iex.Message
                    rtn(3) = ""
                    Return rtn
                Else
                    ' Any other COM error shows the vault name, URL, message and code in a message
                    ' box, and the call returns Nothing.
                    MsgBox(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Error_doing_remote_call,
                                         RemoteVaultDisplayName, RemoteBaseURL, iex.Message, iex.ErrorCode))
                    Return Nothing
                End If
            Else
                Return ex.Message
            End If
        Catch ex As System.Net.WebException
            Return (ex.Message)
        Catch ex As InvalidOperationException
            ' An InvalidOperationException is reported with the extension-incompatibility resource
            ' text.
            Return My.Resources.ALLALIOCollaborationStatusResources.Collaboration_extension_not_compatible
        Catch ex As System.Web.Services.Protocols.SoapException
            ' A SOAP fault returns its detail element's text when there is one, otherwise its
            ' message.
            Return If(ex.Detail Is Nothing, ex.Message, ex.Detail.InnerText.ToString)
        Catch ex As Exception
            Return ex.Message
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches the two status script names, case-insensitively under invariant culture.
    ''' </summary>
    Private Function IsStatusFunction(ByVal functionname As String) As Boolean
        Return IIf(functionname.Equals("ALLALIODocumentStatus", StringComparison.InvariantCultureIgnoreCase) Or
                   functionname.Equals("GetDocumentConsistencyStatus", StringComparison.InvariantCultureIgnoreCase),
                   True, False)
    End Function

    ''' <summary>
    ''' Calls a remote function through the ALLALIORemoteAccess proxy, using the system proxy and
    ''' the given credentials. An array vArg is copied element by element. Any other vArg becomes a
    ''' single Nothing argument. FormatArgument then packs the arguments into the four string-array
    ''' slots that CallWithStringArray takes.
    ''' </summary>
    Public Function CallALLALIOWebService(ByVal Url As String,
                                            ByVal UserName As String,
                                            ByVal UserPassword As String,
                                            ByVal DocID As String,
                                            ByVal FunctionName As String,
                                        ByVal vArg As Object) As Object

        CallALLALIOWebService = Nothing
        Using allalioAccess As New AllalioSharePointService.ALLALIORemoteAccess
            ProxyAuth(allalioAccess)
            allalioAccess.Url = Url
            allalioAccess.Credentials = GetCredentials(UserName, UserPassword)
            Dim arguments As Object()
            If IsArray(vArg) Then
                ReDim arguments(UBound(vArg))
                For i As Long = 0 To UBound(vArg)
                    arguments(i) = vArg(i)
                Next
            Else
                ReDim arguments(0)
                arguments(0) = Nothing
            End If
            Dim format As ArrayList = FormatArgument(arguments)

            Dim errcode As Integer
            CallALLALIOWebService = allalioAccess.CallWithStringArray(FunctionName, _
                                                                DocID, format(0), format(1), format(2), format(3), errcode)
        End Using
    End Function

    ''' <summary>
    ''' Uses the system proxy settings, authenticated with the current user's default credentials.
    ''' </summary>
    Private Sub ProxyAuth(ByRef service As AllalioSharePointService.ALLALIORemoteAccess)
        Dim proxy As System.Net.IWebProxy
        proxy = System.Net.WebRequest.GetSystemWebProxy
        proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
        service.Proxy = proxy
    End Sub

    ''' <summary>
    ''' Fills positional slots with a string array or Nothing. A String() is kept as is, an Object()
    ''' becomes strings via ToString on each element, and any other value becomes a one-element
    ''' array. A Nothing argument leaves its slot Nothing and appends one extra slot at the end.
    ''' Only slots 0 to 3 reach the web call.
    ''' </summary>
    Private Function FormatArgument(ByVal arguments As Object()) As ArrayList
        Dim list As New ArrayList
        list.Add(Nothing)
        list.Add(Nothing)
        list.Add(Nothing)
        list.Add(Nothing)
        Dim index As Integer = 0
        For Each a As Object In arguments
            If Not a Is Nothing Then
                If TypeOf a Is String() Then
                    list(index) = CType(a, String())
                ElseIf TypeOf a Is Object() Then
                    Dim stringList As New List(Of String)
                    ' The slot is reassigned after each element and ends holding the full array.
                    ' An empty Object() leaves it Nothing.
                    For Each b As Object In a
                        stringList.Add(b.ToString)
                        list(index) = stringList.ToArray
                    Next
                Else
                    list(index) = New String() {a.ToString}
                End If
            Else
                list.Add(Nothing)
            End If
            index += 1
        Next
        Return list
    End Function

    Function CallSPWebService(ByVal RemoteBaseURL As String,
                              ByVal UserName As String,
                              ByVal UserPassword As String) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' A name like dom\svc gives user svc in domain dom. A name with more than one backslash, such
    ''' as a\b\c, throws ALLALIOException. A name without a backslash yields a credential with no
    ''' domain.
    ''' </summary>
    Public Function GetCredentials(ByVal UserName As String, ByVal UserPassword As String) As System.Net.ICredentials
        Dim Credentials As System.Net.ICredentials
        Dim domainname As String = String.Empty
        If (UserName.Contains("\")) Then
            Dim v = Split(UserName, "\", , CompareMethod.Text)
            If IsArray(v) Then
                If v.GetUpperBound(0).Equals(1) Then
                    domainname = v(0)
                    UserName = v(1)
                Else
                    Throw (New ALLALIOException(My.Resources.ALLALIOCollaborationStatusResources.Username_not_in_correct_format))
                End If
            Else
                Throw (New ALLALIOException(My.Resources.ALLALIOCollaborationStatusResources.Username_not_in_correct_format))
            End If
        End If
        If (String.IsNullOrEmpty(domainname)) Then
            Credentials = New System.Net.NetworkCredential(UserName, UserPassword)
        Else
            Credentials = New System.Net.NetworkCredential(UserName, UserPassword, domainname)
        End If

        Return Credentials
    End Function


End Module
