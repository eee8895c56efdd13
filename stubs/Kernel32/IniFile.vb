' Stand-in for kernel32's GetPrivateProfileStringA and WritePrivateProfileStringA, which are
' Windows-only: built off Windows (constant STUBS), General.IniFile's own code calls these instead.
' They read and write the ini file as text in the system ANSI code page, as the Windows calls do.
Namespace General
Partial Public Class IniFile

    ''' <summary>
    ''' Copies the value of keyName in [sectionName] (or lpDefault when either is missing) into
    ''' lpReturnedString, cut to nSize - 1 characters and ended by a null; returns its length.
    ''' </summary>
    Protected Shared Function GetPrivateProfileString(ByVal lpApplicationName As String, _
                                                      ByVal lpKeyName As String, _
                                                      ByVal lpDefault As String, _
                                                      ByRef lpReturnedString As String, _
                                                      ByVal nSize As Int32, _
                                                      ByVal lpFileName As String) As Int32
        Dim value As String = RTrim(lpDefault)
        Dim lines As List(Of String) = ReadLines(lpFileName)
        Dim idx As Integer = FindKey(lines, lpApplicationName, lpKeyName, FindSection(lines, lpApplicationName))
        If idx >= 0 Then
            value = lines(idx).Substring(lines(idx).IndexOf("=") + 1).Trim()
        End If
        If value.Length > nSize - 1 Then value = value.Substring(0, nSize - 1)
        lpReturnedString = value & vbNullChar
        Return value.Length
    End Function

    ''' <summary>
    ''' Sets keyName in [sectionName] to lpString, adding the section at the end of the file and
    ''' the key at the end of its section when they are missing; creates the file if needed.
    ''' </summary>
    Protected Shared Function WritePrivateProfileString(ByVal lpApplicationName As String, _
                                                        ByVal lpKeyName As String, _
                                                        ByVal lpString As String, _
                                                        ByVal lpFileName As String) As Int32
        Dim lines As List(Of String) = ReadLines(lpFileName)
        Dim section As Integer = FindSection(lines, lpApplicationName)
        Dim idx As Integer = FindKey(lines, lpApplicationName, lpKeyName, section)
        Dim entry As String = lpKeyName & "=" & lpString
        If idx >= 0 Then
            lines(idx) = entry
        ElseIf section < 0 Then
            lines.Add("[" & lpApplicationName & "]")
            lines.Add(entry)
        Else
            idx = section + 1
            Do While idx < lines.Count AndAlso Not lines(idx).Trim().StartsWith("[")
                idx += 1
            Loop
            Do While idx > section + 1 AndAlso lines(idx - 1).Trim() = ""
                idx -= 1
            Loop
            lines.Insert(idx, entry)
        End If
        IO.File.WriteAllLines(lpFileName, lines.ToArray(), System.Text.Encoding.Default)
        Return 1
    End Function

    Private Shared Function ReadLines(ByVal fileName As String) As List(Of String)
        If Not IO.File.Exists(fileName) Then Return New List(Of String)
        Return New List(Of String)(IO.File.ReadAllLines(fileName, System.Text.Encoding.Default))
    End Function

    ' Index of the line "[sectionName]" (case-insensitive), or -1.
    Private Shared Function FindSection(ByVal lines As List(Of String), ByVal sectionName As String) As Integer
        For i As Integer = 0 To lines.Count - 1
            If String.Compare(lines(i).Trim(), "[" & sectionName & "]", True) = 0 Then Return i
        Next
        Return -1
    End Function

    ' Index of the line "keyName=..." inside the section that starts at line section, or -1.
    Private Shared Function FindKey(ByVal lines As List(Of String), ByVal sectionName As String, ByVal keyName As String, ByVal section As Integer) As Integer
        If section < 0 Then Return -1
        For i As Integer = section + 1 To lines.Count - 1
            Dim line As String = lines(i).Trim()
            If line.StartsWith("[") Then Exit For
            Dim eq As Integer = line.IndexOf("=")
            If eq > 0 AndAlso String.Compare(line.Substring(0, eq).Trim(), keyName, True) = 0 Then Return i
        Next
        Return -1
    End Function
End Class
End Namespace
