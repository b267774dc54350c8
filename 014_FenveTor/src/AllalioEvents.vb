' Exposes a COM-creatable extension sink with a fixed GUID, passing a new AllalioEventsComposer to
' the BCExtensionSink base constructor.
Imports FenveTor.InnoCielo.Meridian.Extensions

<System.Runtime.InteropServices.ComVisible(True), _
System.Runtime.InteropServices.Guid("b6c72242-39f8-4f66-8f7e-76cd0fc404b6"), _
System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
Public Class AllalioEvents
    Inherits BCExtensionSink

    Public Sub New()
        MyBase.New(New AllalioEventsComposer)
    End Sub
End Class
