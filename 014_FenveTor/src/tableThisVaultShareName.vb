Imports FenveTor.InnoCielo.Meridian.Extensions
Imports FenveTor.InnoCielo.Meridian.Scripting

''' <summary>
''' Reads this vault's share name from a vault table whose first cell holds it. It returns an empty
''' string when the table has no rows, and raises table-specific exceptions when the table is
''' missing or access is denied.
''' </summary>
Friend Module tableThisVaultShareName

    Private Class ThisVaultShareName
        Public Const TABLE = "ThisVaultShareName"
        Public Const coName = "Name"
    End Class
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function GetThisVaultShareName(ByVal ext As IBCExtensionHost) As String
        Try
            Dim vr As System.Array = ext.ScriptObjects.Vault.Table(ThisVaultShareName.TABLE).GetValues()
            If vr.Length > 0 Then
                ' Only the first row's first column is read; any further rows are ignored.
                Return vr(0, 0)
            End If
            Return ""
        Catch ex As ArgumentException
            Throw New ALLALIOTableNotDefinedException(ThisVaultShareName.TABLE)
        Catch ex As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(ThisVaultShareName.TABLE)
        End Try
    End Function
End Module
