Imports FenveTor.InnoCielo.Meridian
Imports FenveTor.InnoCielo.Meridian.Extensions
Module modProperties

    ''' <summary>
    ''' Sorts a semicolon list case-insensitively. The appended semicolon leaves an empty last
    ''' element, which is excluded from the sort so the join restores the trailing delimiter: "b;a"
    ''' gives "a;b;". With fewer than two entries the input comes back unchanged, so "a" keeps no
    ''' semicolon.
    ''' </summary>
    Public Function SortDelimitedString(ByVal s1 As String) As String
        Dim sz_tmp() As String
        SortDelimitedString = s1
        If s1.Length = 0 Then
            SortDelimitedString = ""
        Else
            If Right(s1, 1) <> ";" Then
                s1 = s1 + ";"
            End If
            sz_tmp = Split(s1, ";", , CompareMethod.Text)
            If sz_tmp.Length > 1 Then
                If UBound(sz_tmp) > 1 Then
                    Array.Sort(sz_tmp, 0, sz_tmp.Length - 1, New System.Collections.CaseInsensitiveComparer())
                    SortDelimitedString = Join(sz_tmp, ";")
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Nothing and DBNull become an empty string. Other values are converted to String on
    ''' assignment.
    ''' </summary>
    Public Function WithNull(ByVal v As Object) As String
        If v Is Nothing Then
            WithNull = ""
        Else
            If IsDBNull(v) Then
                WithNull = ""
            Else
                WithNull = v
            End If
        End If
    End Function

    ''' <summary>
    ''' Nothing and DBNull become False. Other values are converted to Boolean on assignment.
    ''' </summary>
    Public Function BooleanWithNull(ByVal v As Object) As Boolean
        If v Is Nothing Then
            BooleanWithNull = 0
        Else
            If IsDBNull(v) Then
                BooleanWithNull = 0
            Else
                BooleanWithNull = v
            End If
        End If
    End Function

    ''' <summary>
    ''' Wrapping the list in semicolons makes only whole entries match, ignoring case. Searching for
    ''' B finds it in "A;B" but not in "A;BC", and an empty list gives False.
    ''' </summary>
    Public Function ThereIsInTheListOfShares(ByVal ListOfShares As String, ByVal SingleShare As String) As Boolean
        If ListOfShares.Length > 0 Then
            If Not ListOfShares.StartsWith(";") Then ListOfShares = ";" & ListOfShares
            If Not ListOfShares.EndsWith(";") Then ListOfShares = ListOfShares & ";"
            Dim p = ListOfShares.IndexOf(";" & SingleShare & ";", StringComparison.OrdinalIgnoreCase)
            ThereIsInTheListOfShares = p >= 0
        Else
            ThereIsInTheListOfShares = False
        End If
    End Function

    ''' <summary>
    ''' Removes the entry ignoring case and drops any leading semicolon but keeps the trailing one:
    ''' "A;B;C" minus "b" gives "A;C;". An empty list is returned as is.
    ''' </summary>
    Public Function RemoveFromTheListOfShares(ByVal ListOfShares As String, ByVal SingleShare As String) As String
        If ListOfShares.Length > 0 Then
            If Not ListOfShares.StartsWith(";") Then ListOfShares = ";" & ListOfShares
            If Not ListOfShares.EndsWith(";") Then ListOfShares = ListOfShares & ";"
            ListOfShares = Replace(ListOfShares, ";" & SingleShare & ";", ";", , , CompareMethod.Text)
            RemoveFromTheListOfShares = ListOfShares.TrimStart(";"c)
        Else
            RemoveFromTheListOfShares = ListOfShares
        End If
    End Function


    ''' <summary>
    ''' Appends only when the entry is absent, ignoring case. The result has no leading semicolon
    ''' and always ends with one, so an empty list plus "X" gives "X;".
    ''' </summary>
    Public Function AppendToTheListOfShares(ByVal ListOfShares As String, ByVal SingleShare As String) As String
        If ListOfShares.Length > 0 Then
            If Not ListOfShares.StartsWith(";") Then ListOfShares = ";" & ListOfShares
            If Not ListOfShares.EndsWith(";") Then ListOfShares = ListOfShares & ";"
            Dim p = ListOfShares.IndexOf(";" & SingleShare & ";", StringComparison.OrdinalIgnoreCase)
            If p < 0 Then
                ListOfShares = ListOfShares & SingleShare & ";"
            End If
        Else
            ListOfShares = SingleShare & ";"
        End If
        Return ListOfShares.TrimStart(";"c)
    End Function

    ''' <summary>
    ''' Adds each non-empty s2 entry that s1 lacks, ignoring case, then sorts. For s1 "b" and s2
    ''' "A;b": s1 becomes "b;", A is appended to give "b;A;", b is skipped, and the sort returns
    ''' "A;b;".
    ''' </summary>
    Public Function MergeDelimitedStrings1(ByVal s1 As String, ByVal s2 As String) As String
        Dim i As Long, sz_tmp As Object
        If Len(s1) > 0 And Right(s1, 1) <> ";" Then s1 = s1 + ";"
        MergeDelimitedStrings1 = s1
        If Right(s2, 1) <> ";" Then s2 = s2 + ";"
        sz_tmp = Split(s2, ";", , CompareMethod.Text)
        If IsArray(sz_tmp) Then
            For i = 0 To UBound(sz_tmp)
                If Len(sz_tmp(i)) > 0 Then
                    ' The leading semicolon lets the first accumulated entry match as a whole
                    ' entry.
                    If InStr(1, ";" & MergeDelimitedStrings1, ";" & sz_tmp(i) & ";", CompareMethod.Text) = 0 Then
                        MergeDelimitedStrings1 = MergeDelimitedStrings1 & sz_tmp(i) & ";"
                    End If
                End If
            Next
        End If
        MergeDelimitedStrings1 = SortDelimitedString(MergeDelimitedStrings1)
    End Function

    Public Function IsDocument(ByVal designer As IBCExtensionHost) As Boolean
        Return TypeOf designer.CurrentObject Is Server.BCDocument
    End Function

End Module
