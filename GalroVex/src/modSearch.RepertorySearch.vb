' Runs a full-text search of the repertory indexes for the text in sSearch and fills
' fDRAVIRIO.TreeView5 with the books and chapters that have hits. The method first builds one
' light-gray node per repertory book. It then prepares the query: noise-word removal, an added
' ss/ß variant line, an optional leading chapter word, and synonym, stem or suffix expansion. Each
' query line is then searched in every file of two index families, the AthSearchIndex2 family and
' the AthSearchIndex32 family, and each hit is collected as an SLU record in the shared srchLookup
' list, with its chapter code in srchitvalue. User rubric files, "not" exclusions and rubrics from
' sym00038.bin are then merged in, and chapter child nodes are added under the books. With every
' index call the order is fixed: set the current file, search, read results with the
' GetNextSearchResult call, then free the result before the next search.
Option Compare Text

Imports System.Data.OleDb
Imports System.IO
Imports GalroVex.ClsCompare

Partial Module modSearch

    ''' <summary>
    ''' sSearch may hold several query lines separated by CR or CRLF. srchHit is set only when the
    ''' method runs to its normal end. On cancel, or when a one-word query meets bRepFC, the method
    ''' leaves early and srchHit keeps the value the caller passed in.
    ''' </summary>
    Public Sub SearchRep(ByVal sSearch As String, ByRef srchHit As Boolean)
        Dim nBk As Integer
        Dim nCh As Integer
        Dim nSc As Integer
        ' sx is a scratch record that is refilled for every hit before it is added to srchLookup,
        ' srdelvalue or dsymp, or compared against them.
        Dim sx As SLU
        Dim nGrads As Long
        Dim x As Integer
        Dim nDelCount As Integer
        Dim y As Integer
        Dim nCurPos As Integer
        Dim nFile As Integer
        Dim nflc As Integer
        Dim nHit As Integer
        Dim nIgnore As Integer
        Dim nItem As Integer
        Dim bskip As Boolean
        Dim sl As String
        ' rnode(0) holds the book node currently being built or found, and rnode(1) holds the
        ' chapter node added under it.
        Dim rnode(2) As TreeNode
        Dim sSearchstring() As String
        Dim asSearch() As String
        Dim nFileNum As Integer
        Dim anFiles() As String
        Dim bMarked As Boolean
        Dim nRemedy As Integer
        Dim asSymp() As Symptom

        Dim dt As DataTable
        Dim dv As DataView
        Dim dFilter As DataView
        ' asHit holds the chapter codes that already have a node. Codes are added in ascending
        ' order because srchitvalue is sorted first, so BinarySearch on asHit stays valid.
        Dim asHit As New ArrayList
        ' ncnt is a stage counter that rises from 1 to 7 as the search advances. It is shown in
        ' the error box, so the number tells which stage the failure followed.
        Dim ncnt As Integer = 0

        Try
            Cursor.Current = Cursors.WaitCursor
            dFilter = Nothing
            ' sl keeps the trimmed query as typed, before commas, noise words, the chapter word
            ' and the ss/ß line are changed. The stem and suffix pass later splits sl again, so it
            ' expands only the user's own words.
            sSearch = Trim(sSearch)
            sl = sSearch

            ' Clears all results of the previous search: SrchSymp becomes one initialized element,
            ' asFList one empty slot, the tree has no nodes and srchLookup is empty.
            ReDim SrchSymp(0)

            SrchSymp(0).Initialize()
            ReDim asFList(0)
            fDRAVIRIO.TreeView5.BeginUpdate()
            fDRAVIRIO.TreeView5.Nodes.Clear()
            fDRAVIRIO.TreeView5.EndUpdate()

            srchLookup.Clear()

            ' These three buttons stay disabled while the search runs. The Finally block
            ' re-enables them on every exit path.
            fSrch.Command11.Enabled = False
            fSrch.Command12.Enabled = False
            fSrch.Command13.Enabled = False

            ' The Chapters table is sorted by Chapter Code so that dv.Find(code) can map a hit's
            ' chapter code to its row when chapter nodes are built at the end. dv is kept open
            ' until then.
            OledbCommand1 = New OleDbCommand("SELECT * FROM Chapters;", OledbConnection1)
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            dt = New DataTable
            OledbDataAdapter1.Fill(dt)
            dv = New DataView(dt)
            dv.Sort = "[Chapter Code]"

            ' Only books of type Repertory are kept, ordered by their display order. This is the
            ' order used when no custom book list applies.
            OledbCommand1 = New OleDbCommand("SELECT [Book Code], [Book Name], [Book Screen Display Order], RepDongleType, [Book Type] FROM Books;", OledbConnection1)
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            Dim dtb As New DataTable
            OledbDataAdapter1.Fill(dtb)
            Dim dvb As New DataView(dtb)
            dvb.RowFilter = "[Book Type]='Repertory'"
            dvb.Sort = "[Book Screen Display Order] ASC"

            Dim mPtr As RepData
            ' With bRepSearchByAll an "All" node comes first. Its Tag has -1 for book, chapter and
            ' display order, and it is drawn black at once. Book nodes start light gray and turn
            ' black only when a chapter with hits is attached.
            If bRepSearchByAll Then
                rnode(0) = fDRAVIRIO.TreeView5.Nodes.Add(GetLocalString("All"))
                mPtr.Bookcode = -1
                mPtr.ChapterCode = -1
                mPtr.BSDO = -1
                rnode(0).Tag = mPtr
                Try
                    rnode(0).ForeColor = Color.Black
                Catch ex As Exception
                End Try
            End If

            If dvb.Count > 0 Then
                ' Books follow display order when bRepOrder is set or asRepBook is empty.
                ' Otherwise they follow the order of the names in asRepBook. In both cases
                ' SearchRepDV decides, from the dongle type and the name, whether a book gets a
                ' node.
                If bRepOrder Or asRepBook.Count = 0 Then
                    For x = 0 To dvb.Count - 1
                        If SearchRepDV(dvb(x)("RepDongleType"), dvb(x)("Book Name")) Then
                            rnode(0) = fDRAVIRIO.TreeView5.Nodes.Add(dvb(x)("Book Name"))
                            mPtr.Bookcode = dvb(x)("Book Code")
                            mPtr.ChapterCode = -1
                            mPtr.BSDO = dvb(x)("Book Screen Display Order")
                            rnode(0).Tag = mPtr
                            Try
                                rnode(0).ForeColor = Color.LightGray
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Else
                    ' Re-sorting on Book Name lets dvb.Find look up a book by name. A DataView
                    ' finds rows by its current sort key.
                    dvb.Sort = "Book Name"
                    For x = 0 To asRepBook.Count - 1
                        ' Names listed in asRepExcl get no node, even when they appear in
                        ' asRepBook.
                        bskip = asRepExcl.IndexOf(asRepBook(x)) > -1
                        If Not bskip Then
                            ' Names in asRepBook with no matching repertory row return -1 and are
                            ' skipped without a message.
                            nflc = dvb.Find(asRepBook(x))
                            If nflc > -1 Then
                                If SearchRepDV(dvb(nflc)("RepDongleType"), dvb(nflc)("Book Name")) Then
                                    rnode(0) = fDRAVIRIO.TreeView5.Nodes.Add(dvb(nflc)("Book Name"))
                                    mPtr.Bookcode = dvb(nflc)("Book Code")
                                    mPtr.ChapterCode = -1
                                    mPtr.BSDO = dvb(nflc)("Book Screen Display Order")
                                    rnode(0).Tag = mPtr
                                    Try
                                        rnode(0).ForeColor = Color.LightGray
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            If Not IsNothing(dvb) Then dvb.Dispose()
            If Not IsNothing(dtb) Then dtb.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

            ' srchitvalue collects each chapter code that has at least one hit, once per code. At
            ' the end it decides which chapter nodes are created.
            Dim srchitvalue As New ArrayList
            ncnt += 1
            nDelCount = -1
            nCurPos = -1

            ' Every user*.1 and user*.2 file is deleted from both index folders before the index
            ' lists are loaded. A missing folder throws and is reported by the outer Catch.
            For Each sFile In Directory.GetFiles(sAppPath & "Index\", "user*.1")
                IO.File.Delete(sFile)
            Next
            For Each sFile In Directory.GetFiles(sAppPath & "Index\", "user*.2")
                IO.File.Delete(sFile)
            Next
            For Each sFile In Directory.GetFiles(sAppPath & "Index32\", "user*.1")
                IO.File.Delete(sFile)
            Next
            For Each sFile In Directory.GetFiles(sAppPath & "Index32\", "user*.2")
                IO.File.Delete(sFile)
            Next

            ' AthGetIndexFiles reads the list in RepIdx.csv and returns how many files it holds.
            ' The search loops then run nFile from -1 up to that count minus one, and
            ' AthSetCurrentIndexFile returns False for any number it cannot select.
            AthSetIndexFilePath(sAppPath & "Index\")
            nFileCount = AthGetIndexFiles(sAppPath & "RepIdx.csv")
            ' The same RepIdx.csv lines are read into anFiles, so anFiles(n) is treated as the
            ' entry for index file n. Substring checks on that entry mark user files below.
            nFileNum = FreeFile()
            ReDim anFiles(0)
            anFiles(0) = ""
            nDelCount = -1
            FileOpen(nFileNum, sAppPath & "RepIdx.csv", OpenMode.Input)
            Do Until EOF(nFileNum)
                nDelCount += 1
                ReDim Preserve anFiles(nDelCount)
                anFiles(nDelCount) = LineInput(nFileNum)
            Loop
            FileClose(nFileNum)

            AthSetIndexFilePath32(sAppPath & "Index32\")
            nFileCount2 = AthGetIndexFiles32(sAppPath & "RepIdx32.csv")

            ' Commas become spaces, so "head, pain" searches like "head  pain". Splitting on CR
            ' alone leaves an LF at the start of each later line of CRLF input. Those LFs are
            ' stripped before each line is searched.
            sSearch = sSearch.Replace(",", " ")
            sSearch = sSearch.Trim
            sSearchstring = sSearch.Split(vbCr)

            ' Noise words are looked up word by word in the split taken before removal. The list
            ' of lines is not rebuilt after each removal.
            If Not bNoNoiseSearch Then
                Dim anoise As New ArrayList
                LoadNoise(anoise)
                For nDelCount = 0 To sSearchstring.GetUpperBound(0)
                    asSearch = sSearchstring(nDelCount).Split(CType(" ", Char))
                    For x = 0 To asSearch.GetUpperBound(0)
                        If anoise.IndexOf(asSearch(x)) > -1 Then
                            ' The noise word goes, as a whole word, from the whole search text, not
                            ' just this line. The spaces left behind are tidied only where they
                            ' precede a line break.
                            sSearch = RemoveWholeWord(sSearch, asSearch(x))
                        End If
                    Next
                Next
                anoise.Clear()
            End If

            sSearch = sSearch.Replace(" " & vbCr, vbCr)

            ' Each line gets a spelling variant appended as extra lines. For example, "kiss"
            ' becomes "kiss" + CR + "kiß", so both spellings are searched. A two-line query
            ' becomes four lines. The check ignores case but the Replace does not.
            If sSearch.IndexOf("ss", StringComparison.OrdinalIgnoreCase) > -1 Then
                sSearch &= vbCr & sSearch.Replace("ss", "ß")
            ElseIf sSearch.IndexOf("ß", StringComparison.OrdinalIgnoreCase) > -1 Then
                sSearch &= vbCr & sSearch.Replace("ß", "ss")
            End If

            ' With bRepFC the first space-separated word is taken as a chapter name and kept in
            ' schapter. At the end, only chapters whose name matches it are shown.
            If bRepFC Then
                'Check for the format chapter
                schapter = sSearch.Split(CType(" ", Char))(0)
                ' When the whole text holds no space, there is no word left after the chapter
                ' name, so the method leaves at once. The tree keeps only its gray book nodes and
                ' the Finally block restores the buttons.
                If sSearch.Split(CType(" ", Char)).GetUpperBound(0) = 0 Then Exit Sub
                sSearch = sSearch.Substring(schapter.Length + 1)
            End If

            ncnt += 1

            ' Synonym expansion: LFs are turned into CRs before splitting, so CRLF input also
            ' gives empty lines, and those yield no words. Only words longer than 2 characters are
            ' looked up.
            If bSyn Then
                sSearchstring = sSearch.Replace(vbLf, vbCr).Split(CType(vbCr, Char))
                For nDelCount = 0 To sSearchstring.GetUpperBound(0)
                    For x = 0 To sSearchstring(nDelCount).Split(CType(" ", Char)).GetUpperBound(0)
                        If sSearchstring(nDelCount).Split(CType(" ", Char))(x).Length > 2 Then
                            Dim scompare As String = sSearchstring(nDelCount).Split(CType(" ", Char))(x).ToLower
                            ' FindExactXRef gives the position of the lowercase word in aCross, or
                            ' -1. The entry at that position is a comma-separated list of
                            ' synonyms.
                            nCurPos = FindExactXRef(scompare)
                            If nCurPos > -1 Then
                                Dim sz() As String = aCross(nCurPos).Split(CType(",", Char))
                                For y = 0 To sz.GetUpperBound(0)
                                    ' A synonym is added to sSearch through AddWordtoSearchstring
                                    ' once for each index file, in either family, that contains
                                    ' it. Synonyms found in no index are never added. Each search
                                    ' result is freed before the next search.
                                    For nFile = -1 To nFileCount - 1
                                        If AthSetCurrentIndexFile(nFile) Then
                                            If AthSearchIndex2(sz(y).ToLower, True) > 0 Then
                                                AddWordtoSearchstring(sSearch, sSearchstring(nDelCount).Split(CType(" ", Char))(x), sz(y).ToLower)
                                            End If
                                            AthFreeSearchResult()
                                        End If
                                    Next
                                    For nFile = -1 To nFileCount2 - 1
                                        If AthSetCurrentIndexFile32(nFile) Then
                                            If AthSearchIndex32(sz(y).ToLower, True) > 0 Then
                                                AddWordtoSearchstring(sSearch, sSearchstring(nDelCount).Split(CType(" ", Char))(x), sz(y).ToLower)
                                            End If
                                            AthFreeSearchResult32()
                                        End If
                                    Next
                                Next
                            End If
                        End If
                    Next
                Next
            End If

            ' The query is split again from the original text in sl. Words that earlier steps
            ' removed or added take no part in the stem or suffix pass, but its additions still go
            ' into sSearch.
            sSearchstring = sl.Replace(vbLf, vbCr).Split(CType(vbCr, Char))

            ' Stem mode: for each word longer than 2 characters, ä, ö and ü are folded to a, o and
            ' u and the word is lowercased. FindAthPartialarr then gives the first aAthIndex entry
            ' that starts with it.
            If bRepStem Then
                Dim scmp As String
                For nDelCount = 0 To sSearchstring.GetUpperBound(0)
                    asSearch = sSearchstring(nDelCount).Split(CType(" ", Char))
                    For x = 0 To asSearch.GetUpperBound(0)
                        If asSearch(x).Length > 2 Then
                            ' Folding lets a query such as "ubel" match an index entry "übel…".
                            ' The entry's prefix is folded the same way before it is compared.
                            scmp = asSearch(x).Replace("ä", "a").Replace("ö", "o").Replace("ü", "u").ToLower
                            Dim ns As Integer = scmp.Length
                            nIgnore = FindAthPartialarr(aAthIndex, scmp, 0)
                            If nIgnore > -1 Then
                                Dim ss As String
                                ' ss is the first ns characters of the index entry, or the whole
                                ' entry when it is shorter. This guard keeps Substring from
                                ' throwing on short entries. sWord keeps the unfolded prefix for
                                ' AddWordtoSearchstring.
                                If CStr(aAthIndex(nIgnore)).Length < ns Then ss = CStr(aAthIndex(nIgnore)) Else ss = CStr(aAthIndex(nIgnore)).Substring(0, ns)
                                Dim sWord As String = ss
                                ss = ss.Replace("ä", "a").Replace("ö", "o").Replace("ü", "u")
                                ' The walk goes on while the entry's folded prefix equals the
                                ' folded query word, or the entry itself starts with it. It relies
                                ' on matching entries being next to each other in aAthIndex.
                                ' Example: for "head" with entries "head", "headache", "heads",
                                ' "hear", the first three are searched and the walk stops at
                                ' "hear".
                                Do While ss.ToLower.IndexOf(scmp) >= 0 Or CStr(aAthIndex(nIgnore)).ToLower.IndexOf(scmp) = 0
                                    For nFile = -1 To nFileCount - 1
                                        If AthSetCurrentIndexFile(nFile) Then
                                            If AthSearchIndex2(CStr(aAthIndex(nIgnore)).ToLower, True) > 0 Then
                                                AddWordtoSearchstring(sSearch, asSearch(x).ToLower, CStr(aAthIndex(nIgnore)).ToLower, sWord)
                                            End If
                                            AthFreeSearchResult()
                                        End If
                                    Next
                                    For nFile = 0 To nFileCount2 - 1
                                        If AthSetCurrentIndexFile32(nFile) Then
                                            If AthSearchIndex32(CStr(aAthIndex(nIgnore)).ToLower, True) > 0 Then
                                                AddWordtoSearchstring(sSearch, asSearch(x).ToLower, CStr(aAthIndex(nIgnore)).ToLower, sWord)
                                            End If
                                            AthFreeSearchResult32()
                                        End If
                                    Next
                                    ' The walk ends at the first non-matching entry or at the end
                                    ' of aAthIndex, whichever comes first.
                                    nIgnore += 1
                                    If nIgnore >= aAthIndex.Count Then Exit Do
                                    If CStr(aAthIndex(nIgnore)).Length < ns Then ss = CStr(aAthIndex(nIgnore)) Else ss = CStr(aAthIndex(nIgnore)).Substring(0, ns)
                                    ss = ss.Replace("ä", "a").Replace("ö", "o").Replace("ü", "u")
                                Loop
                            End If
                        End If
                    Next
                Next
            Else
                ' Suffix mode: the folded word is replaced in asSearch itself, so
                ' AddWordtoSearchstring receives the folded form as the original word. Only the
                ' prefix of the first matching index entry is used.
                For nDelCount = 0 To sSearchstring.GetUpperBound(0)
                    asSearch = sSearchstring(nDelCount).Split(CType(" ", Char))
                    For x = 0 To asSearch.GetUpperBound(0)
                        If asSearch(x).Length > 2 Then
                            asSearch(x) = asSearch(x).Replace("ä", "a").Replace("ö", "o").Replace("ü", "u")
                            Dim ns As Integer = asSearch(x).Length
                            nIgnore = FindAthPartialarr(aAthIndex, asSearch(x), 0)
                            If nIgnore > -1 Then
                                Dim ss As String
                                If CStr(aAthIndex(nIgnore)).Length < ns Then ss = CStr(aAthIndex(nIgnore)) Else ss = CStr(aAthIndex(nIgnore)).Substring(0, ns)
                                ss = ss.Replace("ä", "a").Replace("ö", "o").Replace("ü", "u")
                                ' Three forms are probed in every index file of both families. For
                                ' example, "burn" tries "burning", "burned" and "burnes", and each
                                ' form found is added. Each probe's result is freed before the
                                ' next probe.
                                For nFile = -1 To nFileCount - 1
                                    If AthSetCurrentIndexFile(nFile) Then
                                        If AthSearchIndex2(ss & "ing", True) > 0 Then
                                            AddWordtoSearchstring(sSearch, asSearch(x), ss & "ing")
                                        End If
                                        AthFreeSearchResult()
                                        If AthSearchIndex2(ss & "ed", True) > 0 Then
                                            AddWordtoSearchstring(sSearch, asSearch(x), ss & "ed")
                                        End If
                                        AthFreeSearchResult()
                                        If AthSearchIndex2(ss & "es", True) > 0 Then
                                            AddWordtoSearchstring(sSearch, asSearch(x), ss & "es")
                                        End If
                                        AthFreeSearchResult()
                                    End If
                                Next
                                For nFile = 0 To nFileCount2 - 1
                                    If AthSetCurrentIndexFile32(nFile) Then
                                        If AthSearchIndex32(ss & "ing", True) > 0 Then
                                            AddWordtoSearchstring(sSearch, asSearch(x), ss & "ing")
                                        End If
                                        AthFreeSearchResult32()
                                        If AthSearchIndex32(ss & "ed", True) > 0 Then
                                            AddWordtoSearchstring(sSearch, asSearch(x), ss & "ed")
                                        End If
                                        AthFreeSearchResult32()
                                        If AthSearchIndex32(ss & "es", True) > 0 Then
                                            AddWordtoSearchstring(sSearch, asSearch(x), ss & "es")
                                        End If
                                        AthFreeSearchResult32()
                                    End If
                                Next
                            End If
                        End If
                    Next
                Next
            End If
            ' sRepSearchString is rebuilt with each distinct word of the expanded query, in
            ' first-seen order. Equality is exact, so "Head" and "head" are both kept. ValidRubric
            ' uses this list later to match user rubrics, and it is built before long words are
            ' cut.
            sRepSearchString.Clear()

            sSearchstring = sSearch.Split(vbCr)
            For x = 0 To sSearchstring.GetUpperBound(0)
                ' The leading character is dropped when the line holds an LF. The LF left by
                ' splitting CRLF on CR is expected to be that first character.
                If sSearchstring(x).IndexOf(ControlChars.Lf) > -1 Then sSearchstring(x) = sSearchstring(x).Substring(1)
                asSearch = sSearchstring(x).Split(CType(" ", Char))
                For nDelCount = 0 To asSearch.GetUpperBound(0)
                    If sRepSearchString.IndexOf(asSearch(nDelCount)) = -1 Then sRepSearchString.Add(asSearch(nDelCount))
                Next
            Next

            ' A word longer than 20 characters is replaced by its first 20 characters wherever it
            ' occurs in its line, before the line is passed to the index searches.
            For x = 0 To sSearchstring.GetUpperBound(0)
                asSearch = sSearchstring(x).Split(CType(" ", Char))
                For nDelCount = 0 To asSearch.GetUpperBound(0)
                    If asSearch(nDelCount).Length > 20 Then
                        sSearchstring(x) = sSearchstring(x).Replace(asSearch(nDelCount), asSearch(nDelCount).Substring(0, 20))
                    End If
                Next
            Next

            nDelCount = -1
            nCurPos = -1
            ' srdelvalue gathers every hit of lines that start with "not". These hits are removed
            ' from the results after all other sources are merged.
            Dim srdelvalue As New ArrayList

            ' cCR orders SLU records. srchLookup is sorted with it after each searched line, so
            ' the BinarySearch duplicate checks rely on that order.
            Dim cCR As New SLURepFinder
            ' nRemedy is the minimum remedy count a rubric must meet. With a family or kingdom
            ' filter it defaults to 1 and dFilter is built. Without a filter it defaults to 0,
            ' which turns the remedy check off entirely. The spin box value overrides the default
            ' only when ChkRem is checked.
            If fSrch.ChkFamilies.Checked Or fSrch.ChkKingdoms.Checked Then
                If fSrch.ChkRem.Checked Then
                    nRemedy = CInt(fSrch.NumericUpDown2.Value)
                Else
                    nRemedy = 1
                End If
                dFilter = GetDataFiltRS()
            Else
                If fSrch.ChkRem.Checked Then
                    nRemedy = CInt(fSrch.NumericUpDown2.Value)
                Else
                    nRemedy = 0
                End If
            End If

            ncnt += 1
            Dim lcnt As Long = 0
            ' An optional pre-count, set by the "Search Progress" setting. It totals the hits of
            ' each non-"not" line across the first index family only, to decide whether a progress
            ' bar is worth showing. It also strips the leading LFs from sSearchstring in place.
            If GetDefaultLng("Settings", "Search Progress", 0) <> 0 Then
                nFile = -1
                Do Until nFile > nFileCount
                    If AthSetCurrentIndexFile(nFile) Then
                        For y = 0 To sSearchstring.GetUpperBound(0)
                            If sSearchstring(y).IndexOf(ControlChars.Lf) >= 0 Then
                                sSearchstring(y) = sSearchstring(y).Substring(1)
                            End If
                            ' "not" is compared ignoring case, so "NOT" and "Not" also mark
                            ' exclusion lines. Such lines are left out of the count. A search that
                            ' throws is ignored and adds nothing.
                            If String.Compare(sSearchstring(y).Split(CType(" ", Char))(0), "not", True) <> 0 Then
                                sl = sSearchstring(y).Trim
                                Try
                                    lcnt += AthSearchIndex2(sl, True)
                                Catch ex As Exception
                                End Try
                            End If
                            AthFreeSearchResult()
                            ' The result is freed before this check, so leaving the outer loop
                            ' early leaves no result open.
                            If lcnt > 100000 Then Exit Do 'Don't bother looking for more than 100,000
                        Next
                    End If
                    nFile += 1
                Loop
            End If

            ' The progress bar appears only when the pre-count passed 100000. With the setting
            ' off, lcnt stays 0 and no bar is shown.
            Dim bProg As Boolean = lcnt > 100000

            ' The maximum is twice nFileCount because both index passes advance the same bar.
            If bProg Then
                fSrch.ProgressBar1.Value = 0
                fSrch.ProgressBar1.Maximum = nFileCount * 2
                ' The division is floating-point and the result is rounded into a Long. For
                ' example, nFileCount 120 gives 2.4, stored as 2, so the bar updates every second
                ' file. nFileCount 25 gives 0.5, which rounds to 0. The guard then sets it to 1,
                ' which also keeps the Mod below from dividing by zero.
                nGrads = nFileCount * 2 / 100
                If nGrads = 0 Then nGrads = 1
                fSrch.PnlProgress.Visible = True
                fSrch.ProgressBar1.Refresh()
            End If


            ' First index pass over the AthSearchIndex2 family. Each query line is searched in
            ' each selectable file, and every hit is filtered and merged into srchLookup.
            For nFile = -1 To nFileCount - 1
                If bProg Then
                    If nFile Mod nGrads = 0 Then
                        fSrch.UpdateProgress()
                        fSrch.ProgressBar1.Refresh()
                    End If
                End If
                If AthSetCurrentIndexFile(nFile) Then

                    ' File -1 has no line in anFiles, so it is never marked. Other files are
                    ' marked when their RepIdx.csv entry contains a separator followed by "User",
                    ' or "Mur", or "Lacs".
                    If nFile = -1 Then
                        bMarked = False
                    Else
                        bMarked = anFiles(nFile).IndexOf(IO.Path.DirectorySeparatorChar & "User") > -1 OrElse anFiles(nFile).IndexOf("Mur") > -1 OrElse anFiles(nFile).IndexOf("Lacs") > -1
                    End If

                    ' Sorting keeps ascending chapter codes, so the book-wide purge below can stop
                    ' at the first code whose code \ 100 is greater than the book code.
                    srchitvalue.Sort()

                    'Delete existing entries if it's a FC search
                    If bMarked Then
                        ' For "Mur" or "Lacs" entries, every existing result of one book is
                        ' dropped before this file is read. The file's own hits then replace that
                        ' book's hits.
                        If anFiles(nFile).IndexOf("Mur") > -1 Or anFiles(nFile).IndexOf("Lacs") > -1 Then
                            Try
                                ' "Lacs" is checked first, so an entry containing both names is
                                ' treated as book code 13.
                                If anFiles(nFile).IndexOf("Lacs") > -1 Then
                                    nBk = 13
                                ElseIf anFiles(nFile).IndexOf("Mur") > -1 Then
                                    nBk = 11
                                End If

                                nItem = 0
                                ' Scans srchLookup from the start and removes records with book
                                ' nBk. After a removal the index is stepped back, so the next
                                ' record is not skipped. The scan stops at the first record of a
                                ' later book, which assumes srchLookup is sorted by book.
                                Do Until srchLookup.Count <= 0
                                    Dim s1 As SLU = srchLookup.Item(nItem)
                                    If s1.nBk = nBk Then
                                        srchLookup.RemoveAt(nItem)
                                        nItem -= 1
                                    ElseIf s1.nBk > nBk Then
                                        Exit Do
                                    End If
                                    nItem += 1
                                    If nItem + 1 > srchLookup.Count Then Exit Do
                                Loop

                                nItem = 0
                                ' A chapter belongs to the book given by integer division by 100.
                                ' For example, chapter 1305 belongs to book 13, so with nBk = 13
                                ' it is removed and the scan stops at the first code of 1400 or
                                ' more.
                                Do Until srchitvalue.Count <= 0
                                    If (srchitvalue.Item(nItem) \ 100) = nBk Then
                                        srchitvalue.RemoveAt(nItem)
                                        nItem -= 1
                                    ElseIf (srchitvalue.Item(nItem) \ 100) > nBk Then
                                        Exit Do
                                    End If
                                    nItem += 1
                                    If nItem + 1 > srchitvalue.Count Then Exit Do
                                Loop

                            Catch ex As Exception
                                MessageBox.Show(ex.Message)
                            End Try
                            ' Clearing bMarked skips the per-chapter purge below for this file,
                            ' because the whole book has already been cleared.
                            bMarked = False
                        End If
                    End If

                    ' Each query line is searched in the current file. Lines starting with "not"
                    ' feed srdelvalue, and all other lines feed srchLookup.
                    For y = 0 To sSearchstring.GetUpperBound(0)
                        If sSearchstring(y).IndexOf(ControlChars.Lf) >= 0 Then sSearchstring(y) = sSearchstring(y).Substring(1)
                        If String.Compare(sSearchstring(y).Split(CType(" ", Char))(0), "not", True) = 0 Then
                            ' Substring(3) drops the three letters of "not". Trimming then removes
                            ' the space after them, so "not fever" searches "fever".
                            sl = sSearchstring(y).Substring(3).Trim
                            Try
                                x = AthSearchIndex2(sl, True)
                            Catch ex As Exception
                                MessageBox.Show(ex.Message)
                            End Try
                            If x > 0 Then
                                Try
                                    Do While AthGetNextSearchResult(nBk, nCh, nSc)
                                        With sx
                                            .sWord = ""
                                            .nBk = nBk
                                            .nCh = nCh
                                            .nSc = nSc
                                        End With
                                        srdelvalue.Add(sx)
                                    Loop
                                Catch ex As Exception
                                End Try
                            End If
                        Else
                            sl = sSearchstring(y).Trim
                            Try
                                x = AthSearchIndex2(sl, True)
                            Catch ex As Exception
                                MessageBox.Show(ex.Message)
                            End Try

                            ' Hits are merged only when the search reports at least one result.
                            If x > 0 Then
                                ' For a marked user file, every existing record with the same book
                                ' and chapter as one of this file's hits is removed, so the user
                                ' index's hits for that chapter replace the earlier ones. The scan
                                ' stops at the first record of a later book.
                                If nFile > -1 And bMarked Then
                                    Try
                                        Do While AthGetNextSearchResult(nBk, nCh, nSc)
                                            nItem = 0
                                            Do Until srchLookup.Count <= 0
                                                Dim s1 As SLU = srchLookup.Item(nItem)
                                                If s1.nBk = nBk And s1.nCh = nCh Then
                                                    srchLookup.RemoveAt(nItem)
                                                    nItem -= 1
                                                ElseIf s1.nBk > nBk Then
                                                    Exit Do
                                                End If
                                                nItem += 1
                                                If nItem + 1 > srchLookup.Count Then Exit Do
                                            Loop
                                        Loop
                                    Catch ex As SystemException
                                    Finally
                                        Try
                                            ' Reading the results used them up, so the line is
                                            ' searched again to read them once more in the merge
                                            ' loop below. bMarked is then cleared, so only the
                                            ' first line with hits in this file triggers the
                                            ' purge.
                                            x = AthSearchIndex2(sl, True)
                                        Catch ex As Exception
                                            MessageBox.Show(ex.Message)
                                        End Try
                                        bMarked = False
                                    End Try
                                End If
                                Try
                                    Do While AthGetNextSearchResult(nBk, nCh, nSc)
                                        With sx
                                            .sWord = ""
                                            .nBk = nBk
                                            .nCh = nCh
                                            .nSc = nSc
                                        End With

                                        ' BinarySearch returns a negative number when no equal
                                        ' record exists under cCR. Hits already in srchLookup are
                                        ' therefore skipped.
                                        If srchLookup.BinarySearch(sx, cCR) < 0 Then
                                            ' With a remedy threshold, the rubric fetched through
                                            ' GetRepertory(nSc + 1, nCh) must pass
                                            ' SearchDataFilter when a family or kingdom box is
                                            ' checked, or have at least nRemedy cross references
                                            ' otherwise. With no threshold, every hit is added
                                            ' except those with book code 28. Each kept hit adds
                                            ' its chapter code to srchitvalue once.
                                            If nRemedy > 0 Then
                                                If fSrch.ChkFamilies.Checked Or fSrch.ChkKingdoms.Checked Then
                                                    Dim mr As Symptom = GetRepertory(sx.nSc + 1, sx.nCh, False)
                                                    If SearchDataFilter(mr, dFilter, nRemedy) Then
                                                        srchLookup.Add(sx)
                                                        If srchitvalue.IndexOf(nCh) = -1 Then srchitvalue.Add(nCh)
                                                    End If
                                                Else
                                                    If GetRepertory(sx.nSc + 1, sx.nCh, False).lCrossRef >= nRemedy Then
                                                        srchLookup.Add(sx)
                                                        If srchitvalue.IndexOf(nCh) = -1 Then srchitvalue.Add(nCh)
                                                    End If
                                                End If
                                            ElseIf sx.nBk = 28 Then
                                            Else
                                                srchLookup.Add(sx)
                                                If srchitvalue.IndexOf(nCh) = -1 Then srchitvalue.Add(nCh)
                                            End If
                                        End If
                                    Loop
                                Catch ex As Exception
                                End Try
                                ' Sorting after each line keeps BinarySearch valid for the next
                                ' line's duplicate checks and for the purge scans that rely on
                                ' book order.
                                srchLookup.Sort(cCR)
                            End If

                        End If
                        ' The result is freed after every line, including "not" lines and lines
                        ' with no hits, before the next search.
                        AthFreeSearchResult()

                        ' A cancel leaves at once. The book nodes stay gray and srchHit is not
                        ' set, while the Finally block still restores the buttons and the cursor.
                        If fSrch.bCancel Then
                            Exit Sub
                        End If
                    Next
                End If
            Next

            ' nDelCount was set to -1 before the first pass and not used since, so anFiles is
            ' refilled from index 0. It ends holding exactly the lines of RepIdx32.csv.
            nFileNum = FreeFile()
            FileOpen(nFileNum, sAppPath & "RepIdx32.csv", OpenMode.Input)
            Do Until EOF(nFileNum)
                nDelCount += 1
                ReDim Preserve anFiles(nDelCount)
                anFiles(nDelCount) = LineInput(nFileNum)
            Loop
            FileClose(nFileNum)
            ' Second pass, over the AthSearchIndex32 family. It runs for each line read from
            ' RepIdx32.csv and shares nGrads with the first pass for progress updates.
            For nFile = 0 To anFiles.GetUpperBound(0)
                If bProg Then
                    If nFile Mod nGrads = 0 Then
                        fSrch.UpdateProgress()
                        fSrch.ProgressBar1.Refresh()
                    End If
                End If
                If AthSetCurrentIndexFile32(nFile) Then
                    If nFile = -1 Then
                        bMarked = False
                    Else
                        ' In this pass a file is marked by "User" or "Mur" only. No book-wide
                        ' purge is done, so marking triggers only the per-chapter replacement.
                        bMarked = anFiles(nFile).IndexOf(IO.Path.DirectorySeparatorChar & "User") > -1 OrElse anFiles(nFile).IndexOf("Mur") > -1
                    End If
                    For y = 0 To sSearchstring.GetUpperBound(0)
                        If sSearchstring(y).IndexOf(ControlChars.Lf) >= 0 Then sSearchstring(y) = sSearchstring(y).Substring(1)
                        If String.Compare(sSearchstring(y).Split(CType(" ", Char))(0), "not", True) = 0 Then
                            sl = sSearchstring(y).Substring(3).Trim
                            Try
                                x = AthSearchIndex32(sl, True)
                            Catch ex As Exception
                                MessageBox.Show(ex.Message)
                            End Try
                            If x > 0 Then
                                Try
                                    Do While AthGetNextSearchResult32(nBk, nCh, nSc)
                                        With sx
                                            .sWord = ""
                                            .nBk = nBk
                                            .nCh = nCh
                                            .nSc = nSc
                                        End With
                                        srdelvalue.Add(sx)
                                    Loop
                                Catch ex As Exception
                                End Try
                            End If
                        Else
                            sl = sSearchstring(y).Trim
                            Try
                                x = AthSearchIndex32(sl, True)
                            Catch ex As Exception
                                MessageBox.Show(ex.Message)
                            End Try
                            If x > 0 Then
                                If nFile > -1 And bMarked Then
                                    Try
                                        Do While AthGetNextSearchResult32(nBk, nCh, nSc)
                                            nItem = 0
                                            Do Until srchLookup.Count <= 0
                                                Dim s1 As SLU = srchLookup.Item(nItem)
                                                If s1.nBk = nBk And s1.nCh = nCh Then
                                                    srchLookup.RemoveAt(nItem)
                                                    nItem -= 1
                                                ElseIf s1.nBk > nBk Then
                                                    Exit Do
                                                End If
                                                nItem += 1
                                                If nItem + 1 > srchLookup.Count Then Exit Do
                                            Loop
                                        Loop
                                    Catch ex As SystemException
                                    Finally
                                        Try
                                            x = AthSearchIndex32(sl, True)
                                        Catch ex As Exception
                                            MessageBox.Show(ex.Message)
                                        End Try
                                        bMarked = False
                                    End Try
                                End If
                                Try
                                    Do While AthGetNextSearchResult32(nBk, nCh, nSc)
                                        ' The merge rules match the first pass, except that hits
                                        ' with book code 28 are not dropped when no remedy
                                        ' threshold applies.
                                        If nFile > -1 Then
                                            With sx
                                                .sWord = ""
                                                .nBk = nBk
                                                .nCh = nCh
                                                .nSc = nSc
                                            End With
                                            If srchLookup.BinarySearch(sx, cCR) < 0 Then
                                                If nRemedy > 0 Then
                                                    If fSrch.ChkFamilies.Checked Or fSrch.ChkKingdoms.Checked Then
                                                        Dim mr As Symptom = GetRepertory(sx.nSc + 1, sx.nCh, False)
                                                        If SearchDataFilter(mr, dFilter, nRemedy) Then
                                                            srchLookup.Add(sx)
                                                            If srchitvalue.IndexOf(nCh) = -1 Then srchitvalue.Add(nCh)
                                                        End If
                                                    Else
                                                        If GetRepertory(sx.nSc + 1, sx.nCh, False).lCrossRef >= nRemedy Then
                                                            srchLookup.Add(sx)
                                                            If srchitvalue.IndexOf(nCh) = -1 Then srchitvalue.Add(nCh)
                                                        End If
                                                    End If
                                                Else
                                                    srchLookup.Add(sx)
                                                    If srchitvalue.IndexOf(nCh) = -1 Then srchitvalue.Add(nCh)
                                                End If
                                            End If
                                        End If
                                    Loop
                                Catch ex As Exception
                                End Try
                                ' Sorting after each line again keeps the BinarySearch checks
                                ' valid for the next line.
                                srchLookup.Sort(cCR)
                            End If
                        End If
                        AthFreeSearchResult32()

                        If fSrch.bCancel Then
                            Exit Sub
                        End If
                    Next
                End If
            Next

            SortSrchLookup()

            Dim allfiles() As String
            Dim up As Integer
            ' User rubrics: each UserSym*.bin file in the User folder is read with UserRepReader,
            ' and each symptom that ValidRubric accepts is added as a hit. Any error in one file
            ' skips that file without a message.
            If IO.Directory.Exists(sAppPath & "User" & IO.Path.DirectorySeparatorChar) Then
                allfiles = IO.Directory.GetFiles(sAppPath & "User" & IO.Path.DirectorySeparatorChar, "UserSym*.bin")
                up = 0
                Dim snew As New List(Of Symptom)
                ' snewctr is the number of space-separated words in the first query line, at least
                ' 1. It is passed to ValidRubric together with the word list in sRepSearchString.
                Dim snewctr As Integer = sSearch.Split(CType(vbCr, Char))(0).Split(CType(" ", Char)).GetLength(0)
                If snewctr < 1 Then snewctr = 1
                For Each s1 In allfiles
                    Try
                        ' The five characters after "UserSym" must form a number. The existence
                        ' check then rebuilds the name with five zero-padded digits, so a file
                        ' such as "UserSym7.bin" fails to parse and is skipped.
                        up = Convert.ToInt32(s1.Substring(s1.IndexOf("UserSym", StringComparison.CurrentCulture) + 7, 5))
                        If IO.File.Exists(sAppPath & "User" & IO.Path.DirectorySeparatorChar & "UserSym" & up.ToString("00000") & ".bin") Then
                            snew = New List(Of Symptom)
                            UserRepReader(up, snew)
                            For Each snu As Symptom In snew
                                If ValidRubric(snu, sRepSearchString, snewctr) Then
                                    With sx
                                        .sWord = ""
                                        ' lOrdRef packs the book, chapter and section numbers into
                                        ' one value. For example, 1305000042 gives book
                                        ' Int(13.05000042) = 13, chapter 1305000042 \ 1000000 =
                                        ' 1305, and section 1305000042 Mod 100000 = 42.
                                        .nBk = Int(snu.lOrdRef / 100000000)
                                        .nCh = Int(snu.lOrdRef \ 1000000)
                                        .nSc = snu.lOrdRef Mod 100000
                                        .nUserAdd = snu.lOrdRefAdd
                                    End With
                                    ' Contains compares the whole record, including nUserAdd.
                                    ' srchLookup is sorted once after all files are read.
                                    If Not srchLookup.Contains(sx) Then
                                        srchLookup.Add(sx)
                                        If srchitvalue.IndexOf(sx.nCh) = -1 Then
                                            srchitvalue.Add(sx.nCh)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Catch
                    End Try
                Next
                ' The sort restores cCR order after the unsorted user additions.
                srchLookup.Sort(cCR)
            End If

            ncnt += 1

            ' Exclusions are applied after the user rubrics are merged, so user rubrics can be
            ' excluded too. Matching uses IndexOf, which needs every field of the record to be
            ' equal.
            If srdelvalue.Count > 0 Then
                ' When there are more exclusions than hits, each hit is looked up in srdelvalue.
                ' Otherwise each exclusion is looked up in srchLookup. Either way, the number of
                ' linear lookups is bounded by the smaller list.
                If srdelvalue.Count > srchLookup.Count Then
                    x = 0
                    Do While srchLookup.Count > 0
                        nDelCount = srdelvalue.IndexOf(srchLookup.Item(x))
                        If nDelCount > -1 Then
                            srchLookup.RemoveAt(x)
                            x -= 1
                        End If
                        x += 1
                        If x + 1 > srchLookup.Count Then Exit Do
                    Loop
                Else
                    ' Each exclusion removes at most one matching record in this branch.
                    For x = 0 To srdelvalue.Count - 1
                        nDelCount = srchLookup.IndexOf(srdelvalue.Item(x))
                        If nDelCount > -1 Then
                            srchLookup.RemoveAt(nDelCount)
                        End If
                    Next
                End If
                ' srchitvalue is rebuilt from the hits that remain, so a chapter whose hits were
                ' all excluded gets no node.
                srchitvalue.Clear()
                nCurPos = -1
                For x = 0 To srchLookup.Count - 1
                    If srchitvalue.IndexOf(CType(srchLookup.Item(x), SLU).nCh) = -1 Then
                        srchitvalue.Add(CType(srchLookup.Item(x), SLU).nCh)
                    End If
                Next
            End If
            ncnt += 1

            ' Chapters are joined to Books by book name and sorted by chapter code. Each hit's
            ' book code can then be corrected from the book that owns its chapter.
            OledbCommand1 = New OleDbCommand("SELECT * FROM Chapters INNER JOIN Books on Books.[Book Name]=Chapters.[Book Name];", OledbConnection1)
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            dt = New DataTable
            OledbDataAdapter1.Fill(dt)
            Dim dv1 As New DataView(dt)
            dv1.Sort = "[Chapter Code]"

            ' A hit whose chapter is not in the join keeps its book code.
            For x = 0 To srchLookup.Count - 1
                sx = srchLookup.Item(x)
                nDelCount = dv1.Find(sx.nCh)
                If nDelCount > -1 Then
                    ' The changed record is written back into the list by index, so the correction
                    ' is stored there.
                    If sx.nBk <> dv1.Item(nDelCount)("Book Code") Then
                        sx.nBk = dv1.Item(nDelCount)("Book Code")
                        srchLookup.Item(x) = sx
                    End If
                End If
            Next
            ncnt += 1

            ' When Data\sym00038.bin exists, its rubrics are matched by plain text. The threshold
            ' defaults to 1 and only matters through SearchDataFilter.
            If File.Exists(sAppPath & "Data\sym00038.bin") Then
                If fSrch.ChkRem.Checked Then
                    nRemedy = CInt(fSrch.NumericUpDown2.Value)
                Else
                    nRemedy = 1
                End If

                ' RepReader fills asSymp with the rubrics of file 38. dFilter is rebuilt here
                ' before the filter checks.
                ReDim asSymp(0)
                RepReader(38, asSymp, True)
                dFilter = GetDataFiltRS()
                Dim dsymp As New ArrayList
                For y = 0 To sSearchstring.GetUpperBound(0)
                    sl = sSearchstring(y).Trim().ToLower()
                    For x = 0 To asSymp.GetUpperBound(0)
                        If Not IsNothing(asSymp(x).strRubric) Then
                            Dim scompare As String
                            ' Rubric text is cut at its first NUL character, when there is one,
                            ' before it is matched.
                            If InStr(asSymp(x).strRubric, Chr(0)) > 0 Then
                                scompare = asSymp(x).strRubric.Substring(0, asSymp(x).strRubric.IndexOf(Chr(0))).ToLower()
                            Else
                                scompare = asSymp(x).strRubric.ToLower
                            End If
                            ' n1 starts at -1 and rises for each word of the line found anywhere
                            ' in the rubric. For example, "head pain" has upper bound 1 and
                            ' matches when both words occur, even inside longer words such as
                            ' "painful".
                            Dim n1 As Integer = -1
                            For nCurPos = 0 To sl.Split(CType(" ", Char)).GetUpperBound(0)
                                If scompare.IndexOf(sl.Split(CType(" ", Char))(nCurPos)) > -1 Then
                                    n1 += 1
                                End If
                            Next
                            ' A match becomes a hit with book 0, chapter 38 and section x, its
                            ' index in asSymp. With a family or kingdom filter it must also pass
                            ' SearchDataFilter.
                            If n1 = sl.Split(CType(" ", Char)).GetUpperBound(0) Then
                                If fSrch.ChkFamilies.Checked Or fSrch.ChkKingdoms.Checked Then
                                    If SearchDataFilter(asSymp(x), dFilter, nRemedy) Then
                                        With sx
                                            .sWord = ""
                                            .nBk = 0
                                            .nCh = 38
                                            .nSc = x
                                        End With
                                        ' dsymp is sorted after each add, so BinarySearch stays
                                        ' valid and each rubric is kept once even when several
                                        ' lines match it.
                                        If dsymp.BinarySearch(sx, cCR) < 0 Then
                                            dsymp.Add(sx)
                                            dsymp.Sort(cCR)
                                        End If
                                        If srchitvalue.IndexOf(38) = -1 Then srchitvalue.Add(38)
                                    End If
                                Else
                                    With sx
                                        .sWord = ""
                                        .nBk = 0
                                        .nCh = 38
                                        .nSc = x
                                    End With
                                    If dsymp.BinarySearch(sx, cCR) < 0 Then
                                        dsymp.Add(sx)
                                        dsymp.Sort(cCR)
                                    End If
                                    If srchitvalue.IndexOf(38) = -1 Then srchitvalue.Add(38)
                                End If
                            End If
                        End If
                    Next x
                Next y
                dFilter.Dispose()
                ' The results of file 38 join srchLookup only after the exclusions, so a "not"
                ' line does not remove them.
                srchLookup.AddRange(dsymp)
                SortSrchLookup()
            End If
            ncnt += 1

            With fDRAVIRIO.TreeView5
                ' Each distinct chapter code with hits is looked up in ascending order to add a
                ' chapter node under its book node.
                If srchitvalue.Count > 0 Then
                    srchitvalue.Sort()
                    For x = 0 To srchitvalue.Count - 1
                        nflc = dv.Find(srchitvalue.Item(x))
                        ' With bRepFC, a chapter whose name in the sChapterName column does not
                        ' equal schapter, ignoring case, is dropped.
                        If nflc > -1 And bRepFC Then
                            If String.Compare(NulltoBlank(dv.Item(nflc)(sChapterName)), schapter, True) <> 0 Then
                                nflc = -1
                            End If
                        End If

                        If nflc > -1 Then
                            ' Chapters of a book whose name contains "Sherr Qrep" get no node, and
                            ' the book is not turned black.
                            If dv.Item(nflc)("Book Name").ToString.Contains("Sherr Qrep") Then
                            Else
                                ' TVFindvalue looks up the book node by name. A chapter whose book
                                ' has no node, because it was excluded or failed SearchRepDV, is
                                ' not shown.
                                rnode(0) = TVFindvalue(fDRAVIRIO.TreeView5, dv.Item(nflc)("Book Name"), "BookName")
                                If Not IsNothing(rnode(0)) Then
                                    ' The book turns black once it has a chapter with hits. When
                                    ' the chapter name is null, the book still turns black but no
                                    ' child node is added.
                                    nHit = asHit.BinarySearch(srchitvalue.Item(x))
                                    If nHit < 0 Then
                                        asHit.Add(srchitvalue.Item(x))

                                        Try
                                            rnode(0).ForeColor = Color.Black
                                        Catch ex As Exception
                                        End Try

                                        ' The chapter node's Tag copies the book code and display
                                        ' order from its book node and adds the chapter's own
                                        ' code, for use when the node is clicked.
                                        If Not IsDBNull(dv.Item(nflc)(sChapterName)) Then
                                            rnode(1) = rnode(0).Nodes.Add(dv.Item(nflc)(sChapterName))
                                            mPtr.Bookcode = CType(rnode(0).Tag, RepData).Bookcode
                                            mPtr.ChapterCode = dv.Item(nflc)("Chapter Code")
                                            mPtr.BSDO = CType(rnode(0).Tag, RepData).BSDO
                                            rnode(1).Tag = mPtr
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                .Refresh()

                ' With the "All" node first, it has no chapter children, so the first result is
                ' highlighted instead. Otherwise the first chapter of the first book with hits is
                ' selected and its click handler is called directly to show the rubrics.
                If .GetNodeCount(False) > 0 Then
                    .SelectedNode = If(.Nodes.Cast(Of System.Windows.Forms.TreeNode)().FirstOrDefault(Function(b) Not bRepSearchByAll AndAlso b.GetNodeCount(False) > 0), .Nodes.Item(0))
                    .Refresh()
                    If .SelectedNode.GetNodeCount(False) > 0 Then
                        .SelectedNode = .SelectedNode.FirstNode
                        fDRAVIRIO.Treeview5_ItemClick(fDRAVIRIO.TreeView5, New System.Windows.Forms.TreeViewEventArgs(.SelectedNode))
                    Else
                        If bRepSearchByAll Then
                            If SrchSymp.GetUpperBound(0) >= 0 Then SrchSymp(0).bHighlight = True
                        End If
                    End If
                End If
            End With
            ' srchHit counts every remaining hit, including hits in chapters that got no node,
            ' such as chapters dropped by the bRepFC name check.
            srchHit = srchLookup.Count > 0

            If Not IsNothing(dv) Then dv.Dispose()
            If Not IsNothing(dt) Then dt.Dispose()
            If bProg Then fSrch.PnlProgress.Visible = False
        Catch ex As Exception
            ' The number after the message is ncnt. For example, 3 means the failure came during
            ' the index passes or while the user rubrics were read.
            MsgBox(ex.Message & vbCrLf & ncnt.ToString, MsgBoxStyle.OkOnly, "Search Repertories")
        Finally
            ' The buttons and the cursor are restored on every exit, including the early Exit Sub
            ' paths.
            fSrch.Command11.Enabled = True
            fSrch.Command12.Enabled = True
            fSrch.Command13.Enabled = True
            Cursor.Current = Cursors.Arrow
        End Try
    End Sub

End Module
