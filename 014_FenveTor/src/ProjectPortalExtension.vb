' Exposes the extension to COM under a fixed GUID with no generated class interface, and hands a
' new ProjectPortalExtensionComposer to the BCExtensionSink base.
Imports System.Runtime.InteropServices
Imports FenveTor.InnoCielo.Meridian.Extensions

<ComVisible(True)>
<ClassInterface(ClassInterfaceType.None)>
<Guid("0e5d30d3-04f3-4d20-bc63-bc032b0fc31f")>
Public Class ProjectPortalExtension
    Inherits BCExtensionSink

    ''' <summary>
    ''' Default empty constructor
    ''' </summary>
    Public Sub New()
        MyBase.New(New ProjectPortalExtensionComposer)
    End Sub

End Class
