''' <summary>
''' Trace log of the briefcase hooks: written to ALLALIO.log in the temp folder once enabled.
''' </summary>
Module Logger

    Private _enabled As Boolean = False

    Public Sub EnableLog()
        _enabled = True
    End Sub

    Public Sub Write(ByVal text As String)
        If Not _enabled Then Exit Sub
        Try
            System.IO.File.AppendAllText(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "ALLALIO.log"), _
                                         String.Format("{0:s} {1}{2}", DateTime.Now, text, vbCrLf))
        Catch ex As System.IO.IOException
        End Try
    End Sub

End Module
