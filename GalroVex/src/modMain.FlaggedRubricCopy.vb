' Copies the rubrics flagged in a symptom list into one clipboard row of the module-level
' two-dimensional clipboard arrays, then refreshes the clipboard and repertorisation windows. Each
' copied rubric takes the next free column of its row in ClipSymp and ClipData. Its remedies are
' appended to the shared flat ClipRem array and referenced by a first/last index pair stored in
' ClipData. Book and chapter names come from the selected tree path when there is one, otherwise
' from the dvChapter view. The window updates sit in the Finally block, so they run even when
' copying stops on an exception.
Imports System.Math
Imports OxyPlot


Partial Module modMain

    ''' <summary>
    ''' Flow: read the selected tree path, find the last filled column of the target row, then copy
    ''' either one rubric or every flagged rubric. Exceptions are swallowed by the empty Catch, so a
    ''' failure partway leaves the rubrics copied so far in place.
    ''' </summary>
    Public Sub CopyReptoClipboard(ByVal aSymptom() As modDeclare.Symptom, ByVal index As Integer, ByVal bF() As Boolean, Optional ByVal bSingleRep As Boolean = False, Optional ByVal nRepIndex As Integer = 0)
        ' Copies the repertorisation selected to respective clipboard
        ' bF() = True for those rubric selected
        ' bSingleRep True, copies only rubric at nRepIndex position to clipboard
        Dim tr As TreeNode
        Dim fc As FrmClip = Nothing
        ' t holds the selected node's path segments; t(1) is used as the book and t(2) as the
        ' chapter. It stays Nothing when neither tree branch below applies, which sends the
        ' chapter lookup to dvChapter.
        Dim t() As String = Nothing, fFrmRepert As FrmRepert
        ' j is the last filled column in the clipboard row. k is first the scan limit and later
        ' the running write index into ClipRem.
        Dim i, j, k, n As Integer
        Try

            ' When the path has only two segments, no chapter level is selected, so the node whose
            ' Chaptercode matches nLoadedChapter is located and expanded.
            If nTabCtlIndex = 1 Then
                t = fDRAVIRIO.TreeView1.SelectedNode.FullPath.Split(fDRAVIRIO.TreeView1.PathSeparator)
                'find the loaded chapter (even if it is the whole book)
                If t.GetUpperBound(0) = 1 Then
                    tr = TVFindvalue(fDRAVIRIO.TreeView1, nLoadedChapter, "Chaptercode")
                    If Not IsNothing(tr) Then tr.Expand()
                End If
            ElseIf nTabCtlIndex = 5 And srchIndex = 1 Then
                t = fDRAVIRIO.TreeView5.SelectedNode.FullPath.Split(fDRAVIRIO.TreeView5.PathSeparator)
                'find the loaded chapter (even if it is the whole book)
                If t.GetUpperBound(0) = 1 Then
                    tr = TVFindvalue(fDRAVIRIO.TreeView5, nLoadedChapter, "Chaptercode")
                    If Not IsNothing(tr) Then tr.Expand()
                End If
            End If

            'activate clipboard
            ActivateClipboard(index, fc)

            ' A single empty column means the row is empty, so j = -1 and the first rubric goes
            ' into column 0.
            If ClipSymp.GetUpperBound(1) = 0 And Len(ClipSymp(fc.clipindex, ClipSymp.GetUpperBound(1)).strRubric) = 0 Then
                j = -1
            Else
                k = ClipSymp.GetUpperBound(1)
                ' The loop looks for the first empty strRubric. If it finds none, j ends one past
                ' the upper bound and is pulled back to the last column. Example: upper bound 5
                ' with columns 0 to 2 filled: the loop stops at 3, j becomes 2, and the next
                ' rubric lands in column 3.
                For j = 0 To k
                    If Len(ClipSymp(fc.clipindex, j).strRubric) = 0 Then
                        Exit For
                    End If
                Next
                If j > ClipSymp.GetUpperBound(1) Then
                    j = ClipSymp.GetUpperBound(1)
                Else
                    j = j - 1
                End If
            End If

            If bSingleRep Then
                i = nRepIndex
                'copy rubric
                If bF(i) And aSymptom(i).lCrossRef > 0 Then
                    ' A column is taken only when NewRubric returns True; otherwise j is left
                    ' unchanged.
                    If NewRubric(aSymptom(i), fc) Then
                        j = j + 1
                        ' Only the last dimension can grow under ReDim Preserve, so the row count
                        ' stays fixed at 11 (0 to 10) while columns are added.
                        If j > ClipSymp.GetUpperBound(1) Then ReDim Preserve ClipSymp(10, j)
                        With ClipSymp(fc.clipindex, j)
                            .Initialize()
                            ' The whole structure is assigned from the source, then bHighlight is
                            ' forced to False so the copy starts unhighlighted.
                            ClipSymp(fc.clipindex, j) = aSymptom(i)
                            .bHighlight = False
                            .combine = aSymptom(i).combine
                            .iBkPt = aSymptom(i).iBkPt
                            .iBkSrc = aSymptom(i).iBkSrc
                            .iNumRem = aSymptom(i).iNumRem
                            .isrch = aSymptom(i).isrch
                            .lAudRef = aSymptom(i).lAudRef
                            .lBmpRef = aSymptom(i).lBmpRef
                            .lCrossRef = aSymptom(i).lCrossRef
                            .lOrdRef = aSymptom(i).lOrdRef
                            .lPosn = aSymptom(i).lPosn
                            .lRemAdd = aSymptom(i).lRemAdd
                            .lthemes = aSymptom(i).lthemes
                            .lVidRef = aSymptom(i).lVidRef
                            .strRubric = aSymptom(i).strRubric
                            .sNode = aSymptom(i).sNode
                            ' Polarity data is attached only when gnMMExtra contains "BGGP". The
                            ' file name uses lOrdRef \ 1000000 padded to five digits. Example:
                            ' lOrdRef 12000345 gives 12, so the file is Data\SDP00012.
                            If gnMMExtra.IndexOf("BGGP") > -1 Then
                                Dim oPol() As Polarities
                                Dim nIndex As Integer
                                ReDim oPol(0)
                                If FileExists(sAppPath & "Data\SDP" & Format(ClipSymp(fc.clipindex, j).lOrdRef \ 1000000, "00000")) Then
                                    PolarityReader(ClipSymp(fc.clipindex, j).lOrdRef \ 1000000, oPol, True)
                                    ' Array.BinarySearch needs the array sorted in the order
                                    ' PolFinder compares, which is why the sort must happen first.
                                    ' If the file is missing, oPol keeps its single default
                                    ' element.
                                    Array.Sort(oPol, New PolSorter)
                                End If
                                nIndex = Array.BinarySearch(oPol, ClipSymp(fc.clipindex, j).lOrdRef, New PolFinder)
                                If nIndex > -1 Then
                                    ' nTo is split the same way: nTo \ 1000000 is the second
                                    ' argument, and nTo Mod 1000000 + 1 is the first. The linked
                                    ' symptom and each of its lCrossRef remedies are stored on the
                                    ' clipboard entry.
                                    Dim oSymp As Symptom = GetRepertory(oPol(nIndex).nTo Mod 1000000 + 1, oPol(nIndex).nTo \ 1000000, True)
                                    ClipSymp(fc.clipindex, j).oPol = oSymp
                                    ReDim ClipSymp(fc.clipindex, j).oRem(oSymp.lCrossRef - 1)
                                    For nIndex = 0 To oSymp.lCrossRef - 1
                                        ClipSymp(fc.clipindex, j).oRem(nIndex) = GetRemedies(oSymp.iNumRem, nIndex, oSymp.lOrdRef \ 1000000, False)
                                    Next
                                End If
                            End If
                        End With

                        ' ClipData grows along its second dimension so it can be indexed by the
                        ' same column j as ClipSymp.
                        If j > ClipData.GetUpperBound(1) Then ReDim Preserve ClipData(ClipData.GetUpperBound(0), j)
                        ' Counter records the rubric's 1-based position in the source list. Weight
                        ' starts at 1 and the elimination, causation and rule-out flags start
                        ' cleared.
                        ClipData(fc.clipindex, j).Counter = i + 1
                        ClipData(fc.clipindex, j).Weight = 1
                        ClipData(fc.clipindex, j).Elim = False
                        ClipData(fc.clipindex, j).Caus = False
                        ClipData(fc.clipindex, j).RuleOut = False

                        'find the chapter to which it belongs
                        If Not IsNothing(t) Then
                            ' With three or more path segments, the book and chapter names come
                            ' straight from the tree path.
                            If t.GetUpperBound(0) >= 2 Then
                                ClipData(fc.clipindex, j).Chapter = t(2)
                                ClipData(fc.clipindex, j).Book = t(1)
                            Else
                                Dim row As Integer
                                ' The row is looked up by the value lOrdRef \ 1000000. In
                                ' dvChapter, column 1 supplies the book and column 2 the chapter.
                                row = dvChapter.Find(aSymptom(i).lOrdRef \ 1000000)
                                If row = -1 Then
                                    'rare situation
                                    If t.GetLength(0) = 3 Then
                                        ClipData(fc.clipindex, j).Chapter = t(2)
                                    Else
                                        ClipData(fc.clipindex, j).Chapter = ""
                                    End If
                                    ' If the lookup fails, the book still comes from the path
                                    ' segment t(1).
                                    ClipData(fc.clipindex, j).Book = t(1)
                                Else
                                    ClipData(fc.clipindex, j).Chapter = CStr(dvChapter(row)(2))
                                    ClipData(fc.clipindex, j).Book = CStr(dvChapter(row)(1))
                                End If

                            End If
                        Else
                            Dim row As Integer
                            ' Here the result of Find is used without checking for -1.
                            row = dvChapter.Find(aSymptom(i).lOrdRef \ 1000000)
                            ClipData(fc.clipindex, j).Chapter = CStr(dvChapter(row)(2))
                            ClipData(fc.clipindex, j).Book = CStr(dvChapter(row)(1))

                        End If

                        'store pointer to the remedies in remedy array
                        ClipData(fc.clipindex, j).Firstrem = ClipRem.GetUpperBound(0) + 1
                        k = ClipRem.GetUpperBound(0)
                        ReDim Preserve ClipRem(UBound(ClipRem) + aSymptom(i).lCrossRef)
                        For n = 0 To aSymptom(i).lCrossRef - 1
                            k = k + 1
                            ClipRem(k) = GetRemedies(aSymptom(i).iNumRem, n, aSymptom(i).lOrdRef \ 1000000, False)
                        Next
                        ClipData(fc.clipindex, j).Lastrem = k

                        'equalisation
                        If bEqualisation Then RepEqualisation(ClipData(fc.clipindex, j), ClipRem)
                        ' The ordinal reference and its add value are recorded in anRubrictoClip.
                        ' An entry is skipped when IndexOf already finds an equal one, so each
                        ' pair is listed once.
                        Dim rrub As CBRubs
                        With rrub
                            .lOrdref = aSymptom(i).lOrdRef
                            .nAdd = aSymptom(i).lOrdRefAdd
                            If anRubrictoClip.IndexOf(rrub) = -1 Then anRubrictoClip.Add(rrub)
                        End With
                    End If
                End If
            Else
                ' This branch repeats the single-rubric steps for every index. j carries over
                ' between iterations, so the copied rubrics fill consecutive columns.
                For i = 0 To aSymptom.GetUpperBound(0)
                    'copy rubric
                    If bF(i) And aSymptom(i).lCrossRef > 0 Then
                        If NewRubric(aSymptom(i), fc) Then
                            j = j + 1
                            If j > ClipSymp.GetUpperBound(1) Then ReDim Preserve ClipSymp(10, j)
                            With ClipSymp(fc.clipindex, j)
                                .Initialize()
                                ClipSymp(fc.clipindex, j) = aSymptom(i)
                                .bHighlight = False
                                .combine = aSymptom(i).combine
                                .iBkPt = aSymptom(i).iBkPt
                                .iBkSrc = aSymptom(i).iBkSrc
                                .iNumRem = aSymptom(i).iNumRem
                                .isrch = aSymptom(i).isrch
                                .lAudRef = aSymptom(i).lAudRef
                                .lBmpRef = aSymptom(i).lBmpRef
                                .lCrossRef = aSymptom(i).lCrossRef
                                .lOrdRef = aSymptom(i).lOrdRef
                                .lPosn = aSymptom(i).lPosn
                                .lRemAdd = aSymptom(i).lRemAdd
                                .lthemes = aSymptom(i).lthemes
                                .lVidRef = aSymptom(i).lVidRef
                                .strRubric = aSymptom(i).strRubric
                                .sNode = aSymptom(i).sNode
                                If gnMMExtra.IndexOf("BGGP") > -1 Then
                                    Dim oPol() As Polarities
                                    Dim nIndex As Integer
                                    ReDim oPol(0)
                                    If FileExists(sAppPath & "Data\SDP" & Format(ClipSymp(fc.clipindex, j).lOrdRef \ 1000000, "00000")) Then
                                        PolarityReader(ClipSymp(fc.clipindex, j).lOrdRef \ 1000000, oPol, True)
                                        Array.Sort(oPol, New PolSorter)
                                    End If
                                    nIndex = Array.BinarySearch(oPol, ClipSymp(fc.clipindex, j).lOrdRef, New PolFinder)
                                    If nIndex > -1 Then
                                        Dim oSymp As Symptom = GetRepertory(oPol(nIndex).nTo Mod 1000000 + 1, oPol(nIndex).nTo \ 1000000, True)
                                        ClipSymp(fc.clipindex, j).oPol = oSymp
                                        ReDim ClipSymp(fc.clipindex, j).oRem(oSymp.lCrossRef - 1)
                                        For nIndex = 0 To oSymp.lCrossRef - 1
                                            ClipSymp(fc.clipindex, j).oRem(nIndex) = GetRemedies(oSymp.iNumRem, nIndex, oSymp.lOrdRef \ 1000000, False)
                                        Next
                                    End If
                                End If
                            End With

                            If j > ClipData.GetUpperBound(1) Then ReDim Preserve ClipData(ClipData.GetUpperBound(0), j)
                            ClipData(fc.clipindex, j).Counter = i + 1
                            ClipData(fc.clipindex, j).Weight = 1
                            ClipData(fc.clipindex, j).Elim = False
                            ClipData(fc.clipindex, j).Caus = False
                            ClipData(fc.clipindex, j).RuleOut = False

                            'find the chapter to which it belongs
                            If Not IsNothing(t) Then
                                If t.GetUpperBound(0) >= 2 Then
                                    ClipData(fc.clipindex, j).Chapter = t(2)
                                    ClipData(fc.clipindex, j).Book = t(1)
                                Else
                                    ' Unlike the single-rubric branch, a failed lookup here always
                                    ' sets an empty chapter name.
                                    Dim row As Integer = dvChapter.Find(aSymptom(i).lOrdRef \ 1000000)
                                    If row = -1 Then
                                        ClipData(fc.clipindex, j).Chapter = ""
                                        ClipData(fc.clipindex, j).Book = t(1)
                                    Else
                                        ClipData(fc.clipindex, j).Chapter = dvChapter(row)(2)
                                        ClipData(fc.clipindex, j).Book = CStr(dvChapter(row)(1))
                                    End If
                                End If
                            Else
                                Dim row As Integer = dvChapter.Find(aSymptom(i).lOrdRef \ 1000000)
                                ClipData(fc.clipindex, j).Chapter = dvChapter(row)(2)
                                ClipData(fc.clipindex, j).Book = CStr(dvChapter(row)(1))

                            End If

                            'store pointer to the remedies in remedy array
                            ClipData(fc.clipindex, j).Firstrem = ClipRem.GetUpperBound(0) + 1
                            k = ClipRem.GetUpperBound(0)
                            ReDim Preserve ClipRem(UBound(ClipRem) + aSymptom(i).lCrossRef)
                            For n = 0 To aSymptom(i).lCrossRef - 1
                                k = k + 1
                                ClipRem(k) = GetRemedies(aSymptom(i).iNumRem, n, aSymptom(i).lOrdRef \ 1000000, False)
                            Next
                            ClipData(fc.clipindex, j).Lastrem = k

                            'equalisation
                            If bEqualisation Then RepEqualisation(ClipData(fc.clipindex, j), ClipRem)
                            Dim rrub As CBRubs
                            With rrub
                                .lOrdref = aSymptom(i).lOrdRef
                                .nAdd = aSymptom(i).lOrdRefAdd
                                If anRubrictoClip.IndexOf(rrub) = -1 Then anRubrictoClip.Add(rrub)
                            End With
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
        Finally
            ' The changed flag is set whether or not any rubric was actually copied.
            bChangedClipboards = True
            If fc IsNot Nothing AndAlso fc.WindowState <> FormWindowState.Maximized Then
                Dim nTot As Integer
                ' PaintPage draws into the display picture and returns the total content height.
                ' That height is used to resize the window.
                Using gPaint As Graphics = fc.PicDisplay.CreateGraphics
                    nTot = fc.PaintPage(fc.PicDisplay, New PaintEventArgs(gPaint, New Rectangle(0, 0, fc.PicDisplay.Width, fc.PicDisplay.Height)))
                End Using
                ' The form is sized so the picture area fits the content plus 10 pixels. Example:
                ' nTot 400, form 300, picture 250 gives 400 + 300 - 250 + 10 = 460. The height is
                ' then clamped so the form does not extend past the desktop bottom.
                fc.Height = nTot + fc.Height - fc.PicDisplay.Height + 10
                If fc.Bottom > DeskTopRct.Bottom Then fc.Height = DeskTopRct.Height - fc.Top
            End If
            If fc IsNot Nothing Then fc.Visible = False
            ' With automatic repertorisation on, the form bound to this clipboard index is redrawn
            ' and shown, or a new one is created when none exists.
            If bAutoRepert Then
                Dim fr As FrmRepert = Nothing
                Dim bFound As Boolean = False
                For Each fr In cRepertForm
                    If fr.clipindex = index Then
                        bFound = True
                        fr.Redraw()
                        fr.Show()
                        fr.BringToFront()
                        ' Any non-Normal state (Normal is 0) is reset to Normal before the height
                        ' is increased.
                        If fr.WindowState Then fr.WindowState = FormWindowState.Normal
                        ' The height grows by nRemHt × 4 for each upper-bound step of g_aRSSymp,
                        ' making room for the extra symptom rows.
                        If Not IsNothing(g_aRSSymp) Then fr.Height = fr.Height + nRemHt * UBound(g_aRSSymp) * 4
                        fr.Refresh()
                        ' A synthetic mouse move with no buttons, position (0,0) and delta 10
                        ' triggers the form's own mouse-move handling after the refresh.
                        fr.PicSymp_MouseMove(fr.PicSymp, New MouseEventArgs(MouseButtons.None, 0, 0, 0, 10))
                    End If
                Next
                If Not bFound Then
                    fFrmRepert = New FrmRepert
                    fFrmRepert.clipindex = CShort(index)
                    fr = fFrmRepert
                    ' The new form is keyed "R" followed by the index, matching the clipindex that
                    ' the search loop above compares against.
                    cRepertForm.Add(fr, "R" & index.ToString)
                    fr.Show()
                    If fr.WindowState Then fr.WindowState = FormWindowState.Normal
                    If Not IsNothing(g_aRSSymp) Then fr.Height = fr.Height + nRemHt * UBound(g_aRSSymp) * 4
                    fr.Refresh()
                    fr.PicSymp_MouseMove(fr.PicSymp, New MouseEventArgs(MouseButtons.None, 0, 0, 0, 10))
                End If
            End If
            ' The repertorise menu item is enabled on every exit path, including after a swallowed
            ' exception.
            fDRAVIRIO.TsddRepertorise.Enabled = True
        End Try

    End Sub


End Module
