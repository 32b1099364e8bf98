' Builds clipboard rubrics from repertory search hits, filters symptoms against a remedy view, and
' runs a remedy-property search that fills the TreeView5 tree. CopySearchRepBook reads the current
' hits in SrchSymp and asks the user for a rubric name and grade options. It then merges the
' remedies of the selected book, or of every book in the tree, and appends them as a new rubric to
' each target clipboard in the shared ClipData, ClipSymp and ClipRem arrays. SearchDataFilter
' counts how many of a symptom's remedies appear in a sorted DataView. SearchRx turns coded filter
' values into an OR row filter over the Remedies table and lists the matching abbreviations under
' one root node.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Text

Partial Module modSearch
    ''' <summary>
    ''' Adds one rubric per target clipboard. The incoming Index is overwritten by each target
    ''' clipboard number, so the caller gets back the last clipboard written. booSingleBook limits
    ''' the scan to the book of the selected TreeView5 node; otherwise every second-level node of
    ''' TreeView5 is scanned.
    ''' </summary>
    Public Sub CopySearchRepBook(ByRef Index As Short, ByRef booSingleBook As Boolean)
        Dim i, j, l, m, n As Integer
        Dim x As Short
        Dim y As Short
        Dim iSymp As Short
        Dim ClipIndex As Short
        ' ClipArr holds the merged remedy list. It is created once and not cleared between target
        ' clipboards, so each later clipboard starts from the list already built.
        Dim ClipArr As New ArrayList
        Dim rData As Drug
        Dim rDataPrev As Drug
        Dim fFound As Boolean
        Dim strRubric As String = ""
        Dim strTemp As String = ""
        Dim iBook As Short
        Dim frmRubric As New FrmCboRubric
        Dim AuthArr As ArrayList
        Dim iGrade As Integer
        Try
            ' Collects the rubric texts of hits from the selected chapter, joined by "/", to
            ' suggest a name; x counts them, and the name is prefilled only when there are three
            ' or fewer.
            For l = 0 To SrchSymp.GetUpperBound(0)
                If SrchSymp(l).lOrdRef \ 1000000 = CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData).ChapterCode Then
                    x = x + 1
                    If Len(strTemp) > 0 Then strTemp = strTemp & "/"
                    strTemp = strTemp & SrchSymp(l).strRubric
                End If
            Next l
            If x <= 3 Then frmRubric.TxtRubric.Text = strTemp
            ' x is reset because it is added to y when sizing the arrays below, so it contributes
            ' no extra rows.
            x = 0
            frmRubric.FraGrade.Visible = True
            frmRubric.GroupBox1.Visible = True
            ' Modal dialog. An empty rubric name skips all copying, but the Finally block still
            ' activates clipboard Index and repaints.
            frmRubric.ShowDialog()
            strRubric = frmRubric.strRubric
            iGrade = frmRubric.nGrade
            frmRubric.Close()
            frmRubric.Dispose()
            If Len(strRubric) > 0 Then
                ' Target clipboards come from the aCPHL entries with their first two characters
                ' dropped, and the remainder is converted to a number under Option Strict Off,
                ' e.g. "ab3" gives clipboard 3. With no entries, clipboard 0 is used.
                AuthArr = New ArrayList
                If fDRAVIRIO.aCPHL.Count > 0 Then
                    For j = 0 To fDRAVIRIO.aCPHL.Count - 1
                        AuthArr.Add(CStr(fDRAVIRIO.aCPHL(j)).Substring(2))
                    Next j
                Else
                    AuthArr.Add(0)
                End If
                For Each iAuth As Integer In AuthArr
                    Index = CShort(iAuth)
                    ' Inherit the current multi-rub grade setting
                    iGrade = frmRubric.nGrade
                    If fDRAVIRIO.picrowindex < 0 Then fDRAVIRIO.picrowindex = 0
                    ' Finds the first free row (Counter = 0) of this clipboard. If every row is
                    ' used, l ends one past the upper bound and the second dimension grows by one
                    ' row. Counter stores the 1-based position, e.g. free row 2 gets Counter 3.
                    For l = 0 To ClipData.GetUpperBound(1)
                        If ClipData(Index, l).Counter = 0 Then Exit For
                    Next l
                    y = l
                    If y > ClipData.GetUpperBound(1) And ClipData(Index, ClipData.GetUpperBound(1)).Counter <> 0 Then
                        ReDim Preserve ClipData(ClipData.GetUpperBound(0), y)
                    Else
                        y = l
                        If y < 0 Then y = 0
                    End If
                    ClipData(Index, y).Counter = l + 1
                    ' ChapterCode -1 marks a book node, whose own text is the book name; for a
                    ' chapter node the parent holds the book name. Chapter always takes the
                    ' selected node's text.
                    If CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData).ChapterCode = -1 Then
                        ClipData(Index, y).Book = fDRAVIRIO.TreeView5.SelectedNode.Text
                    Else
                        ClipData(Index, y).Book = fDRAVIRIO.TreeView5.SelectedNode.Parent.Text
                    End If
                    ClipData(Index, y).Chapter = fDRAVIRIO.TreeView5.SelectedNode.Text
                    ' Re-derives y as the last used row, which is the row just filled. For
                    ' example, with rows 0–1 used before, row 2 is filled, the scan stops at row 3
                    ' and y = 2. If no free row remains, y stays at the upper bound.
                    y = ClipData.GetUpperBound(1)
                    For l = 0 To ClipData.GetUpperBound(1)
                        If ClipData(Index, l).Counter = 0 Then
                            y = l - 1
                            Exit For
                        End If
                    Next l
                    ' Because x is 0, this fires only when y is the last row, and it gives
                    ' ClipSymp the same row count as ClipData so that ClipSymp(Index, y) exists.
                    If x + y >= ClipData.GetUpperBound(1) Then
                        ReDim Preserve ClipData(ClipData.GetUpperBound(0), x + y)
                        ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), x + y)
                    End If
                    ' The book code is the selected node's chapter code; for a book node it is the
                    ' code of its first chapter, otherwise -1. Only hits whose iBkSrc equals this
                    ' code are used.
                    If booSingleBook Then
                        If CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData).ChapterCode > -1 Then
                            iBook = CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData).ChapterCode
                        ElseIf fDRAVIRIO.TreeView5.SelectedNode.GetNodeCount(False) > 0 Then
                            iBook = CType(fDRAVIRIO.TreeView5.SelectedNode.FirstNode.Tag, RepData).ChapterCode
                        Else
                            iBook = -1
                        End If
                        For j = 0 To SrchSymp.GetUpperBound(0)
                            If SrchSymp(j).iBkSrc = iBook Then
                                For l = 0 To SrchSymp(j).lCrossRef - 1
                                    ' lOrdRef packs the chapter in the millions and the symptom
                                    ' number below them, e.g. 12000345 is chapter 12, symptom 345.
                                    ' GetRemedies reads the l-th remedy of that symptom.
                                    rData = GetRemedies(SrchSymp(j).iNumRem, l, CInt(SrchSymp(j).lOrdRef \ 1000000), False)
                                    fFound = False
                                    ' The grade sits in iCodeRem's ten-thousands and the remedy
                                    ' number in the remainder, e.g. 30123 is grade 3, remedy 123.
                                    ' Grades 1–5 pass only if their checkbox is ticked; any other
                                    ' grade always passes.
                                    Select Case rData.iCodeRem \ 10000
                                        Case 1
                                            fFound = frmRubric.ChkGrade1.Checked
                                        Case 2
                                            fFound = frmRubric.ChkGrade2.Checked
                                        Case 3
                                            fFound = frmRubric.ChkGrade3.Checked
                                        Case 4
                                            fFound = frmRubric.ChkGrade4.Checked
                                        Case 5
                                            fFound = frmRubric.ChkGrade5.Checked
                                        Case Else
                                            fFound = True
                                    End Select
                                    If fFound Then
                                        ' fFound is reused here. A source listed in asAuthEx sets
                                        ' it True, so that remedy is never added as a new entry,
                                        ' but it can still change the grade of a matching remedy
                                        ' already in the list.
                                        fFound = asAuthEx.IndexOf(rData.iCodeSrc) > -1
                                        ' Duplicates are merged by remedy number. With iGrade 1
                                        ' the higher GetGradeValue wins, with 2 the lower wins,
                                        ' and any other value keeps the first grade seen. The
                                        ' changed entry is stored back into ClipArr.
                                        For n = 0 To ClipArr.Count - 1
                                            If CType(ClipArr(n), Drug).iCodeRem Mod 10000 = rData.iCodeRem Mod 10000 Then
                                                rDataPrev = CType(ClipArr(n), Drug)
                                                fFound = True
                                                If iGrade = 1 Then
                                                    If GetGradeValue(rDataPrev.iCodeRem) < GetGradeValue(rData.iCodeRem) Then rDataPrev.iCodeRem = rData.iCodeRem
                                                ElseIf iGrade = 2 Then
                                                    If GetGradeValue(rDataPrev.iCodeRem) > GetGradeValue(rData.iCodeRem) Then rDataPrev.iCodeRem = rData.iCodeRem
                                                End If
                                                ClipArr(n) = rDataPrev
                                                Exit For
                                            End If
                                        Next n
                                        If Not fFound Then ClipArr.Add(rData)
                                    End If
                                Next l
                            End If
                        Next j
                    Else
                        ' All-books mode walks each child of each top-level TreeView5 node and
                        ' picks its book code the same way. It reads remedies directly from
                        ' recSymptom and recRemedy instead of through GetRemedies, with the same
                        ' grade filter, author exclusion and merge rules as the single-book
                        ' branch.
                        For m = 0 To fDRAVIRIO.TreeView5.GetNodeCount(False) - 1
                            For i = 0 To fDRAVIRIO.TreeView5.Nodes(m).GetNodeCount(False) - 1
                                If CType(fDRAVIRIO.TreeView5.Nodes(m).Nodes(i).Tag, RepData).ChapterCode > -1 Then
                                    iBook = CType(fDRAVIRIO.TreeView5.Nodes(m).Nodes(i).Tag, RepData).ChapterCode
                                ElseIf fDRAVIRIO.TreeView5.Nodes(m).Nodes(i).GetNodeCount(False) > 0 Then
                                    iBook = CType(fDRAVIRIO.TreeView5.Nodes(m).Nodes(i).FirstNode.Tag, RepData).ChapterCode
                                Else
                                    iBook = -1
                                End If
                                If iBook > -1 Then
                                    For j = 0 To SrchSymp.GetUpperBound(0)
                                        If SrchSymp(j).iBkSrc = iBook Then
                                            ' The symptom number (lOrdRef Mod 1000000) is saved
                                            ' into isrch and used as the recSymptom index. Its
                                            ' remedy records start at iNumRem \ RemedyFileSize and
                                            ' run for lCrossRef entries.
                                            l = CInt(SrchSymp(j).lOrdRef Mod 1000000)
                                            SrchSymp(j).isrch = l
                                            iSymp = CShort(SrchSymp(j).isrch)
                                            For l = 0 To recSymptom(iSymp).lCrossRef - 1
                                                rData = recRemedy(recSymptom(iSymp).iNumRem \ RemedyFileSize + l)
                                                fFound = False
                                                Select Case rData.iCodeRem \ 10000
                                                    Case 1
                                                        fFound = frmRubric.ChkGrade1.Checked
                                                    Case 2
                                                        fFound = frmRubric.ChkGrade2.Checked
                                                    Case 3
                                                        fFound = frmRubric.ChkGrade3.Checked
                                                    Case 4
                                                        fFound = frmRubric.ChkGrade4.Checked
                                                    Case 5
                                                        fFound = frmRubric.ChkGrade5.Checked
                                                    Case Else
                                                        fFound = True
                                                End Select
                                                If fFound Then
                                                    fFound = asAuthEx.IndexOf(rData.iCodeSrc) > -1
                                                    For n = 0 To ClipArr.Count - 1
                                                        If ClipArr(n).iCodeRem Mod 10000 = rData.iCodeRem Mod 10000 Then
                                                            rDataPrev = CType(ClipArr(n), Drug)
                                                            fFound = True
                                                            If iGrade = 1 Then
                                                                If GetGradeValue(rDataPrev.iCodeRem) < GetGradeValue(rData.iCodeRem) Then rDataPrev.iCodeRem = rData.iCodeRem
                                                            ElseIf iGrade = 2 Then
                                                                If GetGradeValue(rDataPrev.iCodeRem) > GetGradeValue(rData.iCodeRem) Then rDataPrev.iCodeRem = rData.iCodeRem
                                                            End If
                                                            ClipArr(n) = rDataPrev
                                                            Exit For
                                                        End If
                                                    Next n
                                                    If Not fFound Then ClipArr.Add(rData)
                                                End If
                                            Next l
                                        End If
                                    Next j
                                End If
                            Next i
                        Next m
                    End If
                    ' set the rubric grade
                    If iGrade = 0 Then
                        ' iGrade 0 flattens every remedy to grade 1 and keeps its number, e.g.
                        ' 30123 becomes 10123.
                        For l = 0 To ClipArr.Count - 1
                            If CType(ClipArr(l), Drug).iCodeRem \ 10000 <> 1 Then
                                rDataPrev = CType(ClipArr(l), Drug)
                                rDataPrev.iCodeRem = 10000 + rDataPrev.iCodeRem Mod 10000
                                ClipArr(l) = rDataPrev
                            End If
                        Next l
                    End If
                    ' ClipRem(0).iCodeRem = -1 marks an unused array, whose slot 0 is reused;
                    ' otherwise one slot is added and ClipIndex points at it. If the previous
                    ' rubric of this clipboard ends at or past that slot, the new block starts
                    ' just after it.
                    If ClipRem(0).iCodeRem <> -1 Then
                        ReDim Preserve ClipRem(ClipRem.GetUpperBound(0) + 1)
                    End If
                    ClipIndex = ClipRem.GetUpperBound(0)
                    If y > 0 Then
                        If ClipData(Index, y - 1).Lastrem >= ClipIndex Then
                            ClipIndex = CShort(ClipData(Index, y - 1).Lastrem + 1)
                            ReDim Preserve ClipRem(ClipIndex)
                        End If
                    End If
                    ClipData(Index, y).Firstrem = ClipIndex
                    ' One free slot already exists at ClipIndex, so Count - 1 more are added. For
                    ' example, with upper bound 10 and 4 remedies, slots 10–13 are filled,
                    ' Firstrem is 10 and Lastrem is 13.
                    ReDim Preserve ClipRem(ClipRem.GetUpperBound(0) + ClipArr.Count - 1)
                    For l = 0 To ClipArr.Count - 1
                        ClipRem(ClipIndex) = CType(ClipArr(l), Drug)
                        ClipIndex = ClipIndex + 1
                    Next l
                    ClipData(Index, y).Lastrem = ClipIndex - 1
                    If bEqualisation Then RepEqualisation(ClipData(Index, y), ClipRem)
                    ' A global nWeight of 0 is stored as weight 1.
                    If nWeight = 0 Then
                        ClipData(Index, y).Weight = 1
                    Else
                        ClipData(Index, y).Weight = CShort(nWeight)
                    End If
                    ' lCrossRef is the length of the block from Firstrem to Lastrem, and
                    ' BreakSymptom splits the rubric text into sNode.
                    With ClipSymp(Index, y)
                        .strRubric = strRubric
                        BreakSymptom(.strRubric, .sNode, Nothing, 0, 0)
                        .lCrossRef = ClipData(Index, y).Lastrem - ClipData(Index, y).Firstrem + 1
                        .iNumRem = ClipArr.Count
                    End With
                Next iAuth
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Copy Search")
        Finally
            ' Runs on cancel and on error too. It activates clipboard Index, which is the last
            ' target written or the caller's value if none was written, and repaints both picture
            ' boxes.
            ActivateClipboard(Index, New FrmClip)
            fDRAVIRIO.PicDisplay.Refresh()
            fDRAVIRIO.PicClips.Refresh()
        End Try
    End Sub
    ''' <summary>
    ''' Counts the remedies of symTemp that pass NotExcludedAuthor, have a positive code, and whose
    ''' remedy number (iCodeRem Mod 10000) is found in dv. dv must be sorted on the remedy-number
    ''' column, because Find searches its Sort key. An empty view or a symptom with no remedies
    ''' gives a count of 0, so it passes only when minCount is 0 or less.
    ''' </summary>
    Public Function SearchDataFilter(ByRef symTemp As Symptom, ByVal dv As DataView, ByVal minCount As Integer) As Boolean
        Dim i As Integer
        Dim l As Integer
        Dim rData As Drug
        Dim fFound As Integer

        If dv.Count > 0 Then
            If symTemp.lCrossRef <> 0 Then
                For i = 0 To symTemp.lCrossRef - 1
                    rData = GetRemedies(symTemp.iNumRem, i, CInt(symTemp.lOrdRef \ 1000000), False)
                    If NotExcludedAuthor(rData) Then
                        If rData.iCodeRem > 0 Then
                            ' Both branches search on the same remedy number, since Mod 10000
                            ' strips the grade either way.
                            If Val(rData.iCodeRem) > 9999 Then
                                l = dv.Find(rData.iCodeRem Mod 10000)
                                If l > -1 Then fFound = fFound + 1
                            Else
                                l = dv.Find(rData.iCodeRem Mod 10000)
                                If l > -1 Then fFound = fFound + 1
                            End If
                        End If
                    End If
                Next i
            End If
        End If
        Return fFound >= minCount
    End Function
    ''' <summary>
    ''' In asFilter, row 0 holds a label, and columns with an empty label are skipped; row 1 holds a
    ''' numeric code whose range picks the field. srchHit is set True only when at least one remedy
    ''' matches; otherwise it keeps the caller's value.
    ''' </summary>
    Public Sub SearchRx(ByRef asFilter(,) As String, ByRef srchHit As Boolean)
        Dim DtRem As DataTable = Nothing
        Dim DvRem As DataView = Nothing
        Dim y As Integer
        Dim x As Integer
        Dim l As Integer
        Dim RxFilter As StringBuilder
        Dim aRemList As New ArrayList
        Dim iNdex As Integer
        Dim node1 As System.Windows.Forms.TreeNode
        Dim node2 As System.Windows.Forms.TreeNode
        Dim rRemData As RemData

        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            aRemList.Clear()
            ' The tree is emptied first, so a search with no matches leaves it empty.
            fDRAVIRIO.TreeView5.Visible = False
            fDRAVIRIO.TreeView5.BeginUpdate()
            fDRAVIRIO.TreeView5.Nodes.Clear()
            fDRAVIRIO.TreeView5.EndUpdate()
            fDRAVIRIO.TreeView5.Visible = True

            ' Miasm Types is loaded first and sorted on Type Code only to map miasm codes to their
            ' Boolean column names.
            OledbCommand1 = New OleDbCommand("SELECT * From [Miasm Types];", OledbConnection1)
            DtRem = New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(DtRem)
            DvRem = New DataView(DtRem)
            DvRem.Sort = "[Type Code]"
            RxFilter = New StringBuilder
            For iNdex = 0 To asFilter.GetUpperBound(1)
                If Len(asFilter(0, iNdex)) <= 0 Then Continue For
                ' Codes below 5000 match a family in any of Family_1..Family_6. 5000–9999 is
                ' Classification, 10000–19999 Sub-Class 1, 20000–49999 Sub-Class 2, 50000–99999 a
                ' miasm, and 100000–149999 StateType. Each range's base is subtracted, e.g. 10007
                ' gives "[Sub-Class 1]=7". Codes of 150000 or more add nothing.
                If CDbl(asFilter(1, iNdex)) < 5000 Then
                    ' Family
                    For l = 1 To 6
                        If RxFilter.Length > 0 Then RxFilter.Append(" OR ")
                        RxFilter.Append("Family_" & l & "=" & asFilter(1, iNdex))
                    Next l
                ElseIf CDbl(asFilter(1, iNdex)) < 10000 Then
                    ' Classification
                    If RxFilter.Length > 0 Then RxFilter.Append(" OR ")
                    RxFilter.Append("Classification=" & CStr(CDbl(asFilter(1, iNdex)) - 5000))
                ElseIf CDbl(asFilter(1, iNdex)) < 20000 Then
                    ' Subclass 1
                    If RxFilter.Length > 0 Then RxFilter.Append(" OR ")
                    RxFilter.Append("[Sub-Class 1]=" & CStr(CDbl(asFilter(1, iNdex)) - 10000))
                ElseIf CDbl(asFilter(1, iNdex)) < 50000 Then
                    ' Subclass 2
                    If RxFilter.Length > 0 Then RxFilter.Append(" OR ")
                    RxFilter.Append("[Sub-Class 2]=" & CStr(CDbl(asFilter(1, iNdex)) - 20000))
                ElseIf CDbl(asFilter(1, iNdex)) < 100000 Then
                    ' Miasm
                    If RxFilter.Length > 0 Then RxFilter.Append(" OR ")
                    ' The miasm code minus 50000 is looked up by Type Code, and that row's Type
                    ' Text is used as a column name tested for True.
                    y = DvRem.Find(CDbl(asFilter(1, iNdex)) - 50000)
                    If y > -1 Then RxFilter.Append(DvRem.Item(y).Item("Type Text") & "=True")
                ElseIf CDbl(asFilter(1, iNdex)) < 150000 Then
                    ' States
                    If RxFilter.Length > 0 Then RxFilter.Append(" OR ")
                    RxFilter.Append("StateType=" & CStr(CDbl(asFilter(1, iNdex)) - 100000))
                End If
            Next iNdex
            ' The lookup objects are disposed here because the same variables are reused for the
            ' Remedies query; Finally then disposes only the second set.
            If Not IsNothing(DvRem) Then DvRem.Dispose()
            If Not IsNothing(DtRem) Then DtRem.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()


            OledbCommand1 = New OleDbCommand("SELECT * From Remedies;", OledbConnection1)
            DtRem = New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(DtRem)
            DvRem = New DataView(DtRem)
            ' An empty filter string leaves the view unfiltered, so when every asFilter entry is
            ' skipped, all remedies are listed. Sorting by Abbreviation lets Find below locate a
            ' row by its abbreviation.
            DvRem.RowFilter = RxFilter.ToString
            DvRem.Sort = "Abbreviation"
            If DvRem.Count > 0 Then
                ' Both Rx text boxes are marked unmodified before the tree is rebuilt and its
                ' first remedy selected.
                fDRAVIRIO.RTBRx1.Modified = False
                fDRAVIRIO.RTBRx2.Modified = False
                With fDRAVIRIO.TreeView5
                    For x = 0 To DvRem.Count - 1
                        aRemList.Add(DvRem.Item(x).Item("Abbreviation"))
                    Next x
                    aRemList.Sort()
                    ' The root tag carries Abbrev "AbbSearch". Each child's tag carries its
                    ' abbreviation and Remedy_Number, with RxNo set to -1 when Find fails.
                    node1 = .Nodes.Add("Remedy Search")
                    rRemData.Abbrev = "AbbSearch"
                    node1.Tag = rRemData
                    For x = 0 To aRemList.Count - 1
                        node2 = node1.Nodes.Add(aRemList(x))
                        rRemData.Abbrev = CStr(aRemList(x))
                        y = DvRem.Find(aRemList(x))
                        If y > -1 Then
                            rRemData.RxNo = CInt(DvRem.Item(y).Item("Remedy_Number"))
                        Else
                            rRemData.RxNo = -1
                        End If
                        node2.Tag = rRemData
                    Next x
                    If node1.GetNodeCount(False) > 0 Then .SelectedNode = node1.Nodes.Item(0)
                End With
                srchHit = True
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Search Rx")
        Finally
            If Not IsNothing(DvRem) Then DvRem.Dispose()
            If Not IsNothing(DtRem) Then DtRem.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
        End Try
    End Sub
End Module
