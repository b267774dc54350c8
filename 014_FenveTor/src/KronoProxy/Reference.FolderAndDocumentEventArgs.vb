' Carries the outcome of asynchronous workspace, folder, document and upload calls to the code
' that handles their completion, with one class per call. Every class follows the same pattern. A
' Friend constructor receives the raw result array along with the error, the cancellation flag and
' the user state, hands the last three to AsyncCompletedEventArgs, and keeps the array. The typed
' Result property first calls RaiseExceptionIfNecessary, so a failed or cancelled call throws
' instead of yielding data, and only then casts element 0 of the stored array to its operation
' type. Handlers should check Error and Cancelled, or expect that exception, before reading
' Result.
Option Strict Off
Option Explicit On


Namespace KronoProxy
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ListWorkspacesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the very array passed to the constructor, since array assignment copies only the
        ''' reference, so later changes to that array by its owner show through Result; only index 0
        ''' is ever read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend scope limits construction to code in this assembly; results may be Nothing when
        ''' exception is set or cancelled is True, because Result throws before it indexes the
        ''' array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps these three values and exposes them as Error, Cancelled and
            ' UserState, which is what RaiseExceptionIfNecessary later inspects.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TListWorkspacesOperation
            Get
                ' Checks Error first and throws a TargetInvocationException whose InnerException
                ' is that error, then throws InvalidOperationException if Cancelled is True; it
                ' must stay above the indexing line so a failed call never reaches results.
                Me.RaiseExceptionIfNecessary
                ' CType of Nothing gives Nothing, so results = {Nothing} returns Nothing; an
                ' element of another type raises InvalidCastException, a null array
                ' NullReferenceException, and an empty one IndexOutOfRangeException.
                Return CType(Me.results(0),TListWorkspacesOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetWorkspaceAttributesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same single-slot contract as the other result fields: the getter reads element 0 and
        ''' ignores any others.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Parameter order is the results array followed by the three values the base constructor
        ''' takes, in the base constructor's own order.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TGetWorkspaceAttributesOperation
            Get
                ' For example, with exception = Nothing and cancelled = False nothing is thrown
                ' here and the cast below runs; with cancelled = True the caller gets
                ' InvalidOperationException instead of a value.
                Me.RaiseExceptionIfNecessary
                ' The stored element must be a TGetWorkspaceAttributesOperation or Nothing,
                ' otherwise this cast throws InvalidCastException.
                Return CType(Me.results(0),TGetWorkspaceAttributesOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetFolderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Set once in the constructor and never reassigned, so every read of Result sees the same
        ''' element.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' No validation happens here; a malformed array surfaces only later, when Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TGetFolderOperation
            Get
                ' Throwing here means a handler that reads Result without checking Error still
                ' sees the failure, wrapped in TargetInvocationException.
                Me.RaiseExceptionIfNecessary
                ' Reading Result twice returns the same object, because the array slot is simply
                ' read again and nothing is re-fetched.
                Return CType(Me.results(0),TGetFolderOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetFolderStructureCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Private, so the typed Result property is the only way to reach the payload from outside.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The user state passes through unchanged to UserState, letting a handler match this
        ''' completion with the call that started it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TGetFolderStructureOperation
            Get
                ' When both an error and cancellation are supplied, the error takes precedence,
                ' since RaiseExceptionIfNecessary tests Error before Cancelled.
                Me.RaiseExceptionIfNecessary
                ' Returns TGetFolderStructureOperation only after the guard above passes; for
                ' cancelled = True this line is never reached.
                Return CType(Me.results(0),TGetFolderStructureOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ListFoldersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only index 0 is read, so a one-element array is enough to build a usable instance.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Forwards exception, cancelled and userState before storing results, matching every other
        ''' constructor in this namespace.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TListFoldersOperation
            Get
                ' Must come before the indexing line, otherwise a cancelled call that passed a
                ' Nothing array would raise NullReferenceException instead of
                ' InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element is returned as Nothing instead of failing, so callers may
                ' still need a null check after a successful completion.
                Return CType(Me.results(0),TListFoldersOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateFolderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Stores the array as passed, without a copy, length check or type check.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructing with exception set and results = Nothing is valid, because Result throws
        ''' before it touches results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TCreateFolderOperation
            Get
                ' Raises the stored failure or cancellation every time Result is read, not just on
                ' the first read.
                Me.RaiseExceptionIfNecessary
                ' The cast uses only element 0; for results = {op, extra}, Result returns op and
                ' extra is ignored.
                Return CType(Me.results(0),TCreateFolderOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateRootFolderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only the first slot of this array matters to Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Assigning Me.results after MyBase.New keeps the base state set before this class adds
        ''' its own field.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TCreateRootFolderOperation
            Get
                ' With Error = Nothing and Cancelled = False this call does nothing and execution
                ' falls through to the cast.
                Me.RaiseExceptionIfNecessary
                ' An element of a different operation type throws InvalidCastException here, not
                ' when the instance is constructed.
                Return CType(Me.results(0),TCreateRootFolderOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EditFolderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Kept for the lifetime of the instance and read lazily by Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only code in this assembly can call this constructor, so outside code receives these
        ''' objects and never builds them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TEditFolderOperation
            Get
                ' Guards the read; the exception type tells the cause, TargetInvocationException
                ' for a failed call and InvalidOperationException for a cancelled one.
                Me.RaiseExceptionIfNecessary
                ' Returns the stored TEditFolderOperation as it is, with no conversion beyond the
                ' reference cast.
                Return CType(Me.results(0),TEditFolderOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ChangeFolderStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is the only value Result uses.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Exception, cancelled and userState are not validated here; any combination is accepted
        ''' and judged later by RaiseExceptionIfNecessary.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TChangeFolderStatusOperation
            Get
                ' Reading Result on a cancelled completion throws, so handlers that may be
                ' cancelled should test Cancelled first.
                Me.RaiseExceptionIfNecessary
                ' Nothing in element 0 gives a Nothing result; a wrong type gives
                ' InvalidCastException.
                Return CType(Me.results(0),TChangeFolderStatusOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LinkFolderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the array reference given at construction.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Calls the base constructor first, so Error, Cancelled and UserState are ready before any
        ''' Result access.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TLinkFolderOperation
            Get
                ' A non-Nothing Error makes every read of Result throw, even if results also holds
                ' a value.
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to TLinkFolderOperation once the guard has passed.
                Return CType(Me.results(0),TLinkFolderOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UnlinkFolderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same contract as the other result arrays: only index 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Passes through userState unchanged for correlation with the starting call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TUnlinkFolderOperation
            Get
                ' The failure check comes first for the reason given in each sibling class:
                ' indexing must not run when Error or Cancelled is set.
                Me.RaiseExceptionIfNecessary
                ' An empty array that arrives without an error raises IndexOutOfRangeException
                ' here.
                Return CType(Me.results(0),TUnlinkFolderOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CopyFolderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Read-only after construction, so the payload cannot be swapped once handlers receive the
        ''' object.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Accepts results = Nothing together with a non-Nothing exception without complaint.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TCopyFolderOperation
            Get
                ' Wraps the stored error so its original exception stays reachable through
                ' InnerException.
                Me.RaiseExceptionIfNecessary
                ' Returns the TCopyFolderOperation in slot 0, or Nothing if that slot is empty.
                Return CType(Me.results(0),TCopyFolderOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetDocumentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only element 0 is consumed by Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor performs no checks; any problem with the array shows up on the first
        ''' Result read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TGetDocumentOperation
            Get
                ' Throws before indexing, so a document call that failed never exposes a partial
                ' result.
                Me.RaiseExceptionIfNecessary
                ' A wrong element type raises InvalidCastException, which is not wrapped in
                ' TargetInvocationException.
                Return CType(Me.results(0),TGetDocumentOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ListDocumentsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the payload array for Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Base state is set first, then the array is kept.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TListDocumentsOperation
            Get
                ' Cancelled = True with Error = Nothing throws InvalidOperationException here.
                Me.RaiseExceptionIfNecessary
                ' Returns the list operation from slot 0 unchanged.
                Return CType(Me.results(0),TListDocumentsOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateDocumentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same one-slot payload as the sibling classes.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Parameters after results follow the AsyncCompletedEventArgs constructor order.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TCreateDocumentOperation
            Get
                ' Must precede the cast so that failure is reported and the data is never read.
                Me.RaiseExceptionIfNecessary
                ' Slot 0 must hold a TCreateDocumentOperation or Nothing.
                Return CType(Me.results(0),TCreateDocumentOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EditDocumentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Array kept by reference.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, as in every class here, so only this assembly creates instances.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TEditDocumentOperation
            Get
                ' Repeated reads throw repeatedly while Error or Cancelled stays set.
                Me.RaiseExceptionIfNecessary
                ' Casts slot 0; a Nothing element returns Nothing.
                Return CType(Me.results(0),TEditDocumentOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteDocumentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only index 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' No validation of the array or flags takes place in this constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TDeleteDocumentOperation
            Get
                ' Ensures a failed delete reports its error and not a default result.
                Me.RaiseExceptionIfNecessary
                ' Returns the delete operation found in slot 0.
                Return CType(Me.results(0),TDeleteDocumentOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ChangeDocumentStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Payload array, read by Result only.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores results after the base constructor has recorded the completion state.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TChangeDocumentStatusOperation
            Get
                ' Error takes precedence over Cancelled when both are set.
                Me.RaiseExceptionIfNecessary
                ' InvalidCastException if slot 0 holds some other type.
                Return CType(Me.results(0),TChangeDocumentStatusOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MoveDocumentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only the first element is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' userState is passed through for the handler to match up with its call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TMoveDocumentOperation
            Get
                ' Guard placed ahead of the indexing for the same reason as in the classes above.
                Me.RaiseExceptionIfNecessary
                ' Returns the move operation stored at index 0.
                Return CType(Me.results(0),TMoveDocumentOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AddUserRoleToDocumentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same single-slot array as the sibling classes.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Accepts any combination of exception and cancelled.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TAddUserRoleToDocumentOperation
            Get
                ' Throws on failure or cancellation before any data is read.
                Me.RaiseExceptionIfNecessary
                ' Slot 0 is cast to TAddUserRoleToDocumentOperation.
                Return CType(Me.results(0),TAddUserRoleToDocumentOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AddGroupRoleToDocumentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the array passed in, without copying it.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Base constructor first, then the field, as elsewhere in this namespace.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TAddGroupRoleToDocumentOperation
            Get
                ' A failed call surfaces as TargetInvocationException with the original error
                ' inside.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element returns Nothing.
                Return CType(Me.results(0),TAddGroupRoleToDocumentOperation)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UploadFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only element 0 of this array is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' No checks here; an empty array is detected only when Result indexes it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TUploadFileOperation
            Get
                ' Keeps a failed or cancelled upload from returning a value.
                Me.RaiseExceptionIfNecessary
                ' Returns the upload operation from slot 0; a wrong type throws
                ' InvalidCastException.
                Return CType(Me.results(0),TUploadFileOperation)
            End Get
        End Property
    End Class
    
End Namespace
