' Defines the request message types that the web service client turns into XML for folder,
' workspace, authentication ticket and tag database operations. Each class is a plain data holder
' whose properties wrap private fields with no logic of their own. XmlSerializer writes the
' inherited base-class members first, then the members declared here, in their declared order,
' under the namespace given by XmlType. A string member left as Nothing produces no element, and
' an array member marked XmlElement becomes repeated sibling elements with no wrapper element.
' Several classes carry a choice pair: a value property plus an XmlIgnore enum property that tells
' the serializer which of two element names to write, so callers must set both before sending.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace KronoProxy
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TCreateFolderRequest
        Inherits TReqWorkspaceFolder
        
        ''' <summary>
        ''' A plain string element named after the property; leaving it Nothing omits the element
        ''' from the request entirely rather than sending an empty one.
        ''' </summary>
        Private foldercodeField As String
        
        Private foldernameField As String
        
        Private folderversionField As String
        
        Private folderabbrevField As String
        
        Private partlocationField As String
        
        ''' <summary>
        ''' Holds the text for whichever of folderlifecycle or folderlifecycleid is chosen through
        ''' item2ElementNameField; the same string field serves both the name form and the integer
        ''' id form.
        ''' </summary>
        Private item2Field As String
        
        ''' <summary>
        ''' Selects the element name used for item2Field. An unset enum keeps its default underlying
        ''' value of zero, so it still picks one of the two names, which may not be the one the
        ''' caller meant.
        ''' </summary>
        Private item2ElementNameField As Item2ChoiceType1
        
        Private item3Field As String
        
        Private item3ElementNameField As Item3ChoiceType
        
        ''' <summary>
        ''' Declared after the choice pairs, so folderdescr is written after them;
        ''' TCreateRootFolderRequest puts its description after customproperty instead, so the two
        ''' classes do not share one element order.
        ''' </summary>
        Private folderdescrField As String
        
        ''' <summary>
        ''' Each TCustomParameter in this array is written as its own customproperty element, in
        ''' array order; a Nothing or empty array writes none.
        ''' </summary>
        Private custompropertyField() As TCustomParameter
        
        '''<remarks/>
        Public Property foldercode() As String
            Get
                Return Me.foldercodeField
            End Get
            Set
                Me.foldercodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property foldername() As String
            Get
                Return Me.foldernameField
            End Get
            Set
                Me.foldernameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property folderversion() As String
            Get
                Return Me.folderversionField
            End Get
            Set
                Me.folderversionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property folderabbrev() As String
            Get
                Return Me.folderabbrevField
            End Get
            Set
                Me.folderabbrevField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property partlocation() As String
            Get
                Return Me.partlocationField
            End Get
            Set
                Me.partlocationField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("folderlifecycle", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("folderlifecycleid", GetType(String), DataType:="integer"),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item2ElementName")>  _
        Public Property Item2() As String
            Get
                ' Returns the raw text whichever element it came from; callers must read
                ' Item2ElementName to know whether it is a lifecycle name or a numeric id.
                Return Me.item2Field
            End Get
            Set
                ' Setting the value does not change Item2ElementName; for a lifecycle id of 7, set
                ' Item2 to "7" and also set Item2ElementName to the folderlifecycleid member,
                ' otherwise the text may go out under the name element.
                Me.item2Field = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property Item2ElementName() As Item2ChoiceType1
            Get
                ' When a response or stored message is read back, the serializer fills this from
                ' the element it actually found, so it mirrors the incoming XML rather than a
                ' caller's choice.
                Return Me.item2ElementNameField
            End Get
            Set
                Me.item2ElementNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("foldertype", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("foldertypeid", GetType(String), DataType:="integer"),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item3ElementName")>  _
        Public Property Item3() As String
            Get
                ' Same choice pattern as Item2, between foldertype and foldertypeid; only
                ' foldertypeid is typed as xs:integer, so a numeric string belongs with that
                ' element.
                Return Me.item3Field
            End Get
            Set
                Me.item3Field = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property Item3ElementName() As Item3ChoiceType
            Get
                Return Me.item3ElementNameField
            End Get
            Set
                ' Item3ChoiceType is a separate enum from Item2ChoiceType1, so a value from one
                ' pair cannot be assigned to the other without a conversion error under these
                ' types.
                Me.item3ElementNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property folderdescr() As String
            Get
                Return Me.folderdescrField
            End Get
            Set
                Me.folderdescrField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("customproperty")>  _
        Public Property customproperty() As TCustomParameter()
            Get
                ' Returns the stored array itself, not a copy, so changes a caller makes to its
                ' elements show up in the next serialization of this request.
                Return Me.custompropertyField
            End Get
            Set
                Me.custompropertyField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TGetFolderRequest
        Inherits TReqWorkspaceFolder
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TListChangeEventsRequest
        Inherits TReqWorkspace
        
        ''' <summary>
        ''' Kept as a string because the element is typed xs:integer, which has no fixed size;
        ''' setting "100" writes &lt;start&gt;100&lt;/start&gt;, and Nothing omits the element.
        ''' </summary>
        Private startField As String
        
        ''' <summary>
        ''' Same xs:integer-as-string mapping as start; the value is sent exactly as set, so it
        ''' should hold plain decimal digits.
        ''' </summary>
        Private countField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
        Public Property start() As String
            Get
                ' Returns the text exactly as stored; no parsing to a number happens in this
                ' class.
                Return Me.startField
            End Get
            Set
                Me.startField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
        Public Property count() As String
            Get
                Return Me.countField
            End Get
            Set
                Me.countField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TCheckFolderPathRequest
        Inherits TReqWorkspace
        
        ''' <summary>
        ''' The folder id is carried as xs:integer text, for example "12"; leaving it Nothing drops
        ''' the element from the request.
        ''' </summary>
        Private startfolderidField As String
        
        ''' <summary>
        ''' Each array entry becomes one pathfolder element in array order, so {"A", "B"} writes
        ''' &lt;pathfolder&gt;A&lt;/pathfolder&gt;&lt;pathfolder&gt;B&lt;/pathfolder&gt;; reordering
        ''' the array reorders the path.
        ''' </summary>
        Private pathfolderField() As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
        Public Property startfolderid() As String
            Get
                Return Me.startfolderidField
            End Get
            Set
                Me.startfolderidField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("pathfolder")>  _
        Public Property pathfolder() As String()
            Get
                ' Hands back the same array instance that was set, so mutating it later alters
                ' what is serialized.
                Return Me.pathfolderField
            End Get
            Set
                Me.pathfolderField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TCreateRootFolderRequest
        Inherits TReqWorkspace
        
        ''' <summary>
        ''' Mirrors the folder fields of TCreateFolderRequest, but this class inherits TReqWorkspace
        ''' rather than TReqWorkspaceFolder, so it carries no base members from the folder-level
        ''' request type.
        ''' </summary>
        Private foldercodeField As String
        
        Private foldernameField As String
        
        Private folderversionField As String
        
        Private folderabbrevField As String
        
        Private partlocationField As String
        
        ''' <summary>
        ''' Holds the folderlifecycle or folderlifecycleid text; here the pair is numbered Item1
        ''' rather than Item2 as in TCreateFolderRequest, so code moving values between the two
        ''' classes must map the names.
        ''' </summary>
        Private item1Field As String
        
        ''' <summary>
        ''' Typed as Item1ChoiceType2, distinct from the enums used by the other create request,
        ''' even though it chooses between the same two element names.
        ''' </summary>
        Private item1ElementNameField As Item1ChoiceType2
        
        Private item2Field As String
        
        ''' <summary>
        ''' Chooses between foldertype and foldertypeid for item2Field; in TCreateFolderRequest that
        ''' same choice sits on Item3, so equally named properties carry different elements across
        ''' the two classes.
        ''' </summary>
        Private item2ElementNameField As Item2ChoiceType
        
        ''' <summary>
        ''' Declared before folderdescrField, so customproperty elements are written before
        ''' folderdescr in this request, the reverse of TCreateFolderRequest.
        ''' </summary>
        Private custompropertyField() As TCustomParameter
        
        Private folderdescrField As String
        
        '''<remarks/>
        Public Property foldercode() As String
            Get
                Return Me.foldercodeField
            End Get
            Set
                Me.foldercodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property foldername() As String
            Get
                Return Me.foldernameField
            End Get
            Set
                Me.foldernameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property folderversion() As String
            Get
                Return Me.folderversionField
            End Get
            Set
                Me.folderversionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property folderabbrev() As String
            Get
                Return Me.folderabbrevField
            End Get
            Set
                Me.folderabbrevField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property partlocation() As String
            Get
                Return Me.partlocationField
            End Get
            Set
                Me.partlocationField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("folderlifecycle", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("folderlifecycleid", GetType(String), DataType:="integer"),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item1ElementName")>  _
        Public Property Item1() As String
            Get
                ' Returns the text with no check against Item1ElementName; a name and an id look
                ' alike here.
                Return Me.item1Field
            End Get
            Set
                ' Set Item1ElementName in the same step; changing only the value keeps whatever
                ' element name was chosen before.
                Me.item1Field = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property Item1ElementName() As Item1ChoiceType2
            Get
                Return Me.item1ElementNameField
            End Get
            Set
                Me.item1ElementNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("foldertype", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("foldertypeid", GetType(String), DataType:="integer"),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item2ElementName")>  _
        Public Property Item2() As String
            Get
                Return Me.item2Field
            End Get
            Set
                Me.item2Field = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property Item2ElementName() As Item2ChoiceType
            Get
                Return Me.item2ElementNameField
            End Get
            Set
                Me.item2ElementNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("customproperty")>  _
        Public Property customproperty() As TCustomParameter()
            Get
                Return Me.custompropertyField
            End Get
            Set
                Me.custompropertyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property folderdescr() As String
            Get
                Return Me.folderdescrField
            End Get
            Set
                Me.folderdescrField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TListFoldersRequest
        Inherits TReqWorkspace
        
        ''' <summary>
        ''' Carries the text for either folderids or rootfolders; both are typed xs:integer, so
        ''' whichever is chosen, the string should be a decimal integer such as "3".
        ''' </summary>
        Private item1Field As String
        
        ''' <summary>
        ''' Decides whether item1Field is sent as folderids or rootfolders; since the value text is
        ''' identical in both cases, this enum alone sets the meaning of the request.
        ''' </summary>
        Private item1ElementNameField As Item1ChoiceType1
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("folderids", GetType(String), DataType:="integer"),  _
         System.Xml.Serialization.XmlElementAttribute("rootfolders", GetType(String), DataType:="integer"),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item1ElementName")>  _
        Public Property Item1() As String
            Get
                Return Me.item1Field
            End Get
            Set
                Me.item1Field = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property Item1ElementName() As Item1ChoiceType1
            Get
                ' After reading XML this reports which of the two elements was present.
                Return Me.item1ElementNameField
            End Get
            Set
                Me.item1ElementNameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TGetFolderStructureRequest
        Inherits TReqWorkspace
        
        ''' <summary>
        ''' Identifies the folder either by name through the folder element or by numeric id through
        ''' folderid, chosen by item1ElementNameField.
        ''' </summary>
        Private item1Field As String
        
        ''' <summary>
        ''' Typed as Item1ChoiceType, separate from the Item1ChoiceType1 and Item1ChoiceType2 enums
        ''' used by the other Item1 pairs in this file.
        ''' </summary>
        Private item1ElementNameField As Item1ChoiceType
        
        ''' <summary>
        ''' Depth is xs:integer text, for example "2"; a Nothing value omits the element and leaves
        ''' the depth to whatever the receiving side assumes.
        ''' </summary>
        Private depthField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("folder", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("folderid", GetType(String), DataType:="integer"),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item1ElementName")>  _
        Public Property Item1() As String
            Get
                Return Me.item1Field
            End Get
            Set
                Me.item1Field = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property Item1ElementName() As Item1ChoiceType
            Get
                Return Me.item1ElementNameField
            End Get
            Set
                Me.item1ElementNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
        Public Property depth() As String
            Get
                Return Me.depthField
            End Get
            Set
                Me.depthField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TGetWorkspaceAttributesRequest
        Inherits TReqWorkspace
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TIssueAuthenticationTicketRequest
        Inherits TReq
        
        ''' <summary>
        ''' Unlike the workspace and folder requests, this class inherits TReq directly, so the
        ''' workspace is named through its own choice pair instead of a base class.
        ''' </summary>
        Private usernameField As String
        
        ''' <summary>
        ''' Plain string element with no format enforced here.
        ''' </summary>
        Private ipaddressField As String
        
        Private itemField As String
        
        Private itemElementNameField As ItemChoiceType
        
        ''' <summary>
        ''' Has no XmlElement attribute, so the element name comes from the property name, username,
        ''' in the type's namespace.
        ''' </summary>
        Public Property username() As String
            Get
                Return Me.usernameField
            End Get
            Set
                Me.usernameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an ipaddress element after username, following declaration order.
        ''' </summary>
        Public Property ipaddress() As String
            Get
                Return Me.ipaddressField
            End Get
            Set
                Me.ipaddressField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Chooses between the workspace element, a name, and workspaceid, an integer, through
        ''' ItemElementName; the single string field holds either form.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("workspace", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("workspaceid", GetType(String), DataType:="integer"),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>  _
        Public Property Item() As String
            Get
                ' Returns the stored text without checking it against ItemElementName.
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this selector out of the XML itself; it only steers the serializer's
        ''' choice of element name for Item.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemElementName() As ItemChoiceType
            Get
                Return Me.itemElementNameField
            End Get
            Set
                ' Must be set alongside Item; for workspace id 5, set Item to "5" and this to the
                ' workspaceid member.
                Me.itemElementNameField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TDeleteTagDBRequest
        Inherits TReq
        
        ''' <summary>
        ''' The only member this request adds to TReq; a Nothing context omits the element.
        ''' </summary>
        Private contextField As String
        
        '''<remarks/>
        Public Property context() As String
            Get
                Return Me.contextField
            End Get
            Set
                Me.contextField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TUpdateTagDBRequest
        Inherits TReq
        
        ''' <summary>
        ''' Context is sent before the tag and deltag lists because it is declared first.
        ''' </summary>
        Private contextField As String
        
        ''' <summary>
        ''' Each entry becomes one tag element typed xs:integer; {"4", "9"} writes two tag elements
        ''' in that order.
        ''' </summary>
        Private tagField() As String
        
        ''' <summary>
        ''' Written after every tag element, as its own run of deltag elements; a Nothing or empty
        ''' array sends no deltag elements at all.
        ''' </summary>
        Private deltagField() As String
        
        '''<remarks/>
        Public Property context() As String
            Get
                Return Me.contextField
            End Get
            Set
                Me.contextField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("tag", DataType:="integer")>  _
        Public Property tag() As String()
            Get
                ' Returns the stored array itself, so edits to it after assignment change the
                ' serialized request.
                Return Me.tagField
            End Get
            Set
                Me.tagField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("deltag", DataType:="integer")>  _
        Public Property deltag() As String()
            Get
                Return Me.deltagField
            End Get
            Set
                Me.deltagField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TCreateTagDBRequest
        Inherits TReq
        
        ''' <summary>
        ''' Same context member as the other tag database requests, declared first so it is written
        ''' before the tag list.
        ''' </summary>
        Private contextField As String
        
        ''' <summary>
        ''' Repeated tag elements in array order, each holding integer text; an empty or Nothing
        ''' array sends no tag elements.
        ''' </summary>
        Private tagField() As String
        
        ''' <summary>
        ''' A single xs:integer element held as text, for example "1"; unlike tag it is not an
        ''' array, so at most one replace element is written.
        ''' </summary>
        Private replaceField As String
        
        '''<remarks/>
        Public Property context() As String
            Get
                Return Me.contextField
            End Get
            Set
                Me.contextField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("tag", DataType:="integer")>  _
        Public Property tag() As String()
            Get
                Return Me.tagField
            End Get
            Set
                Me.tagField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
        Public Property replace() As String
            Get
                Return Me.replaceField
            End Get
            Set
                Me.replaceField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.kronodoc.fi/ws")>  _
    Public Class TGetTagDBRequest
        Inherits TReq
        
        ''' <summary>
        ''' The only member this request adds to TReq, written after the inherited members; a
        ''' Nothing context omits the element.
        ''' </summary>
        Private contextField As String
        
        '''<remarks/>
        Public Property context() As String
            Get
                Return Me.contextField
            End Get
            Set
                Me.contextField = value
            End Set
        End Property
    End Class
    
End Namespace
