Imports FenveTor.InnoCielo.Meridian.Client
Imports FenveTor.InnoCielo.Meridian.Extensions
Imports FenveTor.InnoCielo.Meridian.Scripting
Imports FenveTor.InnoCielo.Meridian.Server
Imports BlueCieloTableHandling

Module tableAllalioCommands

    ''' <summary>
    ''' Finds the commands table by its defined name through the extension host and deletes it; if
    ''' no such table exists, nothing happens.
    ''' </summary>
    Public Sub CleanTableCommands(ByVal ext As IBCExtensionHost, ByVal objid As String)
        ' Borrar las tablas de comandos asociadas al documento
        Dim tblIdCmd As Integer = MeridianSearchTable(AllalioCommandsDef.TableName, ext)
        ' A result of -1 means the name was not found, so the delete is skipped.
        If tblIdCmd <> -1 Then
            MeridianDeleteTable(tblIdCmd, ext)
        End If
    End Sub


End Module
