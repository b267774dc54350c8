' Wraps a SOAP document-management service for a Windows Forms client: it lists workspaces and
' their root folders, loads folder trees into a TreeView, resolves folder paths and IDs, and edits
' folder metadata. Each constructor fixes one authentication mode: either Base64 "user:password"
' is sent in every request, or a ticket is issued once and replayed as a cookie. Every private API
' method branches on that mode. Public methods open a fresh service client per call, hand it to a
' private method that sets URL, proxy and credentials, and rethrow SoapException as Exception with
' the fault detail text. Workspaces loaded by KronoListWorkspaces stay in a shared list that
' WorkspaceRootFolders then fills in place.
Imports FenveTor.KronoProxy

Imports System.Net
Imports System.Net.Security
Imports System.Web.Services.Protocols
Imports System.Security.Authentication
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.IO
Imports System.Windows.Forms

Public Class KronodocWebService

    Private WebServiceUrl As String = "https://home.kronodoc.fi/kronodoc/ws/soap"
    ''' <summary>
    ''' Holds Base64 of "user:password", built in both constructors. It is sent only when ticket
    ''' authentication is off, and it is always sent when a ticket is issued.
    ''' </summary>
    Private uidpwd As String = ""
    ''' <summary>
    ''' Shared by all requests in ticket mode, so the cookie added once by the ticket constructor is
    ''' replayed on every later call.
    ''' </summary>
    Private _cooki As New System.Net.CookieContainer
    ''' <summary>
    ''' Starts True. Only the password-only constructor sets it False, so the four-argument
    ''' constructor relies on this default.
    ''' </summary>
    Private useTicketAuth As Boolean = True

    ''' <summary>
    ''' Filled by GetWorkspaces and returned by reference from the public GetWorkspaces. Callers
    ''' therefore see, and can change, the same list that WorkspaceRootFolders updates.
    ''' </summary>
    Private _workspaces As New List(Of workspace)
    Private _roots As New List(Of String)
    ''' <summary>
    ''' -1 means "leave the client default". Only GetFldStructure applies this value.
    ''' </summary>
    Private _timeout As Integer = -1

    Public WriteOnly Property settimeout() As Integer
        Set(ByVal value As Integer)
            _timeout = value
        End Set
    End Property

    ''' <summary>
    ''' Root-folder names hidden by ListRootFolders. Matching is exact and case-sensitive, because
    ''' List.IndexOf uses default string equality.
    ''' </summary>
    Private ExcludeList As New List(Of String)
    Public Class workspace
        Public ID As String
        Public name As String
        Public Code As String
        Public Type As String
        Public Description As String
        Private _Roots As List(Of rootfolder)
        Private _Index As Integer
        ''' <summary>
        ''' Set False by WorkspaceRootFolders when loading its root folders fails, so callers can
        ''' grey out the workspace.
        ''' </summary>
        Public selectable As Boolean = True

        Public Property Roots() As List(Of rootfolder)
            Get
                Return _Roots
            End Get
            Set(ByVal value As List(Of rootfolder))
                _Roots = value
            End Set
        End Property

        Public Property Index() As Integer
            Get
                Return _Index
            End Get
            Set(ByVal value As Integer)
                _Index = value
            End Set
        End Property

    End Class

    Public Structure rootfolder
        Public ID As String
        Public name As String
    End Structure

    ''' <summary>
    ''' Password-only mode: the credentials travel inside each request and no ticket is issued. A
    ''' non-empty url is treated as a base address, and the SOAP path is appended to it.
    ''' </summary>
    Public Sub New(ByVal url As String, ByVal user As String, ByVal password As String)
        If Not String.IsNullOrEmpty(url) Then WebServiceUrl = url & "/kronodoc/ws/soap"
        uidpwd = Base64Encode.ToBase64(user & ":" & password)
        useTicketAuth = False
        ExcludeList.Add("Templates")
        ExcludeList.Add("Searches")
        ' Both ServicePointManager settings are process-wide, so they affect every HTTP request in
        ' the application, not just this instance.
        InitiateSSLTrust()
        Expect100ContinueBehavior()


    End Sub

    ''' <summary>
    ''' Ticket mode: the credentials are used once to issue a ticket for userid, and the ticket is
    ''' stored as a cookie for later calls.
    ''' </summary>
    Public Sub New(ByVal url As String, ByVal user As String, ByVal password As String, ByVal userid As String)
        If Not String.IsNullOrEmpty(url) Then WebServiceUrl = url & "/kronodoc/ws/soap"
        uidpwd = Base64Encode.ToBase64(user & ":" & password)

        InitiateSSLTrust()
        Expect100ContinueBehavior()

        Try
            Using service As New Kronodoc
                Dim ipaddress As String = "this"
                ' With a url given, the cookie is scoped to that base address's path rather than
                ' to the full SOAP path. Without one, it is scoped to the default endpoint's path
                ' and host.
                Dim serviceUri As New Uri(If(String.IsNullOrEmpty(url), WebServiceUrl, url))
                ' Typed as Object, so the later access to (0).Ticket is late-bound and resolved at
                ' run time.
                Dim authenticationtickets As Object = New Object
                Try
                    authenticationtickets = IssueAuthTicket(service, ipaddress, userid)
                Catch ioe As InvalidOperationException
                    Throw New Exception(String.Format(My.Resources.FensaRixResources.User_failed_to_issue_1, user, userid), ioe)
                Catch ex As Exception
                    Throw New Exception(String.Format(My.Resources.FensaRixResources.User_failed_to_issue_2, user, userid, ex.Message), ex)
                End Try

                ' The ticket is expected in "name=value" form. For example, "T=abc" becomes cookie
                ' name "T" and value "abc". Only the first two split parts are used.
                Dim ticketvalues As String() = authenticationtickets(0).Ticket.Split("=")
                Dim _cookie As New System.Net.Cookie(ticketvalues(0), ticketvalues(1), serviceUri.LocalPath, serviceUri.Host)
                _cooki.Add(_cookie)
            End Using

        Catch ufe As UriFormatException
            Throw New Exception(String.Format(My.Resources.FensaRixResources.Uri_format_exception, WebServiceUrl), ufe)
        Catch se As SoapException
            Throw New Exception(se.Detail.InnerText, se)
        End Try

        ExcludeList.Add("Templates")
        ExcludeList.Add("Searches")

    End Sub

#Region "Public methods"
    Public Function GetWorkspaces() As List(Of workspace)
        Return _workspaces
    End Function
    ''' <summary>
    ''' Appends the visible workspaces to the shared list; the existing list is not cleared first.
    ''' Fault and URI errors are rethrown with readable messages.
    ''' </summary>
    Public Sub KronoListWorkspaces()
        Dim username As String = String.Empty
        Try
            Using service As New Kronodoc
                GetWorkspaces(service)
                For Each w As workspace In _workspaces
                    _workspaces.IndexOf(w)

                Next
            End Using
        Catch ufe As UriFormatException

            If Not String.IsNullOrEmpty(username) Then Throw New Exception(String.Format(My.Resources.FensaRixResources.Uri_format_exception_2, WebServiceUrl, username), ufe) Else Throw New Exception(String.Format(My.Resources.FensaRixResources.Uri_format_exception, WebServiceUrl), ufe)
        Catch se As SoapException
            Throw New Exception(se.Detail.InnerText, se)
        End Try

    End Sub
    ''' <summary>
    ''' witem must be the same instance as one in the shared list. IndexOf compares references here,
    ''' so a copy gives -1, and indexing with -1 throws.
    ''' </summary>
    Public Sub WorkspaceRootFolders(ByVal witem As workspace)
        Dim username As String = String.Empty
        Try
            Using service As New Kronodoc

                Dim i As Integer = _workspaces.IndexOf(witem)

                ' Any failure while listing roots marks the workspace unselectable instead of
                ' stopping the caller.
                Try
                    _workspaces(i).Roots = ListRootFolders(service, witem.ID)
                Catch ex As Exception
                    _workspaces(i).selectable = False
                End Try


            End Using
        Catch ufe As UriFormatException

            If Not String.IsNullOrEmpty(username) Then Throw New Exception(String.Format(My.Resources.FensaRixResources.Uri_format_exception_2, WebServiceUrl, username), ufe) Else Throw New Exception(String.Format(My.Resources.FensaRixResources.Uri_format_exception, WebServiceUrl), ufe)
        Catch se As SoapException
            Throw New Exception(se.Detail.InnerText, se)
        End Try

    End Sub
    ''' <summary>
    ''' Builds TreeView nodes under tree from the folder subtree rooted at FolderID. depth is passed
    ''' to the server unchanged when non-empty.
    ''' </summary>
    Public Sub KronoFolderStructure(ByVal WorkspaceID As String, ByVal FolderID As String, ByRef tree As TreeView, ByVal depth As String)

        Try
            Using service As New Kronodoc

                GetFldStructure(service, WorkspaceID, FolderID, tree, depth)

            End Using
        Catch se As SoapException
            Throw New Exception(se.Detail.InnerText, se)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the ID of the folder matching a backslash-separated path, or an empty string when
    ''' the service returns no folder.
    ''' </summary>
    Public Function getFolder(ByVal WorkspaceID As String, ByVal FolderPath As String) As String
        Try
            Using service As New Kronodoc

                Return EnsureFolderPath(service, WorkspaceID, FolderPath)

            End Using
        Catch se As SoapException
            Throw New Exception(se.Detail.InnerText, se)
        End Try
    End Function
    ''' <summary>
    ''' Passes empty field-name arrays, so only the folder name is returned and no custom property
    ''' values are gathered.
    ''' </summary>
    Public Function GetFolderByID(ByVal WorkspaceID As String, ByVal id As String) As String
        Try
            Using service As New Kronodoc
                Dim fieldnames As String() = New String() {}
                Dim fieldvalues As Object() = New Object() {}
                Return GetFolderByFolderID(service, WorkspaceID, id, fieldnames, fieldvalues)
            End Using
        Catch se As SoapException
            Throw New Exception(se.Detail.InnerText, se)
        End Try
    End Function
    ''' <summary>
    ''' Applies lifecycle, type and custom property changes to one folder. Empty lifecycle or type
    ''' codes leave those attributes out of the request.
    ''' </summary>
    Public Function UpdateFolder(ByVal WorkspaceID As String, ByVal folderID As String, ByVal Lifecycle As String, ByVal type As String, ByVal properties As Dictionary(Of String, Object)) As String

        Try
            Using service As New Kronodoc
                Return EditFolder(service, WorkspaceID, folderID, Lifecycle, type, properties)
            End Using
        Catch se As SoapException
            Throw New Exception(se.Detail.InnerText, se)
        End Try

    End Function
#End Region

#Region "KRONODOC API"
    ''' <summary>
    ''' Keeps only workspaces whose status ID appears in the response's status table and whose
    ''' status has no frozen marker. Workspaces with an unknown status are dropped too.
    ''' </summary>
    Private Sub GetWorkspaces(ByRef svc As Kronodoc)
        svc.Url = WebServiceUrl

        ' Each private API method sets the URL, turns off pre-authentication and assigns the proxy
        ' on the client it receives, so every public call starts from the same setup.
        svc.PreAuthenticate = False

        ProxyAuth(svc)

        Dim tkt As New TListWorkspacesRequest()
        ' In password mode the credentials ride in the request body. In ticket mode the shared
        ' cookie container carries the ticket instead.
        If Not useTicketAuth Then
            tkt.uidpwd = uidpwd
        Else
            svc.CookieContainer = _cooki
        End If
        Dim tkto As TListWorkspacesOperation = svc.ListWorkspaces(tkt)
        Dim wkspc As TWorkspace() = tkto.Response.WorkspaceList
        Dim statuses As TAttributes = tkto.Response.Attributes
        Dim idx As Long

        For Each wkitem As TWorkspace In wkspc
            idx = IndexOfStatus(wkitem.status, statuses.WorkspaceStatus)
            If idx >= 0 AndAlso CType(statuses.WorkspaceStatus.GetValue(idx), TObjectStatus).frozen Is Nothing Then
                Dim w As New workspace
                w.ID = wkitem.id
                w.Code = wkitem.code
                w.name = wkitem.name
                w.Type = wkitem.type
                w.Description = wkitem.Description
                _workspaces.Add(w)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Linear search returning the position of the status whose id matches, or -1. For example,
    ''' with status IDs {"a","b"} and id "b", idx goes 0 then 1 and 1 is returned.
    ''' </summary>
    Private Function IndexOfStatus(ByVal id As String, ByVal attributes As TObjectStatus()) As Long
        Dim idx As Long = -1

        For Each attr As TObjectStatus In attributes
            idx += 1
            If String.Equals(attr.id, id) Then Return idx
        Next

        Return -1
    End Function
    Private Function ListRootFolders(ByRef svc As Kronodoc, ByVal workspaceID As String) As List(Of rootfolder)
        svc.Url = WebServiceUrl

        svc.PreAuthenticate = False

        ProxyAuth(svc)


        Dim tkt As New TListFoldersRequest()
        If Not useTicketAuth Then
            tkt.uidpwd = uidpwd
        Else
            svc.CookieContainer = _cooki
        End If

        tkt.ItemElementName = ItemChoiceType1.workspaceid
        tkt.Item = workspaceID
        tkt.Item1ElementName = Item1ChoiceType1.rootfolders
        ' Asks for the workspace's root folders only, not a deeper listing.
        tkt.Item1 = "1"
        tkt.norequest = "1"
        Dim resp As TFolder() = svc.ListFolders(tkt).Response.Folder

        Dim _rootfolders As New List(Of rootfolder)

        For Each rootfolder As TFolder In resp

            ' Skips unnamed folders and those named in ExcludeList, such as "Templates".
            If Not String.IsNullOrEmpty(rootfolder.name) AndAlso Not ExcludeList.IndexOf(rootfolder.name) >= 0 Then
                Dim rfolder As New rootfolder
                rfolder.name = rootfolder.name
                rfolder.ID = rootfolder.id
                _rootfolders.Add(rfolder)
            End If
        Next

        Return _rootfolders
    End Function
    Private Function GetFldStructure(ByRef svc As Kronodoc, ByVal workspaceID As String, ByVal folderID As String, ByRef tree As TreeView, ByVal depth As String) As List(Of String)
        svc.Url = WebServiceUrl

        svc.PreAuthenticate = False

        ' The configured timeout is applied only here, since folder-structure requests can be the
        ' slowest.
        If Not _timeout.Equals(-1) Then svc.Timeout = _timeout
        ProxyAuth(svc)
        Dim tkt As New TGetFolderStructureRequest()

        If Not useTicketAuth Then
            tkt.uidpwd = uidpwd
        Else
            svc.CookieContainer = _cooki
        End If

        tkt.ItemElementName = ItemChoiceType1.workspaceid
        tkt.Item = workspaceID
        tkt.Item1ElementName = Item1ChoiceType.folderid
        tkt.Item1 = folderID
        If Not String.IsNullOrEmpty(depth) Then tkt.depth = depth
        tkt.norequest = "1"
        Dim resp As TFolderTreeNode() = svc.GetFolderStructure(tkt).Response.FolderTree

        Dim treenodes As List(Of String) = New List(Of String)
        ' Results go into tree through getnode. The returned list itself is never filled.
        If Not resp Is Nothing Then getnode(resp, Nothing, tree)

        Return treenodes
    End Function
    ''' <summary>
    ''' Walks the server tree depth-first. Top-level folders become root nodes of tree, and nested
    ''' ones are added under their parent node. Each node's Tag holds the folder ID for later
    ''' lookups.
    ''' </summary>
    Private Sub getnode(ByVal folders() As TFolderTreeNode, ByVal parentnode As TreeNode, ByRef tree As TreeView)

        For Each folder As TFolderTreeNode In folders
            Dim tn As New TreeNode(folder.name)

            If parentnode Is Nothing Then
                tree.Nodes.Add(tn)
                tn.Tag = folder.id
            Else
                parentnode.Nodes.Add(tn)
                tn.Tag = folder.id
            End If
            ' Recurses only when the server marks children with "1" and actually included them. A
            ' folder reported as having children beyond the requested depth therefore ends up as a
            ' leaf.
            If folder.haschildren.Equals("1") AndAlso Not folder.FolderTreeNode Is Nothing Then
                getnode(folder.FolderTreeNode, tn, tree)
            End If
        Next

    End Sub
    Private Function EnsureFolderPath(ByRef svc As Kronodoc, ByVal workspaceID As String, ByVal folderPath As String) As String
        svc.Url = WebServiceUrl

        svc.PreAuthenticate = False
        ProxyAuth(svc)

        Dim tkt As New TCheckFolderPathRequest()

        If Not useTicketAuth Then
            tkt.uidpwd = uidpwd
        Else
            svc.CookieContainer = _cooki
        End If
        tkt.ItemElementName = ItemChoiceType1.workspaceid
        tkt.Item = workspaceID
        ' The service checks the path one segment per array element; see pathToArray.
        tkt.pathfolder = pathToArray(folderPath)

        Dim resp As TFolder() = svc.CheckFolderPath(tkt).Response.Folder

        If Not resp Is Nothing Then
            ' Only the first returned folder is used as the match.
            Return resp(0).id
        Else
            Return String.Empty
        End If
    End Function
    Private Function EditFolder(ByRef svc As Kronodoc, ByVal workspaceID As String, ByVal id As String, ByVal LifecycleCode As String, ByVal TypeCode As String, ByVal properties As Dictionary(Of String, Object)) As String
        svc.Url = WebServiceUrl

        svc.PreAuthenticate = False

        ProxyAuth(svc)
        Dim tkt As New TEditFolderRequest()
        If Not useTicketAuth Then
            tkt.uidpwd = uidpwd
        Else
            svc.CookieContainer = _cooki
        End If
        tkt.ItemElementName = ItemChoiceType1.workspaceid
        tkt.Item = workspaceID
        tkt.Item1ElementName = Item1ChoiceType3.folderid
        tkt.Item1 = id

        If Not String.IsNullOrEmpty(LifecycleCode) Then
            tkt.Item2ElementName = Item2ChoiceType2.folderlifecycleid
            tkt.Item2 = LifecycleCode
        End If
        If Not String.IsNullOrEmpty(TypeCode) Then
            tkt.Item3ElementName = Item3ChoiceType1.foldertypeid
            tkt.Item3 = TypeCode
        End If

        tkt.customproperty = PrepareCustomProperties(properties)

        ' Asks the service to keep metadata not named in this request, so the edit changes only
        ' the fields sent.
        tkt.keepundefmeta = "1"
        tkt.norequest = "1"

        svc.EditFolder(tkt)
        ' Always returns an empty string; success is signalled by not throwing.
        Return ""
    End Function
    ''' <summary>
    ''' Maps each dictionary entry to a parameter whose suffix is the key, with "_" as separator and
    ''' the value converted by KDConvert. For example, {"cost": 5} yields one parameter with suffix
    ''' "cost". An empty dictionary gives a zero-length array.
    ''' </summary>
    Private Function PrepareCustomProperties(ByVal properties As Dictionary(Of String, Object)) As TCustomParameter()
        Dim tns(properties.Count - 1) As TCustomParameter
        Dim tnIndex As Integer = 0

        For Each property_value As KeyValuePair(Of String, Object) In properties
            Dim tn As New TCustomParameter
            tn.suffix = property_value.Key
            tn.separator = "_"

            tn.Value = KDConvert.ToKronodoc(property_value.Value)
            tns(tnIndex) = tn
            tnIndex += 1
        Next

        Return tns
    End Function
    ''' <summary>
    ''' Returns the folder name, or an empty string if none comes back. Custom property values for
    ''' fieldNames are written into fieldValues by position.
    ''' </summary>
    Private Function GetFolderByFolderID(ByRef svc As Kronodoc, ByVal workspaceID As String, ByVal id As String, ByVal fieldNames As String(), ByRef fieldValues As Object()) As String
        svc.Url = WebServiceUrl

        svc.PreAuthenticate = False
        ProxyAuth(svc)

        Dim tkt As New TGetFolderRequest()
        If Not useTicketAuth Then
            tkt.uidpwd = uidpwd
        Else
            svc.CookieContainer = _cooki
        End If
        tkt.ItemElementName = ItemChoiceType1.workspaceid
        tkt.Item = workspaceID
        tkt.Item1ElementName = Item1ChoiceType3.folderid
        tkt.Item1 = id

        Dim resp As TFolder() = svc.GetFolder(tkt).Response.Folder
        If Not resp Is Nothing Then
            Dim fieldsvalues As TCustomPropertySet() = resp(0).CustomPropertySet
            PropertiesValues(fieldNames, fieldsvalues, fieldValues)
            Return resp(0).name
        Else
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' Resizes propertyValues to match propertyNames, then fills each slot from the property whose
    ''' code matches that name, ignoring case. Names with no match stay Nothing. If a code appears
    ''' in several sets, the last one read wins.
    ''' </summary>
    Private Sub PropertiesValues(ByVal propertyNames As String(), ByVal properties As TCustomPropertySet(), ByRef propertyValues As Object())
        ReDim propertyValues(propertyNames.Length - 1)

        For Each fieldset As TCustomPropertySet In properties
            Dim fields As TCustomPropertySetCustomProperty() = fieldset.CustomProperty

            For Each field As TCustomPropertySetCustomProperty In fields
                Dim fieldCode As String = field.code

                For i = 0 To (propertyNames.Length - 1)
                    If fieldCode.Equals(propertyNames(i), StringComparison.InvariantCultureIgnoreCase) Then
                        propertyValues(i) = KDConvert.Parse(field.Value, field.type)
                    End If
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Always authenticates with the stored credentials, whatever the mode, because a ticket is not
    ''' yet available at this point.
    ''' </summary>
    Private Function IssueAuthTicket(ByRef svc As Kronodoc, ByVal ipaddress As String, ByVal userid As String) As TAuthenticationTicket()
        svc.Url = WebServiceUrl

        svc.PreAuthenticate = False

        ProxyAuth(svc)

        Dim tkt As New TIssueAuthenticationTicketRequest()
        tkt.uidpwd = uidpwd
        tkt.username = userid
        tkt.ipaddress = ipaddress
        tkt.norequest = "1"
        Return svc.IssueAuthenticationTicket(tkt).Response.AuthenticationTicket
    End Function
    Private Function pathToArray(ByVal path As String) As String()
        ' Splits on backslashes and drops empty segments. For example, "\A\\B\" becomes {"A","B"},
        ' so leading, doubled and trailing separators are harmless.
        Return path.Split(New [Char]() {CType("\", Char)}, System.StringSplitOptions.RemoveEmptyEntries)
    End Function
#End Region

#Region "LEGACY CODE"
    ''' <summary>
    ''' Fetches a page from a public IP-echo service and parses the text between the first ": " and
    ''' the next "&lt;/" as an IP address.
    ''' </summary>
    Private Function GetExternalAddress() As IPAddress
        Dim ipStr As String = New WebClient().DownloadString("http://checkip.dyndns.com/")
        Dim startIndex As Integer = ipStr.IndexOf(": ", StringComparison.OrdinalIgnoreCase) + 2
        Return IPAddress.Parse(ipStr.Substring(startIndex, ipStr.IndexOf("</", startIndex, StringComparison.OrdinalIgnoreCase) - startIndex))
    End Function
    Private Sub InitiateSSLTrust()
        ' Replaces the global validation callback with one that accepts a server certificate only
        ' when the chain and name checks report no errors.
        ServicePointManager.ServerCertificateValidationCallback = _
                            Function(se As Object, _
                                cert As X509Certificate, _
                                chain As X509Chain, _
                                sslerror As SslPolicyErrors) _
                                    sslerror = SslPolicyErrors.None
    End Sub
    Private Sub Expect100ContinueBehavior()
        ' Requests send their body at once instead of waiting for a "100 Continue" reply, because
        ' the process-wide flag is set to False.
        ServicePointManager.Expect100Continue = False
    End Sub
    ''' <summary>
    ''' Routes calls through the system proxy, authenticating to it with the current Windows user's
    ''' credentials. This runs before every request.
    ''' </summary>
    Private Sub ProxyAuth(ByRef service As Kronodoc)
        Dim proxyObject As IWebProxy = WebRequest.GetSystemWebProxy()
        proxyObject.Credentials = CredentialCache.DefaultCredentials
        service.Proxy = proxyObject
    End Sub
#End Region

End Class
