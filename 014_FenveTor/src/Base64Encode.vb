' Encodes a string as Base64 from its ASCII bytes and rethrows any failure as a plain Exception
' that carries the original message.
Imports System.Text

Public Class Base64Encode
    Public Shared Function ToBase64(ByVal data As String) As String
        Try

            Dim binaryData As Byte() = New Byte(-1) {}
            Return Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(data))

        Catch ex As Exception
            Throw New Exception("Error in base64Encode " & ex.Message)
        End Try
    End Function

End Class
