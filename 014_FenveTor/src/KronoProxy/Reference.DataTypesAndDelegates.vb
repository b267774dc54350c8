Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

Namespace KronoProxy

    ' The pieces of the service description that none of the other Reference*.vb files holds: the request
    ' base, the data types the replies carry, the element-choice enums and the completion delegates.

    ''' <summary>
    ''' Base of every request: the Base64 user:password pair (left out under ticket sign-in) and the
    ''' norequest flag that keeps the request from being echoed in the reply.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(TReqWorkspace)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TListWorkspacesRequest)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TIssueAuthenticationTicketRequest)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TDeleteTagDBRequest)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUpdateTagDBRequest)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateTagDBRequest)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetTagDBRequest)), _
     System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TReq
        ''' <summary>
        ''' uidpwd is an element; when it is Nothing the XmlSerializer writes no element at all,
        ''' which is how it is left out of a request.
        ''' </summary>
        Public Property uidpwd As String
        ''' <summary>
        ''' Kept as String rather than Integer so it can be omitted when Nothing and can hold any
        ''' xs:integer, which is unbounded; when set it must be integer text such as "1".
        ''' </summary>
        <XmlElement(DataType:="integer")> Public Property norequest As String
    End Class

    ''' <summary>
    ''' Adds nothing to TReq: listing workspaces needs only the inherited credential and norequest
    ''' fields. The XmlInclude on TReq lets the serializer accept this type where a TReq is
    ''' declared.
    ''' </summary>
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TListWorkspacesRequest
        Inherits TReq
    End Class

    ''' <summary>
    ''' An attribute value of a vault object: its id and name, the value as text.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(TObjectStatus)), _
     System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TObjectAttribute
        ''' <summary>
        ''' Both are XML attributes, so an item is written as id="..." name="..." on its own
        ''' element, not as child elements.
        ''' </summary>
        <XmlAttribute()> Public Property id As String
        <XmlAttribute()> Public Property name As String
    End Class

    ''' <summary>
    ''' A status a workspace, folder or document can be in. frozen is present only on a frozen status.
    ''' </summary>
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TObjectStatus
        Inherits TObjectAttribute
        ''' <summary>
        ''' frozen is a child element and a String, so after deserialization Nothing means the
        ''' element was absent, which per the summary marks a status that is not frozen.
        ''' </summary>
        Public Property frozen As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TAttributes
        ''' <summary>
        ''' XmlElement on an array flattens it: each WorkspaceStatus, FolderStatus or DocumentStatus
        ''' item is a direct child of the attributes element, with no wrapping array element. The
        ''' three lists differ only in the element name they read.
        ''' </summary>
        <XmlElement("WorkspaceStatus")> Public Property WorkspaceStatus As TObjectStatus()
        <XmlElement("FolderStatus")> Public Property FolderStatus As TObjectStatus()
        <XmlElement("DocumentStatus")> Public Property DocumentStatus As TObjectStatus()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TWorkspace
        ''' <summary>
        ''' Every member except Description is an attribute; status here is the workspace's current
        ''' status as plain text, while the possible statuses arrive as TObjectStatus lists in
        ''' TAttributes.
        ''' </summary>
        <XmlAttribute()> Public Property id As String
        <XmlAttribute()> Public Property code As String
        <XmlAttribute()> Public Property name As String
        <XmlAttribute()> Public Property type As String
        <XmlAttribute()> Public Property status As String
        Public Property Description As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TWorkspaceAttributes
        ''' <summary>
        ''' workspaceid ties both lists to one workspace; FolderType and DocumentType items repeat
        ''' directly under the element, and since TObjectAttribute includes TObjectStatus, an item
        ''' may be written with the derived type.
        ''' </summary>
        <XmlAttribute()> Public Property workspaceid As String
        <XmlElement("FolderType")> Public Property FolderType As TObjectAttribute()
        <XmlElement("DocumentType")> Public Property DocumentType As TObjectAttribute()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TFolder
        ''' <summary>
        ''' parentid links a folder to its parent by id; CustomPropertySet may repeat, with one
        ''' element for each set.
        ''' </summary>
        <XmlAttribute()> Public Property id As String
        <XmlAttribute()> Public Property name As String
        <XmlAttribute()> Public Property parentid As String
        <XmlAttribute()> Public Property status As String
        <XmlElement("CustomPropertySet")> Public Property CustomPropertySet As TCustomPropertySet()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TFolderTreeNode
        ''' <summary>
        ''' Recursive: a node's children are repeated FolderTreeNode elements inside it, so a
        ''' three-level tree nests three elements deep. haschildren stays raw text, so callers
        ''' compare the string themselves.
        ''' </summary>
        <XmlAttribute()> Public Property id As String
        <XmlAttribute()> Public Property name As String
        <XmlAttribute()> Public Property haschildren As String
        <XmlElement("FolderTreeNode")> Public Property FolderTreeNode As TFolderTreeNode()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TDocument
        ''' <summary>
        ''' folderid places the document in the TFolder whose id matches; its property sets are read
        ''' the same way as a folder's.
        ''' </summary>
        <XmlAttribute()> Public Property id As String
        <XmlAttribute()> Public Property name As String
        <XmlAttribute()> Public Property folderid As String
        <XmlAttribute()> Public Property status As String
        <XmlElement("CustomPropertySet")> Public Property CustomPropertySet As TCustomPropertySet()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TFolderRef
        ''' <summary>
        ''' Ref types carry only the id attribute and no name, status or properties.
        ''' </summary>
        <XmlAttribute()> Public Property id As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TDocumentRef
        <XmlAttribute()> Public Property id As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TDocumentChangeList
        ''' <summary>
        ''' A change list is a flat run of Document elements, each only a TDocumentRef id.
        ''' </summary>
        <XmlElement("Document")> Public Property Document As TDocumentRef()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TChangeEvent
        ''' <summary>
        ''' objectid names the object the event concerns and type names the kind of change, both
        ''' kept as text.
        ''' </summary>
        <XmlAttribute()> Public Property id As String
        <XmlAttribute()> Public Property type As String
        <XmlAttribute()> Public Property objectid As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TUser
        <XmlAttribute()> Public Property id As String
        <XmlAttribute()> Public Property name As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TAuthenticationTicket
        ''' <summary>
        ''' Ticket is a child element holding the issued ticket text; the reply to
        ''' TIssueAuthenticationTicketRequest delivers it in this type.
        ''' </summary>
        Public Property Ticket As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TCustomPropertySet
        ''' <summary>
        ''' A set groups custom properties under its code; each property repeats directly under the
        ''' set with its own code and type attributes.
        ''' </summary>
        <XmlAttribute()> Public Property code As String
        <XmlElement("CustomProperty")> Public Property CustomProperty As TCustomPropertySetCustomProperty()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TCustomPropertySetCustomProperty
        <XmlAttribute()> Public Property code As String
        <XmlAttribute()> Public Property type As String
        ''' <summary>
        ''' XmlText on a String array writes the items back to back as the element's text with no
        ''' separator, so {"A","B"} goes out as "AB" and is read back as the single item "AB".
        ''' </summary>
        <XmlText()> Public Property Value As String()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TTagList
        ''' <summary>
        ''' Tags repeat as Tag elements directly under the list, each a plain string.
        ''' </summary>
        <XmlElement("Tag")> Public Property Tag As String()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TQueryValue
        <XmlAttribute()> Public Property name As String
        ''' <summary>
        ''' name is an attribute and Value the element's text, so &lt;...
        ''' name="status"&gt;A&lt;/...&gt; yields name "status" and Value "A".
        ''' </summary>
        <XmlText()> Public Property Value As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TCopyFolderResponse
        Inherits TResponse
        ''' <summary>
        ''' Adds the copied folder to what TResponse carries.
        ''' </summary>
        Public Property Folder As TFolder
    End Class

    ''' <summary>
    ''' Delete, link and unlink replies add no members, so all they return is what TResponse itself
    ''' holds.
    ''' </summary>
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TDeleteDocumentResponse
        Inherits TResponse
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TLinkFolderResponse
        Inherits TResponse
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TMoveDocumentResponse
        Inherits TResponse
        ''' <summary>
        ''' Adds the moved document to what TResponse carries.
        ''' </summary>
        Public Property Document As TDocument
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TUnlinkFolderResponse
        Inherits TResponse
    End Class

    ''' <summary>
    ''' Each choice enum lists the alternative element names for one position in a message; the
    ''' serializer writes the element whose name matches the chosen member, so member names must
    ''' equal the schema's element names and cannot be renamed. IncludeInSchema False keeps the enum
    ''' out of any generated schema.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item1ChoiceType
        folder
        folderid
    End Enum

    ''' <summary>
    ''' The alternatives here are a list of folder ids or the root folders.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item1ChoiceType1
        folderids
        rootfolders
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item1ChoiceType2
        folderlifecycle
        folderlifecycleid
    End Enum

    ''' <summary>
    ''' Same members as Item1ChoiceType, but a separate type: each choice position has its own enum,
    ''' so values of the two are not interchangeable even though they match.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item1ChoiceType3
        folder
        folderid
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item1ChoiceType4
        document
        documentid
    End Enum

    ''' <summary>
    ''' Chooses between a folder type given as an element and given by its id.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item2ChoiceType
        foldertype
        foldertypeid
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item2ChoiceType1
        folderlifecycle
        folderlifecycleid
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item2ChoiceType2
        folderlifecycle
        folderlifecycleid
    End Enum

    ''' <summary>
    ''' The alternatives are a document type code or a document type selection element.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item2ChoiceType3
        doctypecode
        dtypeselection
    End Enum

    ''' <summary>
    ''' Item2ChoiceType4 and Item2ChoiceType5 carry the same pair but remain distinct types.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item2ChoiceType4
        commdtype
        commdtypecode
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item2ChoiceType5
        commdtype
        commdtypecode
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item3ChoiceType
        foldertype
        foldertypeid
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item3ChoiceType1
        foldertype
        foldertypeid
    End Enum

    ''' <summary>
    ''' The alternatives are a document status code or a status selection element.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item3ChoiceType2
        docstatuscode
        statusselection
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item3ChoiceType3
        docrel
        docrelcode
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item3ChoiceType4
        docrel
        docrelcode
    End Enum

    ''' <summary>
    ''' The alternatives are a relevance code or a relevance selection element.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item4ChoiceType
        docrelevancecode
        relselection
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item4ChoiceType1
        doclc
        doclifecyclecode
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum Item4ChoiceType2
        doclc
        doclifecyclecode
    End Enum

    ''' <summary>
    ''' Both ItemChoiceType enums choose between a workspace element and a workspace id.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum ItemChoiceType
        workspace
        workspaceid
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws", IncludeInSchema:=False)> _
    Public Enum ItemChoiceType1
        workspace
        workspaceid
    End Enum

    ''' <summary>
    ''' One completion delegate per operation, each typed to its own CompletedEventArgs class, so a
    ''' handler written for one operation cannot be attached to another operation's completion.
    ''' </summary>
    Public Delegate Sub ListWorkspacesCompletedEventHandler(ByVal sender As Object, ByVal e As ListWorkspacesCompletedEventArgs)
    Public Delegate Sub GetWorkspaceAttributesCompletedEventHandler(ByVal sender As Object, ByVal e As GetWorkspaceAttributesCompletedEventArgs)
    Public Delegate Sub GetFolderCompletedEventHandler(ByVal sender As Object, ByVal e As GetFolderCompletedEventArgs)
    Public Delegate Sub GetFolderStructureCompletedEventHandler(ByVal sender As Object, ByVal e As GetFolderStructureCompletedEventArgs)
    Public Delegate Sub ListFoldersCompletedEventHandler(ByVal sender As Object, ByVal e As ListFoldersCompletedEventArgs)
    Public Delegate Sub CreateFolderCompletedEventHandler(ByVal sender As Object, ByVal e As CreateFolderCompletedEventArgs)
    Public Delegate Sub CreateRootFolderCompletedEventHandler(ByVal sender As Object, ByVal e As CreateRootFolderCompletedEventArgs)
    Public Delegate Sub EditFolderCompletedEventHandler(ByVal sender As Object, ByVal e As EditFolderCompletedEventArgs)
    Public Delegate Sub ChangeFolderStatusCompletedEventHandler(ByVal sender As Object, ByVal e As ChangeFolderStatusCompletedEventArgs)
    Public Delegate Sub LinkFolderCompletedEventHandler(ByVal sender As Object, ByVal e As LinkFolderCompletedEventArgs)
    Public Delegate Sub UnlinkFolderCompletedEventHandler(ByVal sender As Object, ByVal e As UnlinkFolderCompletedEventArgs)
    Public Delegate Sub CopyFolderCompletedEventHandler(ByVal sender As Object, ByVal e As CopyFolderCompletedEventArgs)
    Public Delegate Sub GetDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As GetDocumentCompletedEventArgs)
    Public Delegate Sub ListDocumentsCompletedEventHandler(ByVal sender As Object, ByVal e As ListDocumentsCompletedEventArgs)
    Public Delegate Sub CreateDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As CreateDocumentCompletedEventArgs)
    Public Delegate Sub EditDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As EditDocumentCompletedEventArgs)
    ''' <summary>
    ''' Folder operations come first, then document operations, from GetDocument through
    ''' UnlinkDocument.
    ''' </summary>
    Public Delegate Sub DeleteDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteDocumentCompletedEventArgs)
    Public Delegate Sub ChangeDocumentStatusCompletedEventHandler(ByVal sender As Object, ByVal e As ChangeDocumentStatusCompletedEventArgs)
    Public Delegate Sub MoveDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As MoveDocumentCompletedEventArgs)
    Public Delegate Sub AddUserRoleToDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As AddUserRoleToDocumentCompletedEventArgs)
    Public Delegate Sub AddGroupRoleToDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As AddGroupRoleToDocumentCompletedEventArgs)
    Public Delegate Sub UploadFileCompletedEventHandler(ByVal sender As Object, ByVal e As UploadFileCompletedEventArgs)
    Public Delegate Sub CheckFolderPathCompletedEventHandler(ByVal sender As Object, ByVal e As CheckFolderPathCompletedEventArgs)
    Public Delegate Sub VersionDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As VersionDocumentCompletedEventArgs)
    Public Delegate Sub LockDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As LockDocumentCompletedEventArgs)
    Public Delegate Sub UnlockDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As UnlockDocumentCompletedEventArgs)
    Public Delegate Sub LinkDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As LinkDocumentCompletedEventArgs)
    Public Delegate Sub UnlinkDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As UnlinkDocumentCompletedEventArgs)
    ''' <summary>
    ''' Change listing, the tag database operations and ticket issuing close the list; the four
    ''' TagDB requests and the ticket request are among the types TReq includes for serialization.
    ''' </summary>
    Public Delegate Sub ListDocumentChangesCompletedEventHandler(ByVal sender As Object, ByVal e As ListDocumentChangesCompletedEventArgs)
    Public Delegate Sub ListChangeEventsCompletedEventHandler(ByVal sender As Object, ByVal e As ListChangeEventsCompletedEventArgs)
    Public Delegate Sub GetTagDBCompletedEventHandler(ByVal sender As Object, ByVal e As GetTagDBCompletedEventArgs)
    Public Delegate Sub CreateTagDBCompletedEventHandler(ByVal sender As Object, ByVal e As CreateTagDBCompletedEventArgs)
    Public Delegate Sub UpdateTagDBCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateTagDBCompletedEventArgs)
    Public Delegate Sub DeleteTagDBCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteTagDBCompletedEventArgs)
    Public Delegate Sub IssueAuthenticationTicketCompletedEventHandler(ByVal sender As Object, ByVal e As IssueAuthenticationTicketCompletedEventArgs)

End Namespace
