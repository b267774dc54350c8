' Exposes to COM a sink whose only behaviour is handing a fresh BCAllalioFolderComposer to the
' BCExtensionSink base.
Imports FenveTor.InnoCielo.Meridian.Extensions

''' <summary>
''' The fixed Guid keeps this COM class identity stable.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True), _
System.Runtime.InteropServices.Guid("701e7004-809e-4dfe-8127-2839a8b88bd8"), _
System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
Public Class AllalioFolderExtension
    Inherits BCExtensionSink

    Public Sub New()
        MyBase.New(New BCAllalioFolderComposer)
    End Sub
End Class
