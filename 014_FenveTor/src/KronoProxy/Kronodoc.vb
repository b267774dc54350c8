Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace KronoProxy

    ''' <summary>
    ''' XmlInclude registers TObjectAttribute, TResponse, TOperation and TReq with the XML
    ''' serializer, so they can be written and read where a member is declared with a more general
    ''' type. Removing one breaks serialization of such members. The binding name and namespace tie
    ''' the client to the service description. DesignerCategory("code") keeps the designer from
    ''' opening the class as a component. DebuggerStepThrough makes the debugger step over these
    ''' members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BindSOAP", [Namespace]:="http://www.kronodoc.fi/ws"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TObjectAttribute)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TReq))>  _
    Public Class Kronodoc
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Each ...OperationCompleted field caches the callback handed to InvokeAsync. It is
        ''' created on the first asynchronous use of that operation and reused for every later call
        ''' on this instance.
        ''' </summary>
        Private ListWorkspacesOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Points at OnGetWorkspaceAttributesOperationCompleted once set. Synchronous and Begin/End
        ''' calls of that operation leave it untouched.
        ''' </summary>
        Private GetWorkspaceAttributesOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Stays Nothing until GetFolderAsync is first called. The delegate it then holds is bound
        ''' to this instance, so completions never reach another client object.
        ''' </summary>
        Private GetFolderOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Feeds GetFolderStructureAsync. It is the only route from InvokeAsync back to
        ''' OnGetFolderStructureOperationCompleted.
        ''' </summary>
        Private GetFolderStructureOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Holds the delegate to OnListFoldersOperationCompleted. It belongs to this instance, so
        ''' separate clients keep separate delegates.
        ''' </summary>
        Private ListFoldersOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Set on the first CreateFolderAsync call and never cleared afterwards.
        ''' </summary>
        Private CreateFolderOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Delegate for CreateRootFolderAsync completions. Nothing while that method has not been
        ''' used on this instance.
        ''' </summary>
        Private CreateRootFolderOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Routes EditFolderAsync completions to OnEditFolderOperationCompleted.
        ''' </summary>
        Private EditFolderOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Used by ChangeFolderStatusAsync only. BeginChangeFolderStatus passes its own
        ''' AsyncCallback and does not read it.
        ''' </summary>
        Private ChangeFolderStatusOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Delegate for LinkFolderAsync. It is shared by every pending LinkFolderAsync call on this
        ''' instance.
        ''' </summary>
        Private LinkFolderOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Routes UnlinkFolderAsync completions to OnUnlinkFolderOperationCompleted.
        ''' </summary>
        Private UnlinkFolderOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Set lazily by CopyFolderAsync. Nothing else in the class writes it.
        ''' </summary>
        Private CopyFolderOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Delegate for GetDocumentAsync completions. It is bound to this client, never to the
        ''' request object.
        ''' </summary>
        Private GetDocumentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Routes ListDocumentsAsync completions to OnListDocumentsOperationCompleted.
        ''' </summary>
        Private ListDocumentsOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Used by CreateDocumentAsync only. It stays Nothing while only the synchronous
        ''' CreateDocument is used.
        ''' </summary>
        Private CreateDocumentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Delegate for EditDocumentAsync. One delegate serves every EditDocumentAsync call made on
        ''' this instance.
        ''' </summary>
        Private EditDocumentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Routes DeleteDocumentAsync completions to OnDeleteDocumentOperationCompleted.
        ''' </summary>
        Private DeleteDocumentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Set by the first ChangeDocumentStatusAsync call.
        ''' </summary>
        Private ChangeDocumentStatusOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Delegate for MoveDocumentAsync completions.
        ''' </summary>
        Private MoveDocumentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Routes AddUserRoleToDocumentAsync completions to
        ''' OnAddUserRoleToDocumentOperationCompleted.
        ''' </summary>
        Private AddUserRoleToDocumentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Used by AddGroupRoleToDocumentAsync only. It is independent of the field for the
        ''' user-role operation.
        ''' </summary>
        Private AddGroupRoleToDocumentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Delegate for UploadFileAsync. A large upload keeps its pending entry until completion,
        ''' but this field does not change.
        ''' </summary>
        Private UploadFileOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Routes CheckFolderPathAsync completions to OnCheckFolderPathOperationCompleted.
        ''' </summary>
        Private CheckFolderPathOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Set lazily by VersionDocumentAsync.
        ''' </summary>
        Private VersionDocumentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Delegate for LockDocumentAsync completions.
        ''' </summary>
        Private LockDocumentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Routes UnlockDocumentAsync completions to OnUnlockDocumentOperationCompleted.
        ''' </summary>
        Private UnlockDocumentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Used by LinkDocumentAsync only. The Begin/End pair for LinkDocument does not read it.
        ''' </summary>
        Private LinkDocumentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Delegate for UnlinkDocumentAsync completions.
        ''' </summary>
        Private UnlinkDocumentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Routes ListDocumentChangesAsync completions to OnListDocumentChangesOperationCompleted.
        ''' </summary>
        Private ListDocumentChangesOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Set by the first ListChangeEventsAsync call.
        ''' </summary>
        Private ListChangeEventsOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Delegate for GetTagDBAsync completions.
        ''' </summary>
        Private GetTagDBOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Routes CreateTagDBAsync completions to OnCreateTagDBOperationCompleted.
        ''' </summary>
        Private CreateTagDBOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Used by UpdateTagDBAsync only.
        ''' </summary>
        Private UpdateTagDBOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Delegate for DeleteTagDBAsync completions.
        ''' </summary>
        Private DeleteTagDBOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Routes IssueAuthenticationTicketAsync completions to
        ''' OnIssueAuthenticationTicketOperationCompleted. It is set the same way as all the other
        ''' fields above.
        ''' </summary>
        Private IssueAuthenticationTicketOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' The base constructor builds the serializer metadata for this client type on first use
        ''' and caches it per type, so the first instance is slower to create than later ones.
        ''' </summary>
        Public Sub New()
            ' Runs the SoapHttpClientProtocol constructor before anything else, so base defaults
            ' such as Timeout are in place before the endpoint below is assigned.
            MyBase.New()
            ' Every new instance starts on this fixed endpoint. To reach another server, set Url
            ' after construction and before the first call, because each request goes to whatever
            ' Url holds at that moment.
            Me.Url = "https://dms.example"
        End Sub

        ''' <summary>
        ''' These events fire only for calls started through the matching ...Async method, never for
        ''' synchronous or Begin/End calls. Handlers run on the SynchronizationContext current when
        ''' the ...Async method was called, for example the UI thread of a Windows Forms program.
        ''' </summary>
        Public Event ListWorkspacesCompleted As ListWorkspacesCompletedEventHandler

        ''' <summary>
        ''' Raised from OnGetWorkspaceAttributesOperationCompleted. The args carry Error, Cancelled
        ''' and UserState, so check Error and Cancelled before reading the reply.
        ''' </summary>
        Public Event GetWorkspaceAttributesCompleted As GetWorkspaceAttributesCompletedEventHandler

        ''' <summary>
        ''' Raised once for each GetFolderAsync call, including calls that failed or were cancelled.
        ''' </summary>
        Public Event GetFolderCompleted As GetFolderCompletedEventHandler

        ''' <summary>
        ''' Attach a handler before calling GetFolderStructureAsync. A completion that arrives while
        ''' no handler is attached is not replayed later.
        ''' </summary>
        Public Event GetFolderStructureCompleted As GetFolderStructureCompletedEventHandler

        ''' <summary>
        ''' Its args are built from the four values of the base class's InvokeCompletedEventArgs,
        ''' passed on unchanged.
        ''' </summary>
        Public Event ListFoldersCompleted As ListFoldersCompletedEventHandler

        ''' <summary>
        ''' Reports CreateFolderAsync outcomes. Since sender is this client, a handler shared by
        ''' several clients can tell them apart.
        ''' </summary>
        Public Event CreateFolderCompleted As CreateFolderCompletedEventHandler

        ''' <summary>
        ''' Raised on the context captured by CreateRootFolderAsync. A handler that blocks there
        ''' delays other work on that thread.
        ''' </summary>
        Public Event CreateRootFolderCompleted As CreateRootFolderCompletedEventHandler

        ''' <summary>
        ''' A handler for EditFolderAsync must look at Error. A SOAP fault arrives here as an
        ''' exception object and is not thrown.
        ''' </summary>
        Public Event EditFolderCompleted As EditFolderCompletedEventHandler

        ''' <summary>
        ''' Raised for ChangeFolderStatusAsync calls only.
        ''' </summary>
        Public Event ChangeFolderStatusCompleted As ChangeFolderStatusCompletedEventHandler

        ''' <summary>
        ''' Its UserState is the object passed to LinkFolderAsync, or Nothing for the one-argument
        ''' overload.
        ''' </summary>
        Public Event LinkFolderCompleted As LinkFolderCompletedEventHandler

        ''' <summary>
        ''' Reports UnlinkFolderAsync outcomes, including cancellation through CancelAsync.
        ''' </summary>
        Public Event UnlinkFolderCompleted As UnlinkFolderCompletedEventHandler

        ''' <summary>
        ''' Raised once for each CopyFolderAsync call that was accepted by InvokeAsync.
        ''' </summary>
        Public Event CopyFolderCompleted As CopyFolderCompletedEventHandler

        ''' <summary>
        ''' Reports GetDocumentAsync. UserState links each report back to the call that started it.
        ''' </summary>
        Public Event GetDocumentCompleted As GetDocumentCompletedEventHandler

        ''' <summary>
        ''' Raised from OnListDocumentsOperationCompleted with the deserialized reply inside the
        ''' Results array.
        ''' </summary>
        Public Event ListDocumentsCompleted As ListDocumentsCompletedEventHandler

        ''' <summary>
        ''' The only place where a CreateDocumentAsync failure becomes visible.
        ''' </summary>
        Public Event CreateDocumentCompleted As CreateDocumentCompletedEventHandler

        ''' <summary>
        ''' Raised for EditDocumentAsync. Each handler attached at the moment of completion is
        ''' called.
        ''' </summary>
        Public Event EditDocumentCompleted As EditDocumentCompletedEventHandler

        ''' <summary>
        ''' Reports DeleteDocumentAsync. If a call was cancelled, Cancelled is True and there is no
        ''' reply to read.
        ''' </summary>
        Public Event DeleteDocumentCompleted As DeleteDocumentCompletedEventHandler

        ''' <summary>
        ''' Raised from OnChangeDocumentStatusOperationCompleted on the captured context.
        ''' </summary>
        Public Event ChangeDocumentStatusCompleted As ChangeDocumentStatusCompletedEventHandler

        ''' <summary>
        ''' Reports MoveDocumentAsync outcomes.
        ''' </summary>
        Public Event MoveDocumentCompleted As MoveDocumentCompletedEventHandler

        ''' <summary>
        ''' Raised for AddUserRoleToDocumentAsync calls. Begin/End calls of that operation do not
        ''' raise it.
        ''' </summary>
        Public Event AddUserRoleToDocumentCompleted As AddUserRoleToDocumentCompletedEventHandler

        ''' <summary>
        ''' Reports AddGroupRoleToDocumentAsync. It is separate from the user-role event even though
        ''' the two calls look alike.
        ''' </summary>
        Public Event AddGroupRoleToDocumentCompleted As AddGroupRoleToDocumentCompletedEventHandler

        ''' <summary>
        ''' Raised when an UploadFileAsync exchange ends. That may be long after the call returned,
        ''' because the whole message is sent first.
        ''' </summary>
        Public Event UploadFileCompleted As UploadFileCompletedEventHandler

        ''' <summary>
        ''' Reports CheckFolderPathAsync outcomes.
        ''' </summary>
        Public Event CheckFolderPathCompleted As CheckFolderPathCompletedEventHandler

        ''' <summary>
        ''' Raised from OnVersionDocumentOperationCompleted.
        ''' </summary>
        Public Event VersionDocumentCompleted As VersionDocumentCompletedEventHandler

        ''' <summary>
        ''' Reports LockDocumentAsync. An Error here leaves open whether the server applied the
        ''' change.
        ''' </summary>
        Public Event LockDocumentCompleted As LockDocumentCompletedEventHandler

        ''' <summary>
        ''' Raised for UnlockDocumentAsync calls.
        ''' </summary>
        Public Event UnlockDocumentCompleted As UnlockDocumentCompletedEventHandler

        ''' <summary>
        ''' Reports LinkDocumentAsync outcomes.
        ''' </summary>
        Public Event LinkDocumentCompleted As LinkDocumentCompletedEventHandler

        ''' <summary>
        ''' Raised from OnUnlinkDocumentOperationCompleted on the captured context.
        ''' </summary>
        Public Event UnlinkDocumentCompleted As UnlinkDocumentCompletedEventHandler

        ''' <summary>
        ''' Reports ListDocumentChangesAsync.
        ''' </summary>
        Public Event ListDocumentChangesCompleted As ListDocumentChangesCompletedEventHandler

        ''' <summary>
        ''' Raised for ListChangeEventsAsync. Match each report to its request by UserState.
        ''' </summary>
        Public Event ListChangeEventsCompleted As ListChangeEventsCompletedEventHandler

        ''' <summary>
        ''' Reports GetTagDBAsync outcomes.
        ''' </summary>
        Public Event GetTagDBCompleted As GetTagDBCompletedEventHandler

        ''' <summary>
        ''' Raised for CreateTagDBAsync.
        ''' </summary>
        Public Event CreateTagDBCompleted As CreateTagDBCompletedEventHandler

        ''' <summary>
        ''' Reports UpdateTagDBAsync outcomes.
        ''' </summary>
        Public Event UpdateTagDBCompleted As UpdateTagDBCompletedEventHandler

        ''' <summary>
        ''' Raised from OnDeleteTagDBOperationCompleted.
        ''' </summary>
        Public Event DeleteTagDBCompleted As DeleteTagDBCompletedEventHandler

        ''' <summary>
        ''' Reports IssueAuthenticationTicketAsync. Like the other events, it is raised only when a
        ''' handler is attached at completion time.
        ''' </summary>
        Public Event IssueAuthenticationTicketCompleted As IssueAuthenticationTicketCompletedEventHandler

        ''' <summary>
        ''' SOAPAction "ListWorkspaces" with literal use and bare parameters. The
        ''' TListWorkspacesRequest object itself becomes the body element ListWorkspaces in the
        ''' service namespace, and the reply must arrive as ListWorkspacesResponse. These names must
        ''' match the service schema exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ListWorkspaces", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ListWorkspaces(<System.Xml.Serialization.XmlElementAttribute("ListWorkspaces", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal ListWorkspaces1 As TListWorkspacesRequest) As <System.Xml.Serialization.XmlElementAttribute("ListWorkspacesResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TListWorkspacesOperation
            ' Invoke finds this method's SOAP metadata by the name string, so "ListWorkspaces"
            ' must stay identical to the function name. Renaming one without the other makes the
            ' call throw. The call blocks until the reply arrives. A SOAP fault surfaces as
            ' SoapException and a network failure as WebException.
            Dim results() As Object = Me.Invoke("ListWorkspaces", New Object() {ListWorkspaces1})
            ' The bare reply has a single part, so results(0) is the whole response object.
            Return CType(results(0),TListWorkspacesOperation)
        End Function

        ''' <summary>
        ''' Starts the call without blocking. Each BeginListWorkspaces must be matched by exactly
        ''' one EndListWorkspaces with the returned IAsyncResult. callback and asyncState are handed
        ''' back unchanged and may be Nothing.
        ''' </summary>
        Public Function BeginListWorkspaces(ByVal ListWorkspaces1 As TListWorkspacesRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Returns as soon as the call is under way. The callback is not posted back to the
            ' caller's SynchronizationContext, so code in it that touches UI controls must marshal
            ' the work to the UI thread itself.
            Return Me.BeginInvoke("ListWorkspaces", New Object() {ListWorkspaces1}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Pass only an IAsyncResult that came from BeginListWorkspaces on this same instance. One
        ''' from BeginGetFolder would put a TGetFolderOperation into results(0), and the CType below
        ''' fails unless that object is also a TListWorkspacesOperation.
        ''' </summary>
        Public Function EndListWorkspaces(ByVal asyncResult As System.IAsyncResult) As TListWorkspacesOperation
            ' EndInvoke blocks while the call is still running and rethrows any fault or transport
            ' error it hit, so errors appear here, not in the Begin method.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' CType on a class reference passes Nothing through unchanged. If results(0) is
            ' Nothing, the caller gets Nothing instead of an exception.
            Return CType(results(0),TListWorkspacesOperation)
        End Function

        ''' <summary>
        ''' The base class tracks pending ...Async calls by userState and treats Nothing as one
        ''' shared key for the whole instance. While any call started without a userState is
        ''' pending, a second one, even for another operation, throws ArgumentException.
        ''' </summary>
        Public Overloads Sub ListWorkspacesAsync(ByVal ListWorkspaces1 As TListWorkspacesRequest)
            ' Shortcut for the overload below. The Completed event then reports UserState as
            ' Nothing.
            Me.ListWorkspacesAsync(ListWorkspaces1, Nothing)
        End Sub

        ''' <summary>
        ''' The userState entry is released when the call completes, so the same object can be used
        ''' again after the Completed event has fired.
        ''' </summary>
        Public Overloads Sub ListWorkspacesAsync(ByVal ListWorkspaces1 As TListWorkspacesRequest, ByVal userState As Object)
            ' This check is not locked. Two threads racing here may each build a delegate, which
            ' does no harm because both point to the same handler.
            If (Me.ListWorkspacesOperationCompleted Is Nothing) Then
                ' Caching the delegate means later calls reuse one object instead of allocating a
                ' new delegate on every call.
                Me.ListWorkspacesOperationCompleted = AddressOf Me.OnListWorkspacesOperationCompleted
            End If
            ' userState comes back in the event args and is the key CancelAsync uses. Give each
            ' outstanding call its own object when calls must be told apart or cancelled one by
            ' one.
            Me.InvokeAsync("ListWorkspaces", New Object() {ListWorkspaces1}, Me.ListWorkspacesOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' The base class calls this through the cached SendOrPostCallback once per
        ''' ListWorkspacesAsync call, after posting it to the context that was captured when that
        ''' call started.
        ''' </summary>
        Private Sub OnListWorkspacesOperationCompleted(ByVal arg As Object)
            ' The hidden ListWorkspacesCompletedEvent field is Nothing while no handler is
            ' attached. In that case the result, any SOAP fault and the cancellation flag of the
            ' finished call are all dropped without a trace, so attach the handler before calling
            ' ListWorkspacesAsync.
            If (Not (Me.ListWorkspacesCompletedEvent) Is Nothing) Then
                ' InvokeCompletedEventArgs carries the Results, Error, Cancelled flag and
                ' UserState of the finished call. Results only holds a reply when Error is Nothing
                ' and Cancelled is False.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Me is passed as the sender, so one handler can serve several client instances.
                RaiseEvent ListWorkspacesCompleted(Me, New ListWorkspacesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The SOAPAction and the element names GetWorkspaceAttributes and
        ''' GetWorkspaceAttributesResponse must match the service description. Bare style sends the
        ''' request object as the body element itself.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("GetWorkspaceAttributes", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetWorkspaceAttributes(<System.Xml.Serialization.XmlElementAttribute("GetWorkspaceAttributes", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal GetWorkspaceAttributes1 As TGetWorkspaceAttributesRequest) As <System.Xml.Serialization.XmlElementAttribute("GetWorkspaceAttributesResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TGetWorkspaceAttributesOperation
            ' The string passed here is matched against this function's name to find its SOAP
            ' metadata, so the two must change together.
            Dim results() As Object = Me.Invoke("GetWorkspaceAttributes", New Object() {GetWorkspaceAttributes1})
            ' In bare style the result array has one element, the deserialized
            ' GetWorkspaceAttributesResponse element, which is cast back to its declared type.
            Return CType(results(0),TGetWorkspaceAttributesOperation)
        End Function

        ''' <summary>
        ''' The callback runs when the exchange ends, whether it succeeded or failed. The outcome is
        ''' only read by calling EndGetWorkspaceAttributes, which may be done inside the callback.
        ''' </summary>
        Public Function BeginGetWorkspaceAttributes(ByVal GetWorkspaceAttributes1 As TGetWorkspaceAttributesRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Calls started here are not recorded under a userState, so they never clash with
            ' pending ...Async calls.
            Return Me.BeginInvoke("GetWorkspaceAttributes", New Object() {GetWorkspaceAttributes1}, callback, asyncState)
        End Function

        Public Function EndGetWorkspaceAttributes(ByVal asyncResult As System.IAsyncResult) As TGetWorkspaceAttributesOperation
            ' Called from inside the callback, EndInvoke returns at once because the exchange has
            ' already finished.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),TGetWorkspaceAttributesOperation)
        End Function

        ''' <summary>
        ''' Same as passing Nothing as userState. That Nothing key is shared with every other call
        ''' on this instance started without one.
        ''' </summary>
        Public Overloads Sub GetWorkspaceAttributesAsync(ByVal GetWorkspaceAttributes1 As TGetWorkspaceAttributesRequest)
            Me.GetWorkspaceAttributesAsync(GetWorkspaceAttributes1, Nothing)
        End Sub

        Public Overloads Sub GetWorkspaceAttributesAsync(ByVal GetWorkspaceAttributes1 As TGetWorkspaceAttributesRequest, ByVal userState As Object)
            ' Lazy setup: the first GetWorkspaceAttributesAsync call on an instance creates the
            ' delegate, and later calls find it already set.
            If (Me.GetWorkspaceAttributesOperationCompleted Is Nothing) Then
                Me.GetWorkspaceAttributesOperationCompleted = AddressOf Me.OnGetWorkspaceAttributesOperationCompleted
            End If
            ' Returns at once. Transport, fault and deserialization errors arrive later as Error
            ' in the event args and are not thrown here. A userState that is already pending,
            ' though, throws here immediately.
            Me.InvokeAsync("GetWorkspaceAttributes", New Object() {GetWorkspaceAttributes1}, Me.GetWorkspaceAttributesOperationCompleted, userState)
        End Sub

        Private Sub OnGetWorkspaceAttributesOperationCompleted(ByVal arg As Object)
            ' If GetWorkspaceAttributesCompleted has no subscriber, the reply and any error of an
            ' asynchronous call are dropped here.
            If (Not (Me.GetWorkspaceAttributesCompletedEvent) Is Nothing) Then
                ' arg is the InvokeCompletedEventArgs that the base class hands to the callback
                ' given to InvokeAsync. No other code in the class calls this method.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' VB's RaiseEvent checks for Nothing by itself, so the If above only saves the
                ' cast and the allocation of the args when nobody listens.
                RaiseEvent GetWorkspaceAttributesCompleted(Me, New GetWorkspaceAttributesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Bare literal call. The TGetFolderRequest object is serialized directly as the GetFolder
        ''' body element, and the reply is read from GetFolderResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("GetFolder", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetFolder(<System.Xml.Serialization.XmlElementAttribute("GetFolder", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal GetFolder1 As TGetFolderRequest) As <System.Xml.Serialization.XmlElementAttribute("GetFolderResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TGetFolderOperation
            ' The argument array must hold exactly the one request object, matching the single
            ' parameter declared in this method's signature.
            Dim results() As Object = Me.Invoke("GetFolder", New Object() {GetFolder1})
            ' InvalidCastException is possible only if the deserialized object is not a
            ' TGetFolderOperation.
            Return CType(results(0),TGetFolderOperation)
        End Function

        ''' <summary>
        ''' Pair every BeginGetFolder with one EndGetFolder. Errors only surface in EndGetFolder.
        ''' </summary>
        Public Function BeginGetFolder(ByVal GetFolder1 As TGetFolderRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' asyncState comes back as IAsyncResult.AsyncState, a convenient place for whatever
            ' the callback needs, such as the request that was sent.
            Return Me.BeginInvoke("GetFolder", New Object() {GetFolder1}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Blocks if the call is still running. Calling it right after BeginGetFolder on a UI
        ''' thread freezes that thread until the reply arrives or Timeout passes.
        ''' </summary>
        Public Function EndGetFolder(ByVal asyncResult As System.IAsyncResult) As TGetFolderOperation
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),TGetFolderOperation)
        End Function

        Public Overloads Sub GetFolderAsync(ByVal GetFolder1 As TGetFolderRequest)
            ' Delegates to the two-argument overload, so the delegate caching and the userState
            ' rules apply to both forms.
            Me.GetFolderAsync(GetFolder1, Nothing)
        End Sub

        ''' <summary>
        ''' Example: GetFolderAsync(reqA, "a") and GetFolderAsync(reqB, "b") may run together.
        ''' CancelAsync("a") then makes the first raise GetFolderCompleted with Cancelled True and
        ''' UserState "a", while the second goes on.
        ''' </summary>
        Public Overloads Sub GetFolderAsync(ByVal GetFolder1 As TGetFolderRequest, ByVal userState As Object)
            If (Me.GetFolderOperationCompleted Is Nothing) Then
                Me.GetFolderOperationCompleted = AddressOf Me.OnGetFolderOperationCompleted
            End If
            ' The same InvokeAsync path serves every ...Async method. Only the name string, the
            ' argument and the cached delegate differ.
            Me.InvokeAsync("GetFolder", New Object() {GetFolder1}, Me.GetFolderOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs on the captured context, for example the UI thread of a Windows Forms program, so
        ''' handlers may touch controls directly.
        ''' </summary>
        Private Sub OnGetFolderOperationCompleted(ByVal arg As Object)
            ' A GetFolderAsync call that finishes with no handler attached leaves no trace, not
            ' even its exception.
            If (Not (Me.GetFolderCompletedEvent) Is Nothing) Then
                ' The cast happens only when a handler exists, so an unobserved completion costs
                ' almost nothing.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Each completion builds a new args object, so handlers of different calls never
                ' share one.
                RaiseEvent GetFolderCompleted(Me, New GetFolderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Same bare literal mapping: request element GetFolderStructure and response element
        ''' GetFolderStructureResponse, both in the service namespace.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("GetFolderStructure", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetFolderStructure(<System.Xml.Serialization.XmlElementAttribute("GetFolderStructure", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal GetFolderStructure1 As TGetFolderStructureRequest) As <System.Xml.Serialization.XmlElementAttribute("GetFolderStructureResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TGetFolderStructureOperation
            ' Blocks the calling thread for the whole exchange, bounded by the inherited Timeout
            ' property (100 seconds unless changed).
            Dim results() As Object = Me.Invoke("GetFolderStructure", New Object() {GetFolderStructure1})
            ' results(0) holds the reply even when the response element carries little data. Only
            ' a transport error or a fault stops the method before this line.
            Return CType(results(0),TGetFolderStructureOperation)
        End Function

        ''' <summary>
        ''' The name passed to BeginInvoke has to match this operation, exactly as the one passed to
        ''' Invoke does.
        ''' </summary>
        Public Function BeginGetFolderStructure(ByVal GetFolderStructure1 As TGetFolderStructureRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetFolderStructure", New Object() {GetFolderStructure1}, callback, asyncState)
        End Function

        Public Function EndGetFolderStructure(ByVal asyncResult As System.IAsyncResult) As TGetFolderStructureOperation
            ' EndInvoke rethrows the stored exception, so a try block around this call catches the
            ' SoapException or WebException of a Begin/End exchange.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),TGetFolderStructureOperation)
        End Function

        Public Overloads Sub GetFolderStructureAsync(ByVal GetFolderStructure1 As TGetFolderStructureRequest)
            ' Shortcut with userState Nothing. CancelAsync(Nothing) then addresses this call if it
            ' is the pending one without a userState.
            Me.GetFolderStructureAsync(GetFolderStructure1, Nothing)
        End Sub

        Public Overloads Sub GetFolderStructureAsync(ByVal GetFolderStructure1 As TGetFolderStructureRequest, ByVal userState As Object)
            ' Checked on every call. It is only Nothing before the first GetFolderStructureAsync
            ' on this instance.
            If (Me.GetFolderStructureOperationCompleted Is Nothing) Then
                Me.GetFolderStructureOperationCompleted = AddressOf Me.OnGetFolderStructureOperationCompleted
            End If
            ' The request object is passed by reference into the argument array, so it should not
            ' be changed until the Completed event has fired.
            Me.InvokeAsync("GetFolderStructure", New Object() {GetFolderStructure1}, Me.GetFolderStructureOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Signature fixed by SendOrPostCallback: a single Object argument and no return value.
        ''' </summary>
        Private Sub OnGetFolderStructureOperationCompleted(ByVal arg As Object)
            ' Handlers run on the context captured when GetFolderStructureAsync was called. If
            ' none is attached, the outcome is discarded.
            If (Not (Me.GetFolderStructureCompletedEvent) Is Nothing) Then
                ' Unpacks Results, Error, Cancelled and UserState from the base class's completion
                ' data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args receive the Results array as a whole, in the same one-element shape
                ' that the synchronous path reads with results(0).
                RaiseEvent GetFolderStructureCompleted(Me, New GetFolderStructureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The element names ListFolders and ListFoldersResponse and the SOAPAction are part of the
        ''' wire contract. Changing them here changes what the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ListFolders", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ListFolders(<System.Xml.Serialization.XmlElementAttribute("ListFolders", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal ListFolders1 As TListFoldersRequest) As <System.Xml.Serialization.XmlElementAttribute("ListFoldersResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TListFoldersOperation
            ' Blocks until the reply is deserialized or an exception is thrown. Either a typed
            ' reply or an exception comes out, never a partial list.
            Dim results() As Object = Me.Invoke("ListFolders", New Object() {ListFolders1})
            Return CType(results(0),TListFoldersOperation)
        End Function

        ''' <summary>
        ''' The returned IAsyncResult is what EndListFolders needs. Keep it, or read it from the
        ''' callback's argument.
        ''' </summary>
        Public Function BeginListFolders(ByVal ListFolders1 As TListFoldersRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ListFolders", New Object() {ListFolders1}, callback, asyncState)
        End Function

        ''' <summary>
        ''' One End call per Begin call. Skipping it leaves any error of the exchange unseen.
        ''' </summary>
        Public Function EndListFolders(ByVal asyncResult As System.IAsyncResult) As TListFoldersOperation
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),TListFoldersOperation)
        End Function

        Public Overloads Sub ListFoldersAsync(ByVal ListFolders1 As TListFoldersRequest)
            ' Example: calling this twice before the first reply arrives throws on the second
            ' call, because both use the Nothing key. Use the two-argument overload with distinct
            ' objects for overlapping calls.
            Me.ListFoldersAsync(ListFolders1, Nothing)
        End Sub

        Public Overloads Sub ListFoldersAsync(ByVal ListFolders1 As TListFoldersRequest, ByVal userState As Object)
            ' Same lazy pattern as every other ...Async method. Each operation has its own field,
            ' so caching never mixes handlers.
            If (Me.ListFoldersOperationCompleted Is Nothing) Then
                Me.ListFoldersOperationCompleted = AddressOf Me.OnListFoldersOperationCompleted
            End If
            ' Pass a separate userState for each concurrent ListFoldersAsync call when results
            ' must be matched to their requests.
            Me.InvokeAsync("ListFolders", New Object() {ListFolders1}, Me.ListFoldersOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Reached through the ListFoldersOperationCompleted delegate, after the base class has
        ''' stopped tracking this userState.
        ''' </summary>
        Private Sub OnListFoldersOperationCompleted(ByVal arg As Object)
            ' The outcome is dropped unless ListFoldersCompleted has a handler.
            If (Not (Me.ListFoldersCompletedEvent) Is Nothing) Then
                ' The cast to InvokeCompletedEventArgs relies on the base class passing that type
                ' to the callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' sender is Me, the client instance, not the request object.
                RaiseEvent ListFoldersCompleted(Me, New ListFoldersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Bare literal mapping to CreateFolder and CreateFolderResponse. The request object is the
        ''' whole SOAP body.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("CreateFolder", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function CreateFolder(<System.Xml.Serialization.XmlElementAttribute("CreateFolder", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal CreateFolder1 As TCreateFolderRequest) As <System.Xml.Serialization.XmlElementAttribute("CreateFolderResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TCreateFolderOperation
            ' A WebException thrown here after the request was sent does not show whether the
            ' server carried out the call, so repeating it may act a second time.
            Dim results() As Object = Me.Invoke("CreateFolder", New Object() {CreateFolder1})
            ' A fault returned by the server is thrown as SoapException before this cast, so
            ' reaching this line means a reply was deserialized.
            Return CType(results(0),TCreateFolderOperation)
        End Function

        ''' <summary>
        ''' callback may be Nothing, in which case the caller must itself poll or wait on the
        ''' returned IAsyncResult before calling EndCreateFolder.
        ''' </summary>
        Public Function BeginCreateFolder(ByVal CreateFolder1 As TCreateFolderRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CreateFolder", New Object() {CreateFolder1}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Example: with a Nothing callback, wait on asyncResult.AsyncWaitHandle or just call
        ''' EndCreateFolder, which blocks until the reply or error arrives.
        ''' </summary>
        Public Function EndCreateFolder(ByVal asyncResult As System.IAsyncResult) As TCreateFolderOperation
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),TCreateFolderOperation)
        End Function

        Public Overloads Sub CreateFolderAsync(ByVal CreateFolder1 As TCreateFolderRequest)
            ' Equivalent to CreateFolderAsync(CreateFolder1, Nothing), with the Nothing-key limits
            ' that brings.
            Me.CreateFolderAsync(CreateFolder1, Nothing)
        End Sub

        Public Overloads Sub CreateFolderAsync(ByVal CreateFolder1 As TCreateFolderRequest, ByVal userState As Object)
            ' Not synchronized. If two threads both see Nothing, each assigns an equivalent
            ' delegate and the last write wins.
            If (Me.CreateFolderOperationCompleted Is Nothing) Then
                Me.CreateFolderOperationCompleted = AddressOf Me.OnCreateFolderOperationCompleted
            End If
            ' An exception from this line means the call never started, so no
            ' CreateFolderCompleted event will follow for it.
            Me.InvokeAsync("CreateFolder", New Object() {CreateFolder1}, Me.CreateFolderOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs once for each accepted CreateFolderAsync call, never twice for the same userState
        ''' entry.
        ''' </summary>
        Private Sub OnCreateFolderOperationCompleted(ByVal arg As Object)
            ' A failed CreateFolderAsync call is lost here unless a handler is attached.
            If (Not (Me.CreateFolderCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled decide whether the Results inside the new args can be read.
                RaiseEvent CreateFolderCompleted(Me, New CreateFolderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Request element CreateRootFolder and response element CreateRootFolderResponse. The
        ''' names must match the service schema.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("CreateRootFolder", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function CreateRootFolder(<System.Xml.Serialization.XmlElementAttribute("CreateRootFolder", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal CreateRootFolder1 As TCreateRootFolderRequest) As <System.Xml.Serialization.XmlElementAttribute("CreateRootFolderResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TCreateRootFolderOperation
            ' Uses the Url, Timeout and credentials that the instance holds at this moment.
            ' Changes made after the call starts do not affect it.
            Dim results() As Object = Me.Invoke("CreateRootFolder", New Object() {CreateRootFolder1})
            Return CType(results(0),TCreateRootFolderOperation)
        End Function

        ''' <summary>
        ''' Non-blocking start. EndCreateRootFolder must be called once with the returned
        ''' IAsyncResult to obtain the result or the exception.
        ''' </summary>
        Public Function BeginCreateRootFolder(ByVal CreateRootFolder1 As TCreateRootFolderRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Returns before any reply. An exception thrown while sending is held until
            ' EndCreateRootFolder.
            Return Me.BeginInvoke("CreateRootFolder", New Object() {CreateRootFolder1}, callback, asyncState)
        End Function

        Public Function EndCreateRootFolder(ByVal asyncResult As System.IAsyncResult) As TCreateRootFolderOperation
            ' Rethrows the exact error the exchange hit, not a wrapper built here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),TCreateRootFolderOperation)
        End Function

        Public Overloads Sub CreateRootFolderAsync(ByVal CreateRootFolder1 As TCreateRootFolderRequest)
            ' The single-argument form suits callers that never run two CreateRootFolderAsync
            ' calls at once on this instance.
            Me.CreateRootFolderAsync(CreateRootFolder1, Nothing)
        End Sub

        Public Overloads Sub CreateRootFolderAsync(ByVal CreateRootFolder1 As TCreateRootFolderRequest, ByVal userState As Object)
            ' Only the first CreateRootFolderAsync call creates the delegate. The If keeps later
            ' calls from rebuilding it.
            If (Me.CreateRootFolderOperationCompleted Is Nothing) Then
                Me.CreateRootFolderOperationCompleted = AddressOf Me.OnCreateRootFolderOperationCompleted
            End If
            ' The SynchronizationContext current at this point is where CreateRootFolderCompleted
            ' will be raised. On a plain thread-pool thread that context is the thread pool.
            Me.InvokeAsync("CreateRootFolder", New Object() {CreateRootFolder1}, Me.CreateRootFolderOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' The handler check happens at completion time, so a handler attached after the call
        ''' started but before it finished still receives the result.
        ''' </summary>
        Private Sub OnCreateRootFolderOperationCompleted(ByVal arg As Object)
            ' If CreateRootFolderCompleted has no handler, nothing is raised and the error is
            ' lost.
            If (Not (Me.CreateRootFolderCompletedEvent) Is Nothing) Then
                ' Unpacked only when there is someone to notify.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four values are passed in the order the event args constructor takes them:
                ' results, error, cancelled, state.
                RaiseEvent CreateRootFolderCompleted(Me, New CreateRootFolderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The TEditFolderRequest object is written as the EditFolder body element, and the reply
        ''' must be EditFolderResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("EditFolder", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function EditFolder(<System.Xml.Serialization.XmlElementAttribute("EditFolder", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal EditFolder1 As TEditFolderRequest) As <System.Xml.Serialization.XmlElementAttribute("EditFolderResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TEditFolderOperation
            ' The method name string ties this call to its SOAP attribute, so keep it equal to the
            ' function name.
            Dim results() As Object = Me.Invoke("EditFolder", New Object() {EditFolder1})
            ' The SOAPAction and body element declared on this method decide how the server routes
            ' the request.
            Return CType(results(0),TEditFolderOperation)
        End Function

        ''' <summary>
        ''' Begin/End keeps the completion on a pool thread and outside the userState bookkeeping
        ''' used by EditFolderAsync.
        ''' </summary>
        Public Function BeginEditFolder(ByVal EditFolder1 As TEditFolderRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("EditFolder", New Object() {EditFolder1}, callback, asyncState)
        End Function

        Public Function EndEditFolder(ByVal asyncResult As System.IAsyncResult) As TEditFolderOperation
            ' Blocks when the call has not finished yet. Avoid calling it from the thread that has
            ' to stay responsive.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Casts the single deserialized element. A Nothing element returns Nothing.
            Return CType(results(0),TEditFolderOperation)
        End Function

        Public Overloads Sub EditFolderAsync(ByVal EditFolder1 As TEditFolderRequest)
            ' Starts the call with the shared Nothing key. At most one such call may be pending on
            ' this instance.
            Me.EditFolderAsync(EditFolder1, Nothing)
        End Sub

        Public Overloads Sub EditFolderAsync(ByVal EditFolder1 As TEditFolderRequest, ByVal userState As Object)
            ' Per-instance cache. A fresh client creates its own delegate on its first
            ' EditFolderAsync call.
            If (Me.EditFolderOperationCompleted Is Nothing) Then
                Me.EditFolderOperationCompleted = AddressOf Me.OnEditFolderOperationCompleted
            End If
            ' Sends EditFolder1 in the background and returns at once. The reply comes through
            ' EditFolderCompleted.
            Me.InvokeAsync("EditFolder", New Object() {EditFolder1}, Me.EditFolderOperationCompleted, userState)
        End Sub

        Private Sub OnEditFolderOperationCompleted(ByVal arg As Object)
            ' If EditFolderCompleted has no subscriber, the asynchronous result is thrown away
            ' here.
            If (Not (Me.EditFolderCompletedEvent) Is Nothing) Then
                ' arg holds the finished call's data. Its Results is filled only on success.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Each attached handler is called in the order it was added.
                RaiseEvent EditFolderCompleted(Me, New EditFolderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Bare literal mapping to ChangeFolderStatus and ChangeFolderStatusResponse in the service
        ''' namespace.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ChangeFolderStatus", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ChangeFolderStatus(<System.Xml.Serialization.XmlElementAttribute("ChangeFolderStatus", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal ChangeFolderStatus1 As TChangeFolderStatusRequest) As <System.Xml.Serialization.XmlElementAttribute("ChangeFolderStatusResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TChangeFolderStatusOperation
            ' The reply type is fixed by the response mapping, so the cast below matches what
            ' Invoke deserialized.
            Dim results() As Object = Me.Invoke("ChangeFolderStatus", New Object() {ChangeFolderStatus1})
            Return CType(results(0),TChangeFolderStatusOperation)
        End Function

        ''' <summary>
        ''' Works alongside ChangeFolderStatusAsync calls without conflict, because Begin calls do
        ''' not take part in the userState tracking.
        ''' </summary>
        Public Function BeginChangeFolderStatus(ByVal ChangeFolderStatus1 As TChangeFolderStatusRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ChangeFolderStatus", New Object() {ChangeFolderStatus1}, callback, asyncState)
        End Function

        Public Function EndChangeFolderStatus(ByVal asyncResult As System.IAsyncResult) As TChangeFolderStatusOperation
            ' EndInvoke rethrows the fault of the call. The cast expects the reply to have
            ' deserialized as TChangeFolderStatusOperation.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),TChangeFolderStatusOperation)
        End Function

        Public Overloads Sub ChangeFolderStatusAsync(ByVal ChangeFolderStatus1 As TChangeFolderStatusRequest)
            ' Convenience overload with no state object, so ChangeFolderStatusCompleted cannot
            ' tell such calls apart.
            Me.ChangeFolderStatusAsync(ChangeFolderStatus1, Nothing)
        End Sub

        Public Overloads Sub ChangeFolderStatusAsync(ByVal ChangeFolderStatus1 As TChangeFolderStatusRequest, ByVal userState As Object)
            ' Created on first use and then kept for the lifetime of this client.
            If (Me.ChangeFolderStatusOperationCompleted Is Nothing) Then
                Me.ChangeFolderStatusOperationCompleted = AddressOf Me.OnChangeFolderStatusOperationCompleted
            End If
            ' Errors from sending are not thrown here. They come back as Error in
            ' ChangeFolderStatusCompleted.
            Me.InvokeAsync("ChangeFolderStatus", New Object() {ChangeFolderStatus1}, Me.ChangeFolderStatusOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Invoked on the captured context with the base class's completion data.
        ''' </summary>
        Private Sub OnChangeFolderStatusOperationCompleted(ByVal arg As Object)
            ' The result and error of ChangeFolderStatusAsync are discarded unless a handler is
            ' attached.
            If (Not (Me.ChangeFolderStatusCompletedEvent) Is Nothing) Then
                ' No type check precedes the cast. The base class is the only source of arg.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args object keeps the Results array, so handlers read the reply through it
                ' and not through a return value.
                RaiseEvent ChangeFolderStatusCompleted(Me, New ChangeFolderStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Request element LinkFolder and response element LinkFolderResponse. The request object
        ''' forms the whole body.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("LinkFolder", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function LinkFolder(<System.Xml.Serialization.XmlElementAttribute("LinkFolder", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal LinkFolder1 As TLinkFolderRequest) As <System.Xml.Serialization.XmlElementAttribute("LinkFolderResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TLinkFolderOperation
            ' The link request travels as the whole body. Invoke returns only after the reply is
            ' complete.
            Dim results() As Object = Me.Invoke("LinkFolder", New Object() {LinkFolder1})
            ' One element, one cast. The result array never holds more than the response element
            ' for this bare mapping.
            Return CType(results(0),TLinkFolderOperation)
        End Function

        Public Function BeginLinkFolder(ByVal LinkFolder1 As TLinkFolderRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Reuses the name string of the synchronous method, so both share the same SOAP
            ' metadata.
            Return Me.BeginInvoke("LinkFolder", New Object() {LinkFolder1}, callback, asyncState)
        End Function

        Public Function EndLinkFolder(ByVal asyncResult As System.IAsyncResult) As TLinkFolderOperation
            ' An IAsyncResult from another client instance does not belong here. Pair it with the
            ' client that created it.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the LinkFolder reply, or throws the error EndInvoke rethrew.
            Return CType(results(0),TLinkFolderOperation)
        End Function

        Public Overloads Sub LinkFolderAsync(ByVal LinkFolder1 As TLinkFolderRequest)
            ' Example: LinkFolderAsync(req) while another call without userState is pending
            ' throws, because the Nothing key is already taken.
            Me.LinkFolderAsync(LinkFolder1, Nothing)
        End Sub

        Public Overloads Sub LinkFolderAsync(ByVal LinkFolder1 As TLinkFolderRequest, ByVal userState As Object)
            ' The field is checked without locking. A duplicate assignment from a second thread is
            ' harmless.
            If (Me.LinkFolderOperationCompleted Is Nothing) Then
                Me.LinkFolderOperationCompleted = AddressOf Me.OnLinkFolderOperationCompleted
            End If
            ' The cached delegate routes completion back through OnLinkFolderOperationCompleted on
            ' the captured context.
            Me.InvokeAsync("LinkFolder", New Object() {LinkFolder1}, Me.LinkFolderOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Reached once per LinkFolderAsync call, on the context that was current when the call
        ''' started.
        ''' </summary>
        Private Sub OnLinkFolderOperationCompleted(ByVal arg As Object)
            ' A LinkFolderAsync call with nobody listening ends here silently.
            If (Not (Me.LinkFolderCompletedEvent) Is Nothing) Then
                ' Unpacks the base class's completion record into a typed local.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A fresh LinkFolderCompletedEventArgs is made for every completion and handed to
                ' all handlers.
                RaiseEvent LinkFolderCompleted(Me, New LinkFolderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Bare literal mapping to UnlinkFolder and UnlinkFolderResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("UnlinkFolder", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function UnlinkFolder(<System.Xml.Serialization.XmlElementAttribute("UnlinkFolder", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal UnlinkFolder1 As TUnlinkFolderRequest) As <System.Xml.Serialization.XmlElementAttribute("UnlinkFolderResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TUnlinkFolderOperation
            ' Blocks for the whole exchange. Faults become SoapException and network errors
            ' WebException.
            Dim results() As Object = Me.Invoke("UnlinkFolder", New Object() {UnlinkFolder1})
            ' Returns the UnlinkFolder reply object, cast to the declared type.
            Return CType(results(0),TUnlinkFolderOperation)
        End Function

        ''' <summary>
        ''' Calls made with Begin/End skip UnlinkFolderCompleted and cannot be stopped by
        ''' CancelAsync.
        ''' </summary>
        Public Function BeginUnlinkFolder(ByVal UnlinkFolder1 As TUnlinkFolderRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Returns at once. The callback and asyncState come back through the IAsyncResult.
            Return Me.BeginInvoke("UnlinkFolder", New Object() {UnlinkFolder1}, callback, asyncState)
        End Function

        Public Function EndUnlinkFolder(ByVal asyncResult As System.IAsyncResult) As TUnlinkFolderOperation
            ' Blocks until the Begin call finishes, then returns the result array or rethrows.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' If results(0) is Nothing, Nothing is returned without error.
            Return CType(results(0),TUnlinkFolderOperation)
        End Function

        Public Overloads Sub UnlinkFolderAsync(ByVal UnlinkFolder1 As TUnlinkFolderRequest)
            ' Passes Nothing on as the userState, which is also the key CancelAsync(Nothing) uses.
            Me.UnlinkFolderAsync(UnlinkFolder1, Nothing)
        End Sub

        Public Overloads Sub UnlinkFolderAsync(ByVal UnlinkFolder1 As TUnlinkFolderRequest, ByVal userState As Object)
            ' The delegate is created once per instance for this operation.
            If (Me.UnlinkFolderOperationCompleted Is Nothing) Then
                Me.UnlinkFolderOperationCompleted = AddressOf Me.OnUnlinkFolderOperationCompleted
            End If
            ' The call is recorded under userState until completion, and a second pending call
            ' with the same object throws here.
            Me.InvokeAsync("UnlinkFolder", New Object() {UnlinkFolder1}, Me.UnlinkFolderOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' The UnlinkFolderCompleted handlers run here, on the context captured at the start of the
        ''' call.
        ''' </summary>
        Private Sub OnUnlinkFolderOperationCompleted(ByVal arg As Object)
            ' If there is no subscriber, the finished call is dropped, including any fault.
            If (Not (Me.UnlinkFolderCompletedEvent) Is Nothing) Then
                ' Safe to cast: the base class always supplies this type to a callback registered
                ' through InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the four completion values unchanged.
                RaiseEvent UnlinkFolderCompleted(Me, New UnlinkFolderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Request element CopyFolder and response element CopyFolderResponse. Both must match the
        ''' service schema.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("CopyFolder", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function CopyFolder(<System.Xml.Serialization.XmlElementAttribute("CopyFolder", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal CopyFolder1 As TCopyFolderRequest) As <System.Xml.Serialization.XmlElementAttribute("CopyFolderResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TCopyFolderOperation
            ' As with any call that changes data, a timeout here leaves the server-side outcome
            ' unknown.
            Dim results() As Object = Me.Invoke("CopyFolder", New Object() {CopyFolder1})
            ' Reaching this cast means the server sent a reply element that deserialized. Faults
            ' and transport errors never get here.
            Return CType(results(0),TCopyFolderOperation)
        End Function

        Public Function BeginCopyFolder(ByVal CopyFolder1 As TCopyFolderRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The copy request is sent in the background. Collect the outcome with EndCopyFolder.
            Return Me.BeginInvoke("CopyFolder", New Object() {CopyFolder1}, callback, asyncState)
        End Function

        Public Function EndCopyFolder(ByVal asyncResult As System.IAsyncResult) As TCopyFolderOperation
            ' Rethrows the fault of the copy, if any, in the caller's thread.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Casts the single element of the reply.
            Return CType(results(0),TCopyFolderOperation)
        End Function

        Public Overloads Sub CopyFolderAsync(ByVal CopyFolder1 As TCopyFolderRequest)
            ' Without a userState, only one pending CopyFolderAsync or other Nothing-keyed call is
            ' allowed on this client.
            Me.CopyFolderAsync(CopyFolder1, Nothing)
        End Sub

        Public Overloads Sub CopyFolderAsync(ByVal CopyFolder1 As TCopyFolderRequest, ByVal userState As Object)
            ' Checked on each call and set only once.
            If (Me.CopyFolderOperationCompleted Is Nothing) Then
                Me.CopyFolderOperationCompleted = AddressOf Me.OnCopyFolderOperationCompleted
            End If
            ' The cached delegate becomes the callback of the pending operation that the base
            ' class records.
            Me.InvokeAsync("CopyFolder", New Object() {CopyFolder1}, Me.CopyFolderOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' A cancelled call still comes through here, with Cancelled True.
        ''' </summary>
        Private Sub OnCopyFolderOperationCompleted(ByVal arg As Object)
            ' If there is no handler, the outcome of CopyFolderAsync is lost here, errors
            ' included.
            If (Not (Me.CopyFolderCompletedEvent) Is Nothing) Then
                ' Unpacks the completion record for the event args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Every attached handler receives the same args object for this completion.
                RaiseEvent CopyFolderCompleted(Me, New CopyFolderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The TGetDocumentRequest object becomes the GetDocument body element, and the reply
        ''' element is GetDocumentResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("GetDocument", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetDocument(<System.Xml.Serialization.XmlElementAttribute("GetDocument", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal GetDocument1 As TGetDocumentRequest) As <System.Xml.Serialization.XmlElementAttribute("GetDocumentResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TGetDocumentOperation
            ' Blocks until GetDocumentResponse is read. On a UI thread, consider GetDocumentAsync
            ' instead.
            Dim results() As Object = Me.Invoke("GetDocument", New Object() {GetDocument1})
            ' The single reply element is cast to TGetDocumentOperation.
            Return CType(results(0),TGetDocumentOperation)
        End Function

        Public Function BeginGetDocument(ByVal GetDocument1 As TGetDocumentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Not cancellable with CancelAsync. Only the ...Async form takes part in that
            ' mechanism.
            Return Me.BeginInvoke("GetDocument", New Object() {GetDocument1}, callback, asyncState)
        End Function

        Public Function EndGetDocument(ByVal asyncResult As System.IAsyncResult) As TGetDocumentOperation
            ' Blocks if needed, then gives back the result array of the matching Begin call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the reply, or Nothing if the element deserialized to Nothing.
            Return CType(results(0),TGetDocumentOperation)
        End Function

        Public Overloads Sub GetDocumentAsync(ByVal GetDocument1 As TGetDocumentRequest)
            ' Example: GetDocumentAsync(req) followed at once by GetDocumentAsync(req2) throws on
            ' the second call, because both use the Nothing key while the first is pending.
            Me.GetDocumentAsync(GetDocument1, Nothing)
        End Sub

        ''' <summary>
        ''' userState is returned in GetDocumentCompletedEventArgs and identifies this call to
        ''' CancelAsync.
        ''' </summary>
        Public Overloads Sub GetDocumentAsync(ByVal GetDocument1 As TGetDocumentRequest, ByVal userState As Object)
            ' Lazily initialized, like every other ...OperationCompleted field.
            If (Me.GetDocumentOperationCompleted Is Nothing) Then
                Me.GetDocumentOperationCompleted = AddressOf Me.OnGetDocumentOperationCompleted
            End If
            ' Returns at once. The reply reaches GetDocumentCompleted handlers later.
            Me.InvokeAsync("GetDocument", New Object() {GetDocument1}, Me.GetDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Posted back to the context captured at start. If that context is a message loop that is
        ''' not running, the handler waits.
        ''' </summary>
        Private Sub OnGetDocumentOperationCompleted(ByVal arg As Object)
            ' The result reaches only GetDocumentCompleted handlers. If there are none, it is
            ' discarded.
            If (Not (Me.GetDocumentCompletedEvent) Is Nothing) Then
                ' The cast relies on the base class, the only caller.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args keep the Results array, from which handlers take the document reply.
                RaiseEvent GetDocumentCompleted(Me, New GetDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Bare literal mapping to ListDocuments and ListDocumentsResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ListDocuments", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ListDocuments(<System.Xml.Serialization.XmlElementAttribute("ListDocuments", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal ListDocuments1 As TListDocumentsRequest) As <System.Xml.Serialization.XmlElementAttribute("ListDocumentsResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TListDocumentsOperation
            ' Blocks until the whole reply has been read and deserialized.
            Dim results() As Object = Me.Invoke("ListDocuments", New Object() {ListDocuments1})
            ' Results holds only the deserialized ListDocumentsResponse element, so index zero is
            ' the whole reply.
            Return CType(results(0),TListDocumentsOperation)
        End Function

        Public Function BeginListDocuments(ByVal ListDocuments1 As TListDocumentsRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The listing runs in the background. Completion calls the callback on a non-UI
            ' thread.
            Return Me.BeginInvoke("ListDocuments", New Object() {ListDocuments1}, callback, asyncState)
        End Function

        Public Function EndListDocuments(ByVal asyncResult As System.IAsyncResult) As TListDocumentsOperation
            ' EndInvoke needs the IAsyncResult from BeginListDocuments, not from any other Begin
            ' method.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Casts the reply back to TListDocumentsOperation.
            Return CType(results(0),TListDocumentsOperation)
        End Function

        Public Overloads Sub ListDocumentsAsync(ByVal ListDocuments1 As TListDocumentsRequest)
            ' Single-argument form. Its pending entry uses the instance-wide Nothing key.
            Me.ListDocumentsAsync(ListDocuments1, Nothing)
        End Sub

        Public Overloads Sub ListDocumentsAsync(ByVal ListDocuments1 As TListDocumentsRequest, ByVal userState As Object)
            ' The first call creates the delegate, and later calls reuse it.
            If (Me.ListDocumentsOperationCompleted Is Nothing) Then
                Me.ListDocumentsOperationCompleted = AddressOf Me.OnListDocumentsOperationCompleted
            End If
            ' Overlapping listings need distinct userState objects, or the second call throws at
            ' this line.
            Me.InvokeAsync("ListDocuments", New Object() {ListDocuments1}, Me.ListDocumentsOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs once per ListDocumentsAsync call on the captured context.
        ''' </summary>
        Private Sub OnListDocumentsOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, a ListDocumentsAsync result is discarded, and so is its
            ' error.
            If (Not (Me.ListDocumentsCompletedEvent) Is Nothing) Then
                ' Unpacks the completion record only when a handler exists.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers read Error first. When it is set, Results carries no listing.
                RaiseEvent ListDocumentsCompleted(Me, New ListDocumentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Request element CreateDocument and response element CreateDocumentResponse, in the
        ''' service namespace.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("CreateDocument", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function CreateDocument(<System.Xml.Serialization.XmlElementAttribute("CreateDocument", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal CreateDocument1 As TCreateDocumentRequest) As <System.Xml.Serialization.XmlElementAttribute("CreateDocumentResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TCreateDocumentOperation
            ' A transport failure after the request was sent leaves open whether the server acted
            ' on it.
            Dim results() As Object = Me.Invoke("CreateDocument", New Object() {CreateDocument1})
            ' A SoapException here means the server answered with a fault, so the request was
            ' received.
            Return CType(results(0),TCreateDocumentOperation)
        End Function

        Public Function BeginCreateDocument(ByVal CreateDocument1 As TCreateDocumentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The name string matches the synchronous method's metadata, as Invoke's does.
            Return Me.BeginInvoke("CreateDocument", New Object() {CreateDocument1}, callback, asyncState)
        End Function

        Public Function EndCreateDocument(ByVal asyncResult As System.IAsyncResult) As TCreateDocumentOperation
            ' Blocks until the creation call finishes and rethrows its error, if any.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The reply element, cast to TCreateDocumentOperation.
            Return CType(results(0),TCreateDocumentOperation)
        End Function

        Public Overloads Sub CreateDocumentAsync(ByVal CreateDocument1 As TCreateDocumentRequest)
            ' Starts the call with no state object. CreateDocumentCompleted will report UserState
            ' as Nothing.
            Me.CreateDocumentAsync(CreateDocument1, Nothing)
        End Sub

        Public Overloads Sub CreateDocumentAsync(ByVal CreateDocument1 As TCreateDocumentRequest, ByVal userState As Object)
            ' Delegate cached per instance on the first CreateDocumentAsync call.
            If (Me.CreateDocumentOperationCompleted Is Nothing) Then
                Me.CreateDocumentOperationCompleted = AddressOf Me.OnCreateDocumentOperationCompleted
            End If
            ' Does not throw for server or network errors. Those arrive in CreateDocumentCompleted
            ' as Error.
            Me.InvokeAsync("CreateDocument", New Object() {CreateDocument1}, Me.CreateDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs after the base class has released this call's userState entry.
        ''' </summary>
        Private Sub OnCreateDocumentOperationCompleted(ByVal arg As Object)
            ' Errors from CreateDocumentAsync reach callers only through CreateDocumentCompleted.
            If (Not (Me.CreateDocumentCompletedEvent) Is Nothing) Then
                ' Turns the generic callback argument into the typed completion record.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A new args object is built for each completion and passed to every handler.
                RaiseEvent CreateDocumentCompleted(Me, New CreateDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The TEditDocumentRequest object is sent as the EditDocument body element, and the reply
        ''' must be EditDocumentResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("EditDocument", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function EditDocument(<System.Xml.Serialization.XmlElementAttribute("EditDocument", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal EditDocument1 As TEditDocumentRequest) As <System.Xml.Serialization.XmlElementAttribute("EditDocumentResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TEditDocumentOperation
            ' Serializes EditDocument1 as the whole body and blocks until the reply arrives or
            ' Timeout passes.
            Dim results() As Object = Me.Invoke("EditDocument", New Object() {EditDocument1})
            ' The deserialized reply element, cast to its declared type.
            Return CType(results(0),TEditDocumentOperation)
        End Function

        ''' <summary>
        ''' Every BeginEditDocument needs one EndEditDocument. Faults surface only there.
        ''' </summary>
        Public Function BeginEditDocument(ByVal EditDocument1 As TEditDocumentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("EditDocument", New Object() {EditDocument1}, callback, asyncState)
        End Function

        Public Function EndEditDocument(ByVal asyncResult As System.IAsyncResult) As TEditDocumentOperation
            ' Called inside the callback, this returns at once. Called earlier, it waits for the
            ' exchange.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns Nothing if results(0) is Nothing.
            Return CType(results(0),TEditDocumentOperation)
        End Function

        Public Overloads Sub EditDocumentAsync(ByVal EditDocument1 As TEditDocumentRequest)
            ' Equivalent to EditDocumentAsync(EditDocument1, Nothing).
            Me.EditDocumentAsync(EditDocument1, Nothing)
        End Sub

        Public Overloads Sub EditDocumentAsync(ByVal EditDocument1 As TEditDocumentRequest, ByVal userState As Object)
            ' Lazy creation of the delegate that routes completion to
            ' OnEditDocumentOperationCompleted.
            If (Me.EditDocumentOperationCompleted Is Nothing) Then
                Me.EditDocumentOperationCompleted = AddressOf Me.OnEditDocumentOperationCompleted
            End If
            ' The pending call is recorded under userState, Nothing included, until its completion
            ' is posted.
            Me.InvokeAsync("EditDocument", New Object() {EditDocument1}, Me.EditDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' The base class calls this through the cached delegate.
        ''' </summary>
        Private Sub OnEditDocumentOperationCompleted(ByVal arg As Object)
            ' If there is no handler, the asynchronous outcome is discarded here.
            If (Not (Me.EditDocumentCompletedEvent) Is Nothing) Then
                ' The base class supplies this type, so the cast holds.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' sender is this client. UserState identifies which EditDocumentAsync call
                ' finished.
                RaiseEvent EditDocumentCompleted(Me, New EditDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Bare literal mapping to DeleteDocument and DeleteDocumentResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("DeleteDocument", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function DeleteDocument(<System.Xml.Serialization.XmlElementAttribute("DeleteDocument", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal DeleteDocument1 As TDeleteDocumentRequest) As <System.Xml.Serialization.XmlElementAttribute("DeleteDocumentResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TDeleteDocumentOperation
            ' A timeout or dropped connection here does not show whether the server completed the
            ' call.
            Dim results() As Object = Me.Invoke("DeleteDocument", New Object() {DeleteDocument1})
            ' A SoapException here means the server refused or failed the delete and returned a
            ' fault, not that the connection dropped.
            Return CType(results(0),TDeleteDocumentOperation)
        End Function

        Public Function BeginDeleteDocument(ByVal DeleteDocument1 As TDeleteDocumentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sends the delete in the background. Read the outcome with EndDeleteDocument.
            Return Me.BeginInvoke("DeleteDocument", New Object() {DeleteDocument1}, callback, asyncState)
        End Function

        Public Function EndDeleteDocument(ByVal asyncResult As System.IAsyncResult) As TDeleteDocumentOperation
            ' Rethrows the delete's fault or transport error in the calling thread.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Casts the single reply element.
            Return CType(results(0),TDeleteDocumentOperation)
        End Function

        Public Overloads Sub DeleteDocumentAsync(ByVal DeleteDocument1 As TDeleteDocumentRequest)
            ' Passes Nothing as userState. Only one call keyed by Nothing may be pending on this
            ' client.
            Me.DeleteDocumentAsync(DeleteDocument1, Nothing)
        End Sub

        Public Overloads Sub DeleteDocumentAsync(ByVal DeleteDocument1 As TDeleteDocumentRequest, ByVal userState As Object)
            ' The delegate is created once and kept.
            If (Me.DeleteDocumentOperationCompleted Is Nothing) Then
                Me.DeleteDocumentOperationCompleted = AddressOf Me.OnDeleteDocumentOperationCompleted
            End If
            ' Example: DeleteDocumentAsync(req, doc1) and DeleteDocumentAsync(req2, doc2) may
            ' overlap. CancelAsync(doc1) then cancels only the first.
            Me.InvokeAsync("DeleteDocument", New Object() {DeleteDocument1}, Me.DeleteDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs on the captured context after the delete completes, fails or is cancelled.
        ''' </summary>
        Private Sub OnDeleteDocumentOperationCompleted(ByVal arg As Object)
            ' A failed DeleteDocumentAsync call goes unnoticed unless DeleteDocumentCompleted has
            ' a handler.
            If (Not (Me.DeleteDocumentCompletedEvent) Is Nothing) Then
                ' Typed view of the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers see Cancelled True for a call that was stopped through CancelAsync.
                RaiseEvent DeleteDocumentCompleted(Me, New DeleteDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Request element ChangeDocumentStatus and response element ChangeDocumentStatusResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ChangeDocumentStatus", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ChangeDocumentStatus(<System.Xml.Serialization.XmlElementAttribute("ChangeDocumentStatus", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal ChangeDocumentStatus1 As TChangeDocumentStatusRequest) As <System.Xml.Serialization.XmlElementAttribute("ChangeDocumentStatusResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TChangeDocumentStatusOperation
            ' The status change is sent as the whole body, and the call blocks until the reply.
            Dim results() As Object = Me.Invoke("ChangeDocumentStatus", New Object() {ChangeDocumentStatus1})
            ' Casts the reply back to TChangeDocumentStatusOperation.
            Return CType(results(0),TChangeDocumentStatusOperation)
        End Function

        Public Function BeginChangeDocumentStatus(ByVal ChangeDocumentStatus1 As TChangeDocumentStatusRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the call without taking part in the userState bookkeeping.
            Return Me.BeginInvoke("ChangeDocumentStatus", New Object() {ChangeDocumentStatus1}, callback, asyncState)
        End Function

        Public Function EndChangeDocumentStatus(ByVal asyncResult As System.IAsyncResult) As TChangeDocumentStatusOperation
            ' Blocks until the call finishes, then returns its results or rethrows its error.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' One element, cast to the declared reply type.
            Return CType(results(0),TChangeDocumentStatusOperation)
        End Function

        Public Overloads Sub ChangeDocumentStatusAsync(ByVal ChangeDocumentStatus1 As TChangeDocumentStatusRequest)
            ' Shortcut that leaves UserState as Nothing in the event.
            Me.ChangeDocumentStatusAsync(ChangeDocumentStatus1, Nothing)
        End Sub

        Public Overloads Sub ChangeDocumentStatusAsync(ByVal ChangeDocumentStatus1 As TChangeDocumentStatusRequest, ByVal userState As Object)
            ' Checked on every ChangeDocumentStatusAsync call and set only once.
            If (Me.ChangeDocumentStatusOperationCompleted Is Nothing) Then
                Me.ChangeDocumentStatusOperationCompleted = AddressOf Me.OnChangeDocumentStatusOperationCompleted
            End If
            ' A distinct userState for each outstanding call lets handlers and CancelAsync tell
            ' concurrent calls apart.
            Me.InvokeAsync("ChangeDocumentStatus", New Object() {ChangeDocumentStatus1}, Me.ChangeDocumentStatusOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs once per accepted ChangeDocumentStatusAsync call.
        ''' </summary>
        Private Sub OnChangeDocumentStatusOperationCompleted(ByVal arg As Object)
            ' Dropped silently when no handler is attached.
            If (Not (Me.ChangeDocumentStatusCompletedEvent) Is Nothing) Then
                ' Unpacks the completion record.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args object carries the outcome to every attached handler.
                RaiseEvent ChangeDocumentStatusCompleted(Me, New ChangeDocumentStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The TMoveDocumentRequest object forms the whole MoveDocument body, and the reply element
        ''' is MoveDocumentResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("MoveDocument", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function MoveDocument(<System.Xml.Serialization.XmlElementAttribute("MoveDocument", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal MoveDocument1 As TMoveDocumentRequest) As <System.Xml.Serialization.XmlElementAttribute("MoveDocumentResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TMoveDocumentOperation
            ' The name string must stay equal to this function's name, or Invoke cannot find the
            ' SOAP mapping.
            Dim results() As Object = Me.Invoke("MoveDocument", New Object() {MoveDocument1})
            Return CType(results(0),TMoveDocumentOperation)
        End Function

        Public Function BeginMoveDocument(ByVal MoveDocument1 As TMoveDocumentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Returns an IAsyncResult that must be given to EndMoveDocument.
            Return Me.BeginInvoke("MoveDocument", New Object() {MoveDocument1}, callback, asyncState)
        End Function

        Public Function EndMoveDocument(ByVal asyncResult As System.IAsyncResult) As TMoveDocumentOperation
            ' Rethrows any fault from the move.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Casts the reply. A Nothing element gives Nothing.
            Return CType(results(0),TMoveDocumentOperation)
        End Function

        Public Overloads Sub MoveDocumentAsync(ByVal MoveDocument1 As TMoveDocumentRequest)
            ' Without a userState, this call and any other Nothing-keyed call on the instance
            ' cannot overlap.
            Me.MoveDocumentAsync(MoveDocument1, Nothing)
        End Sub

        Public Overloads Sub MoveDocumentAsync(ByVal MoveDocument1 As TMoveDocumentRequest, ByVal userState As Object)
            ' The delegate for MoveDocumentAsync is created here on first use.
            If (Me.MoveDocumentOperationCompleted Is Nothing) Then
                Me.MoveDocumentOperationCompleted = AddressOf Me.OnMoveDocumentOperationCompleted
            End If
            ' Returns at once. MoveDocumentCompleted reports the outcome later.
            Me.InvokeAsync("MoveDocument", New Object() {MoveDocument1}, Me.MoveDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Invoked on the context captured when MoveDocumentAsync started.
        ''' </summary>
        Private Sub OnMoveDocumentOperationCompleted(ByVal arg As Object)
            ' If MoveDocumentCompleted has no subscriber, the outcome of MoveDocumentAsync is
            ' lost.
            If (Not (Me.MoveDocumentCompletedEvent) Is Nothing) Then
                ' The cast relies on the base class as the only caller.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards Results, Error, Cancelled and UserState unchanged.
                RaiseEvent MoveDocumentCompleted(Me, New MoveDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Bare literal mapping to AddUserRoleToDocument and AddUserRoleToDocumentResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("AddUserRoleToDocument", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function AddUserRoleToDocument(<System.Xml.Serialization.XmlElementAttribute("AddUserRoleToDocument", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal AddUserRoleToDocument1 As TAddUserRoleToDocumentRequest) As <System.Xml.Serialization.XmlElementAttribute("AddUserRoleToDocumentResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TAddUserRoleToDocumentOperation
            ' Blocks until the role change is answered. A fault is thrown as SoapException.
            Dim results() As Object = Me.Invoke("AddUserRoleToDocument", New Object() {AddUserRoleToDocument1})
            ' Casts the single reply element.
            Return CType(results(0),TAddUserRoleToDocumentOperation)
        End Function

        Public Function BeginAddUserRoleToDocument(ByVal AddUserRoleToDocument1 As TAddUserRoleToDocumentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The role change runs in the background. The callback runs on a non-UI thread.
            Return Me.BeginInvoke("AddUserRoleToDocument", New Object() {AddUserRoleToDocument1}, callback, asyncState)
        End Function

        Public Function EndAddUserRoleToDocument(ByVal asyncResult As System.IAsyncResult) As TAddUserRoleToDocumentOperation
            ' EndInvoke rethrows any SOAP fault or transport error of the call started by
            ' BeginAddUserRoleToDocument.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the reply of the call that asyncResult stands for.
            Return CType(results(0),TAddUserRoleToDocumentOperation)
        End Function

        Public Overloads Sub AddUserRoleToDocumentAsync(ByVal AddUserRoleToDocument1 As TAddUserRoleToDocumentRequest)
            ' Starts the call with the shared Nothing key.
            Me.AddUserRoleToDocumentAsync(AddUserRoleToDocument1, Nothing)
        End Sub

        Public Overloads Sub AddUserRoleToDocumentAsync(ByVal AddUserRoleToDocument1 As TAddUserRoleToDocumentRequest, ByVal userState As Object)
            ' Lazily created delegate, one per instance for this operation.
            If (Me.AddUserRoleToDocumentOperationCompleted Is Nothing) Then
                Me.AddUserRoleToDocumentOperationCompleted = AddressOf Me.OnAddUserRoleToDocumentOperationCompleted
            End If
            ' A userState already pending on this instance makes this line throw. Everything else
            ' is reported through the event.
            Me.InvokeAsync("AddUserRoleToDocument", New Object() {AddUserRoleToDocument1}, Me.AddUserRoleToDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs on the captured context for each finished AddUserRoleToDocumentAsync call.
        ''' </summary>
        Private Sub OnAddUserRoleToDocumentOperationCompleted(ByVal arg As Object)
            ' Faults from AddUserRoleToDocumentAsync are seen only by handlers of the Completed
            ' event.
            If (Not (Me.AddUserRoleToDocumentCompletedEvent) Is Nothing) Then
                ' Typed view of the base class's completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The sender is this client, so one handler can serve several clients.
                RaiseEvent AddUserRoleToDocumentCompleted(Me, New AddUserRoleToDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Request element AddGroupRoleToDocument and response element
        ''' AddGroupRoleToDocumentResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("AddGroupRoleToDocument", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function AddGroupRoleToDocument(<System.Xml.Serialization.XmlElementAttribute("AddGroupRoleToDocument", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal AddGroupRoleToDocument1 As TAddGroupRoleToDocumentRequest) As <System.Xml.Serialization.XmlElementAttribute("AddGroupRoleToDocumentResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TAddGroupRoleToDocumentOperation
            ' Serializes the group-role request as the body and waits for its reply.
            Dim results() As Object = Me.Invoke("AddGroupRoleToDocument", New Object() {AddGroupRoleToDocument1})
            ' Casts the reply to TAddGroupRoleToDocumentOperation.
            Return CType(results(0),TAddGroupRoleToDocumentOperation)
        End Function

        Public Function BeginAddGroupRoleToDocument(ByVal AddGroupRoleToDocument1 As TAddGroupRoleToDocumentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin/End calls here are not seen by AddGroupRoleToDocumentCompleted.
            Return Me.BeginInvoke("AddGroupRoleToDocument", New Object() {AddGroupRoleToDocument1}, callback, asyncState)
        End Function

        Public Function EndAddGroupRoleToDocument(ByVal asyncResult As System.IAsyncResult) As TAddGroupRoleToDocumentOperation
            ' Blocks until the call finishes and rethrows any error it hit.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The single reply element, cast to its declared type.
            Return CType(results(0),TAddGroupRoleToDocumentOperation)
        End Function

        Public Overloads Sub AddGroupRoleToDocumentAsync(ByVal AddGroupRoleToDocument1 As TAddGroupRoleToDocumentRequest)
            ' Equivalent to passing Nothing as userState.
            Me.AddGroupRoleToDocumentAsync(AddGroupRoleToDocument1, Nothing)
        End Sub

        Public Overloads Sub AddGroupRoleToDocumentAsync(ByVal AddGroupRoleToDocument1 As TAddGroupRoleToDocumentRequest, ByVal userState As Object)
            ' Created once on first use, then reused.
            If (Me.AddGroupRoleToDocumentOperationCompleted Is Nothing) Then
                Me.AddGroupRoleToDocumentOperationCompleted = AddressOf Me.OnAddGroupRoleToDocumentOperationCompleted
            End If
            ' Completion is posted to the context that was current when this method was called.
            Me.InvokeAsync("AddGroupRoleToDocument", New Object() {AddGroupRoleToDocument1}, Me.AddGroupRoleToDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs once per accepted AddGroupRoleToDocumentAsync call.
        ''' </summary>
        Private Sub OnAddGroupRoleToDocumentOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the result and error are discarded.
            If (Not (Me.AddGroupRoleToDocumentCompletedEvent) Is Nothing) Then
                ' Unpacks the completion record.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' One new args object per completion, shared by every handler.
                RaiseEvent AddGroupRoleToDocumentCompleted(Me, New AddGroupRoleToDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Bare literal mapping to UploadFile and UploadFileResponse. The whole request object is
        ''' serialized into a single SOAP message.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("UploadFile", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function UploadFile(<System.Xml.Serialization.XmlElementAttribute("UploadFile", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal UploadFile1 As TUploadFileRequest) As <System.Xml.Serialization.XmlElementAttribute("UploadFileResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TUploadFileOperation
            ' The inherited Timeout (100 seconds unless changed) covers both sending the full
            ' message and reading the reply, so large requests may need a higher value.
            Dim results() As Object = Me.Invoke("UploadFile", New Object() {UploadFile1})
            ' Reaching this line means the upload was answered with a reply element and not a
            ' fault.
            Return CType(results(0),TUploadFileOperation)
        End Function

        Public Function BeginUploadFile(ByVal UploadFile1 As TUploadFileRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Runs the upload in the background, so a long transfer does not block the caller.
            Return Me.BeginInvoke("UploadFile", New Object() {UploadFile1}, callback, asyncState)
        End Function

        Public Function EndUploadFile(ByVal asyncResult As System.IAsyncResult) As TUploadFileOperation
            ' Blocks until the upload exchange ends. Calling it right after Begin gives up the
            ' non-blocking benefit.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Casts the upload reply.
            Return CType(results(0),TUploadFileOperation)
        End Function

        Public Overloads Sub UploadFileAsync(ByVal UploadFile1 As TUploadFileRequest)
            ' Without a userState, only one Nothing-keyed upload or other call may be pending on
            ' this client at a time.
            Me.UploadFileAsync(UploadFile1, Nothing)
        End Sub

        Public Overloads Sub UploadFileAsync(ByVal UploadFile1 As TUploadFileRequest, ByVal userState As Object)
            ' The delegate is created on the first UploadFileAsync call.
            If (Me.UploadFileOperationCompleted Is Nothing) Then
                Me.UploadFileOperationCompleted = AddressOf Me.OnUploadFileOperationCompleted
            End If
            ' The request object is held until the call ends. Keep it unchanged while the upload
            ' is pending.
            Me.InvokeAsync("UploadFile", New Object() {UploadFile1}, Me.UploadFileOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs on the captured context when the upload ends, fails or is cancelled.
        ''' </summary>
        Private Sub OnUploadFileOperationCompleted(ByVal arg As Object)
            ' A failed UploadFileAsync call is reported only to UploadFileCompleted handlers.
            If (Not (Me.UploadFileCompletedEvent) Is Nothing) Then
                ' The base class supplies this type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers read the reply from the args only when Error is Nothing and Cancelled
                ' is False.
                RaiseEvent UploadFileCompleted(Me, New UploadFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Request element CheckFolderPath and response element CheckFolderPathResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("CheckFolderPath", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function CheckFolderPath(<System.Xml.Serialization.XmlElementAttribute("CheckFolderPath", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal CheckFolderPath1 As TCheckFolderPathRequest) As <System.Xml.Serialization.XmlElementAttribute("CheckFolderPathResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TCheckFolderPathOperation
            ' A read-style request. It blocks until the reply arrives.
            Dim results() As Object = Me.Invoke("CheckFolderPath", New Object() {CheckFolderPath1})
            ' Casts the reply to TCheckFolderPathOperation.
            Return CType(results(0),TCheckFolderPathOperation)
        End Function

        ''' <summary>
        ''' Non-blocking start. Call EndCheckFolderPath once to collect the result or the exception.
        ''' </summary>
        Public Function BeginCheckFolderPath(ByVal CheckFolderPath1 As TCheckFolderPathRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CheckFolderPath", New Object() {CheckFolderPath1}, callback, asyncState)
        End Function

        Public Function EndCheckFolderPath(ByVal asyncResult As System.IAsyncResult) As TCheckFolderPathOperation
            ' Blocks until finished, then returns the results or rethrows.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns Nothing if the reply element deserialized to Nothing.
            Return CType(results(0),TCheckFolderPathOperation)
        End Function

        Public Overloads Sub CheckFolderPathAsync(ByVal CheckFolderPath1 As TCheckFolderPathRequest)
            ' Shortcut with userState Nothing.
            Me.CheckFolderPathAsync(CheckFolderPath1, Nothing)
        End Sub

        Public Overloads Sub CheckFolderPathAsync(ByVal CheckFolderPath1 As TCheckFolderPathRequest, ByVal userState As Object)
            ' One delegate per instance, created on first use.
            If (Me.CheckFolderPathOperationCompleted Is Nothing) Then
                Me.CheckFolderPathOperationCompleted = AddressOf Me.OnCheckFolderPathOperationCompleted
            End If
            ' Returns at once. CheckFolderPathCompleted carries the result later.
            Me.InvokeAsync("CheckFolderPath", New Object() {CheckFolderPath1}, Me.CheckFolderPathOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs on the context that was current when CheckFolderPathAsync was called.
        ''' </summary>
        Private Sub OnCheckFolderPathOperationCompleted(ByVal arg As Object)
            ' Discarded silently if there is no handler.
            If (Not (Me.CheckFolderPathCompletedEvent) Is Nothing) Then
                ' Typed view of the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the four completion values to the handlers.
                RaiseEvent CheckFolderPathCompleted(Me, New CheckFolderPathCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The TVersionDocumentRequest object becomes the VersionDocument body element, and the
        ''' reply element is VersionDocumentResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("VersionDocument", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function VersionDocument(<System.Xml.Serialization.XmlElementAttribute("VersionDocument", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal VersionDocument1 As TVersionDocumentRequest) As <System.Xml.Serialization.XmlElementAttribute("VersionDocumentResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TVersionDocumentOperation
            ' If this throws after the request was sent, the server may or may not have acted on
            ' it.
            Dim results() As Object = Me.Invoke("VersionDocument", New Object() {VersionDocument1})
            ' Casts the reply of the versioning call.
            Return CType(results(0),TVersionDocumentOperation)
        End Function

        Public Function BeginVersionDocument(ByVal VersionDocument1 As TVersionDocumentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the versioning call in the background.
            Return Me.BeginInvoke("VersionDocument", New Object() {VersionDocument1}, callback, asyncState)
        End Function

        Public Function EndVersionDocument(ByVal asyncResult As System.IAsyncResult) As TVersionDocumentOperation
            ' Rethrows any fault of the versioning call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' One element, cast to the declared reply type.
            Return CType(results(0),TVersionDocumentOperation)
        End Function

        Public Overloads Sub VersionDocumentAsync(ByVal VersionDocument1 As TVersionDocumentRequest)
            ' Starts the call with the shared Nothing key.
            Me.VersionDocumentAsync(VersionDocument1, Nothing)
        End Sub

        Public Overloads Sub VersionDocumentAsync(ByVal VersionDocument1 As TVersionDocumentRequest, ByVal userState As Object)
            ' Created once on first use.
            If (Me.VersionDocumentOperationCompleted Is Nothing) Then
                Me.VersionDocumentOperationCompleted = AddressOf Me.OnVersionDocumentOperationCompleted
            End If
            ' Example: VersionDocumentAsync(req, 1) and VersionDocumentAsync(req2, 2) can overlap
            ' because the boxed keys 1 and 2 differ. A second call with 1 while the first is
            ' pending throws.
            Me.InvokeAsync("VersionDocument", New Object() {VersionDocument1}, Me.VersionDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs once per finished VersionDocumentAsync call.
        ''' </summary>
        Private Sub OnVersionDocumentOperationCompleted(ByVal arg As Object)
            ' If nobody observes a VersionDocumentAsync call, its outcome ends here.
            If (Not (Me.VersionDocumentCompletedEvent) Is Nothing) Then
                ' The base class is the only source of arg.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers tell calls apart by UserState, for example 1 and 2 in the case above.
                RaiseEvent VersionDocumentCompleted(Me, New VersionDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Bare literal mapping to LockDocument and LockDocumentResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("LockDocument", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function LockDocument(<System.Xml.Serialization.XmlElementAttribute("LockDocument", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal LockDocument1 As TLockDocumentRequest) As <System.Xml.Serialization.XmlElementAttribute("LockDocumentResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TLockDocumentOperation
            ' An exception raised after sending does not show whether the server state changed, so
            ' the outcome is unknown.
            Dim results() As Object = Me.Invoke("LockDocument", New Object() {LockDocument1})
            ' Casts the lock reply.
            Return CType(results(0),TLockDocumentOperation)
        End Function

        Public Function BeginLockDocument(ByVal LockDocument1 As TLockDocumentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The lock request is sent in the background. Read the outcome with EndLockDocument.
            Return Me.BeginInvoke("LockDocument", New Object() {LockDocument1}, callback, asyncState)
        End Function

        Public Function EndLockDocument(ByVal asyncResult As System.IAsyncResult) As TLockDocumentOperation
            ' Blocks until the lock call ends and rethrows its error.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the reply, or Nothing for a Nothing element.
            Return CType(results(0),TLockDocumentOperation)
        End Function

        Public Overloads Sub LockDocumentAsync(ByVal LockDocument1 As TLockDocumentRequest)
            ' Passes Nothing as userState, the key CancelAsync(Nothing) addresses.
            Me.LockDocumentAsync(LockDocument1, Nothing)
        End Sub

        Public Overloads Sub LockDocumentAsync(ByVal LockDocument1 As TLockDocumentRequest, ByVal userState As Object)
            ' The delegate is created on the first LockDocumentAsync call.
            If (Me.LockDocumentOperationCompleted Is Nothing) Then
                Me.LockDocumentOperationCompleted = AddressOf Me.OnLockDocumentOperationCompleted
            End If
            ' Returns at once. The lock outcome arrives through LockDocumentCompleted.
            Me.InvokeAsync("LockDocument", New Object() {LockDocument1}, Me.LockDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs on the captured context after the lock call ends.
        ''' </summary>
        Private Sub OnLockDocumentOperationCompleted(ByVal arg As Object)
            ' If LockDocumentCompleted has no handler, a failed asynchronous call is not reported.
            If (Not (Me.LockDocumentCompletedEvent) Is Nothing) Then
                ' Unpacks the completion record.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers see Error set when the lock call failed.
                RaiseEvent LockDocumentCompleted(Me, New LockDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Request element UnlockDocument and response element UnlockDocumentResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("UnlockDocument", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function UnlockDocument(<System.Xml.Serialization.XmlElementAttribute("UnlockDocument", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal UnlockDocument1 As TUnlockDocumentRequest) As <System.Xml.Serialization.XmlElementAttribute("UnlockDocumentResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TUnlockDocumentOperation
            ' Blocks until the unlock reply arrives.
            Dim results() As Object = Me.Invoke("UnlockDocument", New Object() {UnlockDocument1})
            ' Casts the unlock reply.
            Return CType(results(0),TUnlockDocumentOperation)
        End Function

        Public Function BeginUnlockDocument(ByVal UnlockDocument1 As TUnlockDocumentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the unlock call without blocking.
            Return Me.BeginInvoke("UnlockDocument", New Object() {UnlockDocument1}, callback, asyncState)
        End Function

        Public Function EndUnlockDocument(ByVal asyncResult As System.IAsyncResult) As TUnlockDocumentOperation
            ' Rethrows any fault of the unlock call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' One element, cast to TUnlockDocumentOperation.
            Return CType(results(0),TUnlockDocumentOperation)
        End Function

        Public Overloads Sub UnlockDocumentAsync(ByVal UnlockDocument1 As TUnlockDocumentRequest)
            ' Equivalent to UnlockDocumentAsync(UnlockDocument1, Nothing).
            Me.UnlockDocumentAsync(UnlockDocument1, Nothing)
        End Sub

        Public Overloads Sub UnlockDocumentAsync(ByVal UnlockDocument1 As TUnlockDocumentRequest, ByVal userState As Object)
            ' Lazily created, one delegate per instance.
            If (Me.UnlockDocumentOperationCompleted Is Nothing) Then
                Me.UnlockDocumentOperationCompleted = AddressOf Me.OnUnlockDocumentOperationCompleted
            End If
            ' userState comes back in UnlockDocumentCompletedEventArgs and selects this call for
            ' CancelAsync.
            Me.InvokeAsync("UnlockDocument", New Object() {UnlockDocument1}, Me.UnlockDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs once per accepted UnlockDocumentAsync call.
        ''' </summary>
        Private Sub OnUnlockDocumentOperationCompleted(ByVal arg As Object)
            ' The result is dropped here when no handler is attached.
            If (Not (Me.UnlockDocumentCompletedEvent) Is Nothing) Then
                ' Typed view of the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards Results, Error, Cancelled and UserState.
                RaiseEvent UnlockDocumentCompleted(Me, New UnlockDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Bare literal mapping to LinkDocument and LinkDocumentResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("LinkDocument", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function LinkDocument(<System.Xml.Serialization.XmlElementAttribute("LinkDocument", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal LinkDocument1 As TLinkDocumentRequest) As <System.Xml.Serialization.XmlElementAttribute("LinkDocumentResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TLinkDocumentOperation
            ' Blocks until the link reply arrives.
            Dim results() As Object = Me.Invoke("LinkDocument", New Object() {LinkDocument1})
            ' Casts the link reply.
            Return CType(results(0),TLinkDocumentOperation)
        End Function

        ''' <summary>
        ''' Calls made with Begin/End raise no LinkDocumentCompleted event.
        ''' </summary>
        Public Function BeginLinkDocument(ByVal LinkDocument1 As TLinkDocumentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The callback runs on a non-UI thread when the exchange ends.
            Return Me.BeginInvoke("LinkDocument", New Object() {LinkDocument1}, callback, asyncState)
        End Function

        Public Function EndLinkDocument(ByVal asyncResult As System.IAsyncResult) As TLinkDocumentOperation
            ' Blocks if needed and rethrows any error of the call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the reply, or Nothing for a Nothing element.
            Return CType(results(0),TLinkDocumentOperation)
        End Function

        Public Overloads Sub LinkDocumentAsync(ByVal LinkDocument1 As TLinkDocumentRequest)
            ' Starts the call with the shared Nothing key.
            Me.LinkDocumentAsync(LinkDocument1, Nothing)
        End Sub

        Public Overloads Sub LinkDocumentAsync(ByVal LinkDocument1 As TLinkDocumentRequest, ByVal userState As Object)
            ' Created on the first LinkDocumentAsync call.
            If (Me.LinkDocumentOperationCompleted Is Nothing) Then
                Me.LinkDocumentOperationCompleted = AddressOf Me.OnLinkDocumentOperationCompleted
            End If
            ' Returns at once. LinkDocumentCompleted reports the outcome.
            Me.InvokeAsync("LinkDocument", New Object() {LinkDocument1}, Me.LinkDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs on the context captured at the start of the call.
        ''' </summary>
        Private Sub OnLinkDocumentOperationCompleted(ByVal arg As Object)
            ' If there is no subscriber, nothing is reported and the result and error are
            ' discarded.
            If (Not (Me.LinkDocumentCompletedEvent) Is Nothing) Then
                ' The base class supplies this type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' One new args object per completion, shared by every handler.
                RaiseEvent LinkDocumentCompleted(Me, New LinkDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The TUnlinkDocumentRequest object forms the UnlinkDocument body, and the reply element
        ''' is UnlinkDocumentResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("UnlinkDocument", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function UnlinkDocument(<System.Xml.Serialization.XmlElementAttribute("UnlinkDocument", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal UnlinkDocument1 As TUnlinkDocumentRequest) As <System.Xml.Serialization.XmlElementAttribute("UnlinkDocumentResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TUnlinkDocumentOperation
            ' The method name string and the function name must match, or Invoke cannot locate the
            ' mapping.
            Dim results() As Object = Me.Invoke("UnlinkDocument", New Object() {UnlinkDocument1})
            ' Casts the unlink reply.
            Return CType(results(0),TUnlinkDocumentOperation)
        End Function

        Public Function BeginUnlinkDocument(ByVal UnlinkDocument1 As TUnlinkDocumentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the unlink call in the background.
            Return Me.BeginInvoke("UnlinkDocument", New Object() {UnlinkDocument1}, callback, asyncState)
        End Function

        Public Function EndUnlinkDocument(ByVal asyncResult As System.IAsyncResult) As TUnlinkDocumentOperation
            ' Rethrows any fault of the unlink call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' One element, cast to the declared reply type.
            Return CType(results(0),TUnlinkDocumentOperation)
        End Function

        Public Overloads Sub UnlinkDocumentAsync(ByVal UnlinkDocument1 As TUnlinkDocumentRequest)
            ' Shortcut with userState Nothing.
            Me.UnlinkDocumentAsync(UnlinkDocument1, Nothing)
        End Sub

        Public Overloads Sub UnlinkDocumentAsync(ByVal UnlinkDocument1 As TUnlinkDocumentRequest, ByVal userState As Object)
            ' One delegate per instance for this operation.
            If (Me.UnlinkDocumentOperationCompleted Is Nothing) Then
                Me.UnlinkDocumentOperationCompleted = AddressOf Me.OnUnlinkDocumentOperationCompleted
            End If
            ' A pending duplicate userState makes this line throw. Other errors arrive through the
            ' event.
            Me.InvokeAsync("UnlinkDocument", New Object() {UnlinkDocument1}, Me.UnlinkDocumentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs once per finished UnlinkDocumentAsync call.
        ''' </summary>
        Private Sub OnUnlinkDocumentOperationCompleted(ByVal arg As Object)
            ' If there is no handler, the outcome of UnlinkDocumentAsync is lost.
            If (Not (Me.UnlinkDocumentCompletedEvent) Is Nothing) Then
                ' Unpacks the completion record.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The sender is this client, and UserState identifies the call.
                RaiseEvent UnlinkDocumentCompleted(Me, New UnlinkDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Request element ListDocumentChanges and response element ListDocumentChangesResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ListDocumentChanges", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ListDocumentChanges(<System.Xml.Serialization.XmlElementAttribute("ListDocumentChanges", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal ListDocumentChanges1 As TListDocumentChangesRequest) As <System.Xml.Serialization.XmlElementAttribute("ListDocumentChangesResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TListDocumentChangesOperation
            ' Blocks for the full exchange, up to the Timeout property.
            Dim results() As Object = Me.Invoke("ListDocumentChanges", New Object() {ListDocumentChanges1})
            ' Casts the change-list reply.
            Return CType(results(0),TListDocumentChangesOperation)
        End Function

        Public Function BeginListDocumentChanges(ByVal ListDocumentChanges1 As TListDocumentChangesRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the change-list call without blocking.
            Return Me.BeginInvoke("ListDocumentChanges", New Object() {ListDocumentChanges1}, callback, asyncState)
        End Function

        Public Function EndListDocumentChanges(ByVal asyncResult As System.IAsyncResult) As TListDocumentChangesOperation
            ' Blocks until the call ends, then returns the results or rethrows.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns Nothing if the reply element deserialized to Nothing.
            Return CType(results(0),TListDocumentChangesOperation)
        End Function

        Public Overloads Sub ListDocumentChangesAsync(ByVal ListDocumentChanges1 As TListDocumentChangesRequest)
            ' Passes Nothing as userState. Only one such call may be pending on this client.
            Me.ListDocumentChangesAsync(ListDocumentChanges1, Nothing)
        End Sub

        Public Overloads Sub ListDocumentChangesAsync(ByVal ListDocumentChanges1 As TListDocumentChangesRequest, ByVal userState As Object)
            ' Created on first use, then reused.
            If (Me.ListDocumentChangesOperationCompleted Is Nothing) Then
                Me.ListDocumentChangesOperationCompleted = AddressOf Me.OnListDocumentChangesOperationCompleted
            End If
            ' Returns at once. ListDocumentChangesCompleted reports later.
            Me.InvokeAsync("ListDocumentChanges", New Object() {ListDocumentChanges1}, Me.ListDocumentChangesOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs on the captured context when the call ends.
        ''' </summary>
        Private Sub OnListDocumentChangesOperationCompleted(ByVal arg As Object)
            ' Discarded when ListDocumentChangesCompleted has no handler.
            If (Not (Me.ListDocumentChangesCompletedEvent) Is Nothing) Then
                ' The base class is the only caller.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers read the reply only when Error is Nothing and Cancelled is False.
                RaiseEvent ListDocumentChangesCompleted(Me, New ListDocumentChangesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Bare literal mapping to ListChangeEvents and ListChangeEventsResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ListChangeEvents", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ListChangeEvents(<System.Xml.Serialization.XmlElementAttribute("ListChangeEvents", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal ListChangeEvents1 As TListChangeEventsRequest) As <System.Xml.Serialization.XmlElementAttribute("ListChangeEventsResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TListChangeEventsOperation
            ' Blocks until the event list is deserialized.
            Dim results() As Object = Me.Invoke("ListChangeEvents", New Object() {ListChangeEvents1})
            ' Casts the reply to TListChangeEventsOperation.
            Return CType(results(0),TListChangeEventsOperation)
        End Function

        Public Function BeginListChangeEvents(ByVal ListChangeEvents1 As TListChangeEventsRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin calls are not recorded by userState and cannot clash with
            ' ListChangeEventsAsync.
            Return Me.BeginInvoke("ListChangeEvents", New Object() {ListChangeEvents1}, callback, asyncState)
        End Function

        Public Function EndListChangeEvents(ByVal asyncResult As System.IAsyncResult) As TListChangeEventsOperation
            ' Rethrows any error of the call started by BeginListChangeEvents.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' One element, cast to the declared reply type.
            Return CType(results(0),TListChangeEventsOperation)
        End Function

        Public Overloads Sub ListChangeEventsAsync(ByVal ListChangeEvents1 As TListChangeEventsRequest)
            ' Equivalent to passing Nothing as userState.
            Me.ListChangeEventsAsync(ListChangeEvents1, Nothing)
        End Sub

        Public Overloads Sub ListChangeEventsAsync(ByVal ListChangeEvents1 As TListChangeEventsRequest, ByVal userState As Object)
            ' Lazily created delegate for this operation.
            If (Me.ListChangeEventsOperationCompleted Is Nothing) Then
                Me.ListChangeEventsOperationCompleted = AddressOf Me.OnListChangeEventsOperationCompleted
            End If
            ' Pass a distinct userState for each concurrent call to match each reply with its
            ' request.
            Me.InvokeAsync("ListChangeEvents", New Object() {ListChangeEvents1}, Me.ListChangeEventsOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs once per accepted ListChangeEventsAsync call.
        ''' </summary>
        Private Sub OnListChangeEventsOperationCompleted(ByVal arg As Object)
            ' The outcome is lost here if nobody listens.
            If (Not (Me.ListChangeEventsCompletedEvent) Is Nothing) Then
                ' Typed view of the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four completion values are passed on unchanged.
                RaiseEvent ListChangeEventsCompleted(Me, New ListChangeEventsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Request element GetTagDB and response element GetTagDBResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("GetTagDB", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetTagDB(<System.Xml.Serialization.XmlElementAttribute("GetTagDB", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal GetTagDB1 As TGetTagDBRequest) As <System.Xml.Serialization.XmlElementAttribute("GetTagDBResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TGetTagDBOperation
            ' Blocks until the reply arrives.
            Dim results() As Object = Me.Invoke("GetTagDB", New Object() {GetTagDB1})
            ' Casts the reply to TGetTagDBOperation.
            Return CType(results(0),TGetTagDBOperation)
        End Function

        Public Function BeginGetTagDB(ByVal GetTagDB1 As TGetTagDBRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the call in the background. The callback and asyncState come back through the
            ' IAsyncResult.
            Return Me.BeginInvoke("GetTagDB", New Object() {GetTagDB1}, callback, asyncState)
        End Function

        Public Function EndGetTagDB(ByVal asyncResult As System.IAsyncResult) As TGetTagDBOperation
            ' EndInvoke blocks until the call started by BeginGetTagDB finishes, then rethrows its
            ' error.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the reply, or Nothing for a Nothing element.
            Return CType(results(0),TGetTagDBOperation)
        End Function

        Public Overloads Sub GetTagDBAsync(ByVal GetTagDB1 As TGetTagDBRequest)
            ' Starts the call with the shared Nothing key.
            Me.GetTagDBAsync(GetTagDB1, Nothing)
        End Sub

        Public Overloads Sub GetTagDBAsync(ByVal GetTagDB1 As TGetTagDBRequest, ByVal userState As Object)
            ' Created once per instance.
            If (Me.GetTagDBOperationCompleted Is Nothing) Then
                Me.GetTagDBOperationCompleted = AddressOf Me.OnGetTagDBOperationCompleted
            End If
            ' Returns at once. GetTagDBCompleted reports the outcome.
            Me.InvokeAsync("GetTagDB", New Object() {GetTagDB1}, Me.GetTagDBOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs on the captured context.
        ''' </summary>
        Private Sub OnGetTagDBOperationCompleted(ByVal arg As Object)
            ' The result and error are dropped if GetTagDBCompleted has no handler.
            If (Not (Me.GetTagDBCompletedEvent) Is Nothing) Then
                ' The base class supplies this type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' One new args object per completion.
                RaiseEvent GetTagDBCompleted(Me, New GetTagDBCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Bare literal mapping to CreateTagDB and CreateTagDBResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("CreateTagDB", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function CreateTagDB(<System.Xml.Serialization.XmlElementAttribute("CreateTagDB", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal CreateTagDB1 As TCreateTagDBRequest) As <System.Xml.Serialization.XmlElementAttribute("CreateTagDBResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TCreateTagDBOperation
            ' A failure after sending leaves open whether the server carried out the call.
            Dim results() As Object = Me.Invoke("CreateTagDB", New Object() {CreateTagDB1})
            ' Casts the creation reply.
            Return CType(results(0),TCreateTagDBOperation)
        End Function

        Public Function BeginCreateTagDB(ByVal CreateTagDB1 As TCreateTagDBRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sends the creation request in the background.
            Return Me.BeginInvoke("CreateTagDB", New Object() {CreateTagDB1}, callback, asyncState)
        End Function

        Public Function EndCreateTagDB(ByVal asyncResult As System.IAsyncResult) As TCreateTagDBOperation
            ' Blocks until finished and rethrows any fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' One element, cast to the declared reply type.
            Return CType(results(0),TCreateTagDBOperation)
        End Function

        Public Overloads Sub CreateTagDBAsync(ByVal CreateTagDB1 As TCreateTagDBRequest)
            ' Shortcut with userState Nothing.
            Me.CreateTagDBAsync(CreateTagDB1, Nothing)
        End Sub

        Public Overloads Sub CreateTagDBAsync(ByVal CreateTagDB1 As TCreateTagDBRequest, ByVal userState As Object)
            ' Created on the first CreateTagDBAsync call.
            If (Me.CreateTagDBOperationCompleted Is Nothing) Then
                Me.CreateTagDBOperationCompleted = AddressOf Me.OnCreateTagDBOperationCompleted
            End If
            ' Errors other than a duplicate pending userState come back through
            ' CreateTagDBCompleted and are not thrown here.
            Me.InvokeAsync("CreateTagDB", New Object() {CreateTagDB1}, Me.CreateTagDBOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs once per finished CreateTagDBAsync call.
        ''' </summary>
        Private Sub OnCreateTagDBOperationCompleted(ByVal arg As Object)
            ' Failures of CreateTagDBAsync reach the caller only through CreateTagDBCompleted.
            If (Not (Me.CreateTagDBCompletedEvent) Is Nothing) Then
                ' Unpacks the completion record.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the outcome to every handler.
                RaiseEvent CreateTagDBCompleted(Me, New CreateTagDBCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Request element UpdateTagDB and response element UpdateTagDBResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("UpdateTagDB", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function UpdateTagDB(<System.Xml.Serialization.XmlElementAttribute("UpdateTagDB", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal UpdateTagDB1 As TUpdateTagDBRequest) As <System.Xml.Serialization.XmlElementAttribute("UpdateTagDBResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TUpdateTagDBOperation
            ' Blocks until the update reply arrives. A fault is thrown as SoapException.
            Dim results() As Object = Me.Invoke("UpdateTagDB", New Object() {UpdateTagDB1})
            ' Casts the update reply.
            Return CType(results(0),TUpdateTagDBOperation)
        End Function

        Public Function BeginUpdateTagDB(ByVal UpdateTagDB1 As TUpdateTagDBRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the update without blocking.
            Return Me.BeginInvoke("UpdateTagDB", New Object() {UpdateTagDB1}, callback, asyncState)
        End Function

        Public Function EndUpdateTagDB(ByVal asyncResult As System.IAsyncResult) As TUpdateTagDBOperation
            ' Rethrows any error of the update.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns Nothing if the element deserialized to Nothing.
            Return CType(results(0),TUpdateTagDBOperation)
        End Function

        Public Overloads Sub UpdateTagDBAsync(ByVal UpdateTagDB1 As TUpdateTagDBRequest)
            ' Passes Nothing as userState.
            Me.UpdateTagDBAsync(UpdateTagDB1, Nothing)
        End Sub

        Public Overloads Sub UpdateTagDBAsync(ByVal UpdateTagDB1 As TUpdateTagDBRequest, ByVal userState As Object)
            ' One delegate per instance, created on first use.
            If (Me.UpdateTagDBOperationCompleted Is Nothing) Then
                Me.UpdateTagDBOperationCompleted = AddressOf Me.OnUpdateTagDBOperationCompleted
            End If
            ' Completion is posted to the context captured when this method was called.
            Me.InvokeAsync("UpdateTagDB", New Object() {UpdateTagDB1}, Me.UpdateTagDBOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs once per accepted UpdateTagDBAsync call.
        ''' </summary>
        Private Sub OnUpdateTagDBOperationCompleted(ByVal arg As Object)
            ' Discarded if there is no handler.
            If (Not (Me.UpdateTagDBCompletedEvent) Is Nothing) Then
                ' Typed view of the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers see Cancelled True for a call stopped through CancelAsync.
                RaiseEvent UpdateTagDBCompleted(Me, New UpdateTagDBCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Bare literal mapping to DeleteTagDB and DeleteTagDBResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("DeleteTagDB", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function DeleteTagDB(<System.Xml.Serialization.XmlElementAttribute("DeleteTagDB", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal DeleteTagDB1 As TDeleteTagDBRequest) As <System.Xml.Serialization.XmlElementAttribute("DeleteTagDBResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TDeleteTagDBOperation
            ' A timeout here does not show whether the server carried out the call.
            Dim results() As Object = Me.Invoke("DeleteTagDB", New Object() {DeleteTagDB1})
            ' Casts the delete reply.
            Return CType(results(0),TDeleteTagDBOperation)
        End Function

        Public Function BeginDeleteTagDB(ByVal DeleteTagDB1 As TDeleteTagDBRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sends the delete in the background.
            Return Me.BeginInvoke("DeleteTagDB", New Object() {DeleteTagDB1}, callback, asyncState)
        End Function

        Public Function EndDeleteTagDB(ByVal asyncResult As System.IAsyncResult) As TDeleteTagDBOperation
            ' Blocks until the delete ends and rethrows its error.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' One element, cast to TDeleteTagDBOperation.
            Return CType(results(0),TDeleteTagDBOperation)
        End Function

        Public Overloads Sub DeleteTagDBAsync(ByVal DeleteTagDB1 As TDeleteTagDBRequest)
            ' Starts the call with the shared Nothing key.
            Me.DeleteTagDBAsync(DeleteTagDB1, Nothing)
        End Sub

        Public Overloads Sub DeleteTagDBAsync(ByVal DeleteTagDB1 As TDeleteTagDBRequest, ByVal userState As Object)
            ' Created on the first DeleteTagDBAsync call.
            If (Me.DeleteTagDBOperationCompleted Is Nothing) Then
                Me.DeleteTagDBOperationCompleted = AddressOf Me.OnDeleteTagDBOperationCompleted
            End If
            ' Returns at once. DeleteTagDBCompleted reports the outcome.
            Me.InvokeAsync("DeleteTagDB", New Object() {DeleteTagDB1}, Me.DeleteTagDBOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs on the context captured at the start.
        ''' </summary>
        Private Sub OnDeleteTagDBOperationCompleted(ByVal arg As Object)
            ' A failed DeleteTagDBAsync call goes unreported if there is no handler.
            If (Not (Me.DeleteTagDBCompletedEvent) Is Nothing) Then
                ' The base class is the only caller.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards Results, Error, Cancelled and UserState.
                RaiseEvent DeleteTagDBCompleted(Me, New DeleteTagDBCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Request element IssueAuthenticationTicket and response element
        ''' IssueAuthenticationTicketResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("IssueAuthenticationTicket", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function IssueAuthenticationTicket(<System.Xml.Serialization.XmlElementAttribute("IssueAuthenticationTicket", [Namespace]:="http://www.kronodoc.fi/ws")> ByVal IssueAuthenticationTicket1 As TIssueAuthenticationTicketRequest) As <System.Xml.Serialization.XmlElementAttribute("IssueAuthenticationTicketResponse", [Namespace]:="http://www.kronodoc.fi/ws")> TIssueAuthenticationTicketOperation
            ' Sent like every other call, using this instance's Url, Credentials and other
            ' connection settings.
            Dim results() As Object = Me.Invoke("IssueAuthenticationTicket", New Object() {IssueAuthenticationTicket1})
            ' Casts the reply to TIssueAuthenticationTicketOperation.
            Return CType(results(0),TIssueAuthenticationTicketOperation)
        End Function

        Public Function BeginIssueAuthenticationTicket(ByVal IssueAuthenticationTicket1 As TIssueAuthenticationTicketRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the call in the background. The outcome is collected with
            ' EndIssueAuthenticationTicket.
            Return Me.BeginInvoke("IssueAuthenticationTicket", New Object() {IssueAuthenticationTicket1}, callback, asyncState)
        End Function

        Public Function EndIssueAuthenticationTicket(ByVal asyncResult As System.IAsyncResult) As TIssueAuthenticationTicketOperation
            ' Blocks until the call ends and rethrows any fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' One element, cast to the declared reply type.
            Return CType(results(0),TIssueAuthenticationTicketOperation)
        End Function

        Public Overloads Sub IssueAuthenticationTicketAsync(ByVal IssueAuthenticationTicket1 As TIssueAuthenticationTicketRequest)
            ' Equivalent to passing Nothing as userState.
            Me.IssueAuthenticationTicketAsync(IssueAuthenticationTicket1, Nothing)
        End Sub

        Public Overloads Sub IssueAuthenticationTicketAsync(ByVal IssueAuthenticationTicket1 As TIssueAuthenticationTicketRequest, ByVal userState As Object)
            ' Created once per instance on first use.
            If (Me.IssueAuthenticationTicketOperationCompleted Is Nothing) Then
                Me.IssueAuthenticationTicketOperationCompleted = AddressOf Me.OnIssueAuthenticationTicketOperationCompleted
            End If
            ' Returns at once. IssueAuthenticationTicketCompleted carries the reply.
            Me.InvokeAsync("IssueAuthenticationTicket", New Object() {IssueAuthenticationTicket1}, Me.IssueAuthenticationTicketOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs once per finished IssueAuthenticationTicketAsync call.
        ''' </summary>
        Private Sub OnIssueAuthenticationTicketOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, whatever IssueAuthenticationTicketAsync returns is
            ' discarded here.
            If (Not (Me.IssueAuthenticationTicketCompletedEvent) Is Nothing) Then
                ' Unpacks the completion record.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The sender is this client, and UserState identifies the call.
                RaiseEvent IssueAuthenticationTicketCompleted(Me, New IssueAuthenticationTicketCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The inherited CancelAsync is Protected, and this Shadows declaration only makes it
        ''' Public with the same behaviour. It reaches only calls started through an ...Async method
        ''' with the same userState object. The matching Completed event then reports Cancelled as
        ''' True. Calls made with Begin/End are not reached by it.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' The base class finds the pending call by userState, with Nothing selecting the call
            ' started without one, and aborts it.
            MyBase.CancelAsync(userState)
        End Sub
    End Class

End Namespace
