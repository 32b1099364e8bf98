' Stand-in for the Windows INI calls of kernel32 (GetPrivateProfileString and
' WritePrivateProfileString) that modDeclare declared. They read and write the INI file as Windows
' does: sections and keys matched whatever their case, values trimmed and unquoted, the default
' when a key is missing, at most nSize - 1 characters returned, the file written in code page 1252.
Imports System.IO
Imports System.Text

Friend Module Kernel32

    Private ReadOnly iniEncoding As Encoding = Encoding.GetEncoding(1252)

    Private Function ReadIniLines(ByVal lpFileName As String) As List(Of String)
        If lpFileName Is Nothing OrElse Not File.Exists(lpFileName) Then Return New List(Of String)
        Return File.ReadAllLines(lpFileName, iniEncoding).ToList()
    End Function

    ''' <summary>The index of the section's header line, or -1.</summary>
    Private Function FindSection(ByVal lines As List(Of String), ByVal sSection As String) As Integer
        For i As Integer = 0 To lines.Count - 1
            Dim s As String = lines(i).Trim()
            If s.StartsWith("[") AndAlso s.EndsWith("]") AndAlso String.Compare(s.Substring(1, s.Length - 2).Trim(), sSection.Trim(), True) = 0 Then Return i
        Next
        Return -1
    End Function

    ''' <summary>The index of the key's line in the section that starts after line nSection, or -1.</summary>
    Private Function FindKey(ByVal lines As List(Of String), ByVal nSection As Integer, ByVal sKey As String) As Integer
        For i As Integer = nSection + 1 To lines.Count - 1
            Dim s As String = lines(i).Trim()
            If s.StartsWith("[") Then Exit For
            Dim n As Integer = s.IndexOf("="c)
            If n > 0 AndAlso String.Compare(s.Substring(0, n).Trim(), sKey.Trim(), True) = 0 Then Return i
        Next
        Return -1
    End Function

    Public Function GetPrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByRef lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim lines As List(Of String) = ReadIniLines(lpFileName)
        Dim sValue As String = If(lpDefault, "").TrimEnd()
        Dim nSection As Integer = FindSection(lines, lpApplicationName)
        If nSection > -1 Then
            Dim nKey As Integer = FindKey(lines, nSection, lpKeyName)
            If nKey > -1 Then
                sValue = lines(nKey).Substring(lines(nKey).IndexOf("="c) + 1).Trim()
                If sValue.Length > 1 AndAlso (sValue.StartsWith("""") AndAlso sValue.EndsWith("""") OrElse sValue.StartsWith("'") AndAlso sValue.EndsWith("'")) Then sValue = sValue.Substring(1, sValue.Length - 2)
            End If
        End If
        If nSize <= 0 Then Return 0
        If sValue.Length > nSize - 1 Then sValue = sValue.Substring(0, nSize - 1)
        lpReturnedString = sValue & ChrW(0) & If(lpReturnedString Is Nothing OrElse lpReturnedString.Length <= sValue.Length + 1, "", lpReturnedString.Substring(sValue.Length + 1))
        Return sValue.Length
    End Function

    ''' <summary>Sets a key, adding its section or the file as needed; 0 when the file can't be written.</summary>
    Public Function WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        Try
            Dim lines As List(Of String) = ReadIniLines(lpFileName)
            Dim nSection As Integer = FindSection(lines, lpApplicationName)
            If nSection = -1 Then
                lines.Add("[" & lpApplicationName & "]")
                nSection = lines.Count - 1
            End If
            Dim sLine As String = lpKeyName & "=" & lpString
            Dim nKey As Integer = FindKey(lines, nSection, lpKeyName)
            If nKey > -1 Then
                lines(nKey) = sLine
            Else
                Dim nEnd As Integer = nSection + 1
                Do While nEnd < lines.Count AndAlso Not lines(nEnd).Trim().StartsWith("[")
                    nEnd += 1
                Loop
                Do While nEnd > nSection + 1 AndAlso lines(nEnd - 1).Trim().Length = 0
                    nEnd -= 1
                Loop
                lines.Insert(nEnd, sLine)
            End If
            File.WriteAllLines(lpFileName, lines, iniEncoding)
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function
End Module
