Imports System.Text
Module modPassword
    ''' <summary>
    ''' XORs each character code with &amp;HAA, so applying it twice restores the original text.
    ''' Empty input returns empty.
    ''' </summary>
    Private Function EncodeDecode(ByVal src As String) As String
        Dim lngLen As Integer, dst As StringBuilder, i As Integer, c As Char
        lngLen = Len(src)
        Dim rvalue As String
        If lngLen > 0 Then
            dst = New StringBuilder(src)
            For i = 1 To lngLen
                c = src.Chars(i - 1)
                dst(i - 1) = ChrW(AscW(c) Xor &HAA)
            Next i
            rvalue = dst.ToString
        Else
            rvalue = ""
        End If
        Return rvalue
    End Function

    ''' <summary>
    ''' A string starting with an underscore is returned unchanged; any other string is encoded.
    ''' </summary>
    Function EncodedPassword(ByVal PlainTextPassword As String) As String
        If PlainTextPassword.StartsWith("_") Then
            Return PlainTextPassword
        Else
            Return EncodeDecode(PlainTextPassword)
        End If
    End Function

    ''' <summary>
    ''' Strips all leading underscores without decoding. Other input is decoded by the same XOR.
    ''' </summary>
    Function PlainTextPassword(ByVal EncodedPassword As String) As String
        If EncodedPassword.StartsWith("_") Then
            Return EncodedPassword.TrimStart("_"c)
        Else
            Return EncodeDecode(EncodedPassword)
        End If
    End Function

End Module
