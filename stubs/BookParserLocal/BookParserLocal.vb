' Stand-in for BookParserLocal.exe, the indexer that ReIndexMyNotes (modMain.ThemingAndLayout.vb) runs over My
' Notes when the program ends:
'   BookParserLocal addpath -p "<notes folder>" -i <name> -o "<index folder>" -a "<list file>"
' It indexes the .rtf notes in the notes folder (not in its subfolders: ReIndexMyNotes copies those
' up first), numbered from 1 in the order of their names, and writes what the program reads back:
' the list file, "number,file name" a line (the MM search, modSearch.MateriaMedicaSearch.vb); <name>.ix1, the word
' list (word, hit count, first hit line, as LoadPrimaryMMInd reads it); and <name>.ix2, the hits,
' "word<TAB>book<TAB>chapter<TAB>section<TAB>paragraph<TAB>sentence<TAB>word" a line with the
' note's number as the book and each note its chapter 1, as stubs/IndexSearch.vb searches them.
' A note's text is its rich text less the RTF control words and groups.
Imports System.Text
Imports System.Text.RegularExpressions

Public Module BookParserLocal

    Function Main(ByVal args() As String) As Integer
        Dim opt As New Dictionary(Of String, String)
        For i As Integer = 1 To args.Length - 2 Step 2
            opt(args(i)) = args(i + 1).Trim(""""c).Replace("\"c, Path.DirectorySeparatorChar)
        Next
        If args.Length = 0 OrElse args(0) <> "addpath" OrElse Not {"-p", "-i", "-o", "-a"}.All(AddressOf opt.ContainsKey) Then
            Console.Error.WriteLine("BookParserLocal addpath -p <folder> -i <name> -o <index folder> -a <list file>")
            Return 1
        End If
        Dim notes() As String = Directory.GetFiles(opt("-p"), "*.rtf").OrderBy(Function(f) Path.GetFileName(f), StringComparer.OrdinalIgnoreCase).ToArray()
        Dim list As New List(Of String)
        Dim hits As New List(Of Tuple(Of String, Integer()))
        For n As Integer = 1 To notes.Length
            list.Add(n & "," & Path.GetFileName(notes(n - 1)))
            Dim para As Integer = 0
            For Each sLine As String In PlainText(File.ReadAllText(notes(n - 1), Encoding.Default)).Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
                If sLine.Trim.Length = 0 Then Continue For
                para += 1
                Dim sent As Integer = 0
                For Each sentence As String In Regex.Split(sLine, "(?<=[.!?;])\s+")
                    Dim words = Regex.Matches(sentence, "[\p{L}\p{N}'-]+").Cast(Of Match)().Select(Function(m) m.Value.ToLowerInvariant()).ToList()
                    If words.Count = 0 Then Continue For
                    sent += 1
                    For w As Integer = 0 To words.Count - 1
                        hits.Add(Tuple.Create(words(w), {n, 1, 0, para, sent, w + 1}))
                    Next
                Next
            Next
        Next
        Directory.CreateDirectory(opt("-o"))
        File.WriteAllLines(opt("-a"), list)
        WriteIndex(Path.Combine(opt("-o"), opt("-i")), hits)
        Return 0
    End Function

    ''' <summary>
    ''' The index files sIndex.ix1 and sIndex.ix2 of the hits (word, then book, chapter, section,
    ''' paragraph, sentence, word), as described above; the sample data's generator writes the
    ''' books' indexes with it too.
    ''' </summary>
    Public Sub WriteIndex(ByVal sIndex As String, ByVal hits As List(Of Tuple(Of String, Integer())))
        Dim sorted = hits.OrderBy(Function(h) h.Item1, StringComparer.Ordinal).ToList()
        File.WriteAllLines(sIndex & ".ix2", sorted.Select(Function(h) h.Item1 & vbTab & String.Join(vbTab, h.Item2)), New UTF8Encoding(False))
        Using w As New BinaryWriter(File.Create(sIndex & ".ix1"), Encoding.GetEncoding(1252))
            Dim nLine As Integer = 0
            For Each g In sorted.GroupBy(Function(h) h.Item1)
                w.Write(g.Key)
                w.Write(g.Count())
                w.Write(nLine)
                nLine += g.Count()
            Next
        End Using
    End Sub

    ''' <summary>The text of a rich text file: its groups of fonts, colours and the like, control words and braces dropped.</summary>
    Private Function PlainText(ByVal s As String) As String
        If Not s.StartsWith("{\rtf") Then Return s
        s = Regex.Replace(s, "\{\\(\*|fonttbl|colortbl|stylesheet|info)[^{}]*(\{[^{}]*\}[^{}]*)*\}", "")
        s = Regex.Replace(s, "\\(par|line)\b ?", vbLf)
        s = Regex.Replace(s, "\\'([0-9a-fA-F]{2})", Function(m) Encoding.GetEncoding(1252).GetString({Convert.ToByte(m.Groups(1).Value, 16)}))
        s = Regex.Replace(s, "\\[a-zA-Z]+-?\d* ?", "")
        Return s.Replace("{", "").Replace("}", "").Replace("\\", "\")
    End Function
End Module
