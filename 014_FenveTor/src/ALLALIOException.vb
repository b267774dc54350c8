Imports System.Runtime.Serialization

''' <summary>
''' Base of the ALLALIO specific errors
''' </summary>
<Serializable()> _
Public Class ALLALIOException
    Inherits Exception
    ''' <summary>
    ''' Parameterless form still gives a fixed message, so the error reads as an ALLALIO error even
    ''' when no detail is supplied.
    ''' </summary>
    Public Sub New()
        MyBase.New("ALLALIO error")
    End Sub
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    ''' <summary>
    ''' The wrapped exception becomes InnerException, so the original cause survives the wrap.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal ex As System.Exception)
        MyBase.New(message, ex)
    End Sub
    ''' <summary>
    ''' The runtime calls this deserialization constructor for a Serializable exception; the derived
    ''' class chains to it.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class

''' <summary>
''' ALLALIO property is not defined in the vault
''' </summary>
<Serializable()> _
Public Class ALLALIOPropertyNotDefinedException
    Inherits ALLALIOException
    Public Sub New(ByVal propertyName As String)
        MyBase.New(String.Format("ALLALIO property '{0}' is not defined", propertyName))
        _propertyName = propertyName
    End Sub
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        ' Reads back the value GetObjectData wrote; the "propertyName" key must match in both
        ' places or GetString throws on deserialization.
        _propertyName = info.GetString("propertyName")
    End Sub
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("propertyName", _propertyName)
    End Sub
    Public ReadOnly Property PropertyName() As String
        Get
            Return _propertyName
        End Get
    End Property
    ''' <summary>
    ''' Protected so subclasses can set it; PropertyName only reads it.
    ''' </summary>
    Protected _propertyName As String
End Class
