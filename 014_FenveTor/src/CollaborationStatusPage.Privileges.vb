Partial Class CollaborationStatusPage

    ''' <summary>
    ''' True when the current user holds the vault privilege
    ''' </summary>
    Private Function HasPrivilege(ByVal privilege As String) As Boolean
        Return modGlobals.HasPrivilege(Me.ExtensionHost, privilege)
    End Function

End Class
