Imports FenveTor.InnoCielo.Meridian
Imports FenveTor.InnoCielo.Meridian.Design
Imports FenveTor.InnoCielo.Meridian.Extensions
Imports FenveTor.InnoCielo.Meridian.Scripting
Imports FenveTor.InnoCielo.Meridian.Server

''' <summary>
''' The host side the extensions run in: a site's repository opened with the object the user has selected.
''' </summary>
Module Host

    Function Open(ByVal site As String, ByVal objectId As String) As ExtensionHost
        Dim repository = BCRepository.Open(IO.Path.Combine(Sites.Folder, site & ".xml"))
        Return New ExtensionHost(repository) With {.CurrentObject = repository.GetFSObject(objectId),
                                                   .BatchOperation = New BCSBatchOperation, .ImportDetails = New BCImportDetails}
    End Function

    ''' <summary>The composer of the extension (as the host creates it), running in the host.</summary>
    Function Composer(ByVal sink As BCExtensionSink, ByVal h As ExtensionHost) As BCExtension
        sink.Extension.ExtensionHost = h
        Return sink.Extension
    End Function

    ''' <summary>A free TCP port on this machine.</summary>
    Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Return port
    End Function

End Module
