' Wraps calls to a SOAP remote-access service that manages start folders for projects. The
' constructor fixes the endpoint URL and the credentials once. Each public method then builds a
' fresh service proxy and sends it through the system proxy via ProxyAuth. It points the proxy at
' the stored URL and credentials, makes its call and disposes the proxy when the Using block ends.
' SOAP faults are rethrown as ALLALIOException, while other exceptions pass through unchanged.
Imports System.Net


Public Class RemoteAccessWebService


    ''' <summary>
    ''' Default endpoint, kept only when the constructor receives a null or empty url.
    ''' </summary>
    Dim remoteAccessWsUrl As String = "http://localhost/ALLALIORemoteAccess/"
    Dim credentials As ICredentials

    Sub New(ByVal url As String, ByVal UserName As String, ByVal UserPassword As String)
        If Not String.IsNullOrEmpty(url) Then
            remoteAccessWsUrl = url
        End If

        ' Built once per instance and given to every proxy this instance creates, so changing the
        ' user means creating a new instance.
        credentials = GetCredentials(UserName, UserPassword)
    End Sub

    Public Function AddTag() As String
        Using ws As New AllalioSharePointService.ALLALIORemoteAccess
            Me.ProxyAuth(ws)
            ws.Url = remoteAccessWsUrl
            ws.Credentials = credentials
        End Using
        Return ""
    End Function

    Public Sub addStartFolder(webprj As WebProject.WebProjectDef)

        Try

            Using webService As New AllalioSharePointService.ALLALIORemoteAccess
                Me.ProxyAuth(webService)
                webService.Url = remoteAccessWsUrl
                webService.Credentials = credentials

                ' Copies the project definition onto the service's StartFolder record. Active is
                ' always sent as True, whatever the project holds.
                Dim start As New AllalioSharePointService.StartFolder

                start.Active = True
                start.ShareName = webprj.ShareName
                start.FolderID = webprj.Folderid
                start.Info = webprj.Info
                start.Project = webprj.ProjectName
                start.ProjectPath = webprj.FolderPath
                start.SiteUrl = webprj.SiteUrl
                start.WorkspaceID = webprj.Workspaceid

                webService.AddStartFolder(start)
            End Using

        Catch ex As System.Web.Services.Protocols.SoapException

            ' SOAP faults are rethrown as ALLALIOException carrying the fault detail text, with the
            ' original kept as inner exception. Other exceptions, such as network errors, pass
            ' through unchanged.
            Throw New FenveTor.ALLALIOException(ex.Detail.InnerText.ToString, ex)

        End Try


    End Sub


    Public Sub updateStatusStartFolder(ByVal projNumber As String, ByVal share As String, ByVal status As Integer)

        Try

            Using webService As New AllalioSharePointService.ALLALIORemoteAccess
                Me.ProxyAuth(webService)
                webService.Url = remoteAccessWsUrl
                webService.Credentials = credentials

                ' The status integer is passed through as given, with no range check on this side.
                webService.UpateStatusStartFolder(projNumber, share, status)

            End Using

        Catch ex As System.Web.Services.Protocols.SoapException

            Throw New FenveTor.ALLALIOException(ex.Detail.InnerText.ToString, ex)

        End Try


    End Sub

    Public Sub deleteStatusStartFolder(ByVal projNumber As String, ByVal share As String)

        Try

            Using webService As New AllalioSharePointService.ALLALIORemoteAccess
                Me.ProxyAuth(webService)
                webService.Url = remoteAccessWsUrl
                webService.Credentials = credentials

                webService.DeleteStartFolder(projNumber, share)

            End Using

        Catch ex As System.Web.Services.Protocols.SoapException

            ' Same fault translation as in addStartFolder. The message is the text of the SOAP
            ' fault's detail element.
            Throw New FenveTor.ALLALIOException(ex.Detail.InnerText.ToString, ex)

        End Try


    End Sub



    Public Sub getWebProject(siteShareName As String, ByVal siteAddress As String, ByVal ws As String, ByVal fld As String, ByVal info As String)

        Try

            Using webService As New AllalioSharePointService.ALLALIORemoteAccess
                Me.ProxyAuth(webService)
                webService.Url = remoteAccessWsUrl
                webService.Credentials = credentials

            End Using

        Catch ex As System.Web.Services.Protocols.SoapException

            Throw New FenveTor.ALLALIOException(ex.Detail.InnerText.ToString, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Authenticates to the system-configured proxy with the current process's default credentials.
    ''' This is separate from the service credentials, which the callers assign afterwards.
    ''' </summary>
    Private Sub ProxyAuth(ByRef service As AllalioSharePointService.ALLALIORemoteAccess)
        Dim webproxy As IWebProxy = System.Net.WebRequest.GetSystemWebProxy
        webproxy.Credentials = System.Net.CredentialCache.DefaultCredentials
        service.Proxy = webproxy
    End Sub

End Class
