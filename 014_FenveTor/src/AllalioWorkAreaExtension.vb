' Exposes to COM a sink that passes a new AllalioWorkAreaExtensionComposer to the BCExtensionSink
' base constructor.
Imports FenveTor.InnoCielo.Meridian.Extensions

<System.Runtime.InteropServices.ComVisible(True), _
System.Runtime.InteropServices.Guid("ab3808e8-ec73-421d-a6c2-9cae1a73e0e1"), _
System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
Public Class AllalioWorkAreaExtension
    Inherits BCExtensionSink

    ''' <summary>
    ''' Each sink instance builds its own composer.
    ''' </summary>
    Public Sub New()
        MyBase.New(New AllalioWorkAreaExtensionComposer)
    End Sub
End Class
