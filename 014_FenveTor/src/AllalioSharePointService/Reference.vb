Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace AllalioSharePointService

    ''' <summary>
    ''' Client of the ALLALIO remote-access web service of another site (.asmx): the project-portal
    ''' start folders and the ALLALIO* calls on that site's vault.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="ALLALIORemoteAccessSoap", [Namespace]:="http://tempuri.org/"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Object())), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(String()))> _
    Partial Public Class ALLALIORemoteAccess
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' The default endpoint is the local machine, so a caller reaching another site's service
        ''' must assign Url before the first call.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = "http://localhost/ALLALIORemoteAccess/ALLALIORemoteAccess.asmx"
        End Sub

        ''' <summary>
        ''' Each method hands its arguments to Invoke in the order the SOAP operation declares them;
        ''' the operation name passed to Invoke and the action URI must match the server's exactly,
        ''' so renaming either breaks the call even though the VB method name is free.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddStartFolder", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Sub AddStartFolder(ByVal startFolder As StartFolder)
            Me.Invoke("AddStartFolder", New Object() {startFolder})
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpateStatusStartFolder", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Sub UpateStatusStartFolder(ByVal project As String, ByVal shareName As String, ByVal status As Integer)
            ' status travels as a plain Integer and its meaning is set by the service.
            Me.Invoke("UpateStatusStartFolder", New Object() {project, shareName, status})
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteStartFolder", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Sub DeleteStartFolder(ByVal project As String, ByVal shareName As String)
            Me.Invoke("DeleteStartFolder", New Object() {project, shareName})
        End Sub

        ''' <summary>
        ''' Runs the ALLALIO function on the remote vault with up to four string-array arguments.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CallWithStringArray", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CallWithStringArray(ByVal functionName As String, ByVal documentID As String, ByVal arg1() As String, ByVal arg2() As String, ByVal arg3() As String, ByVal arg4() As String, ByRef errorCode As Integer) As Object
            ' Invoke returns the return value first and then the ByRef parameters in order, so
            ' errorCode is sent with the request and then overwritten from results(1); a reply of
            ' an array with code 0 arrives as {array, 0}.
            Dim results() As Object = Me.Invoke("CallWithStringArray", New Object() {functionName, documentID, arg1, arg2, arg3, arg4, errorCode})
            errorCode = CType(results(1), Integer)
            ' The Object return can carry any type the serializer knows, including the Object()
            ' and String() arrays registered by XmlInclude on the class.
            Return results(0)
        End Function
    End Class

    ''' <summary>
    ''' A project folder shared with the portal of the remote site.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Partial Public Class StartFolder
        ''' <summary>
        ''' Each property serializes as a child element named after it in the tempuri namespace, so
        ''' renaming a property changes the wire format.
        ''' </summary>
        Public Property Project As String
        Public Property ProjectPath As String
        Public Property ShareName As String
        Public Property SiteUrl As String
        Public Property WorkspaceID As String
        Public Property FolderID As String
        Public Property Info As String
        ''' <summary>
        ''' Active is Boolean here, while WebProjectDef keeps Active as an Integer; converting
        ''' between the two is left to whoever copies one into the other.
        ''' </summary>
        Public Property Active As Boolean
    End Class

End Namespace
