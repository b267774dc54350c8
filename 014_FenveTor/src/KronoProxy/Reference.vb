' Defines the objects that XmlSerializer reads from and writes to the document service's XML
' messages. TResponse holds the status that every reply shares: a Message element plus error and
' errortype attributes. Each class derived from it adds the payload of one operation, such as a
' single document or folder, a tag list, or flat and wrapped arrays of users, workspaces, folders
' and documents. The XmlInclude list on TResponse lets the serializer read or write any of these
' replies through a TResponse reference. TQuery stands apart and carries the parameter values of a
' query, and Option Strict Off allows late binding and implicit narrowing conversions in this
' file.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace KronoProxy

    ''' <summary>
    ''' XmlSerializer only handles the derived types it is told about, so each reply subclass must
    ''' appear in an XmlInclude here. When a member typed TResponse holds a TLockDocumentResponse,
    ''' the serializer writes xsi:type="TLockDocumentResponse" and can read it back only because
    ''' that type is listed. A new reply class left out of this list makes serialization through a
    ''' TResponse reference throw InvalidOperationException. The order of the entries has no effect.
    ''' The XmlType namespace here and on every other class must match the namespace of incoming
    ''' elements, or they will not bind.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TIssueAuthenticationTicketResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TDeleteTagDBResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUpdateTagDBResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateTagDBResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetTagDBResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListChangeEventsResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCheckFolderPathResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUploadFileResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TAddGroupRoleToDocumentResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TAddUserRoleToDocumentResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TMoveDocumentResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TChangeDocumentStatusResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TDeleteDocumentResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListDocumentChangesResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUnlinkDocumentResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TLinkDocumentResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUnlockDocumentResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TLockDocumentResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TVersionDocumentResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TEditDocumentResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateDocumentResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListDocumentsResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetDocumentResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TChangeFolderStatusResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCopyFolderResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUnlinkFolderResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TLinkFolderResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TEditFolderResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateRootFolderResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateFolderResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListFoldersResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetFolderStructureResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetFolderResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetWorkspaceAttributesResponse)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListWorkspacesResponse)), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TResponse

        ''' <summary>
        ''' Backing store for the free-text Message. The property has no XML attribute, so it maps
        ''' to a child element named Message. A Nothing value writes no element, and an incoming
        ''' reply without that element leaves this field Nothing.
        ''' </summary>
        Private messageField As String

        ''' <summary>
        ''' Starts at "0" to match DefaultValue("0") on the error property. An object that never
        ''' gets an error code, and one read from XML that has no error attribute, both report "0".
        ''' Changing only one of the two breaks that round trip.
        ''' </summary>
        Private errorField As String = "0"

        ''' <summary>
        ''' Has no initializer and no default value, so it stays Nothing until it is set. While it
        ''' is Nothing, no errortype attribute is written.
        ''' </summary>
        Private errortypeField As String

        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set(value As String)
                Me.messageField = value
            End Set
        End Property

        ''' <summary>
        ''' Maps the error code to an XML attribute whose schema type is xs:integer. XmlSerializer
        ''' carries xs:integer as a String, so the code is kept as text, and "0" and "00" are
        ''' different strings. DefaultValue("0") makes the serializer omit the attribute when the
        ''' value equals "0". Reading that XML back leaves the field at its "0" initializer, so the
        ''' value survives the round trip. An error of "12" is written as error="12".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer"), _
         System.ComponentModel.DefaultValueAttribute("0")> _
        Public Property [error]() As String
            Get
                Return Me.errorField
            End Get
            Set(value As String)
                Me.errorField = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same xs:integer-as-text mapping as error but has no DefaultValue. Any
        ''' non-Nothing value is written, and only Nothing is left out. Reading XML without the
        ''' attribute yields Nothing here, not "0", so code that checks both codes has to treat the
        ''' two differently.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")> _
        Public Property errortype() As String
            Get
                Return Me.errortypeField
            End Get
            Set(value As String)
                Me.errortypeField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Serializable, DebuggerStepThrough and DesignerCategory("code") repeat on every class below.
    ''' Serializable allows runtime serialization of the private fields, DebuggerStepThrough makes
    ''' the debugger step over these one-line accessors, and DesignerCategory("code") keeps the IDE
    ''' from opening the class in a designer. Inherits TResponse so that Message, error and
    ''' errortype sit beside the ticket payload in the same reply element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TIssueAuthenticationTicketResponse
        Inherits TResponse

        ''' <summary>
        ''' Array of tickets that the serializer writes flat, without a wrapper element.
        ''' </summary>
        Private authenticationTicketField() As TAuthenticationTicket

        ''' <summary>
        ''' XmlElement on an array writes one AuthenticationTicket element per item directly inside
        ''' the reply. For example, two tickets become two sibling AuthenticationTicket elements
        ''' with no enclosing list element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("AuthenticationTicket")> _
        Public Property AuthenticationTicket() As TAuthenticationTicket()
            Get
                ' Returns the array itself, not a copy, because arrays are reference types. A
                ' caller that replaces an item through this reference changes this reply object
                ' too.
                Return Me.authenticationTicketField
            End Get
            Set(value As TAuthenticationTicket())
                Me.authenticationTicketField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One of four tag replies (delete, update, create, get) with the same shape: the inherited
    ''' status plus one TagList element. The classes are still distinct, so each needs its own
    ''' XmlInclude entry on TResponse and is written with its own type name when sent through a
    ''' TResponse reference.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TDeleteTagDBResponse
        Inherits TResponse

        Private tagListField As TTagList

        ''' <summary>
        ''' Has no XML attribute, so it maps to a single child element named TagList. A Nothing
        ''' value writes no element.
        ''' </summary>
        Public Property TagList() As TTagList
            Get
                Return Me.tagListField
            End Get
            Set(value As TTagList)
                Me.tagListField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same layout as TDeleteTagDBResponse; only the class name differs, and with it the xsi:type
    ''' used when the reply travels as a TResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TUpdateTagDBResponse
        Inherits TResponse

        Private tagListField As TTagList

        Public Property TagList() As TTagList
            Get
                Return Me.tagListField
            End Get
            Set(value As TTagList)
                Me.tagListField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same layout as the other tag replies. A TagList element under a differently named reply
    ''' binds only to the class whose type name matches.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TCreateTagDBResponse
        Inherits TResponse

        Private tagListField As TTagList

        Public Property TagList() As TTagList
            Get
                Return Me.tagListField
            End Get
            Set(value As TTagList)
                Me.tagListField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Has the same single TagList member as the other three tag replies.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TGetTagDBResponse
        Inherits TResponse

        Private tagListField As TTagList

        Public Property TagList() As TTagList
            Get
                Return Me.tagListField
            End Get
            Set(value As TTagList)
                Me.tagListField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply that carries change events. Unlike the tag replies, its payload is a wrapped list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TListChangeEventsResponse
        Inherits TResponse

        Private changeEventListField() As TChangeEvent

        ''' <summary>
        ''' XmlArrayItem wraps the array. The items go inside one ChangeEventList element, each
        ''' written as a ChangeEvent element, so three events give one ChangeEventList holding three
        ''' ChangeEvent children. IsNullable:=False makes the serializer skip Nothing entries on
        ''' write rather than emit nil elements.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("ChangeEvent", IsNullable:=False)> _
        Public Property ChangeEventList() As TChangeEvent()
            Get
                Return Me.changeEventListField
            End Get
            Set(value As TChangeEvent())
                Me.changeEventListField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Puts status, user, attribute, workspace, folder and document data side by side in one reply.
    ''' TGetFolderResponse declares the same five members with the same XML mapping, so a change to
    ''' one shape usually has to be copied to the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TCheckFolderPathResponse
        Inherits TResponse

        ''' <summary>
        ''' The four arrays in this class are flat repeated elements, and only Attributes is a
        ''' single element. Each field holds Nothing until the serializer or a caller assigns it, so
        ''' check for Nothing before looping.
        ''' </summary>
        Private userField() As TUser

        Private attributesField As TAttributes

        Private workspaceField() As TWorkspace

        Private folderField() As TFolder

        Private documentField() As TDocument

        <System.Xml.Serialization.XmlElementAttribute("User")> _
        Public Property User() As TUser()
            Get
                Return Me.userField
            End Get
            Set(value As TUser())
                Me.userField = value
            End Set
        End Property

        ''' <summary>
        ''' A single Attributes element, not an array, unlike the members around it. Its inner
        ''' layout comes from TAttributes.
        ''' </summary>
        Public Property Attributes() As TAttributes
            Get
                Return Me.attributesField
            End Get
            Set(value As TAttributes)
                Me.attributesField = value
            End Set
        End Property

        ''' <summary>
        ''' Flat Workspace elements. Compare TListWorkspacesResponse, which wraps its workspaces in
        ''' a WorkspaceList element instead.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Workspace")> _
        Public Property Workspace() As TWorkspace()
            Get
                Return Me.workspaceField
            End Get
            Set(value As TWorkspace())
                Me.workspaceField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Folder")> _
        Public Property Folder() As TFolder()
            Get
                Return Me.folderField
            End Get
            Set(value As TFolder())
                Me.folderField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Document")> _
        Public Property Document() As TDocument()
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument())
                Me.documentField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Upload replies return one Document element rather than an array. A reply holding two
    ''' Document elements would not fit this single-valued property.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TUploadFileResponse
        Inherits TResponse

        Private documentField As TDocument

        Public Property Document() As TDocument
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Starts a run of document-action replies. Each of them except TListDocumentChangesResponse
    ''' has only the inherited status plus one Document element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TAddGroupRoleToDocumentResponse
        Inherits TResponse

        Private documentField As TDocument

        Public Property Document() As TDocument
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same single-Document shape as TAddGroupRoleToDocumentResponse, with a separate type name for
    ''' XmlInclude.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TAddUserRoleToDocumentResponse
        Inherits TResponse

        Private documentField As TDocument

        Public Property Document() As TDocument
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds one Document element, like the other document-action replies.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TChangeDocumentStatusResponse
        Inherits TResponse

        Private documentField As TDocument

        Public Property Document() As TDocument
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Mixes a flat Document array with a single DocumentChangeList element. It is the only
    ''' document reply here whose Document member is an array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TListDocumentChangesResponse
        Inherits TResponse

        ''' <summary>
        ''' Each item is written as its own Document element at reply level, so two documents give
        ''' two sibling Document elements. Code shared with the single-Document replies cannot treat
        ''' this member the same way.
        ''' </summary>
        Private documentField() As TDocument

        Private documentChangeListField As TDocumentChangeList

        <System.Xml.Serialization.XmlElementAttribute("Document")> _
        Public Property Document() As TDocument()
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument())
                Me.documentField = value
            End Set
        End Property

        ''' <summary>
        ''' A single element named DocumentChangeList. Its inner structure is defined by
        ''' TDocumentChangeList.
        ''' </summary>
        Public Property DocumentChangeList() As TDocumentChangeList
            Get
                Return Me.documentChangeListField
            End Get
            Set(value As TDocumentChangeList)
                Me.documentChangeListField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Unlink and link replies share the single-Document layout, differing only in the type name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TUnlinkDocumentResponse
        Inherits TResponse

        Private documentField As TDocument

        Public Property Document() As TDocument
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TLinkDocumentResponse
        Inherits TResponse

        Private documentField As TDocument

        Public Property Document() As TDocument
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Unlock and lock replies likewise carry just the inherited status and one Document.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TUnlockDocumentResponse
        Inherits TResponse

        Private documentField As TDocument

        Public Property Document() As TDocument
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TLockDocumentResponse
        Inherits TResponse

        Private documentField As TDocument

        Public Property Document() As TDocument
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Versioning reply with one Document element, like its neighbours.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TVersionDocumentResponse
        Inherits TResponse

        Private documentField As TDocument

        Public Property Document() As TDocument
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TEditDocumentResponse
        Inherits TResponse

        Private documentField As TDocument

        Public Property Document() As TDocument
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Creation reply with one Document element, the last of the single-Document run.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TCreateDocumentResponse
        Inherits TResponse

        Private documentField As TDocument

        Public Property Document() As TDocument
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Listing reply that combines user, attribute and workspace context with the documents.
    ''' Documents appear both as flat Document elements and as a wrapped list of DocumentRef
    ''' entries.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TListDocumentsResponse
        Inherits TResponse

        Private userField() As TUser

        Private attributesField As TAttributes

        ''' <summary>
        ''' Workspace is a single element here and in TGetDocumentResponse. Several other replies
        ''' declare a Workspace array, so code reused across replies must account for the
        ''' difference.
        ''' </summary>
        Private workspaceField As TWorkspace

        Private documentField() As TDocument

        Private documentListField() As TDocumentRef

        <System.Xml.Serialization.XmlElementAttribute("User")> _
        Public Property User() As TUser()
            Get
                Return Me.userField
            End Get
            Set(value As TUser())
                Me.userField = value
            End Set
        End Property

        Public Property Attributes() As TAttributes
            Get
                Return Me.attributesField
            End Get
            Set(value As TAttributes)
                Me.attributesField = value
            End Set
        End Property

        Public Property Workspace() As TWorkspace
            Get
                Return Me.workspaceField
            End Get
            Set(value As TWorkspace)
                Me.workspaceField = value
            End Set
        End Property

        ''' <summary>
        ''' Flat array: each item is a separate Document element directly in the reply.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Document")> _
        Public Property Document() As TDocument()
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument())
                Me.documentField = value
            End Set
        End Property

        ''' <summary>
        ''' Wrapped list: one DocumentList element containing DocumentRef items. Because the two
        ''' lists use different element names, full Document elements and DocumentRef entries can
        ''' appear in the same reply without colliding. IsNullable:=False means Nothing entries are
        ''' dropped on write.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("DocumentRef", IsNullable:=False)> _
        Public Property DocumentList() As TDocumentRef()
            Get
                Return Me.documentListField
            End Get
            Set(value As TDocumentRef())
                Me.documentListField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same context members as TListDocumentsResponse, but with one Document element instead of a
    ''' Document array and no reference list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TGetDocumentResponse
        Inherits TResponse

        Private userField() As TUser

        Private attributesField As TAttributes

        Private workspaceField As TWorkspace

        Private documentField As TDocument

        <System.Xml.Serialization.XmlElementAttribute("User")> _
        Public Property User() As TUser()
            Get
                Return Me.userField
            End Get
            Set(value As TUser())
                Me.userField = value
            End Set
        End Property

        Public Property Attributes() As TAttributes
            Get
                Return Me.attributesField
            End Get
            Set(value As TAttributes)
                Me.attributesField = value
            End Set
        End Property

        Public Property Workspace() As TWorkspace
            Get
                Return Me.workspaceField
            End Get
            Set(value As TWorkspace)
                Me.workspaceField = value
            End Set
        End Property

        Public Property Document() As TDocument
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument)
                Me.documentField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Folder-action replies from here through TCreateFolderResponse each return the inherited
    ''' status plus one Folder element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TChangeFolderStatusResponse
        Inherits TResponse

        Private folderField As TFolder

        Public Property Folder() As TFolder
            Get
                Return Me.folderField
            End Get
            Set(value As TFolder)
                Me.folderField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Single Folder element, with the same layout as TChangeFolderStatusResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TEditFolderResponse
        Inherits TResponse

        Private folderField As TFolder

        Public Property Folder() As TFolder
            Get
                Return Me.folderField
            End Get
            Set(value As TFolder)
                Me.folderField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Single Folder element; only the class name separates it from the other folder-action
    ''' replies.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TCreateRootFolderResponse
        Inherits TResponse

        Private folderField As TFolder

        Public Property Folder() As TFolder
            Get
                Return Me.folderField
            End Get
            Set(value As TFolder)
                Me.folderField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Single Folder element, the last of the folder-action run.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TCreateFolderResponse
        Inherits TResponse

        Private folderField As TFolder

        Public Property Folder() As TFolder
            Get
                Return Me.folderField
            End Get
            Set(value As TFolder)
                Me.folderField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Follows TListDocumentsResponse for folders, but Workspace here is a flat array rather than a
    ''' single element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TListFoldersResponse
        Inherits TResponse

        Private userField() As TUser

        Private attributesField As TAttributes

        Private workspaceField() As TWorkspace

        Private folderField() As TFolder

        ''' <summary>
        ''' The FolderRef entries, like DocumentRef in the document listing, are read from a wrapper
        ''' element rather than from reply level.
        ''' </summary>
        Private folderListField() As TFolderRef

        <System.Xml.Serialization.XmlElementAttribute("User")> _
        Public Property User() As TUser()
            Get
                Return Me.userField
            End Get
            Set(value As TUser())
                Me.userField = value
            End Set
        End Property

        Public Property Attributes() As TAttributes
            Get
                Return Me.attributesField
            End Get
            Set(value As TAttributes)
                Me.attributesField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Workspace")> _
        Public Property Workspace() As TWorkspace()
            Get
                Return Me.workspaceField
            End Get
            Set(value As TWorkspace())
                Me.workspaceField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Folder")> _
        Public Property Folder() As TFolder()
            Get
                Return Me.folderField
            End Get
            Set(value As TFolder())
                Me.folderField = value
            End Set
        End Property

        ''' <summary>
        ''' Wrapped list: one FolderList element with a FolderRef child per item. For example, four
        ''' folders give four FolderRef elements inside a single FolderList, separate from any flat
        ''' Folder elements in the same reply.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("FolderRef", IsNullable:=False)> _
        Public Property FolderList() As TFolderRef()
            Get
                Return Me.folderListField
            End Get
            Set(value As TFolderRef())
                Me.folderListField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply whose only payload is the folder tree.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TGetFolderStructureResponse
        Inherits TResponse

        Private folderTreeField() As TFolderTreeNode

        ''' <summary>
        ''' The array holds the FolderTreeNode elements found directly inside the FolderTree
        ''' wrapper. How deeper levels are laid out depends on TFolderTreeNode.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("FolderTreeNode", IsNullable:=False)> _
        Public Property FolderTree() As TFolderTreeNode()
            Get
                Return Me.folderTreeField
            End Get
            Set(value As TFolderTreeNode())
                Me.folderTreeField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Has the same five members and mappings as TCheckFolderPathResponse. A reply containing one
    ''' User, one Folder and two Document elements fills User and Folder with one item each and
    ''' Document with two.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TGetFolderResponse
        Inherits TResponse

        Private userField() As TUser

        Private attributesField As TAttributes

        Private workspaceField() As TWorkspace

        Private folderField() As TFolder

        Private documentField() As TDocument

        <System.Xml.Serialization.XmlElementAttribute("User")> _
        Public Property User() As TUser()
            Get
                Return Me.userField
            End Get
            Set(value As TUser())
                Me.userField = value
            End Set
        End Property

        Public Property Attributes() As TAttributes
            Get
                Return Me.attributesField
            End Get
            Set(value As TAttributes)
                Me.attributesField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Workspace")> _
        Public Property Workspace() As TWorkspace()
            Get
                Return Me.workspaceField
            End Get
            Set(value As TWorkspace())
                Me.workspaceField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Folder")> _
        Public Property Folder() As TFolder()
            Get
                Return Me.folderField
            End Get
            Set(value As TFolder())
                Me.folderField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Document")> _
        Public Property Document() As TDocument()
            Get
                Return Me.documentField
            End Get
            Set(value As TDocument())
                Me.documentField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply with user, attribute and workspace context plus a wrapped list of per-workspace
    ''' attribute sets.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TGetWorkspaceAttributesResponse
        Inherits TResponse

        Private userField() As TUser

        Private attributesField As TAttributes

        Private workspaceField() As TWorkspace

        Private workspaceAttributeListField() As TWorkspaceAttributes

        <System.Xml.Serialization.XmlElementAttribute("User")> _
        Public Property User() As TUser()
            Get
                Return Me.userField
            End Get
            Set(value As TUser())
                Me.userField = value
            End Set
        End Property

        Public Property Attributes() As TAttributes
            Get
                Return Me.attributesField
            End Get
            Set(value As TAttributes)
                Me.attributesField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Workspace")> _
        Public Property Workspace() As TWorkspace()
            Get
                Return Me.workspaceField
            End Get
            Set(value As TWorkspace())
                Me.workspaceField = value
            End Set
        End Property

        ''' <summary>
        ''' The GetType argument names the same type as the array's element type, so it only fixes
        ''' the item element name to WorkspaceAttributes. An item of a type derived from
        ''' TWorkspaceAttributes would need its own XmlArrayItem entry to be written.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("WorkspaceAttributes", GetType(TWorkspaceAttributes), IsNullable:=False)> _
        Public Property WorkspaceAttributeList() As TWorkspaceAttributes()
            Get
                Return Me.workspaceAttributeListField
            End Get
            Set(value As TWorkspaceAttributes())
                Me.workspaceAttributeListField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Lists workspaces inside a wrapper element instead of as flat Workspace elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TListWorkspacesResponse
        Inherits TResponse

        Private userField() As TUser

        Private attributesField As TAttributes

        ''' <summary>
        ''' Holds the items of the WorkspaceList wrapper.
        ''' </summary>
        Private workspaceListField() As TWorkspace

        <System.Xml.Serialization.XmlElementAttribute("User")> _
        Public Property User() As TUser()
            Get
                Return Me.userField
            End Get
            Set(value As TUser())
                Me.userField = value
            End Set
        End Property

        Public Property Attributes() As TAttributes
            Get
                Return Me.attributesField
            End Get
            Set(value As TAttributes)
                Me.attributesField = value
            End Set
        End Property

        ''' <summary>
        ''' Two workspaces are written as one WorkspaceList element holding two Workspace children.
        ''' TGetWorkspaceAttributesResponse writes the same two workspaces as bare Workspace
        ''' siblings, so the two shapes are not interchangeable.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Workspace", IsNullable:=False)> _
        Public Property WorkspaceList() As TWorkspace()
            Get
                Return Me.workspaceListField
            End Get
            Set(value As TWorkspace())
                Me.workspaceListField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Does not inherit TResponse and is absent from the XmlInclude list, so it carries no status
    ''' fields and cannot travel through a TResponse reference.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TQuery

        Private parametersField() As TQueryValue

        ''' <summary>
        ''' Parameters are written inside one Parameters element, each as a Value element. Three
        ''' values give three Value children, and Nothing entries are skipped because IsNullable is
        ''' False.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Value", IsNullable:=False)> _
        Public Property Parameters() As TQueryValue()
            Get
                Return Me.parametersField
            End Get
            Set(value As TQueryValue())
                Me.parametersField = value
            End Set
        End Property
    End Class
End Namespace
