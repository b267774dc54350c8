' Defines XML-serializable data classes for a SOAP web service client. A base operation type holds
' a request, and each of its subclasses adds one strongly typed response. Two more classes build
' parts of a request, and a workspace request type chooses between two element names.
' XmlSerializer decides how all of these map to XML. The XmlInclude lists on the two base classes
' tell it which derived types may stand in for the base. The XmlType namespace places every type
' in the service's XML namespace. No class holds logic beyond field-backed properties, so values
' go in through the setters and come out through the getters unchecked.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace KronoProxy
    
    ''' <summary>
    ''' Base type for every operation object: it holds only the request, and each subclass below
    ''' adds its own Response. Each XmlInclude names one subclass, so XmlSerializer accepts that
    ''' type wherever a TOperation is declared and marks it with an xsi:type attribute. A new
    ''' subclass without its own XmlInclude here makes serializing it through a TOperation reference
    ''' throw InvalidOperationException. DesignerCategory "code" makes Visual Studio open the file
    ''' in the code editor, and DebuggerStepThrough makes the debugger step over these accessors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TIssueAuthenticationTicketOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TDeleteTagDBOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUpdateTagDBOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateTagDBOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetTagDBOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListChangeEventsOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCheckFolderPathOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUploadFileOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TAddGroupRoleToDocumentOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TAddUserRoleToDocumentOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TMoveDocumentOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TChangeDocumentStatusOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TDeleteDocumentOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListDocumentChangesOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUnlinkDocumentOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TLinkDocumentOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUnlockDocumentOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TLockDocumentOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TVersionDocumentOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TEditDocumentOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateDocumentOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListDocumentsOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetDocumentOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TChangeFolderStatusOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCopyFolderOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUnlinkFolderOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TLinkFolderOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TEditFolderOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateRootFolderOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateFolderOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListFoldersOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetFolderStructureOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetFolderOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetWorkspaceAttributesOperation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListWorkspacesOperation)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TOperation
        
        ''' <summary>
        ''' Backing store for Request; it stays Nothing until assigned, and XmlSerializer leaves the
        ''' Request element out while it is Nothing. Because the class is Serializable, binary
        ''' serialization of an operation also needs the TQuery it holds to be serializable.
        ''' </summary>
        Private requestField As TQuery
        
        '''<remarks/>
        Public Property Request() As TQuery
            Get
                Return Me.requestField
            End Get
            Set
                ' No validation happens here: any TQuery, including Nothing, is stored as given
                ' and replaces the previous value.
                Me.requestField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TIssueAuthenticationTicketOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Holds the TIssueAuthenticationTicketResponse paired with the inherited Request. Response
        ''' is declared only on subclasses, not on TOperation, so code holding a plain TOperation
        ''' must cast to this class, for example with TryCast, before it can read the result.
        ''' </summary>
        Private responseField As TIssueAuthenticationTicketResponse
        
        '''<remarks/>
        Public Property Response() As TIssueAuthenticationTicketResponse
            Get
                ' Returns Nothing until a response has been assigned or deserialized into the
                ' object, so callers check before using its members.
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TDeleteTagDBOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Typed result slot for TDeleteTagDBOperation; the request lives on the base class, so
        ''' this field is the only member that sets the class apart from its siblings.
        ''' </summary>
        Private responseField As TDeleteTagDBResponse
        
        '''<remarks/>
        Public Property Response() As TDeleteTagDBResponse
            Get
                Return Me.responseField
            End Get
            Set
                ' Stores the value as given with no check or notification, so assigning again
                ' silently replaces the earlier response.
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TUpdateTagDBOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Stores the TUpdateTagDBResponse. The property carries no XmlElement attribute, so
        ''' XmlSerializer writes it as an element named after the property, Response, in the service
        ''' namespace; renaming the property changes that element name.
        ''' </summary>
        Private responseField As TUpdateTagDBResponse
        
        '''<remarks/>
        Public Property Response() As TUpdateTagDBResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TCreateTagDBOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Holds the TCreateTagDBResponse privately; XmlSerializer ignores private fields and works
        ''' only through the public Response property, which must keep both its getter and its
        ''' setter for reading and writing to work.
        ''' </summary>
        Private responseField As TCreateTagDBResponse
        
        '''<remarks/>
        Public Property Response() As TCreateTagDBResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TGetTagDBOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Holds the TGetTagDBResponse. XmlSerializer writes base-class members before derived
        ''' ones, so the serialized form has Request first and Response after it.
        ''' </summary>
        Private responseField As TGetTagDBResponse
        
        '''<remarks/>
        Public Property Response() As TGetTagDBResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TListChangeEventsOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Keeps the TListChangeEventsResponse. Serializable lets runtime binary serialization copy
        ''' this private field directly, together with the base request field, without going through
        ''' the properties.
        ''' </summary>
        Private responseField As TListChangeEventsResponse
        
        '''<remarks/>
        Public Property Response() As TListChangeEventsResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TCheckFolderPathOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Response slot for TCheckFolderPathOperation; when the XML being read has no Response
        ''' element, the field keeps its initial Nothing.
        ''' </summary>
        Private responseField As TCheckFolderPathResponse
        
        '''<remarks/>
        Public Property Response() As TCheckFolderPathResponse
            Get
                ' Simply hands back the stored field; nothing is computed or fetched on access.
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TUploadFileOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Holds the TUploadFileResponse. The class relies on its implicit public parameterless
        ''' constructor, which XmlSerializer needs; adding only a constructor with parameters would
        ''' stop the serializer from creating instances.
        ''' </summary>
        Private responseField As TUploadFileResponse
        
        '''<remarks/>
        Public Property Response() As TUploadFileResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TAddGroupRoleToDocumentOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Result holder for TAddGroupRoleToDocumentOperation. Binding of XML to this class depends
        ''' on its name, the service namespace from its XmlType attribute and its entry in
        ''' TOperation's XmlInclude list, so renaming it would change that binding.
        ''' </summary>
        Private responseField As TAddGroupRoleToDocumentResponse
        
        '''<remarks/>
        Public Property Response() As TAddGroupRoleToDocumentResponse
            Get
                ' The getter returns whatever was last stored, including Nothing.
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TAddUserRoleToDocumentOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Stores the TAddUserRoleToDocumentResponse. Like each sibling it shares the Request
        ''' property through inheritance, so setting Request on this object affects the same base
        ''' field any TOperation reference to it sees.
        ''' </summary>
        Private responseField As TAddUserRoleToDocumentResponse
        
        '''<remarks/>
        Public Property Response() As TAddUserRoleToDocumentResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TMoveDocumentOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Holds the TMoveDocumentResponse for this operation object; as with the other subclasses,
        ''' a Nothing value is left out of the XML entirely rather than written as an empty element.
        ''' </summary>
        Private responseField As TMoveDocumentResponse
        
        '''<remarks/>
        Public Property Response() As TMoveDocumentResponse
            Get
                Return Me.responseField
            End Get
            Set
                ' Accepts Nothing, which clears the stored response.
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TChangeDocumentStatusOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Typed response slot for TChangeDocumentStatusOperation. The type of this field fixes
        ''' which XML content the serializer expects under Response for this class, so replies of
        ''' another shape fail to bind here.
        ''' </summary>
        Private responseField As TChangeDocumentStatusResponse
        
        '''<remarks/>
        Public Property Response() As TChangeDocumentStatusResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TDeleteDocumentOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Holds the TDeleteDocumentResponse; the class adds nothing but this field and its
        ''' property, so an instance is just a request and a response carried together.
        ''' </summary>
        Private responseField As TDeleteDocumentResponse
        
        '''<remarks/>
        Public Property Response() As TDeleteDocumentResponse
            Get
                ' Returns the field unchanged; no copy is made by this accessor.
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TListDocumentChangesOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Stores the TListDocumentChangesResponse. When an instance sits in a TOperation-typed
        ''' member, it is written with an xsi:type naming this class, which the XmlInclude on the
        ''' base makes known to the serializer.
        ''' </summary>
        Private responseField As TListDocumentChangesResponse
        
        '''<remarks/>
        Public Property Response() As TListDocumentChangesResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TUnlinkDocumentOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Result slot for TUnlinkDocumentOperation, filled through the Response setter by a caller
        ''' or by XmlSerializer during deserialization.
        ''' </summary>
        Private responseField As TUnlinkDocumentResponse
        
        '''<remarks/>
        Public Property Response() As TUnlinkDocumentResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TLinkDocumentOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Holds the TLinkDocumentResponse; apart from the response type, the class is shaped the
        ''' same as TUnlinkDocumentOperation, so code handling either must tell them apart by type,
        ''' not by members.
        ''' </summary>
        Private responseField As TLinkDocumentResponse
        
        '''<remarks/>
        Public Property Response() As TLinkDocumentResponse
            Get
                Return Me.responseField
            End Get
            Set
                ' Setter does no validation; the object may hold a response alongside any request
                ' or none.
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TUnlockDocumentOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Stores the TUnlockDocumentResponse. DebuggerStepThrough on the class means stepping into
        ''' Response in the debugger passes over these accessors straight back to the caller.
        ''' </summary>
        Private responseField As TUnlockDocumentResponse
        
        '''<remarks/>
        Public Property Response() As TUnlockDocumentResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TLockDocumentOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Holds the TLockDocumentResponse for this operation; the field starts as Nothing on
        ''' construction and changes only through the setter.
        ''' </summary>
        Private responseField As TLockDocumentResponse
        
        '''<remarks/>
        Public Property Response() As TLockDocumentResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TVersionDocumentOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Typed result slot for TVersionDocumentOperation; reading it through the base type is
        ''' impossible without a cast, since TOperation exposes only Request.
        ''' </summary>
        Private responseField As TVersionDocumentResponse
        
        '''<remarks/>
        Public Property Response() As TVersionDocumentResponse
            Get
                Return Me.responseField
            End Get
            Set
                ' Replaces the stored response outright; earlier values are not kept.
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TEditDocumentOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Stores the TEditDocumentResponse; Serializable on this class does not by itself make the
        ''' response type serializable, which binary serialization of the operation also needs.
        ''' </summary>
        Private responseField As TEditDocumentResponse
        
        '''<remarks/>
        Public Property Response() As TEditDocumentResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TCreateDocumentOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Holds the TCreateDocumentResponse; the Response element name and the service namespace
        ''' together decide where XmlSerializer reads this value from.
        ''' </summary>
        Private responseField As TCreateDocumentResponse
        
        '''<remarks/>
        Public Property Response() As TCreateDocumentResponse
            Get
                ' Returns Nothing when the XML being read had no Response element.
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TListDocumentsOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Result holder for TListDocumentsOperation; the class keeps no state beyond this field
        ''' and the inherited request.
        ''' </summary>
        Private responseField As TListDocumentsResponse
        
        '''<remarks/>
        Public Property Response() As TListDocumentsResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TGetDocumentOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Stores the TGetDocumentResponse; like each sibling, this field is reached only through
        ''' the public property, which is what XmlSerializer uses.
        ''' </summary>
        Private responseField As TGetDocumentResponse
        
        '''<remarks/>
        Public Property Response() As TGetDocumentResponse
            Get
                Return Me.responseField
            End Get
            Set
                ' Stores the value as given; there is no check that it matches the request held by
                ' the base class.
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TChangeFolderStatusOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Typed response slot for TChangeFolderStatusOperation; its entry in TOperation's
        ''' XmlInclude list is what lets this class be read back from XML that names it with
        ''' xsi:type.
        ''' </summary>
        Private responseField As TChangeFolderStatusResponse
        
        '''<remarks/>
        Public Property Response() As TChangeFolderStatusResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TCopyFolderOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Holds the TCopyFolderResponse; the field is private, so only this class's property
        ''' changes it.
        ''' </summary>
        Private responseField As TCopyFolderResponse
        
        '''<remarks/>
        Public Property Response() As TCopyFolderResponse
            Get
                Return Me.responseField
            End Get
            Set
                ' Accepts Nothing and any TCopyFolderResponse alike.
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TUnlinkFolderOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Stores the TUnlinkFolderResponse; the element for it is written after the inherited
        ''' Request element when the object is serialized.
        ''' </summary>
        Private responseField As TUnlinkFolderResponse
        
        '''<remarks/>
        Public Property Response() As TUnlinkFolderResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TLinkFolderOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Result slot for TLinkFolderOperation; the shape matches TUnlinkFolderOperation apart
        ''' from the response type, so only the runtime type separates the two.
        ''' </summary>
        Private responseField As TLinkFolderResponse
        
        '''<remarks/>
        Public Property Response() As TLinkFolderResponse
            Get
                Return Me.responseField
            End Get
            Set
                ' Replaces any earlier response with no notification.
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TEditFolderOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Holds the TEditFolderResponse; renaming the Response property would change the XML
        ''' element name and break matching with the service's messages.
        ''' </summary>
        Private responseField As TEditFolderResponse
        
        '''<remarks/>
        Public Property Response() As TEditFolderResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TCreateRootFolderOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Stores the TCreateRootFolderResponse for this operation; it starts as Nothing and is set
        ''' only through Response.
        ''' </summary>
        Private responseField As TCreateRootFolderResponse
        
        '''<remarks/>
        Public Property Response() As TCreateRootFolderResponse
            Get
                ' Returns the stored reference with no fallback value when nothing was set.
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TCreateFolderOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Typed result holder for TCreateFolderOperation; XmlSerializer reaches it only through
        ''' the public Response property.
        ''' </summary>
        Private responseField As TCreateFolderResponse
        
        '''<remarks/>
        Public Property Response() As TCreateFolderResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TListFoldersOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Holds the TListFoldersResponse; a Nothing value produces no Response element on output.
        ''' </summary>
        Private responseField As TListFoldersResponse
        
        '''<remarks/>
        Public Property Response() As TListFoldersResponse
            Get
                Return Me.responseField
            End Get
            Set
                ' Stores the value as given, with no validation.
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TGetFolderStructureOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Stores the TGetFolderStructureResponse; its XmlType attribute puts the class in the same
        ''' namespace as TOperation, which keeps the xsi:type lookup consistent.
        ''' </summary>
        Private responseField As TGetFolderStructureResponse
        
        '''<remarks/>
        Public Property Response() As TGetFolderStructureResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TGetFolderOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Result slot for TGetFolderOperation; to reach it from code holding only TOperation, cast
        ''' to this class first.
        ''' </summary>
        Private responseField As TGetFolderResponse
        
        '''<remarks/>
        Public Property Response() As TGetFolderResponse
            Get
                Return Me.responseField
            End Get
            Set
                ' Replaces the stored response; Nothing clears it.
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TGetWorkspaceAttributesOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Holds the TGetWorkspaceAttributesResponse; the class adds nothing else beyond the
        ''' inherited request.
        ''' </summary>
        Private responseField As TGetWorkspaceAttributesResponse
        
        '''<remarks/>
        Public Property Response() As TGetWorkspaceAttributesResponse
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TListWorkspacesOperation
        Inherits TOperation
        
        ''' <summary>
        ''' Stores the TListWorkspacesResponse; this class is the last one named in TOperation's
        ''' XmlInclude list, and any new subclass needs its own entry there.
        ''' </summary>
        Private responseField As TListWorkspacesResponse
        
        '''<remarks/>
        Public Property Response() As TListWorkspacesResponse
            Get
                Return Me.responseField
            End Get
            Set
                ' Setter stores the value with no check, ending the accessor pattern shared by
                ' every operation class in this file.
                Me.responseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TReqAttribute
        
        ''' <summary>
        ''' Carries one name, oper and text triple: name and oper become XML attributes of the
        ''' element and Value becomes its text content. For example, name "a", oper "b" and Value
        ''' "c" serialize as an element with name="a" oper="b" and text c. The name field holds the
        ''' name attribute, which is left out while Nothing.
        ''' </summary>
        Private nameField As String
        
        ''' <summary>
        ''' Written as the oper attribute; no check or meaning is applied here, so any string goes
        ''' through unchanged and Nothing omits the attribute.
        ''' </summary>
        Private operField As String
        
        ''' <summary>
        ''' Becomes the element's text content; while it is Nothing no text is written, and the
        ''' element is still written empty.
        ''' </summary>
        Private valueField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property oper() As String
            Get
                Return Me.operField
            End Get
            Set
                Me.operField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                ' XmlText makes this value the element's inner text rather than a child element or
                ' attribute.
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TCustomParameter
        
        ''' <summary>
        ''' Holds the suffix XML attribute, which is written only while it is not Nothing.
        ''' </summary>
        Private suffixField As String
        
        ''' <summary>
        ''' Holds the separator attribute; the constructor and the DefaultValue on its property both
        ''' use "|" and must stay equal.
        ''' </summary>
        Private separatorField As String
        
        ''' <summary>
        ''' Becomes the element's text content through the XmlText attribute on Value.
        ''' </summary>
        Private valueField As String
        
        ''' <summary>
        ''' Sets separator to "|" so a new object matches the DefaultValue declared on separator.
        ''' XmlSerializer omits an attribute whose value equals its DefaultValue and, when reading,
        ''' leaves an absent attribute untouched. Without this line, a "|" would be written as
        ''' nothing and read back as Nothing. With it, "|" writes no attribute and reads back as
        ''' "|", while "," writes separator="," and reads back as ",".
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.separatorField = "|"
        End Sub
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property suffix() As String
            Get
                Return Me.suffixField
            End Get
            Set
                Me.suffixField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute("|")>  _
        Public Property separator() As String
            Get
                Return Me.separatorField
            End Get
            Set
                ' Setting Nothing writes no separator attribute, so a later read yields "|" from
                ' the constructor, not Nothing.
                Me.separatorField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                ' Returns the element text, Nothing if none was set or read.
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TReqWorkspaceDocument)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUploadFileRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TAddGroupRoleToDocumentRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TAddUserRoleToDocumentRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TChangeDocumentStatusRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TDeleteDocumentRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListDocumentChangesRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUnlinkDocumentRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TLinkDocumentRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUnlockDocumentRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TLockDocumentRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TVersionDocumentRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TEditDocumentRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetDocumentRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TReqWorkspaceFolder)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TMoveDocumentRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateDocumentRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListDocumentsRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TChangeFolderStatusRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCopyFolderRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUnlinkFolderRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TLinkFolderRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TEditFolderRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateFolderRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetFolderRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListChangeEventsRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCheckFolderPathRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateRootFolderRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListFoldersRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetFolderStructureRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetWorkspaceAttributesRequest)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TReqWorkspace
        Inherits TReq
        
        ''' <summary>
        ''' Holds the workspace value as text for both choices of element. The class inherits TReq,
        ''' and its XmlInclude list names the request types XmlSerializer accepts wherever a
        ''' TReqWorkspace is declared. A new derived request type needs its own entry there, or
        ''' serializing it through a TReqWorkspace reference throws InvalidOperationException.
        ''' </summary>
        Private itemField As String
        
        ''' <summary>
        ''' Records which element name Item is written under. It is not itself written to XML, and
        ''' on reading XmlSerializer sets it from the element actually found.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType1
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("workspace", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("workspaceid", GetType(String), DataType:="integer"),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>  _
        Public Property Item() As String
            Get
                ' Item maps to either a workspace element or a workspaceid element, typed as
                ' xs:integer. For workspaceid the text is meant to be an integer such as "42",
                ' written as a workspaceid element with text 42.
                Return Me.itemField
            End Get
            Set
                ' Setting Item alone does not choose the element name. If ItemElementName is left
                ' at its default, the element written is whichever one the enum's zero value
                ' names, so set both together.
                Me.itemField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemElementName() As ItemChoiceType1
            Get
                ' XmlChoiceIdentifier on Item points here by name, so renaming this property
                ' without updating that attribute breaks serialization of the choice.
                Return Me.itemElementNameField
            End Get
            Set
                ' The enum's members must match the element names, workspace and workspaceid,
                ' because XmlSerializer uses the chosen member to pick the element.
                Me.itemElementNameField = value
            End Set
        End Property
    End Class
    
End Namespace
