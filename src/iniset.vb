''' <summary>
''' Reads and writes TimeData.db, an INI-style text file of [section] lines, each followed by its
''' key=value lines. Section and key names are matched without regard to case.
''' </summary>
Module iniset
    ''' <summary>
    ''' "readpart" gives the key's value in the section, or value when there is none; "write" sets
    ''' key=value in the section, making the file and the section where missing; "delall" removes the
    ''' whole section; write and delall give True.
    ''' </summary>
    Function inifile(ByVal mode As String, ByVal file As String, ByVal section As String, ByVal key As String, ByVal value As String) As Object
        Dim lines As New List(Of String)
        If IO.File.Exists(file) Then lines.AddRange(IO.File.ReadAllLines(file))
        ' first is the section's own line and last its last key line; found is the key's line.
        Dim first As Integer = -1, last As Integer = -1, found As Integer = -1
        For i As Integer = 0 To lines.Count - 1
            Dim line As String = lines(i).Trim()
            If line.StartsWith("[") Then
                If first >= 0 Then Exit For
                If String.Equals(line.Trim("["c, "]"c), section, StringComparison.OrdinalIgnoreCase) Then first = i
            ElseIf first >= 0 Then
                last = i
                If found < 0 AndAlso line.Contains("=") AndAlso String.Equals(line.Split("="c)(0).Trim(), key, StringComparison.OrdinalIgnoreCase) Then found = i
            End If
        Next
        Select Case mode
            Case "readpart"
                If found < 0 Then Return value
                Return lines(found).Substring(lines(found).IndexOf("=") + 1).Trim()
            Case "write"
                If found >= 0 Then
                    lines(found) = key & "=" & value
                ElseIf first >= 0 Then
                    lines.Insert(Math.Max(first, last) + 1, key & "=" & value)
                Else
                    lines.Add("[" & section & "]")
                    lines.Add(key & "=" & value)
                End If
            Case "delall"
                If first < 0 Then Return True
                lines.RemoveRange(first, Math.Max(first, last) - first + 1)
        End Select
        IO.File.WriteAllLines(file, lines)
        Return True
    End Function
End Module
