' Defines three serializable exception types that carry a project or table name alongside the
' usual message and inner exception, all deriving from ALLALIOException. Each type keeps its name
' in a protected field, set by every constructor and exposed through a read-only property.
' GetObjectData writes that field under a fixed key after the base data, and the protected
' constructor reads it back from the same key, so the name survives serialization. The two key
' strings must stay identical within each class.
Imports System.Runtime.Serialization

#Region "ALLALIO specific errors"
''' <summary>
''' Collaboration Folder is not shared with Project Portal 
''' </summary>
<Serializable()> _
Public Class ALLALIOProjectPortalException
    Inherits ALLALIOException
    ''' <summary>
    ''' Uses a fixed message and leaves ProjectName as the empty string from the field initializer.
    ''' </summary>
    Public Sub New()
        MyBase.New("its parent folder is not shared with Meridian Project Portal")
    End Sub
    Public Sub New(ByVal ProjectName As String)
        ' For ProjectName "Alpha", the message is "There is no Project Portal with name 'Alpha'".
        MyBase.New(String.Format("There is no Project Portal with name '{0}'", ProjectName))
        _projectName = ProjectName
    End Sub
    Public Sub New(ByVal ProjectName As String, ByVal message As String)
        MyBase.New(message)
        _projectName = ProjectName
    End Sub
    Public Sub New(ByVal ProjectName As String, ByVal message As String, ByVal ex As System.Exception)
        MyBase.New(message, ex)
        _projectName = ProjectName
    End Sub
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        ' Reads the key written in GetObjectData; GetString throws a SerializationException if the
        ' key is absent.
        _projectName = info.GetString("ProjectName")
    End Sub
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Calling the base first stores the message and inner exception alongside the project
        ' name.
        MyBase.GetObjectData(info, context)
        info.AddValue("ProjectName", _projectName)
    End Sub
    Public ReadOnly Property ProjectName() As String
        Get
            Return _projectName
        End Get
    End Property
    Protected _projectName As String = ""
End Class
''' <summary>
''' Access on a table is not defined for currently active user
''' </summary>
<Serializable()> _
Public Class ALLALIOTableAccessDeniedException
    Inherits ALLALIOException
    Public Sub New(ByVal tableName As String)
        ' For tableName "Orders", the message is "Access is denied to ALLALIO table 'Orders'".
        MyBase.New(String.Format("Access is denied to ALLALIO table '{0}'", tableName))
        _tableName = tableName
    End Sub
    Public Sub New(ByVal tableName As String, ByVal message As String)
        MyBase.New(message)
        _tableName = tableName
    End Sub
    Public Sub New(ByVal tableName As String, ByVal message As String, ByVal ex As System.Exception)
        MyBase.New(message, ex)
        _tableName = tableName
    End Sub
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        ' Keys are case-sensitive, so this must match the "tableName" written in GetObjectData.
        _tableName = info.GetString("tableName")
    End Sub
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("tableName", _tableName)
    End Sub
    Public ReadOnly Property TableName() As String
        Get
            Return _tableName
        End Get
    End Property
    ''' <summary>
    ''' Has no initializer, but every constructor assigns it, so it is Nothing only if a caller
    ''' passes Nothing.
    ''' </summary>
    Protected _tableName As String
End Class
''' <summary>
''' ALLALIO Table is not defined
''' </summary>
<Serializable()> _
Public Class ALLALIOTableNotDefinedException
    Inherits ALLALIOException
    Public Sub New(ByVal tableName As String)
        ' For tableName "Orders", the message is "GarveTia ALLALIO Table Orders not defined."; a
        ' Nothing name concatenates as empty text.
        MyBase.New("GarveTia ALLALIO Table " & tableName & " not defined.")
        _tableName = tableName
    End Sub
    Public Sub New(ByVal tableName As String, ByVal message As String)
        MyBase.New(message)
        _tableName = tableName
    End Sub
    Public Sub New(ByVal tableName As String, ByVal message As String, ByVal ex As System.Exception)
        MyBase.New(message, ex)
        _tableName = tableName
    End Sub
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        ' Uses the same key as GetObjectData below, so TableName is restored after
        ' deserialization.
        _tableName = info.GetString("tableName")
    End Sub
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("tableName", _tableName)
    End Sub
    Public ReadOnly Property TableName() As String
        Get
            Return _tableName
        End Get
    End Property
    Protected _tableName As String
End Class
#End Region
