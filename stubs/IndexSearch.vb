' Stand-in for the native word-index search libraries that modDeclare declared: IndexSearch.dll
' (the materia medica books: SetIndexFilePath, AddIndex, ContainsIndex, SetActiveIndex,
' SearchIndexRemoveDuplicatesMem, GetNextSearchResult, FreeSearchResult) and IndexSearch2DLL.dll /
' IndexSearch32DLL.dll (the repertory rubrics, two sets of index files: the Ath* and Ath*32
' calls). Only the members the program calls are here. They search the plain text hit lists that
' lie beside the program's word lists (see "Sample data" in the README):
'  - a repertory index is a word list (Index\ATHIDX1Ordered for the base index -1, or a file named
'    on a line of RepIdx.csv / RepIdx32.csv) and, under the same name with its last "1" made "2"
'    (ATHIDX2Ordered, Practical.2), the hits: one line per word in a rubric,
'    "word<TAB>book code<TAB>chapter code<TAB>rubric number" (rubric numbers from 0 in the chapter
'    file);
'  - a book index is Index\<prefix>.ix1 (the word list) and Index\<prefix>.ix2, the hits: one line
'    per word of the book, "word<TAB>book code<TAB>chapter<TAB>section<TAB>paragraph<TAB>sentence
'    <TAB>word", chapters numbered from 1 in the order of Books\<prefix>.nma, the rest from 1 with
'    section 0 the chapter's text before its first section.
' Words match without regard to case; a word ending in "*" matches every word it starts.
Imports System.IO
Imports System.Text

Friend Module IndexSearch

    ''' <summary>One word of an index: where it stands.</summary>
    Private Class Hit
        Public Word As String
        Public Pos() As Integer
    End Class

    ''' <summary>The hits of one index file, by word.</summary>
    Private Class WordIndex
        Public ReadOnly Words As New Dictionary(Of String, List(Of Hit))(StringComparer.OrdinalIgnoreCase)

        Public Shared Function Load(ByVal sFile As String, ByVal nFields As Integer) As WordIndex
            Dim ix As New WordIndex
            For Each sLine As String In File.ReadAllLines(sFile, Encoding.UTF8)
                If sLine.Length = 0 OrElse sLine.StartsWith("#") Then Continue For
                Dim parts() As String = sLine.Split(ControlChars.Tab)
                If parts.Length < nFields + 1 Then Continue For
                Dim h As New Hit With {.Word = parts(0).Trim.ToLowerInvariant()}
                ReDim h.Pos(nFields - 1)
                For i As Integer = 0 To nFields - 1
                    h.Pos(i) = CInt(parts(i + 1))
                Next
                If Not ix.Words.ContainsKey(h.Word) Then ix.Words(h.Word) = New List(Of Hit)
                ix.Words(h.Word).Add(h)
            Next
            Return ix
        End Function

        ''' <summary>Every hit of a search word; "word*" takes every word that starts so.</summary>
        Public Function Find(ByVal sWord As String) As List(Of Hit)
            Dim res As New List(Of Hit)
            sWord = sWord.Trim.ToLowerInvariant()
            If sWord.EndsWith("*") Then
                Dim sStart As String = sWord.TrimEnd("*"c)
                If sStart.Length = 0 Then Return res
                For Each kv As KeyValuePair(Of String, List(Of Hit)) In Words
                    If kv.Key.StartsWith(sStart, StringComparison.OrdinalIgnoreCase) Then res.AddRange(kv.Value)
                Next
            ElseIf Words.ContainsKey(sWord) Then
                res.AddRange(Words(sWord))
            End If
            Return res
        End Function
    End Class

    ''' <summary>The words of a search string, as the index holds them.</summary>
    Private Function SearchWords(ByVal sSearch As String) As String()
        If sSearch Is Nothing Then Return New String() {}
        Return sSearch.Replace(ControlChars.Cr, " ").Replace(ControlChars.Lf, " ").Replace(ControlChars.Tab, " ").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>A file of hits, read once.</summary>
    Private ReadOnly cache As New Dictionary(Of String, WordIndex)(StringComparer.OrdinalIgnoreCase)

    Private Function LoadCached(ByVal sFile As String, ByVal nFields As Integer) As WordIndex
        SyncLock cache
            Dim key As String = sFile & "|" & File.GetLastWriteTimeUtc(sFile).Ticks
            Dim ix As WordIndex = Nothing
            If Not cache.TryGetValue(key, ix) Then
                ix = WordIndex.Load(sFile, nFields)
                cache(key) = ix
            End If
            Return ix
        End SyncLock
    End Function

#Region "Repertory rubrics (IndexSearch2DLL and IndexSearch32DLL)"

    ''' <summary>One set of repertory index files and the result of its last search.</summary>
    Private Class RubricIndexSet
        Public Folder As String = ""
        Public Files As New List(Of String)
        Public Current As WordIndex
        Public Results As New List(Of Integer())
        Public NextResult As Integer

        Public Sub SetFolder(ByVal sPath As String)
            Folder = If(sPath, "")
            Files.Clear()
            Current = Nothing
            Free()
        End Sub

        ''' <summary>Reads the list of index files: one a line, relative to the list's folder.</summary>
        Public Function ReadList(ByVal sCsv As String) As Integer
            Files.Clear()
            If sCsv Is Nothing OrElse Not File.Exists(sCsv) Then Return 0
            Dim sBase As String = Path.GetDirectoryName(Path.GetFullPath(sCsv.Replace("\", Path.DirectorySeparatorChar)))
            For Each sLine As String In File.ReadAllLines(sCsv)
                Dim s As String = sLine.Split(","c)(0).Trim
                If s.Length = 0 Then Continue For
                s = s.Replace("\", Path.DirectorySeparatorChar)
                Files.Add(If(Path.IsPathRooted(s), s, Path.Combine(sBase, s)))
            Next
            Return Files.Count
        End Function

        ''' <summary>Index -1 is the folder's base index, 0 on the files of the list.</summary>
        Public Function SetCurrent(ByVal n As Integer) As Boolean
            Current = Nothing
            Free()
            Dim sWords As String
            If n = -1 Then
                sWords = Folder & "ATHIDX1Ordered"
            ElseIf n >= 0 AndAlso n < Files.Count Then
                sWords = Files(n)
            Else
                Return False
            End If
            Dim sHits As String = HitsFile(sWords)
            If sHits Is Nothing OrElse Not File.Exists(sHits) Then Return False
            Current = LoadCached(sHits, 3)
            Return True
        End Function

        ''' <summary>Rubrics (book, chapter, rubric) that hold every word of the search.</summary>
        Public Function Search(ByVal sSearch As String, ByVal bSameLine As Boolean) As Integer
            Free()
            If Current Is Nothing Then Return 0
            Dim words() As String = SearchWords(sSearch)
            If words.Length = 0 Then Return 0
            Dim found As HashSet(Of String) = Nothing
            Dim first As New Dictionary(Of String, Integer())
            For Each w As String In words
                Dim keys As New HashSet(Of String)
                For Each h As Hit In Current.Find(w)
                    Dim key As String = If(bSameLine, h.Pos(0) & "," & h.Pos(1) & "," & h.Pos(2), h.Pos(0) & "," & h.Pos(1))
                    keys.Add(key)
                    If found Is Nothing AndAlso Not first.ContainsKey(key) Then first(key) = h.Pos
                Next
                If found Is Nothing Then found = keys Else found.IntersectWith(keys)
                If found.Count = 0 Then Return 0
            Next
            For Each key As String In first.Keys
                If found.Contains(key) Then Results.Add(first(key))
            Next
            Results.Sort(AddressOf ComparePlaces)
            Return Results.Count
        End Function

        Public Function GetNext(ByRef nbook As Integer, ByRef nchap As Integer, ByRef nline As Integer) As Boolean
            If NextResult >= Results.Count Then Return False
            Dim p() As Integer = Results(NextResult)
            NextResult += 1
            nbook = p(0)
            nchap = p(1)
            nline = p(2)
            Return True
        End Function

        Public Sub Free()
            Results.Clear()
            NextResult = 0
        End Sub
    End Class

    ''' <summary>The hits beside a word list: its file name with the last "1" made "2".</summary>
    Private Function HitsFile(ByVal sWords As String) As String
        Dim sDir As String = Path.GetDirectoryName(sWords.Replace("\", Path.DirectorySeparatorChar))
        Dim sName As String = Path.GetFileName(sWords.Replace("\", Path.DirectorySeparatorChar))
        Dim n As Integer = sName.LastIndexOf("1"c)
        If n < 0 Then Return Nothing
        Return Path.Combine(sDir, sName.Substring(0, n) & "2" & sName.Substring(n + 1))
    End Function

    Private ReadOnly athSet As New RubricIndexSet
    Private ReadOnly athSet32 As New RubricIndexSet

    Public Sub AthSetIndexFilePath(ByVal spath As String)
        athSet.SetFolder(spath)
    End Sub

    Public Function AthGetIndexFiles(ByVal searchstring As String) As Integer
        Return athSet.ReadList(searchstring)
    End Function

    Public Function AthSetCurrentIndexFile(ByVal nNum As Integer) As Boolean
        Return athSet.SetCurrent(nNum)
    End Function

    Public Function AthSearchIndex2(ByVal searchstring As String, ByVal bSameLine As Boolean) As Integer
        Return athSet.Search(searchstring, bSameLine)
    End Function

    Public Function AthGetNextSearchResult(ByRef nbook As Integer, ByRef nchap As Integer, ByRef nline As Integer) As Boolean
        Return athSet.GetNext(nbook, nchap, nline)
    End Function

    Public Sub AthFreeSearchResult()
        athSet.Free()
    End Sub

    Public Sub AthSetIndexFilePath32(ByVal spath As String)
        athSet32.SetFolder(spath)
    End Sub

    Public Function AthGetIndexFiles32(ByVal searchstring As String) As Integer
        Return athSet32.ReadList(searchstring)
    End Function

    Public Function AthSetCurrentIndexFile32(ByVal nNum As Integer) As Boolean
        Return athSet32.SetCurrent(nNum)
    End Function

    Public Function AthSearchIndex32(ByVal searchstring As String, ByVal bSameLine As Boolean) As Integer
        Return athSet32.Search(searchstring, bSameLine)
    End Function

    Public Function AthGetNextSearchResult32(ByRef nbook As Integer, ByRef nchap As Integer, ByRef nline As Integer) As Boolean
        Return athSet32.GetNext(nbook, nchap, nline)
    End Function

    Public Sub AthFreeSearchResult32()
        athSet32.Free()
    End Sub

#End Region

#Region "Books (IndexSearch)"

    Private sBookIndexPath As String = ""
    Private ReadOnly bookIndices As New Dictionary(Of String, WordIndex)(StringComparer.OrdinalIgnoreCase)
    Private activeIndex As WordIndex
    Private ReadOnly bookResults As New List(Of Integer())
    Private nNextBookResult As Integer

    Public Function SetIndexFilePath(ByVal path As String) As Integer
        sBookIndexPath = If(path, "")
        Return 1
    End Function

    ''' <summary>Loads the book index sprefix (sprefix.ix2 in spath).</summary>
    Public Sub AddIndex(ByVal spath As String, ByVal sprefix As String)
        Dim sFile As String = (If(spath, sBookIndexPath) & sprefix & ".ix2").Replace("\", Path.DirectorySeparatorChar)
        If Not File.Exists(sFile) Then Throw New FileNotFoundException("No index " & sprefix, sFile)
        SyncLock bookIndices
            bookIndices(sprefix) = WordIndex.Load(sFile, 6)
        End SyncLock
    End Sub

    Public Function ContainsIndex(ByVal sprefix As String) As Boolean
        SyncLock bookIndices
            Return sprefix IsNot Nothing AndAlso bookIndices.ContainsKey(sprefix)
        End SyncLock
    End Function

    Public Function SetActiveIndex(ByVal sprefix As String) As Boolean
        SyncLock bookIndices
            If sprefix Is Nothing OrElse Not bookIndices.ContainsKey(sprefix) Then
                activeIndex = Nothing
                Return False
            End If
            activeIndex = bookIndices(sprefix)
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' Places in the active book index where every word of the search stands together, one per
    ''' place: in one sentence (bSameSent; with nWordDist above 0 the words must follow each other
    ''' in the order given, a whole phrase), in one paragraph (bSamePara; with nWordDist above 0 each
    ''' word at most nWordDist words before or after the one before it, in one sentence), in one
    ''' section (bSameSect), or else in one chapter. A place is given by the position of its first
    ''' word; the number of places is returned.
    ''' </summary>
    Public Function SearchIndexRemoveDuplicatesMem(ByVal searchstring As String, ByVal bSameSect As Boolean, ByVal bSamePara As Boolean, ByVal bSameSent As Boolean, ByVal nWordDist As Integer) As Integer
        FreeSearchResult()
        If activeIndex Is Nothing Then Return 0
        Dim words() As String = SearchWords(searchstring)
        If words.Length = 0 Then Return 0
        ' the unit that the words must share: book and chapter, then section, paragraph, sentence
        Dim nUnit As Integer = 2
        If bSameSect Then nUnit = 3
        If bSamePara Then nUnit = 4
        If bSameSent Then nUnit = 5
        Dim byUnit As New List(Of Dictionary(Of String, List(Of Integer())))
        For Each w As String In words
            Dim d As New Dictionary(Of String, List(Of Integer()))
            For Each h As Hit In activeIndex.Find(w)
                Dim key As String = String.Join(",", h.Pos.Take(nUnit))
                If Not d.ContainsKey(key) Then d(key) = New List(Of Integer())
                d(key).Add(h.Pos)
            Next
            For Each l As List(Of Integer()) In d.Values
                l.Sort(AddressOf ComparePlaces)
            Next
            byUnit.Add(d)
        Next
        For Each key As String In byUnit(0).Keys
            If Not byUnit.All(Function(d) d.ContainsKey(key)) Then Continue For
            Dim place() As Integer = Nothing
            If nWordDist > 0 AndAlso (bSameSent OrElse bSamePara) AndAlso words.Length > 1 Then
                For Each start As Integer() In byUnit(0)(key)
                    Dim prev As Integer() = start
                    Dim ok As Boolean = True
                    For i As Integer = 1 To words.Length - 1
                        Dim p0 As Integer() = prev
                        Dim nextPos As Integer() = byUnit(i)(key).Where(Function(p) InReach(p0, p, If(bSameSent, 0, nWordDist))).OrderBy(Function(p) Math.Abs(p(5) - p0(5))).FirstOrDefault()
                        If nextPos Is Nothing Then
                            ok = False
                            Exit For
                        End If
                        prev = nextPos
                    Next
                    If ok Then
                        place = start
                        Exit For
                    End If
                Next
            Else
                place = byUnit(0)(key).First()
            End If
            If place IsNot Nothing Then bookResults.Add(place)
        Next
        bookResults.Sort(AddressOf ComparePlaces)
        Return bookResults.Count
    End Function

    ''' <summary>Orders places by book, chapter, section, paragraph, sentence and word.</summary>
    Private Function ComparePlaces(ByVal a() As Integer, ByVal b() As Integer) As Integer
        For i As Integer = 0 To Math.Min(a.Length, b.Length) - 1
            If a(i) <> b(i) Then Return a(i).CompareTo(b(i))
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Whether word b follows word a: in the same sentence, right after it (nDist 0), or at most
    ''' nDist words before or after it.
    ''' </summary>
    Private Function InReach(ByVal a() As Integer, ByVal b() As Integer, ByVal nDist As Integer) As Boolean
        If a(4) <> b(4) Then Return False
        Dim d As Integer = b(5) - a(5)
        Return If(nDist = 0, d = 1, d <> 0 AndAlso Math.Abs(d) <= nDist)
    End Function

    Public Function GetNextSearchResult(ByRef book As Integer, ByRef chap As Integer, ByRef sect As Integer, ByRef para As Integer, ByRef sent As Integer, ByRef word As Integer) As Boolean
        If nNextBookResult >= bookResults.Count Then Return False
        Dim p() As Integer = bookResults(nNextBookResult)
        nNextBookResult += 1
        book = p(0)
        chap = p(1)
        sect = p(2)
        para = p(3)
        sent = p(4)
        word = p(5)
        Return True
    End Function

    Public Sub FreeSearchResult()
        bookResults.Clear()
        nNextBookResult = 0
    End Sub

#End Region

End Module
