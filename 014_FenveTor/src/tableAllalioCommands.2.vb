' Keeps pending remote commands in the ALLALIOCommands vault table, with at most one row per
' GlobalID, TargetShare and Command triple written by InitializeRemoteCommand. That method upserts
' the row, marks it pending and not in transit, and stamps it with the server time and the
' document's display name. CleanTableCommands removes every row for a document ID, across all
' shares and commands. Table errors are translated into the ALLALIO table exceptions only in
' InitializeRemoteCommand.
Imports FenveTor.InnoCielo.Meridian.Extensions
Imports FenveTor.InnoCielo.Meridian.Scripting

Friend Module tableAllalioCommands

    Friend Class AllalioCommands
        Public Const TABLE = "ALLALIOCommands"
        '--
        Public Const coDoclID = "GlobalID"
        Public Const colShareName = "TargetShare"
        Public Const colCommand = "Command"
        Public Const colPending = "Pending"
        Public Const colActionDate = "ActionDate"
        Public Const colDocName = "DocName"
        Public Const colInTransit = "InTransit"
    End Class
    '-----------------------------------------------------------------------------------------------------------------------------------
    Private AllColumns As String() = _
        New String() {AllalioCommands.coDoclID, _
                      AllalioCommands.colShareName, _
                      AllalioCommands.colCommand, _
                      AllalioCommands.colPending, _
                      AllalioCommands.colActionDate, _
                      AllalioCommands.colDocName, _
                      AllalioCommands.colInTransit}



    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Sub InitializeRemoteCommand(ByVal ext As IBCExtensionHost, ByVal Command As String, ByVal DocDisplayName As String, ByVal GlobalID As String, ByVal TargetShare As String)
        Try
            'Update or insert ...
            Dim cols = New String() {AllalioCommands.coDoclID, AllalioCommands.colShareName, AllalioCommands.colCommand}
            ' Values are positional, so their order must match cols exactly.
            Dim vals = New Object() {GlobalID, TargetShare, Command}
            ' Any existing row for the same triple is updated rather than duplicated. A repeated
            ' request resets Pending to True and InTransit to False and refreshes ActionDate and
            ' DocName.
            If DirectCast(ext.ScriptObjects.Vault.Table(AllalioCommands.TABLE).GetValues(cols, vals), Object(,)).Length > 0 Then
                'Update...
                ext.ScriptObjects.Vault.Table(AllalioCommands.TABLE). _
                    UpdateValues(cols, vals, _
                                 New String() {AllalioCommands.colPending, AllalioCommands.colActionDate, AllalioCommands.colDocName, AllalioCommands.colInTransit}, New Object() {True, ext.Repository.ServerTime, DocDisplayName, False})
            Else
                'Insert...
                ext.ScriptObjects.Vault.Table(AllalioCommands.TABLE). _
                    AddValues(New String() {AllalioCommands.coDoclID, AllalioCommands.colShareName, _
                                            AllalioCommands.colPending, AllalioCommands.colCommand, AllalioCommands.colActionDate, AllalioCommands.colDocName, AllalioCommands.colInTransit}, _
                              New Object() {GlobalID, TargetShare, True, Command, ext.Repository.ServerTime, DocDisplayName, False})
            End If
        Catch ex As ArgumentException
            ' An ArgumentException from either the lookup or the write is reported as a missing
            ' table.
            Throw New ALLALIOTableNotDefinedException(AllalioCommands.TABLE)
        Catch ex As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(AllalioCommands.TABLE)
        End Try
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Sub CleanTableCommands(ByVal ext As IBCExtensionHost, ByVal ID As String)
        ' Deletes by GlobalID alone, so commands for every target share are removed. Exceptions
        ' from the host are not translated here.
        ext.ScriptObjects.Vault.Table(AllalioCommands.TABLE).DeleteValues(AllalioCommands.coDoclID, New Object() {ID})
    End Sub

End Module
