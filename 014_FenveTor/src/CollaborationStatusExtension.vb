' Exposes to COM a sink that gives a new CollaborationStatusExtensionComposer to the
' BCExtensionSink base constructor.
Imports FenveTor.InnoCielo.Meridian.Extensions

''' <summary>
''' ClassInterfaceType.None means COM callers see only the interfaces the class implements.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True), _
System.Runtime.InteropServices.Guid("b79451e1-ea2e-4e60-ae2a-443da5e2e05e"), _
System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
Public Class CollaborationStatusExtension
    Inherits BCExtensionSink

    Public Sub New()
        MyBase.New(New CollaborationStatusExtensionComposer)
    End Sub
End Class
