''' <summary>
''' Converts values between .NET types and the text used for Kronodoc fields. ToKronodoc turns an
''' object into a string, and Parse turns a submitted string array back into a value according to a
''' KrTypeName field type.
''' </summary>
Module KDConvert
    Function ToKronodoc(ByVal value As Object) As String
        If value Is Nothing Then Return Nothing

        ToKronodoc = String.Empty

        Dim type = value.GetType()

        ' Types are matched exactly, so a subclass of a listed type falls through to ToString.
        ' Byte arrays are decoded as UTF-16 text.
        If GetType(Byte()).Equals(type) Then
            'Convert ti Unicode
            Dim arrbyte = CType(value, Byte())
            ToKronodoc = System.Text.Encoding.Unicode.GetString(arrbyte)

        ElseIf GetType(Boolean).Equals(type) Then
            'Convert to Yes/No
            ToKronodoc = If(CBool(value), "Yes", "No")

        ElseIf GetType(String).Equals(type) Then
            'Convert to Yes/No
            If String.Equals(CType(value, String), "true", StringComparison.CurrentCultureIgnoreCase) OrElse
                String.Equals(CType(value, String), "false", StringComparison.CurrentCultureIgnoreCase) Then
                ' True or false in any letter case maps to Yes or No, so "TRUE" gives Yes; any
                ' other string passes through unchanged.
                ToKronodoc = If(String.Equals(CType(value, String), "true", StringComparison.CurrentCultureIgnoreCase), "Yes", "No")
            Else
                ToKronodoc = CType(value, String)
            End If

        ElseIf GetType(Date).Equals(type) Then

            ' The time part is dropped, so a value at 15:30 on any day becomes just yyyy-MM-dd.
            ToKronodoc = Convert.ToDateTime(value).ToString("yyyy-MM-dd")

            'Warning! Screen date format is prone to be an issue in this point

        ElseIf GetType(Integer).Equals(type) Then
            ToKronodoc = If(TypeOf value Is Integer, value.ToString, "")

        Else
            ToKronodoc = value.ToString
        End If


    End Function

    Public Function Parse(ByVal values As String(), ByVal kronotype As String) As Object
        Dim result As Object = Nothing

        If values Is Nothing Then Return result

        If values.GetType.IsArray Then
            ' A single value is converted by field type, while an empty array or several values
            ' come back as the same array.
            Select Case values.Length
            Case 1
                Dim value As String = values(0)

                result = Nothing

                ' For RADIO only "yes", in any case, gives True; "no", an empty string or anything
                ' else gives False.
                If kronotype = "RADIO" Then
                    'Convert to Yes/No
                    result = If(String.Equals(value, "yes", StringComparison.CurrentCultureIgnoreCase), True, False)
                ElseIf kronotype = "DATE" Then
                    Try
                        ' The result is reformatted text rather than a Date, and it is parsed with
                        ' the current culture.
                        result = Convert.ToDateTime(value).ToString("yyyy-MM-dd")
                    Catch ex As FormatException
                        'Date with weird format, result stays Nothing
                    End Try
                Else
                    result = value.ToString
                End If
            Case Else
                result = values
            End Select
        End If

        Return result
    End Function


End Module

Class KrTypeName
    Public Const Text = "TEXT"
    Public Const Area = "AREA"
    Public Const [Date] As String = "DATE"
    Public Const Bool As String = "RADIO"
    Public Const Lookup As String = "POPUP"
    Public Const Calculated = "EVAL"
End Class
