' Stand-in for the native BookDecrypt.dll that modDeclare declared (only Decrypt is called). The
' books are plain text here (see "Sample data" in the README), so it decodes nothing: it copies the
' requested part of the file to the destination. A book is a text file in which a line "# name"
' starts a chapter (numbered from 1), a line "## name" a section (numbered from 1; section 0 is the
' chapter's text before its first section) and every other non-blank line is a paragraph (numbered
' from 1 within its section). -1 asks for all: Decrypt(src, dest, -1, -1, -1) copies the whole
' file, (src, dest, 3, -1, -1) chapter 3 with its heading, (src, dest, 3, 2, -1) its second section,
' (src, dest, 3, 2, 1) that section's first paragraph. It is part of modDeclare, where the
' declaration stood, because FrmSynergy calls it as modDeclare.Decrypt.
Imports System.IO
Imports System.Text

Partial Module modDeclare

    Public Function Decrypt(ByVal sSource As String, ByVal sDest As String, ByVal nChap As Integer, ByVal nSect As Integer, ByVal nPara As Integer) As Boolean
        Try
            If sSource Is Nothing OrElse sDest Is Nothing OrElse Not File.Exists(sSource) Then Return False
            If nChap < 0 Then
                File.Copy(sSource, sDest, True)
                Return True
            End If
            Dim part As New List(Of String)
            Dim chap As Integer = 0, sect As Integer = 0, para As Integer = 0
            For Each sLine As String In File.ReadAllLines(sSource, Encoding.UTF8)
                Dim s As String = sLine.TrimStart()
                If s.StartsWith("## ") OrElse s = "##" Then
                    sect += 1
                    para = 0
                    If chap = nChap AndAlso (nSect < 0 OrElse nSect = sect) AndAlso nPara < 0 Then part.Add(sLine)
                ElseIf s.StartsWith("# ") OrElse s = "#" Then
                    chap += 1
                    sect = 0
                    para = 0
                    If chap = nChap AndAlso nSect < 0 Then part.Add(sLine)
                ElseIf s.Length = 0 Then
                    If chap = nChap AndAlso (nSect < 0 OrElse nSect = sect) AndAlso nPara < 0 Then part.Add(sLine)
                Else
                    para += 1
                    If chap = nChap AndAlso (nSect < 0 OrElse nSect = sect) AndAlso (nPara < 0 OrElse nPara = para) Then part.Add(sLine)
                End If
            Next
            If part.Count = 0 Then Return False
            File.WriteAllLines(sDest, part, New UTF8Encoding(False))
            Return True
        Catch ex As IOException
            Return False
        Catch ex As UnauthorizedAccessException
            Return False
        End Try
    End Function

End Module
