' Option Compare Text makes the Like tests and plain = string comparisons in this module
' case-insensitive; String.Compare and IndexOf calls are unaffected and set their own case rules.
' The code recases rubric text, reads one field from a table, steps remedy codes down, searches
' rubrics and scrolls to a match, and looks up cross-references and draws their markers.
' Cross-reference data comes from two files per book. LoadXRef reads the sxr index into an array
' of 20-byte records. RubCrossRef finds a rubric's entry in that array by chapter and rubric
' number, and GetXRef reads the matching block of reference numbers from the scd file into the
' shared aXRefPtr. LoadXRef must have filled the array for the current book before RubCrossRef or
' GetXRef search it.
Option Compare Text

Imports C1.Win.C1Zip

Imports System.Data.OleDb
Imports System.Threading.Thread
Imports Microsoft.Win32
Imports System.Math
Imports System.Globalization.CultureInfo
Imports System.IO

Partial Module modMain
    ''' <summary>
    ''' Upper-cases the first letter and lower-cases the rest of each word, splitting at space,
    ''' comma, full stop, colon and opening parenthesis, and writes each word back at its own
    ''' position so the separators stay as they were. For example "heAD, pain" splits into "heAD",
    ''' "" and "pain" and becomes "Head, Pain". The empty piece between the comma and the space
    ''' keeps the search position at 4, so "pain" is then found at 6. Nothing gives an empty string,
    ''' and on any exception the text as modified so far is returned.
    ''' </summary>
    Public Function Capitalise(ByVal stext As String) As String
        Try
            If IsNothing(stext) Then
                Capitalise = "" : Exit Function
            ElseIf stext.Length = 0 Then
                Return stext
            End If
            ' Use split to get the words
            Dim substring1 As String = " ,.:("
            Dim separators As Char() = substring1.ToCharArray
            Dim words() As String = stext.Split(separators)
            Dim intWord As Integer
            ' IndexOf with an empty first word, as when the text starts with a separator, returns
            ' 0, so the position starts at the beginning.
            Dim intIndex As Integer = stext.IndexOf(words(0))
            ' Capitalize each word.
            For intWord = 0 To words.GetUpperBound(0)
                If words(intWord).Length > 0 Then
                    words(intWord) = words(intWord).Substring(0, 1).ToUpper & _
                      words(intWord).Substring(1).ToLower
                End If
                ' The recased word is spliced in over the same span it was found in, so the text
                ' after it keeps its place for the next search.
                stext = stext.Substring(0, intIndex) & words(intWord) & _
                    stext.Substring(intIndex + words(intWord).Length)
                If intWord < words.GetUpperBound(0) Then
                    ' Searching from the end of the current word keeps the position moving
                    ' forward through repeated words and words held inside the current one.
                    intIndex = stext.IndexOf(words(intWord + 1), intIndex + words(intWord).Length)
                End If
            Next
            Return stext
        Catch ex As Exception
            Return stext
        End Try
    End Function
    ''' <summary>
    ''' Reads every row of the table into a DataTable, narrows it with a DataView filter on the link
    ''' column equal to nID, and returns the first matching row's sField value as text. A missing
    ''' row or a DBNull value gives an empty string. The module-level OledbCommand1 and
    ''' OledbDataAdapter1 are replaced on each call and disposed at the end, while OledbConnection1
    ''' is reused as it is.
    ''' </summary>
    Public Function GetFieldString(ByVal sLink As String, ByVal nID As Integer, ByVal stable As String, ByVal sField As String) As String
        Dim sdt As DataTable
        Dim oView As DataView
        GetFieldString = ""
        OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM " & stable & ";", OledbConnection1)
        sdt = New DataTable
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(sdt)
        oView = New DataView(sdt)
        ' Brackets allow column names with spaces, and the ID is appended as a bare number, e.g.
        ' "[RemID]=42", so the link column must be numeric.
        oView.RowFilter = "[" & sLink & "]=" & nID
        If oView.Count > 0 Then
            If Not IsDBNull(oView(0)(sField)) Then GetFieldString = CStr(oView(0)(sField))
        End If
        If Not IsNothing(oView) Then oView.Dispose()
        If Not IsNothing(sdt) Then sdt.Dispose()
        If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
        If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
    End Function
    ''' <summary>
    ''' For a book whose name begins with "RU" or equals "Boenninghausen" in any case, lowers the
    ''' ten-thousands digit of iCodeRem for each remedy from Firstrem to Lastrem and keeps the lower
    ''' four digits: 4 or 5 become 3, 3 becomes 2 and 2 becomes 1. For example 41234 and 51234 both
    ''' become 31234, while 11234 and codes of 60000 or more are left alone. The array is changed in
    ''' place.
    ''' </summary>
    Public Sub RepEqualisation(ByVal ciSymptom As ClipItem, ByRef cRem() As Drug)
        Dim nRem As Integer
        ' Or evaluates both sides, so Book must be set even when the first test already succeeds.
        If ciSymptom.Book.IndexOf("RU") = 0 Or String.Compare(ciSymptom.Book, "Boenninghausen", True) = 0 Then
            For nRem = ciSymptom.Firstrem To ciSymptom.Lastrem
                Select Case (cRem(nRem).iCodeRem \ 10000)
                    Case 4, 5
                        ' Mod binds tighter than +, so this is 30000 plus the lower four digits.
                        cRem(nRem).iCodeRem = 30000 + cRem(nRem).iCodeRem Mod 10000
                    Case 3
                        cRem(nRem).iCodeRem = 20000 + cRem(nRem).iCodeRem Mod 10000
                    Case 2
                        cRem(nRem).iCodeRem = 10000 + cRem(nRem).iCodeRem Mod 10000
                End Select
            Next
        End If
    End Sub
    ''' <summary>
    ''' Applies the same step-down as RepEqualisation to column Index of a two-dimensional remedy
    ''' array, changing rows Firstrem to Lastrem of that column in place.
    ''' </summary>
    Public Sub RepEqualisation2(ByVal ciSymptom As ClipItem, ByRef cRem(,) As Drug, ByVal Index As Long)
        Dim nRem As Integer
        If ciSymptom.Book.IndexOf("RU") = 0 Or String.Compare(ciSymptom.Book, "Boenninghausen", True) = 0 Then
            For nRem = ciSymptom.Firstrem To ciSymptom.Lastrem
                Select Case (cRem(nRem, Index).iCodeRem \ 10000)
                    Case 4, 5
                        cRem(nRem, Index).iCodeRem = 30000 + cRem(nRem, Index).iCodeRem Mod 10000
                    Case 3
                        cRem(nRem, Index).iCodeRem = 20000 + cRem(nRem, Index).iCodeRem Mod 10000
                    Case 2
                        cRem(nRem, Index).iCodeRem = 10000 + cRem(nRem, Index).iCodeRem Mod 10000
                End Select
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns True as soon as sText begins with any caption in strCaption, ignoring case, by
    ''' comparing each caption with the same number of leading characters of sText. An empty array
    ''' returns False. An empty caption matches any text, because both sides of the comparison are
    ''' then empty.
    ''' </summary>
    Public Function FilterSearchRubric(ByVal sText As String, ByVal strCaption() As String) As Boolean
        Dim nCount As Integer
        FilterSearchRubric = False
        For nCount = 0 To strCaption.GetUpperBound(0)
            FilterSearchRubric = (StrComp(Left(sText, Len(strCaption(nCount))), strCaption(nCount), CompareMethod.Text) = 0)
            If FilterSearchRubric = True Then Exit Function
        Next
    End Function
    ''' <summary>
    ''' Switches the main form to its tab-6 book view, rebuilds TreeView6 over TreeView1's area,
    ''' picks a first node and fires the item-click handler for it. When the first root node carries
    ''' the localised Hardcode80 caption, its first child, or that child's first child, is chosen
    ''' only if a matching .rtf file exists under My Notes. Otherwise the first child of the first
    ''' root is chosen.
    ''' </summary>
    Public Sub MatMedLink()
        Dim sFolder As String
        fDRAVIRIO.PicRemPopup.Visible = False
        bRpMMFilter = True
        fDRAVIRIO.TreeView6.BeginUpdate()
        nodeloading = True
        fDRAVIRIO.TreeView6.Nodes.Clear()
        nodeloading = False
        fDRAVIRIO.TreeView6.EndUpdate()
        nPosMM = 1
        ' Setting SelectedIndex can run the tab control's event handlers, and nTabCtlIndex is
        ' tested again after it, so LoadBooks(6) runs here only if the index is still not 6;
        ' either way nTabCtlIndex ends at 6.
        If nTabCtlIndex <> 6 Then
            fDRAVIRIO.TabControl2.SelectedIndex = 4
            nPosMM = 1
            If nTabCtlIndex <> 6 Then
                fDRAVIRIO.TabControl2.SelectedIndex = 4
            End If
            If nTabCtlIndex <> 6 Then
                fDRAVIRIO.LoadBooks(6, True)
                nTabCtlIndex = 6
                nPosMM = 1
            End If
        Else
            fDRAVIRIO.LoadBooks(6, True)
            nTabCtlIndex = 6
            nPosMM = 1
        End If
        ' TreeView6 takes TreeView1's exact position and size so that it shows in the same place.
        fDRAVIRIO.TreeView6.SetBounds(fDRAVIRIO.TreeView1.Left, fDRAVIRIO.TreeView1.Top, fDRAVIRIO.TreeView1.Width, fDRAVIRIO.TreeView1.Height)
        fDRAVIRIO.TreeView6.Visible = True
        nPosMM = 0
        fDRAVIRIO.BuildDisplay(nTabCtlIndex)
        If fDRAVIRIO.TreeView6.GetNodeCount(False) > 0 Then
            If fDRAVIRIO.TreeView6.Nodes.Item(0).Text = LocGetStr(ELocGuruStringID.Hardcode80_str) AndAlso fDRAVIRIO.TreeView6.Nodes.Item(0).Nodes.Count > 0 Then
                sFolder = sAppPath & "My Notes\"
                ' The note file is named by the node's MMData.FullText, as My
                ' Notes\<FullText>.rtf; in the next branch a child with its own children is
                ' treated as a subfolder named by its text.
                If System.IO.File.Exists(sFolder & CType(fDRAVIRIO.TreeView6.Nodes.Item(0).Nodes.Item(0).Tag, MMData).FullText & ".rtf") = True Then
                    fDRAVIRIO.TreeView6.SelectedNode = fDRAVIRIO.TreeView6.Nodes.Item(0).Nodes.Item(0)
                ElseIf fDRAVIRIO.TreeView6.Nodes.Item(0).Nodes.Item(0).GetNodeCount(True) > 0 Then
                    If System.IO.File.Exists(sFolder & fDRAVIRIO.TreeView6.Nodes.Item(0).Nodes.Item(0).Text & "\" & CType(fDRAVIRIO.TreeView6.Nodes.Item(0).Nodes.Item(0).Nodes(0).Tag, MMData).FullText & ".rtf") = True Then
                        fDRAVIRIO.TreeView6.SelectedNode = fDRAVIRIO.TreeView6.Nodes.Item(0).Nodes.Item(0).Nodes.Item(0)
                    End If
                End If
            ElseIf fDRAVIRIO.TreeView6.Nodes.Item(0).Nodes.Count > 0 Then
                fDRAVIRIO.TreeView6.SelectedNode = fDRAVIRIO.TreeView6.Nodes.Item(0).Nodes.Item(0)
            End If
            ' When no rule above picked a node, the handler receives the tree's current
            ' SelectedNode, which may be Nothing.
            fDRAVIRIO.Treeview2_ItemClick(fDRAVIRIO.TreeView6, New System.Windows.Forms.TreeViewEventArgs(fDRAVIRIO.TreeView6.SelectedNode))
        Else
            ' An empty tree still calls the handler, passing a Nothing node.
            fDRAVIRIO.Treeview2_ItemClick(fDRAVIRIO.TreeView6, New System.Windows.Forms.TreeViewEventArgs(Nothing))
        End If
    End Sub
    ''' <summary>
    ''' Adds one remedy's contribution to the totals for its abbreviation. Row 0 of repsort holds
    ''' the abbreviations and row 1 the last grade seen. Row 0 of assort accumulates iLibCt and row
    ''' 2 accumulates the grade from GetGradeValue. Remedies rejected by NotExcludedAuthor, and
    ''' abbreviations not found in repsort, add nothing.
    ''' </summary>
    Public Sub LoadDataFromRemedy(ByVal Abbreviation As String, _
                      ByVal druRem As Drug, _
                      ByRef assort(,) As Integer, _
                        ByRef repsort(,) As String)
        Dim nSortIndex As Integer
        Dim nSort As Integer, nLow As Integer, nHigh As Integer
        Dim nCheck As Integer
        Dim nGrade As Integer
        If NotExcludedAuthor(druRem) Then
            ' Fast path: RefSort is taken to list abbreviations at the same column positions as
            ' repsort, and its position is used only if repsort holds the same text there,
            ' compared with case.
            nSortIndex = RefSort.IndexOf(Abbreviation)
            If nSortIndex = -1 OrElse String.Compare(repsort(0, nSortIndex), CStr(RefSort(nSortIndex))) <> 0 Then
                nLow = 0
                nHigh = repsort.GetUpperBound(1)
                nSortIndex = -1
                ' The fallback is a binary search over repsort row 0 without case, so it finds the
                ' entry only if that row is sorted in that order. For example with A, B, C, D and
                ' "c", the middle at 1 gives B < c, low moves to 2, and the middle at 2 matches C.
                Do While nLow <= nHigh
                    nSort = (nLow + nHigh) \ 2
                    nCheck = String.Compare(repsort(0, nSort), Abbreviation, True)
                    If nCheck = 0 Then
                        nSortIndex = nSort
                        Exit Do
                    ElseIf nCheck < 0 Then
                        nLow = nSort + 1
                    ElseIf nCheck > 0 Then
                        nHigh = nSort - 1
                    End If
                Loop
            End If
            If nSortIndex > -1 Then
                nGrade = GetGradeValue(druRem.iCodeRem)
                ' Row 1 is overwritten, not summed, so it keeps the grade of the most recent
                ' remedy for this abbreviation.
                repsort(1, nSortIndex) = CStr(nGrade)
                assort(0, nSortIndex) += druRem.iLibCt
                assort(2, nSortIndex) += nGrade
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scans recSymptom from the record after lngStart to the end. On the first rubric that passes
    ''' the test for intSearch, it scrolls there with Moveentry and returns True; otherwise it
    ''' returns False without scrolling. Modes 0 and 1 test containment, 4 and 5 a prefix, 3 and 7 a
    ''' prefix followed by a space, and 2 and 6 a whole word; modes 0, 2, 3 and 4 ignore case. Only
    ''' the first occurrence in each rubric is examined, and an unlisted mode matches nothing.
    ''' </summary>
    Public Function FindString(ByVal strSearch As String, ByVal lngStart As Long, ByVal intSearch As Integer) As Boolean
        Dim recFind As Integer = 0
        Dim lngRecord As Integer = 0
        FindString = False
        For recFind = (lngStart + 1) To recSymptom.GetUpperBound(0)
            Select Case intSearch
                'normal find
                Case 0
                    If recSymptom(recFind).strRubric.ToUpper.IndexOf(strSearch.ToUpper) > -1 Then
                        Call Moveentry(recFind) : FindString = True : Exit Function
                    End If
                    'case sensitive
                Case 1
                    If recSymptom(recFind).strRubric.IndexOf(strSearch) > -1 Then
                        Call Moveentry(recFind) : FindString = True : Exit Function
                    End If
                    'words only
                Case 2
                    lngRecord = recSymptom(recFind).strRubric.ToUpper.IndexOf(strSearch.ToUpper)
                    If lngRecord = 0 Then
                        ' IndexOf is zero-based and Mid is one-based, so Mid at lngRecord + Len +
                        ' 1 is the character just after the match. The appended space lets a
                        ' rubric that is exactly the search text count as a word. For example,
                        ' with "Head, pain" and "head" the match is at 0 and character 5 is ",",
                        ' so it matches.
                        If Mid(recSymptom(recFind).strRubric & " ", lngRecord + Len(strSearch) + 1, 1) Like "[!a-zA-Z0-9]" Then
                            Call Moveentry(recFind) : FindString = True : Exit Function
                        End If
                    ElseIf lngRecord = recSymptom(recFind).strRubric.Length - strSearch.Length And lngRecord > -1 Then
                        ' Mid at the zero-based match index returns the character just before the
                        ' match.
                        If Mid(recSymptom(recFind).strRubric, lngRecord, 1) Like "[!a-zA-Z0-9]" Then
                            Call Moveentry(recFind) : FindString = True : Exit Function
                        End If
                    ElseIf lngRecord > -1 Then
                        ' In the middle of the rubric, the characters on both sides must be
                        ' neither letters nor digits.
                        If Mid(recSymptom(recFind).strRubric, lngRecord, 1) Like "[!a-zA-Z0-9]" And Mid(recSymptom(recFind).strRubric, lngRecord + Len(strSearch) + 1, 1) Like "[!a-zA-Z0-9]" Then
                            Call Moveentry(recFind) : FindString = True : Exit Function
                        End If
                    End If
                    'Startpos
                Case 3
                    lngRecord = recSymptom(recFind).strRubric.ToUpper.IndexOf(strSearch.ToUpper)
                    If lngRecord = 0 Then
                        ' A rubric equal to the search text gives an empty Mid result here, so it
                        ' does not match in this mode.
                        If Mid(recSymptom(recFind).strRubric, lngRecord + Len(strSearch) + 1, 1) = " " Then
                            Call Moveentry(recFind) : FindString = True : Exit Function
                        End If
                    End If
                    'Full search no case
                Case 4
                    If recSymptom(recFind).strRubric.ToUpper.IndexOf(strSearch.ToUpper) = 0 Then
                        Call Moveentry(recFind) : FindString = True : Exit Function
                    End If
                    'Case sensitive
                Case 5
                    If recSymptom(recFind).strRubric.IndexOf(strSearch) = 0 Then
                        Call Moveentry(recFind) : FindString = True : Exit Function
                    End If
                    'whole word match
                Case 6
                    ' This is a case-sensitive whole-word test that, unlike mode 2, accepts only a
                    ' space as a boundary. For example "pain" in "Head pain, burning" fails,
                    ' because the character after it is ",".
                    lngRecord = recSymptom(recFind).strRubric.IndexOf(strSearch)
                    If lngRecord = 0 Then
                        If Mid(recSymptom(recFind).strRubric, lngRecord + Len(strSearch) + 1, 1) = " " Then
                            Call Moveentry(recFind) : FindString = True : Exit Function
                        End If
                    ElseIf lngRecord = recSymptom(recFind).strRubric.Length - strSearch.Length And lngRecord > -1 Then
                        If Mid(recSymptom(recFind).strRubric, lngRecord, 1) = " " Then
                            Call Moveentry(recFind) : FindString = True : Exit Function
                        End If
                    ElseIf lngRecord > -1 Then
                        If Mid(recSymptom(recFind).strRubric, lngRecord, 1) = " " And Mid(recSymptom(recFind).strRubric, lngRecord + Len(strSearch) + 1, 1) = " " Then
                            Call Moveentry(recFind) : FindString = True : Exit Function
                        End If
                    End If
                    'whole word search , case sensitive
                Case 7
                    lngRecord = recSymptom(recFind).strRubric.IndexOf(strSearch)
                    If lngRecord = 0 Then
                        If Mid(recSymptom(recFind).strRubric, lngRecord + Len(strSearch) + 1, 1) = " " Then
                            ' Exit For leaves the loop with FindString already True, so the result
                            ' is the same as in the other modes.
                            Call Moveentry(recFind) : FindString = True : Exit For
                        End If
                    End If
            End Select
        Next
    End Function
    ''' <summary>
    ''' Stores the requested first visible record in the shared intFirst, raising a negative value
    ''' to 0, and moves the form's vertical scroll bar to it. The bar stops at its Maximum when the
    ''' index lies beyond it, but intFirst itself is not lowered to Maximum.
    ''' </summary>
    Public Sub Moveentry(ByVal Index As Integer)
        intFirst = Index
        If intFirst < 0 Then intFirst = 0

        If fDRAVIRIO.VScrollBar1.Maximum >= intFirst Then
            fDRAVIRIO.VScrollBar1.Value = intFirst
        Else
            fDRAVIRIO.VScrollBar1.Value = fDRAVIRIO.VScrollBar1.Maximum
        End If
    End Sub
    ''' <summary>
    ''' Resolves a rubric to a reference number. aR is binary-searched for r.lOrdRef with
    ''' SymptomIDComparer, and if the entry found has the same rubric text, ignoring case, r.lOrdRef
    ''' is returned. If the texts differ, aR1 is binary-searched by text with SymptomComparer and
    ''' the lOrdRef of that hit is returned. Each array must be sorted by the comparer used on it,
    ''' and a miss in either search returns -1.
    ''' </summary>
    Public Function TrueRubricFind(ByVal r As Symptom, _
                    ByVal aR() As Symptom, _
                    ByVal aR1 As Symptom()) As Long
        ' find j in sort in second record which has first index value
        Dim i, j, k As Integer
        Dim srSymIdComp As New SymptomIDComparer()
        Dim srSymComp As New SymptomComparer()
        'to sort data is needs to binary search to find the position
        j = Array.BinarySearch(aR, r.lOrdRef, srSymIdComp)
        ' BinarySearch returns a negative number when the key is absent.
        If j < 0 Then
            TrueRubricFind = -1
            Exit Function
        End If
        i = String.Compare(r.strRubric, aR(j).strRubric, True)
        If i <> 0 Then
            j = Array.BinarySearch(aR1, r.strRubric, srSymComp)
            If j < 0 Then
                TrueRubricFind = -1
                Exit Function
            Else
                Return aR1(j).lOrdRef
            End If
        End If
        Return r.lOrdRef
    End Function
    ''' <summary>
    ''' Reports whether rubric nRubricCtr of the loaded chapter has cross-references that pass the
    ''' filter check. tXRefData is searched as sorted by nChapter and, within a chapter, by nSymRef.
    ''' A binary search finds some entry of nLoadedChapter, two walks widen it to that chapter's run
    ''' nLow..nHigh, and a second binary search inside the run finds the rubric. If that entry has
    ''' entries, GetXRef fills aXRefPtr, and the result is True only if one of those numbers equals
    ''' some nRefNo in tXRefData.
    ''' </summary>
    Public Function RubCrossRef(ByVal nRubricCtr As Long) As Boolean
        Dim nVal As Integer
        Dim lVal As Long
        Dim nLow As Integer, nHigh As Integer
        Dim nBottom As Integer, nTop As Integer, nMid As Integer
        'cross ref records
        nBottom = 1
        nTop = tXRefData.GetUpperBound(0)
        Do While nBottom <= nTop
            nMid = (nBottom + nTop) \ 2
            nVal = (tXRefData(nMid).nChapter - nLoadedChapter)
            If nVal = 0 Then
                Exit Do
            ElseIf nVal < 0 Then
                nBottom = nMid + 1
            ElseIf nVal > 0 Then
                nTop = nMid - 1
            End If
        Loop
        nHigh = nMid
        ' Walks back to the first entry of the chapter run, so nLow ends one past the last entry
        ' of an earlier chapter.
        Do
            nMid = nMid - 1
            If nMid < 0 Then Exit Do
            If (tXRefData(nMid).nChapter - nLoadedChapter) < 0 Then Exit Do
        Loop
        nLow = nMid + 1
        nMid = nHigh
        Do
            nMid = nMid + 1
            If nMid > tXRefData.GetUpperBound(0) Then Exit Do
            If (tXRefData(nMid).nChapter - nLoadedChapter) > 0 Then Exit Do
        Loop
        nHigh = nMid - 1
        nBottom = nLow
        nTop = nHigh
        ' Binary search on nSymRef inside the run. For example, with a run of 10..14 holding 3, 7,
        ' 9, 12, 15 and a target of 9, the first probe at 12 finds it. If the range empties, a
        ' linear pass checks chapter and rubric together. When nothing matches, that loop leaves
        ' nMid at nHigh + 1, which the test below turns into False.
        Do
            If nBottom > nTop Then
                For nMid = nLow To nHigh
                    If tXRefData(nMid).nSymRef = nRubricCtr And tXRefData(nMid).nChapter = nLoadedChapter Then
                        Exit For
                    End If
                Next
                Exit Do
            End If
            nMid = (nBottom + nTop) \ 2
            If nMid > tXRefData.GetUpperBound(0) Then Exit Do
            lVal = (tXRefData(nMid).nSymRef - nRubricCtr)
            If lVal = 0 Then
                Exit Do
            ElseIf lVal < 0 Then
                nBottom = nMid + 1
            ElseIf lVal > 0 Then
                nTop = nMid - 1
            End If
        Loop
        If (nMid > nHigh) Then
            RubCrossRef = False : Exit Function
        ElseIf nMid > tXRefData.GetUpperBound(0) Then
            nMid = tXRefData.GetUpperBound(0)
        End If

        If tXRefData(nMid).nEntries > 0 Then
            Dim nCount, nCount2 As Integer
            nCount = 0
            ' In tab 5 with srchIndex 1, the full lOrdRef comes from SrchSymp, matched on its
            ' lower six digits. If no entry matches, GetXRef is not called and aXRefPtr keeps its
            ' earlier contents.
            If nTabCtlIndex = 5 And srchIndex = 1 Then
                nCount2 = SrchSymp.GetUpperBound(0)
                For nLow = 0 To nCount2
                    If (SrchSymp(nLow).lOrdRef Mod 1000000) = nRubricCtr Then
                        GetXRef(SrchSymp(nLow).lOrdRef, tXRefData(nMid).nEntries, tXRefData)
                        Exit For
                    End If
                Next
            Else
                GetXRef(recSymptom(nRubricCtr).lOrdRef, tXRefData(nMid).nEntries, tXRefData)
            End If
            ' Both loops start at 1 because element 0 of each array is unused; nLow and nHigh are
            ' reused here as plain counters.
            For nHigh = 1 To aXRefPtr.GetUpperBound(0)
                For nLow = 1 To tXRefData.GetUpperBound(0)
                    If tXRefData(nLow).nRefNo = aXRefPtr(nHigh) Then
                        nCount += 1  'verify rubric matches filters
                    End If
                Next
            Next
            If nCount = 0 Then
                RubCrossRef = False : Exit Function
            End If
        End If
        RubCrossRef = tXRefData(nMid).nEntries > 0
    End Function
    ''' <summary>
    ''' Draws the cross-reference marker in an h by h box at X, Y: a black circle inset by one
    ''' pixel, with both diagonals across it.
    ''' </summary>
    Public Sub DrawRubCrossRef(ByVal eg As Graphics, ByVal X As Integer, ByVal Y As Integer, ByVal h As Integer)

        Dim pMono As New Pen(Color.Black)
        eg.DrawEllipse(pMono, X + 1, Y + 1, h - 2, h - 2)
        eg.DrawLine(pMono, X + 1, Y + 1, X + h - 1, Y + (h - 2))
        eg.DrawLine(pMono, X + 1, Y + (h - 2), X + h - 1, Y + 1)
        pMono.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a black circle of size h with a letter inside: "P", or "G" when nLangNum is 2. The
    ''' Tahoma font starts at 12 points and drops one point at a time until its line height fits
    ''' within h.
    ''' </summary>
    Public Sub DrawPolarity(ByVal eg As Graphics, ByVal X As Integer, ByVal Y As Integer, ByVal h As Integer)

        Dim pMono As New Pen(Color.Black)
        Dim bmono As New SolidBrush(Color.Black)
        Dim sText As String
        Dim fntText As Font
        Dim n As Integer
        n = 12
        sText = "P"
        If nLangNum = 2 Then sText = "G"
        fntText = New Font("Tahoma", n, FontStyle.Regular)
        Do While fntText.Height > h
            n = n - 1
            fntText = New Font("Tahoma", n, FontStyle.Regular)
        Loop
        eg.DrawEllipse(pMono, X + 1, Y + 1, h - 1, h - 1)
        eg.DrawString(sText, fntText, bmono, X + 2, Y + 1)
        pMono.Dispose()
        bmono.Dispose()
        fntText.Dispose()
    End Sub
    ''' <summary>
    ''' Fills tXRefData from Data\sxrNNNNN.wcx, where NNNNN is nBookcode times 100 in five digits,
    ''' so book 12 reads sxr01200.wcx. Each record is five 4-byte integers, 20 bytes in all, stored
    ''' from element 1 on with element 0 left empty. nLoadedBook changes even when the file is
    ''' missing, which leaves only element 0. An empty file returns at once, and read errors are
    ''' swallowed, with the file closed in Finally.
    ''' </summary>
    Public Sub LoadXRef(ByVal nBookcode As Integer, ByRef tXRefData() As XRefData)
        'Reads a Xref Indexes file into 
        Dim filXRef As FileStream
        Dim chtReader As BinaryReader
        Dim lCount, lOffset As Long
        Dim nCount As Integer
        nLoadedBook = nBookcode
        ReDim tXRefData(0)
        If File.Exists(sAppPath & "Data\sxr" & Format(nBookcode * 100, "00000") & ".wcx") = True Then
            filXRef = New FileStream(sAppPath & "Data\sxr" & Format(nBookcode * 100, "00000") & ".wcx", FileMode.Open, FileAccess.Read)
            chtReader = New BinaryReader(filXRef, fEnc)
        Else
            ReDim Preserve tXRefData(0) : Exit Sub
        End If
        Try
            chtReader.BaseStream.Seek(0, SeekOrigin.Begin)
            Cursor.Current = Cursors.WaitCursor
            If filXRef.Length = 0 Then Exit Sub
            lOffset = chtReader.BaseStream.Length
            ' Length \ 20 elements past index 0 hold every whole record; a trailing partial record
            ' raises an exception, which the Catch absorbs after the whole records are stored.
            ReDim Preserve tXRefData(lOffset \ 20)
            nCount = 1
            Do While chtReader.BaseStream.Position < lOffset
                With tXRefData(nCount)
                    .nChapter = chtReader.ReadInt32()       'Chapter number
                    .nSymRef = chtReader.ReadUInt32()        'pointer to rubric record
                    .nRefNo = chtReader.ReadInt32()      'cross reference number
                    .nRecNo = chtReader.ReadInt32()      'Record index for cross reference data
                    .nEntries = chtReader.ReadInt32()    'Number of cross references at this entry
                    'prepare for old source data
                    If .nChapter \ 100 <> nBookcode Then .nChapter = nBookcode * 100 + (.nChapter Mod 100)
                End With
                nCount += 1
            Loop
        Catch ex As Exception
        Finally
            chtReader.Close()
            filXRef.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Loads one rubric's reference numbers into elements 1 to nEntries of the shared aXRefPtr.
    ''' lOrdRef packs the parts: for 1205000317 the rubric is 317 (Mod 1000000), the chapter 1205 (\
    ''' 1000000) and the book 12 (\ 100000000). The first pXRefData entry with that rubric and
    ''' chapter and a positive count supplies nEntries and nRecNo. The nEntries argument is replaced
    ''' by that count, and if no entry qualifies, aXRefPtr keeps only element 0.
    ''' </summary>
    Public Function GetXRef(ByVal lOrdRef As Long, ByVal nEntries As Integer, ByRef pXRefData() As XRefData) As Boolean
        Dim filHandle As Integer
        Dim nCount As Integer
        Dim i, nSymRef, nIndex, nBook As Integer
        Try
            'Opens a cross reference data file
            nSymRef = lOrdRef Mod 1000000
            nBook = (lOrdRef \ 100000000)
            nIndex = lOrdRef \ 1000000
            ReDim aXRefPtr(0)
            lpString = sAppPath & "Data\scd" & Format(nBook * 100, "00000") & ".wcx"
            filHandle = FreeFile()
            ' Each random-access record is as long as one aXRefPtr element, as Len reports it.
            i = Len(aXRefPtr(0))
            FileOpen(filHandle, lpString, OpenMode.Random, , , i)
            For i = 0 To pXRefData.GetUpperBound(0)
                If pXRefData(i).nSymRef = nSymRef And pXRefData(i).nChapter = nIndex Then
                    nEntries = pXRefData(i).nEntries
                    If nEntries > 0 Then Exit For
                End If
            Next
            If i > pXRefData.GetUpperBound(0) Then Exit Function
            If filHandle > 0 Then
                ReDim Preserve aXRefPtr(nEntries)
                For nCount = 1 To nEntries
                    ' Record numbers are one-based and the block ends at nRecNo, so nRecNo 50 with
                    ' 3 entries reads records 48, 49 and 50.
                    FileGet(filHandle, aXRefPtr(nCount), pXRefData(i).nRecNo - nEntries + nCount)     'Init references array (unsorted)
                Next
            End If
        Catch ex As Exception
        Finally
            ' Runs on every exit, including the early one when no entry qualifies.
            FileClose(filHandle)
        End Try
    End Function
    ''' <summary>
    ''' Returns nEntries of the first pXRefData entry whose rubric and chapter match lOrdRef, split
    ''' as in GetXRef. Unlike GetXRef, it accepts an entry whose count is 0. No match or an
    ''' exception gives 0.
    ''' </summary>
    Public Function GetXRefCount(ByVal lOrdRef As Long, ByRef pXRefData() As XRefData) As Integer
        Dim i, nSymRef, nIndex As Integer
        Try
            nSymRef = lOrdRef Mod 1000000
            nIndex = (lOrdRef \ 1000000)
            For i = 0 To pXRefData.GetUpperBound(0)
                If pXRefData(i).nSymRef = nSymRef And pXRefData(i).nChapter = nIndex Then
                    GetXRefCount = pXRefData(i).nEntries : Exit Function
                End If
            Next
        Catch ex As Exception
            GetXRefCount = 0
        Finally
        End Try
    End Function
End Module
