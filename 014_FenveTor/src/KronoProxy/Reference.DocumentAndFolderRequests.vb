' Defines the request messages for document and folder operations of a SOAP web service, as
' property bags that XmlSerializer writes as elements in the service's XML namespace. Two base
' classes extend TReqWorkspace: one addresses a document and the other a folder. Each holds one
' either-or element whose name is chosen at run time by a companion enum property. Every concrete
' request inherits one of these addresses and adds its own fields. The XmlInclude lists on both
' bases let a listed subclass stand wherever the base type is declared, and the serializer then
' marks it with its concrete type. Callers must fill the properties, including each choice enum,
' before the object is serialized; nothing here checks or sends anything.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace KronoProxy

    '''<remarks/>
    <Serializable(), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TUploadFileRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TAddGroupRoleToDocumentRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TAddUserRoleToDocumentRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TChangeDocumentStatusRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TDeleteDocumentRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TListDocumentChangesRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TUnlinkDocumentRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TLinkDocumentRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TUnlockDocumentRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TLockDocumentRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TVersionDocumentRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TEditDocumentRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetDocumentRequest)), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TReqWorkspaceDocument
        Inherits TReqWorkspace

        ''' <summary>
        ''' Holds either a document reference as text or a numeric document id. Which of the two it
        ''' is, and so which element name is written, depends only on item1ElementNameField and
        ''' never on the string's content. Because the class is Serializable, runtime serialization
        ''' copies this private field directly.
        ''' </summary>
        Private item1Field As String

        ''' <summary>
        ''' Discriminator for item1Field. Until it is set, it holds the enum's zero value, so a
        ''' request whose Item1ElementName is never assigned is written under whichever element that
        ''' value names. Set it in the same step as Item1.
        ''' </summary>
        Private item1ElementNameField As Item1ChoiceType4

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("document", GetType(String)), System.Xml.Serialization.XmlElementAttribute("documentid", GetType(String), DataType:="integer"), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item1ElementName")> _
        Public Property Item1() As String
            Get
                ' XmlChoiceIdentifier makes the serializer read Item1ElementName to pick between
                ' "document" (plain text) and "documentid" (xs:integer). For example, Item1 =
                ' "1207" with the id choice is written as a documentid element containing 1207. A
                ' null Item1 writes neither element.
                Return Me.item1Field
            End Get
            Set(ByVal value As String)
                Me.item1Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item1ElementName() As Item1ChoiceType4
            Get
                ' XmlIgnore keeps the discriminator out of the XML. On deserialization the
                ' serializer sets it from whichever of the two element names it met, so after
                ' reading it tells which form the incoming message used.
                Return Me.item1ElementNameField
            End Get
            Set(ByVal value As Item1ChoiceType4)
                Me.item1ElementNameField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TUploadFileRequest
        Inherits TReqWorkspaceDocument

        ''' <summary>
        ''' The serializer writes base-class members (TReqWorkspace, then this class's Item1) before
        ''' the ones declared here. Within this class, elements follow member order, so reordering
        ''' these properties changes the order of elements on the wire.
        ''' </summary>
        Private filenameField As String

        ''' <summary>
        ''' The file content travels as Base64 text in a plain string, so the caller must encode the
        ''' bytes first, for example with Convert.ToBase64String. The whole file is held in memory
        ''' and grows by about a third in the message body: 3 bytes become 4 characters, so a 300 KB
        ''' file is sent as about 400 KB of text.
        ''' </summary>
        Private filebase64Field As String

        ''' <summary>
        ''' Typed xs:integer on the wire but held as a String, so the caller supplies digits such as
        ''' "1". A null value leaves the element out of the request entirely.
        ''' </summary>
        Private forceField As String

        '''<remarks/>
        Public Property filename() As String
            Get
                ' filename is plain text with no DataType, so the serializer writes it as given,
                ' with only the usual XML character escaping.
                Return Me.filenameField
            End Get
            Set(ByVal value As String)
                Me.filenameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property filebase64() As String
            Get
                Return Me.filebase64Field
            End Get
            Set(ByVal value As String)
                Me.filebase64Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property force() As String
            Get
                Return Me.forceField
            End Get
            Set(ByVal value As String)
                Me.forceField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TAddGroupRoleToDocumentRequest
        Inherits TReqWorkspaceDocument

        ''' <summary>
        ''' Both ids in this request are xs:integer strings. Using String instead of a numeric type
        ''' means any run of digits passes through without overflow. A null value omits the element,
        ''' so the service sees that id as absent rather than zero.
        ''' </summary>
        Private groupidField As String

        Private grouproleidField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property groupid() As String
            Get
                Return Me.groupidField
            End Get
            Set(ByVal value As String)
                ' No check is made on the assigned text, so a non-numeric value here is still
                ' stored and reaches the serializer unchanged.
                Me.groupidField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property grouproleid() As String
            Get
                Return Me.grouproleidField
            End Get
            Set(ByVal value As String)
                Me.grouproleidField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TAddUserRoleToDocumentRequest
        Inherits TReqWorkspaceDocument

        ''' <summary>
        ''' The user is given by name as free text, unlike the group request above, which takes a
        ''' numeric group id. The role is still a numeric id, in userroleidField.
        ''' </summary>
        Private usernameField As String

        Private userroleidField As String

        '''<remarks/>
        Public Property username() As String
            Get
                Return Me.usernameField
            End Get
            Set(ByVal value As String)
                Me.usernameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property userroleid() As String
            Get
                ' userroleid carries DataType integer, so its string must hold an integer value,
                ' for example "3", for the element to match the xs:integer schema type.
                Return Me.userroleidField
            End Get
            Set(ByVal value As String)
                Me.userroleidField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TChangeDocumentStatusRequest
        Inherits TReqWorkspaceDocument

        ''' <summary>
        ''' Target status is an xs:integer string, and statusComment is free text sent with it.
        ''' Either may be left null to omit its element. The document it applies to comes from the
        ''' inherited Item1.
        ''' </summary>
        Private tostatusField As String

        Private statuscommentField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property tostatus() As String
            Get
                Return Me.tostatusField
            End Get
            Set(ByVal value As String)
                Me.tostatusField = value
            End Set
        End Property

        '''<remarks/>
        Public Property statuscomment() As String
            Get
                ' statuscomment has no DataType, so it is written as ordinary text and may be
                ' empty. An empty string still produces an empty element, whereas null produces
                ' none.
                Return Me.statuscommentField
            End Get
            Set(ByVal value As String)
                Me.statuscommentField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TDeleteDocumentRequest
        Inherits TReqWorkspaceDocument

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TListDocumentChangesRequest
        Inherits TReqWorkspaceDocument

        ''' <summary>
        ''' startfolderid, idstart and limit are each xs:integer strings, omitted when null. They
        ''' travel alongside the document address inherited from Item1, which this class does not
        ''' change.
        ''' </summary>
        Private startfolderidField As String

        Private idstartField As String

        Private limitField As String

        ''' <summary>
        ''' Held as an array of strings. The XmlElement attribute on its property flattens it into
        ''' repeated elements rather than one wrapped list.
        ''' </summary>
        Private operationField() As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property startfolderid() As String
            Get
                Return Me.startfolderidField
            End Get
            Set(ByVal value As String)
                Me.startfolderidField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property idstart() As String
            Get
                Return Me.idstartField
            End Get
            Set(ByVal value As String)
                Me.idstartField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property limit() As String
            Get
                Return Me.limitField
            End Get
            Set(ByVal value As String)
                Me.limitField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("operation")> _
        Public Property operation() As String()
            Get
                ' XmlElement("operation") on an array writes one "operation" element per entry
                ' with no wrapper, so {"a","b"} becomes two sibling elements. A null or empty
                ' array writes none. On reading, the repeated elements are gathered back into a
                ' new array.
                Return Me.operationField
            End Get
            Set(ByVal value As String())
                Me.operationField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TUnlinkDocumentRequest
        Inherits TReqWorkspaceDocument

        ''' <summary>
        ''' Both id lists are written as flat, repeated xs:integer elements named parentdocid and
        ''' childdocid. The two arrays are set independently, and nothing here pairs entry i of one
        ''' with entry i of the other or checks that their lengths match.
        ''' </summary>
        Private parentdocidField() As String

        Private childdocidField() As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("parentdocid", DataType:="integer")> _
        Public Property parentdocid() As String()
            Get
                ' The getter returns the stored array itself, so a caller who changes an element
                ' of the returned array changes what this request will send.
                Return Me.parentdocidField
            End Get
            Set(ByVal value As String())
                Me.parentdocidField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("childdocid", DataType:="integer")> _
        Public Property childdocid() As String()
            Get
                Return Me.childdocidField
            End Get
            Set(ByVal value As String())
                Me.childdocidField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TLinkDocumentRequest
        Inherits TReqWorkspaceDocument

        ''' <summary>
        ''' Here parentdocid is a single xs:integer element, where the unlink request above carries
        ''' a list of them.
        ''' </summary>
        Private parentdocidField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property parentdocid() As String
            Get
                Return Me.parentdocidField
            End Get
            Set(ByVal value As String)
                Me.parentdocidField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TUnlockDocumentRequest
        Inherits TReqWorkspaceDocument

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TLockDocumentRequest
        Inherits TReqWorkspaceDocument

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TVersionDocumentRequest
        Inherits TReqWorkspaceDocument

        ''' <summary>
        ''' Integer-typed lock value sent with a version request. As with the other integer strings,
        ''' the element is written only when the field is not null.
        ''' </summary>
        Private lockField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property lock() As String
            Get
                Return Me.lockField
            End Get
            Set(ByVal value As String)
                Me.lockField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TEditDocumentRequest
        Inherits TReqWorkspaceDocument

        ''' <summary>
        ''' The edit request carries the same metadata fields as TCreateDocumentRequest, but it
        ''' addresses a document through the inherited Item1 instead of a folder, and adds
        ''' keepundefmeta. keepundefmeta is an xs:integer string sent as text.
        ''' </summary>
        Private keepundefmetaField As String

        Private docnameField As String

        Private documentcodeField As String

        ''' <summary>
        ''' Each ItemN and ItemNElementName pair in this class is a separate choice: commdtype or
        ''' commdtypecode, docrel or docrelcode, and doclc or doclifecyclecode. In each pair the
        ''' first name is xs:integer and the second is text, and each pair needs its own enum set.
        ''' </summary>
        Private item2Field As String

        ''' <summary>
        ''' Discriminator for item2Field. Setting Item2 without also setting this still writes
        ''' Item2, under the element that the default enum value names.
        ''' </summary>
        Private item2ElementNameField As Item2ChoiceType5

        Private item3Field As String

        ''' <summary>
        ''' The enum types in this class (Item2ChoiceType5, Item3ChoiceType4, Item4ChoiceType2)
        ''' differ from those in TCreateDocumentRequest, even though the element names match. A
        ''' value of one class's enum cannot be assigned to the other class's property.
        ''' </summary>
        Private item3ElementNameField As Item3ChoiceType4

        Private item4Field As String

        Private item4ElementNameField As Item4ChoiceType2

        ''' <summary>
        ''' author, authoremail and commenttext are plain strings with no format check here. The
        ''' email text in particular is not validated before it is sent, and a null value omits each
        ''' element.
        ''' </summary>
        Private authorField As String

        Private authoremailField As String

        Private commenttextField As String

        Private lockField As String

        ''' <summary>
        ''' Entries are written as repeated customproperty elements, each serialized as
        ''' TCustomParameter. In this class customproperty comes before synchronizable, while
        ''' TCreateDocumentRequest declares them in the opposite order; because elements follow
        ''' member order, the two requests emit these elements in different orders.
        ''' </summary>
        Private custompropertyField() As TCustomParameter

        Private synchronizableField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property keepundefmeta() As String
            Get
                Return Me.keepundefmetaField
            End Get
            Set(ByVal value As String)
                Me.keepundefmetaField = value
            End Set
        End Property

        '''<remarks/>
        Public Property docname() As String
            Get
                Return Me.docnameField
            End Get
            Set(ByVal value As String)
                Me.docnameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property documentcode() As String
            Get
                Return Me.documentcodeField
            End Get
            Set(ByVal value As String)
                Me.documentcodeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("commdtype", GetType(String), DataType:="integer"), System.Xml.Serialization.XmlElementAttribute("commdtypecode", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item2ElementName")> _
        Public Property Item2() As String
            Get
                ' For example, Item2 = "5" with Item2ElementName naming commdtype writes a
                ' commdtype element holding 5. The same string with the code choice is written
                ' under commdtypecode as text.
                Return Me.item2Field
            End Get
            Set(ByVal value As String)
                Me.item2Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item2ElementName() As Item2ChoiceType5
            Get
                Return Me.item2ElementNameField
            End Get
            Set(ByVal value As Item2ChoiceType5)
                Me.item2ElementNameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("docrel", GetType(String), DataType:="integer"), System.Xml.Serialization.XmlElementAttribute("docrelcode", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item3ElementName")> _
        Public Property Item3() As String
            Get
                ' docrel and docrelcode follow the same rule: one xs:integer element or one text
                ' element, never both, chosen by Item3ElementName.
                Return Me.item3Field
            End Get
            Set(ByVal value As String)
                Me.item3Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item3ElementName() As Item3ChoiceType4
            Get
                Return Me.item3ElementNameField
            End Get
            Set(ByVal value As Item3ChoiceType4)
                Me.item3ElementNameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("doclc", GetType(String), DataType:="integer"), System.Xml.Serialization.XmlElementAttribute("doclifecyclecode", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item4ElementName")> _
        Public Property Item4() As String
            Get
                ' The lifecycle choice writes either doclc (xs:integer) or doclifecyclecode
                ' (text), as selected by Item4ElementName.
                Return Me.item4Field
            End Get
            Set(ByVal value As String)
                Me.item4Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item4ElementName() As Item4ChoiceType2
            Get
                Return Me.item4ElementNameField
            End Get
            Set(ByVal value As Item4ChoiceType2)
                Me.item4ElementNameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property author() As String
            Get
                Return Me.authorField
            End Get
            Set(ByVal value As String)
                Me.authorField = value
            End Set
        End Property

        '''<remarks/>
        Public Property authoremail() As String
            Get
                Return Me.authoremailField
            End Get
            Set(ByVal value As String)
                Me.authoremailField = value
            End Set
        End Property

        '''<remarks/>
        Public Property commenttext() As String
            Get
                Return Me.commenttextField
            End Get
            Set(ByVal value As String)
                Me.commenttextField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property lock() As String
            Get
                ' lock uses the same xs:integer string form as in TVersionDocumentRequest; null
                ' leaves it out of the edit request.
                Return Me.lockField
            End Get
            Set(ByVal value As String)
                Me.lockField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("customproperty")> _
        Public Property customproperty() As TCustomParameter()
            Get
                Return Me.custompropertyField
            End Get
            Set(ByVal value As TCustomParameter())
                Me.custompropertyField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property synchronizable() As String
            Get
                ' synchronizable is the last element this class writes, because it is its last
                ' member.
                Return Me.synchronizableField
            End Get
            Set(ByVal value As String)
                Me.synchronizableField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TGetDocumentRequest
        Inherits TReqWorkspaceDocument

        ''' <summary>
        ''' startfolderid and loadpath are both xs:integer strings. Even loadpath is sent as digits,
        ''' not as path text, so a value such as "1" is the expected form.
        ''' </summary>
        Private startfolderidField As String

        Private loadpathField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property startfolderid() As String
            Get
                Return Me.startfolderidField
            End Get
            Set(ByVal value As String)
                Me.startfolderidField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property loadpath() As String
            Get
                Return Me.loadpathField
            End Get
            Set(ByVal value As String)
                Me.loadpathField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <Serializable(), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TMoveDocumentRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateDocumentRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TListDocumentsRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TChangeFolderStatusRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TCopyFolderRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TUnlinkFolderRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TLinkFolderRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TEditFolderRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TCreateFolderRequest)), System.Xml.Serialization.XmlIncludeAttribute(GetType(TGetFolderRequest)), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")> _
    Public Class TReqWorkspaceFolder
        Inherits TReqWorkspace

        ''' <summary>
        ''' Folder counterpart of the document base's item1Field. The same string is written as
        ''' "folder" (text) or "folderid" (xs:integer), depending on item1ElementNameField.
        ''' </summary>
        Private item1Field As String

        ''' <summary>
        ''' Uses its own enum type, Item1ChoiceType3, distinct from the document base's
        ''' Item1ChoiceType4, so a discriminator value cannot be moved between the two bases without
        ''' conversion.
        ''' </summary>
        Private item1ElementNameField As Item1ChoiceType3

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("folder", GetType(String)), System.Xml.Serialization.XmlElementAttribute("folderid", GetType(String), DataType:="integer"), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item1ElementName")> _
        Public Property Item1() As String
            Get
                ' For example, Item1 = "88" with the id choice writes a folderid element
                ' containing 88; with the other choice, the same text is written under folder.
                ' Subclasses below inherit this address, so each of them targets one folder
                ' through Item1.
                Return Me.item1Field
            End Get
            Set(ByVal value As String)
                Me.item1Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item1ElementName() As Item1ChoiceType3
            Get
                Return Me.item1ElementNameField
            End Get
            Set(ByVal value As Item1ChoiceType3)
                Me.item1ElementNameField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TMoveDocumentRequest
        Inherits TReqWorkspaceFolder

        ''' <summary>
        ''' This request derives from the folder base, so Item1 names a folder, and the document is
        ''' given separately in srcdoc as an xs:integer id.
        ''' </summary>
        Private srcdocField As String

        ''' <summary>
        ''' unlinkid has no DataType, so unlike srcdoc it is written as plain string text.
        ''' </summary>
        Private unlinkidField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property srcdoc() As String
            Get
                Return Me.srcdocField
            End Get
            Set(ByVal value As String)
                Me.srcdocField = value
            End Set
        End Property

        '''<remarks/>
        Public Property unlinkid() As String
            Get
                Return Me.unlinkidField
            End Get
            Set(ByVal value As String)
                Me.unlinkidField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TCreateDocumentRequest
        Inherits TReqWorkspaceFolder

        ''' <summary>
        ''' The create request addresses a folder through the inherited Item1 and carries document
        ''' metadata. docname and documentcode are plain text.
        ''' </summary>
        Private docnameField As String

        Private documentcodeField As String

        ''' <summary>
        ''' The same three choice pairs as in the edit request (commdtype, docrel and doclc, each
        ''' with a text variant), but keyed by this class's own enum types.
        ''' </summary>
        Private item2Field As String

        ''' <summary>
        ''' Discriminator for item2Field. The serializer reads it to decide between commdtype and
        ''' commdtypecode, so it must agree with the kind of value stored in Item2.
        ''' </summary>
        Private item2ElementNameField As Item2ChoiceType4

        Private item3Field As String

        Private item3ElementNameField As Item3ChoiceType3

        Private item4Field As String

        Private item4ElementNameField As Item4ChoiceType1

        Private authorField As String

        Private authoremailField As String

        Private commenttextField As String

        Private lockField As String

        ''' <summary>
        ''' synchronizable is declared before customproperty here, so it is written before the
        ''' customproperty elements, the reverse of TEditDocumentRequest.
        ''' </summary>
        Private synchronizableField As String

        ''' <summary>
        ''' Entries are written as repeated customproperty elements and come last in this request.
        ''' Null or empty sends none.
        ''' </summary>
        Private custompropertyField() As TCustomParameter

        '''<remarks/>
        Public Property docname() As String
            Get
                Return Me.docnameField
            End Get
            Set(ByVal value As String)
                Me.docnameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property documentcode() As String
            Get
                Return Me.documentcodeField
            End Get
            Set(ByVal value As String)
                Me.documentcodeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("commdtype", GetType(String), DataType:="integer"), System.Xml.Serialization.XmlElementAttribute("commdtypecode", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item2ElementName")> _
        Public Property Item2() As String
            Get
                ' If Item2 holds text such as a code but the discriminator names commdtype, the
                ' text is still written under commdtype, which is declared xs:integer. Keep the
                ' value and the enum in step.
                Return Me.item2Field
            End Get
            Set(ByVal value As String)
                Me.item2Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item2ElementName() As Item2ChoiceType4
            Get
                Return Me.item2ElementNameField
            End Get
            Set(ByVal value As Item2ChoiceType4)
                Me.item2ElementNameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("docrel", GetType(String), DataType:="integer"), System.Xml.Serialization.XmlElementAttribute("docrelcode", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item3ElementName")> _
        Public Property Item3() As String
            Get
                Return Me.item3Field
            End Get
            Set(ByVal value As String)
                Me.item3Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item3ElementName() As Item3ChoiceType3
            Get
                Return Me.item3ElementNameField
            End Get
            Set(ByVal value As Item3ChoiceType3)
                Me.item3ElementNameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("doclc", GetType(String), DataType:="integer"), System.Xml.Serialization.XmlElementAttribute("doclifecyclecode", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item4ElementName")> _
        Public Property Item4() As String
            Get
                Return Me.item4Field
            End Get
            Set(ByVal value As String)
                Me.item4Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item4ElementName() As Item4ChoiceType1
            Get
                Return Me.item4ElementNameField
            End Get
            Set(ByVal value As Item4ChoiceType1)
                Me.item4ElementNameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property author() As String
            Get
                Return Me.authorField
            End Get
            Set(ByVal value As String)
                Me.authorField = value
            End Set
        End Property

        '''<remarks/>
        Public Property authoremail() As String
            Get
                Return Me.authoremailField
            End Get
            Set(ByVal value As String)
                Me.authoremailField = value
            End Set
        End Property

        '''<remarks/>
        Public Property commenttext() As String
            Get
                Return Me.commenttextField
            End Get
            Set(ByVal value As String)
                Me.commenttextField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property lock() As String
            Get
                Return Me.lockField
            End Get
            Set(ByVal value As String)
                Me.lockField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property synchronizable() As String
            Get
                Return Me.synchronizableField
            End Get
            Set(ByVal value As String)
                Me.synchronizableField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("customproperty")> _
        Public Property customproperty() As TCustomParameter()
            Get
                Return Me.custompropertyField
            End Get
            Set(ByVal value As TCustomParameter())
                Me.custompropertyField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TListDocumentsRequest
        Inherits TReqWorkspaceFolder

        ''' <summary>
        ''' folderselection and keywords are plain strings. The three choice pairs below each pick
        ''' between a text code element and an xs:integer selection element.
        ''' </summary>
        Private folderselectionField As String

        Private keywordsField As String

        ''' <summary>
        ''' The choice is between doctypecode (text) and dtypeselection (xs:integer). Here the text
        ''' element is listed first and the integer second, the reverse of the pairs in the create
        ''' and edit requests.
        ''' </summary>
        Private item2Field As String

        Private item2ElementNameField As Item2ChoiceType3

        Private item3Field As String

        ''' <summary>
        ''' Discriminator for the status choice: docstatuscode as text, or statusselection as
        ''' xs:integer.
        ''' </summary>
        Private item3ElementNameField As Item3ChoiceType2

        Private item4Field As String

        ''' <summary>
        ''' Discriminator for the relevance choice: docrelevancecode as text, or relselection as
        ''' xs:integer.
        ''' </summary>
        Private item4ElementNameField As Item4ChoiceType

        ''' <summary>
        ''' TReqAttribute entries are written as repeated attr elements after the three choices.
        ''' Null or empty sends none.
        ''' </summary>
        Private attrField() As TReqAttribute

        '''<remarks/>
        Public Property folderselection() As String
            Get
                Return Me.folderselectionField
            End Get
            Set(ByVal value As String)
                Me.folderselectionField = value
            End Set
        End Property

        '''<remarks/>
        Public Property keywords() As String
            Get
                Return Me.keywordsField
            End Get
            Set(ByVal value As String)
                Me.keywordsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("doctypecode", GetType(String)), System.Xml.Serialization.XmlElementAttribute("dtypeselection", GetType(String), DataType:="integer"), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item2ElementName")> _
        Public Property Item2() As String
            Get
                ' For example, Item2 = "2" with the selection choice writes a dtypeselection
                ' element containing 2. With the code choice, the same text goes under
                ' doctypecode.
                Return Me.item2Field
            End Get
            Set(ByVal value As String)
                Me.item2Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item2ElementName() As Item2ChoiceType3
            Get
                Return Me.item2ElementNameField
            End Get
            Set(ByVal value As Item2ChoiceType3)
                Me.item2ElementNameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("docstatuscode", GetType(String)), System.Xml.Serialization.XmlElementAttribute("statusselection", GetType(String), DataType:="integer"), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item3ElementName")> _
        Public Property Item3() As String
            Get
                Return Me.item3Field
            End Get
            Set(ByVal value As String)
                Me.item3Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item3ElementName() As Item3ChoiceType2
            Get
                Return Me.item3ElementNameField
            End Get
            Set(ByVal value As Item3ChoiceType2)
                Me.item3ElementNameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("docrelevancecode", GetType(String)), System.Xml.Serialization.XmlElementAttribute("relselection", GetType(String), DataType:="integer"), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item4ElementName")> _
        Public Property Item4() As String
            Get
                Return Me.item4Field
            End Get
            Set(ByVal value As String)
                Me.item4Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item4ElementName() As Item4ChoiceType
            Get
                Return Me.item4ElementNameField
            End Get
            Set(ByVal value As Item4ChoiceType)
                Me.item4ElementNameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("attr")> _
        Public Property attr() As TReqAttribute()
            Get
                Return Me.attrField
            End Get
            Set(ByVal value As TReqAttribute())
                Me.attrField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TChangeFolderStatusRequest
        Inherits TReqWorkspaceFolder

        ''' <summary>
        ''' Same shape as TChangeDocumentStatusRequest, but the target comes from the folder base's
        ''' Item1: an xs:integer tostatus and a free-text statuscomment.
        ''' </summary>
        Private tostatusField As String

        Private statuscommentField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property tostatus() As String
            Get
                Return Me.tostatusField
            End Get
            Set(ByVal value As String)
                Me.tostatusField = value
            End Set
        End Property

        '''<remarks/>
        Public Property statuscomment() As String
            Get
                Return Me.statuscommentField
            End Get
            Set(ByVal value As String)
                Me.statuscommentField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TCopyFolderRequest
        Inherits TReqWorkspaceFolder

        ''' <summary>
        ''' Item1 from the folder base names one folder, and srcfolder names another by xs:integer
        ''' id. setcreator is also an integer string.
        ''' </summary>
        Private srcfolderField As String

        Private setcreatorField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property srcfolder() As String
            Get
                ' Like every other property here, srcfolder reads and writes its field directly,
                ' with no check that the id differs from the folder in Item1.
                Return Me.srcfolderField
            End Get
            Set(ByVal value As String)
                Me.srcfolderField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property setcreator() As String
            Get
                Return Me.setcreatorField
            End Get
            Set(ByVal value As String)
                Me.setcreatorField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TUnlinkFolderRequest
        Inherits TReqWorkspaceFolder

        ''' <summary>
        ''' contfolderid is a single xs:integer folder id, written alongside the folder addressed by
        ''' the inherited Item1.
        ''' </summary>
        Private contfolderidField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property contfolderid() As String
            Get
                Return Me.contfolderidField
            End Get
            Set(ByVal value As String)
                Me.contfolderidField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TLinkFolderRequest
        Inherits TReqWorkspaceFolder

        ''' <summary>
        ''' Carries one xs:integer srcfolder next to the inherited folder address. Unlike
        ''' TCopyFolderRequest, there is no setcreator element.
        ''' </summary>
        Private srcfolderField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property srcfolder() As String
            Get
                Return Me.srcfolderField
            End Get
            Set(ByVal value As String)
                Me.srcfolderField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws"), _
     Serializable()> _
    Public Class TEditFolderRequest
        Inherits TReqWorkspaceFolder

        ''' <summary>
        ''' keepundefmeta is an xs:integer string, as in TEditDocumentRequest. The folder being
        ''' edited comes from the inherited Item1.
        ''' </summary>
        Private keepundefmetaField As String

        ''' <summary>
        ''' foldercode, foldername, folderversion, folderabbrev and partlocation are plain text with
        ''' no DataType. folderversion is therefore sent as given, not as a number.
        ''' </summary>
        Private foldercodeField As String

        Private foldernameField As String

        Private folderversionField As String

        Private folderabbrevField As String

        Private partlocationField As String

        ''' <summary>
        ''' The choice is between folderlifecycle (text) and folderlifecycleid (xs:integer), keyed
        ''' by item2ElementNameField.
        ''' </summary>
        Private item2Field As String

        Private item2ElementNameField As Item2ChoiceType2

        ''' <summary>
        ''' The choice is between foldertype (text) and foldertypeid (xs:integer), keyed by
        ''' item3ElementNameField.
        ''' </summary>
        Private item3Field As String

        Private item3ElementNameField As Item3ChoiceType1

        ''' <summary>
        ''' folderdescr is written after both choice elements and before the customproperty list,
        ''' following member order.
        ''' </summary>
        Private folderdescrField As String

        ''' <summary>
        ''' Entries are written as repeated customproperty elements at the end of the folder edit.
        ''' Null or empty sends none.
        ''' </summary>
        Private custompropertyField() As TCustomParameter

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")> _
        Public Property keepundefmeta() As String
            Get
                Return Me.keepundefmetaField
            End Get
            Set(ByVal value As String)
                Me.keepundefmetaField = value
            End Set
        End Property

        '''<remarks/>
        Public Property foldercode() As String
            Get
                Return Me.foldercodeField
            End Get
            Set(ByVal value As String)
                Me.foldercodeField = value
            End Set
        End Property

        '''<remarks/>
        Public Property foldername() As String
            Get
                Return Me.foldernameField
            End Get
            Set(ByVal value As String)
                Me.foldernameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property folderversion() As String
            Get
                Return Me.folderversionField
            End Get
            Set(ByVal value As String)
                Me.folderversionField = value
            End Set
        End Property

        '''<remarks/>
        Public Property folderabbrev() As String
            Get
                Return Me.folderabbrevField
            End Get
            Set(ByVal value As String)
                Me.folderabbrevField = value
            End Set
        End Property

        '''<remarks/>
        Public Property partlocation() As String
            Get
                Return Me.partlocationField
            End Get
            Set(ByVal value As String)
                Me.partlocationField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("folderlifecycle", GetType(String)), System.Xml.Serialization.XmlElementAttribute("folderlifecycleid", GetType(String), DataType:="integer"), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item2ElementName")> _
        Public Property Item2() As String
            Get
                ' For example, Item2 = "4" with the id choice writes a folderlifecycleid element
                ' containing 4. With the other choice, the same text is written under
                ' folderlifecycle.
                Return Me.item2Field
            End Get
            Set(ByVal value As String)
                Me.item2Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item2ElementName() As Item2ChoiceType2
            Get
                Return Me.item2ElementNameField
            End Get
            Set(ByVal value As Item2ChoiceType2)
                Me.item2ElementNameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("foldertype", GetType(String)), System.Xml.Serialization.XmlElementAttribute("foldertypeid", GetType(String), DataType:="integer"), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item3ElementName")> _
        Public Property Item3() As String
            Get
                ' Setting foldertypeid in Item3ElementName requires Item3 to hold an integer
                ' string, for example "12". The text form takes any string.
                Return Me.item3Field
            End Get
            Set(ByVal value As String)
                Me.item3Field = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item3ElementName() As Item3ChoiceType1
            Get
                Return Me.item3ElementNameField
            End Get
            Set(ByVal value As Item3ChoiceType1)
                Me.item3ElementNameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property folderdescr() As String
            Get
                Return Me.folderdescrField
            End Get
            Set(ByVal value As String)
                Me.folderdescrField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("customproperty")> _
        Public Property customproperty() As TCustomParameter()
            Get
                Return Me.custompropertyField
            End Get
            Set(ByVal value As TCustomParameter())
                Me.custompropertyField = value
            End Set
        End Property
    End Class

End Namespace
