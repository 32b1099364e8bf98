' Merges several entries of one clipboard row into a single combined rubric entry, after a dialog
' has asked for the new rubric name and the grade options. The clipboard is held in ClipSymp and
' ClipData, addressed as (row, slot). Each entry owns a contiguous range Firstrem..Lastrem in the
' flat ClipRem array and may also have an extra uRem list. The chosen remedies are either pooled
' as a union or cut down to those common to every source entry, and the result is appended to
' ClipRem as a new range. Copies of the source entries go to aCombinedSymp/aCombinedData, the
' sources are removed from the row, the combined entry takes a free slot, and the clipboard views
' are redrawn.
Imports System.Data.OleDb
Imports C1.C1Zip
Imports C1.C1Zip.ZipConstants
Imports System.IO.Compression
Imports PVS.MediaPlayer

Partial Module modMain
#Region "Clipboard"

    ''' <summary>
    ''' When booAll is True, every slot of row Index takes part; otherwise only slots with
    ''' bHighlight set do. Any runtime error jumps to the Horst handler at the end.
    ''' </summary>
    Public Sub CombineRubrics(ByVal booAll As Boolean, ByVal Index As Integer)
        Dim strRubinput As String = ""
        Dim j As Integer, i As Integer, k As Integer, l As Integer, lTmpRem As Integer, m As Integer, n As Integer, o As Integer, nCount As Integer
        Dim PatientData As New FrmCboRubric
        Dim RemList As New List(Of Drug)
        Dim rems((100)) As Drug
        Dim Index2 As Integer = -1
        Dim DeltaSymp As New Symptom
        Dim DeltaData As New ClipItem
        Dim DeltaBackup As New Symptom
        On Error GoTo Horst
        ' Builds the suggested name from the chosen rubric texts joined with "/", so "Head" and
        ' "Pain" give "Head/Pain". The dialog is prefilled only when three or fewer entries are
        ' chosen.
        For n = 0 To ClipSymp.GetUpperBound(1)
            If ClipSymp(Index, n).bHighlight = True Or booAll = True Then
                nCount = nCount + 1
                If strRubinput.Length > 0 Then strRubinput = strRubinput & "/"
                strRubinput = strRubinput & ClipSymp(Index, n).strRubric
            End If
        Next
        If nCount <= 3 Then PatientData.TxtRubric.Text = strRubinput
        ' From here on nCount stays 0, so the later resize test compares only the free-slot index
        ' against the current bound.
        nCount = 0

        PatientData.FraGrade.Visible = True
        PatientData.GroupBox1.Visible = True

        PatientData.ShowDialog()
        Cursor.Current = Cursors.WaitCursor
        ' These values are read once the modal dialog has closed. The grade checkboxes
        ' ChkGrade1..ChkGrade5 are read further down from the same form object, so it is disposed
        ' only at the end.
        Dim strRubric As String = PatientData.strRubric, nGrade As Integer = PatientData.nGrade ' 0 = every grade of each remedy in crossreference, chosen grad exists afterwards
        ' 1 = take highest grade in any crossreference for each remedy
        ' 2 = take lowest grade
        Dim bIgnoreAuth As Boolean = PatientData.OptAllRemedy.Checked
        PatientData.Close()

        ' An empty rubric name cancels the whole operation: no array changes, and only the dialog
        ' is disposed.
        If Len(strRubric) > 0 Then
            Dim bLoad As Boolean, nGradeFix As Integer = 1
            Dim TempData As New ClipItem
            Dim FrmSource As FrmClip
            ' Finds the first free slot, marked by Counter = 0. If the row has none, n ends one
            ' past the upper bound. The new entry's Counter is that index plus one.
            For n = 0 To ClipData.GetUpperBound(1)
                If ClipData(Index, n).Counter = 0 Then Exit For
            Next
            o = n  ' needed for last deleted cell
            TempData.Counter = n + 1
            TempData.Book = "Combined Rubric"
            TempData.Chapter = ""

            ' ClipRem(0) holding -1 is treated as an empty store, so no spacer cell is added.
            ' Either way the new block starts at the next index after the current end, and that
            ' index becomes Firstrem.
            If ClipRem(0).iCodeRem <> -1 Then ReDim Preserve ClipRem(ClipRem.GetUpperBound(0) + 1) ' keep one free cell between sets
            i = ClipRem.GetUpperBound(0) + 1
            ReDim Preserve ClipRem(i)
            TempData.Firstrem = i

            ' This branch pools the remedies of all chosen entries (union), with each remedy
            ' appearing once in the new block.
            If bIgnoreAuth = True Then
                For n = 0 To ClipData.GetUpperBound(1)
                    If ClipSymp(Index, n).bHighlight = True And booAll = False Or booAll = True Then
                        RemList.Clear()
                        ' An entry's remedies are its ClipRem cells Firstrem..Lastrem followed by
                        ' any remedies in its own uRem list.
                        l = ClipData(Index, n).Firstrem
                        lTmpRem = ClipData(Index, n).Lastrem
                        For j = l To lTmpRem
                            RemList.Add(ClipRem(j))
                        Next
                        If IsNothing(ClipSymp(Index, n).uRem) = False Then
                            l = ClipSymp(Index, n).uRem.Count - 1
                            For j = 0 To l
                                RemList.Add(ClipSymp(Index, n).uRem(j))
                            Next
                        End If
                        lTmpRem = RemList.Count - 1
                        For j = 0 To lTmpRem ' combined remedies
                            bLoad = False
                            ' iCodeRem packs grade and remedy: 30412 \ 10000 = 3 is the grade and
                            ' 30412 Mod 10000 = 412 is the remedy. Grades 1 to 5 pass only if
                            ' their checkbox is ticked; any other grade always passes.
                            Select Case RemList(j).iCodeRem \ 10000
                                Case 1
                                    bLoad = PatientData.ChkGrade1.Checked
                                Case 2
                                    bLoad = PatientData.ChkGrade2.Checked
                                Case 3
                                    bLoad = PatientData.ChkGrade3.Checked
                                Case 4
                                    bLoad = PatientData.ChkGrade4.Checked
                                Case 5
                                    bLoad = PatientData.ChkGrade5.Checked
                                Case Else
                                    bLoad = True
                            End Select
                            If bLoad = True Then
                                ' A remedy whose source code is listed in asAuthEx is skipped.
                                ' bLoad is reused from here to mean "already in the new block".
                                bLoad = (asAuthEx.IndexOf(RemList(j).iCodeSrc) > -1)
                                If bLoad = False Then ' remedy already exists? Overwrite with highest grade, if not load it
                                    ' Only the cells written so far for this block (Firstrem..i-1)
                                    ' are searched. With nGrade 1, an existing 10412 meeting an
                                    ' incoming 30412 becomes 30412. With nGrade 2 the lower grade
                                    ' wins. With nGrade 0 the first one kept stays.
                                    For k = TempData.Firstrem To i - 1
                                        If ClipRem(k).iCodeRem Mod 10000 = RemList(j).iCodeRem Mod 10000 Then
                                            If nGrade = 1 And ClipRem(k).iCodeRem \ 10000 < RemList(j).iCodeRem \ 10000 Then
                                                ClipRem(k).iCodeRem = (RemList(j).iCodeRem \ 10000) * 10000 + RemList(j).iCodeRem Mod 10000
                                            ElseIf nGrade = 2 And ClipRem(k).iCodeRem \ 10000 > RemList(j).iCodeRem \ 10000 Then
                                                ClipRem(k).iCodeRem = (RemList(j).iCodeRem \ 10000) * 10000 + RemList(j).iCodeRem Mod 10000
                                            End If
                                            bLoad = True
                                            Exit For
                                        End If
                                    Next k
                                    ' Appends a remedy that is not in the block yet. With nGrade 0
                                    ' its grade is forced to nGradeFix (1), so 30412 is stored as
                                    ' 10412. A code of -1 is not copied, but its cell still counts
                                    ' toward the block.
                                    If bLoad = False Then
                                        ReDim Preserve ClipRem(i)
                                        If RemList(j).iCodeRem <> -1 Then
                                            If nGrade = 0 And RemList(j).iCodeRem \ 10000 <> nGradeFix Then
                                                ClipRem(i).iCodeRem = nGradeFix * 10000 + (RemList(j).iCodeRem Mod 10000)
                                            Else
                                                ClipRem(i).iCodeRem = RemList(j).iCodeRem
                                            End If
                                            ClipRem(i).iCodeSrc = RemList(j).iCodeSrc
                                        End If
                                        i = i + 1
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            Else
                ' This branch keeps only remedies common to all chosen entries (intersection). i
                ' counts the chosen entries that have a rubric text, and that count is the number
                ' of matches a remedy needs.
                i = 0
                For j = 0 To ClipSymp.GetUpperBound(1)
                    If (ClipSymp(Index, j).bHighlight = True And booAll = False Or booAll = True) And Len(ClipSymp(Index, j).strRubric) > 0 Then
                        i += 1
                    End If
                Next
                Dim minIndex = -1
                Dim bestMatch As Integer
                ' Picks as base (bestMatch) the chosen entry with the fewest remedies that pass
                ' the grade and asAuthEx filters. The strict comparison keeps the first entry on
                ' ties.
                For n = 0 To ClipSymp.GetUpperBound(1)
                    If (ClipSymp(Index, n).bHighlight = True And booAll = False Or booAll = True) And Len(ClipSymp(Index, n).strRubric) > 0 Then
                        Index2 = 0
                        RemList.Clear()
                        l = ClipData(Index, n).Firstrem
                        lTmpRem = ClipData(Index, n).Lastrem
                        For j = l To lTmpRem
                            RemList.Add(ClipRem(j))
                        Next
                        If IsNothing(ClipSymp(Index, n).uRem) = False Then
                            l = ClipSymp(Index, n).uRem.Count - 1
                            For j = 0 To l
                                RemList.Add(ClipSymp(Index, n).uRem(j))
                            Next
                        End If

                        lTmpRem = RemList.Count - 1
                        For j = 0 To lTmpRem ' combined remedies
                            bLoad = False
                            Select Case RemList(j).iCodeRem \ 10000
                                Case 1
                                    bLoad = PatientData.ChkGrade1.Checked
                                Case 2
                                    bLoad = PatientData.ChkGrade2.Checked
                                Case 3
                                    bLoad = PatientData.ChkGrade3.Checked
                                Case 4
                                    bLoad = PatientData.ChkGrade4.Checked
                                Case 5
                                    bLoad = PatientData.ChkGrade5.Checked
                                Case Else
                                    bLoad = True
                            End Select
                            If bLoad = True Then
                                bLoad = (asAuthEx.IndexOf(RemList(j).iCodeSrc) > -1)
                                If bLoad = False Then
                                    Index2 += 1
                                End If
                            End If
                        Next
                        If minIndex = -1 Or minIndex > Index2 Then
                            minIndex = Index2
                            bestMatch = n
                        End If
                    End If
                Next
                Index2 = -1
                RemList.Clear()
                ' Rebuilds the remedy list of the base entry. Each base remedy that passes the
                ' grade filter is then looked up in the other chosen entries.
                l = ClipData(Index, bestMatch).Firstrem
                lTmpRem = ClipData(Index, bestMatch).Lastrem
                For j = l To lTmpRem
                    RemList.Add(ClipRem(j))
                Next
                If IsNothing(ClipSymp(Index, bestMatch).uRem) = False Then
                    l = ClipSymp(Index, bestMatch).uRem.Count - 1
                    For j = 0 To l
                        RemList.Add(ClipSymp(Index, bestMatch).uRem(j))
                    Next
                End If

                lTmpRem = RemList.Count - 1

                For j = 0 To lTmpRem ' combined remedies
                    bLoad = False
                    Select Case RemList(j).iCodeRem \ 10000
                        Case 1
                            bLoad = PatientData.ChkGrade1.Checked
                        Case 2
                            bLoad = PatientData.ChkGrade2.Checked
                        Case 3
                            bLoad = PatientData.ChkGrade3.Checked
                        Case 4
                            bLoad = PatientData.ChkGrade4.Checked
                        Case 5
                            bLoad = PatientData.ChkGrade5.Checked
                        Case Else
                            bLoad = True
                    End Select

                    If bLoad Then
                        ' counter starts at 1 for the base entry. Each other chosen slot adds one
                        ' for the first same-numbered remedy in its ClipRem range whose source is
                        ' not in asAuthEx, and one more for such a match in its uRem list.
                        ' Example: with three entries and the remedy found once in each of the
                        ' other two, counter = 3 = i and the remedy is kept.
                        Dim counter As Integer = 1
                        For n = 0 To ClipData.GetUpperBound(1)
                            If ((ClipSymp(Index, n).bHighlight = True And booAll = False Or booAll = True) And
                                 n <> bestMatch) Then
                                l = ClipData(Index, n).Firstrem
                                lTmpRem = ClipData(Index, n).Lastrem
                                For k = l To lTmpRem
                                    If RemList(j).iCodeRem Mod 10000 = ClipRem(k).iCodeRem Mod 10000 Then
                                        bLoad = (asAuthEx.IndexOf(ClipRem(k).iCodeSrc) <> -1)
                                        If Not bLoad Then
                                            counter += 1
                                        End If
                                        Exit For
                                    End If
                                Next
                                If Not IsNothing(ClipSymp(Index, n).uRem) Then
                                    lTmpRem = ClipSymp(Index, n).uRem.Count - 1
                                    For k = 0 To lTmpRem
                                        If RemList(j).iCodeRem Mod 10000 = ClipSymp(Index, n).uRem(k).iCodeRem Mod 10000 Then
                                            bLoad = (asAuthEx.IndexOf(ClipSymp(Index, n).uRem(k).iCodeSrc) <> -1)
                                            If Not bLoad Then
                                                counter += 1
                                            End If
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        Next
                        If counter = i Then
                            Index2 = Index2 + 1
                            ' rems starts with 101 cells (0..100) and grows in steps of 100 beyond
                            ' the index needed.
                            If Index2 > rems.GetUpperBound(0) Then
                                ReDim Preserve rems(Index2 + 100)
                            End If
                            If Not RemList(j).iCodeRem = -1 Then
                                rems(Index2) = RemList(j)
                            End If
                        End If
                    End If
                Next
                ' Trims rems to Index2 + 1 cells; when nothing matched it becomes an empty array.
                If Index2 < rems.GetUpperBound(0) Then
                    ReDim Preserve rems(Index2)
                End If
                ' With no common remedy, the second dimension of ClipData and ClipSymp is cut
                ' after the last slot in use in any row, and no combined rubric is added.
                If Index2 = -1 Then
                    MsgBox(LocGetStr(ELocGuruStringID.LocGuru_str))
                    ' Starting from the row's first free slot, o becomes one past the last slot in
                    ' use in any row. For example, a last used slot of 4 gives o = 5 and a new
                    ' upper bound of 4.
                    For k = 0 To ClipData.GetUpperBound(0)
                        For m = o To ClipData.GetUpperBound(1)
                            If ClipData(k, m).Counter <> 0 Then o = m + 1
                        Next m
                    Next k
                    ReDim Preserve ClipData(UBound(ClipData, 1), o - 1)
                    ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), o - 1)
                    PatientData.Dispose()
                    Exit Sub
                Else
                    ' i starts at ClipRem's current end, which is the cell reserved as Firstrem.
                    ' If the range of the slot just before the free slot reaches that far, i is
                    ' moved past it.
                    i = ClipRem.GetUpperBound(0)
                    If o > 0 Then
                        If ClipData(Index, o - 1).Lastrem >= i Then
                            i = ClipData(Index, o - 1).Lastrem + 1
                            ReDim Preserve ClipRem(i)
                        End If
                    End If
                    ' Grows ClipRem by exactly Index2 + 1 cells and copies the common remedies
                    ' from i onward, applying the same grade-1 rule for nGrade 0.
                    ReDim Preserve ClipRem(ClipRem.GetUpperBound(0) + Index2 + 1)
                    For k = 0 To Index2
                        ClipRem(i) = rems(k)
                        If nGrade = 0 And rems(k).iCodeRem \ 10000 <> nGradeFix Then
                            ClipRem(i).iCodeRem = nGradeFix * 10000 + (rems(k).iCodeRem Mod 10000)
                        End If
                        i = i + 1
                    Next
                End If
            End If

            ' Lastrem is the last cell written. When nothing was added it equals Firstrem - 1,
            ' giving a count of 0.
            TempData.Lastrem = i - 1
            If bEqualisation Then RepEqualisation(TempData, ClipRem)
            Call MoveToEndRem(ClipRem, 0, TempData.Firstrem, TempData.Lastrem)
            If nWeight = 0 Then
                TempData.Weight = 1
            Else
                TempData.Weight = nWeight
            End If

            DeltaSymp.Initialize()
            DeltaSymp.strRubric = strRubric
            BreakSymptom(strRubric, DeltaSymp.sNode, Nothing, 0, 0)
            ' Both counts come from the block size; for example, Firstrem 50 and Lastrem 57 give
            ' 8.
            DeltaSymp.lCrossRef = TempData.Lastrem - TempData.Firstrem + 1
            DeltaSymp.iNumRem = TempData.Lastrem - TempData.Firstrem + 1
            Dim lIndexFirstSet As Integer
            ' An array whose single element has an empty rubric counts as empty, so the first copy
            ' lands at position 0.
            lIndexFirstSet = UBound(aCombinedSymp)
            If lIndexFirstSet = 0 And Len(aCombinedSymp(0).strRubric) = 0 Then lIndexFirstSet = -1
            For n = 0 To ClipData.GetUpperBound(1)
                If (ClipSymp(Index, n).bHighlight = True And booAll = False Or booAll = True) Then
                    lIndexFirstSet = lIndexFirstSet + 1
                    ReDim Preserve aCombinedSymp(0 To lIndexFirstSet)
                    ReDim Preserve aCombinedData(0 To lIndexFirstSet)
                    aCombinedSymp(lIndexFirstSet) = ClipSymp(Index, n)
                    aCombinedData(lIndexFirstSet) = ClipData(Index, n)
                    ' combine records where the source copies sit in aCombinedSymp, for example
                    ' "4;5;6", tying the new entry back to its sources.
                    If Len(DeltaSymp.combine) > 0 Then DeltaSymp.combine = DeltaSymp.combine & ";"
                    DeltaSymp.combine = DeltaSymp.combine & lIndexFirstSet
                End If
            Next
            n = ClipData.GetUpperBound(1)

            ' n becomes the first slot with Counter <= 0, or the upper bound if every slot is
            ' used. Shifting during removal stops there.
            For m = 0 To ClipData.GetUpperBound(1)
                If ClipData(Index, m).Counter <= 0 Then
                    n = m
                    Exit For
                End If
            Next
            If nCount + n > ClipData.GetUpperBound(1) Then
                ReDim Preserve ClipData(UBound(ClipData, 1), nCount + n)
                ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), n + nCount)
            End If

            ' Removes the source entries from the row before the combined entry is placed.
            If booAll Then
                Do While ClipData.GetUpperBound(1) >= 1
                    bLoad = False
                    ' The loop ends once no slot before the last has a non-empty Chapter. Combined
                    ' entries carry an empty Chapter, so they do not keep the loop going.
                    For m = 0 To ClipData.GetUpperBound(1) - 1
                        If Len(ClipData(Index, m).Chapter) > 0 Then
                            o = m
                            bLoad = True
                            Exit For
                        End If
                    Next
                    If bLoad = False Then Exit Do 'WRITE DELTASYMP
                    ' o is reset to 0, so each pass removes the entry at the front of the row.
                    o = 0
                    bLoad = False
                    For k = 0 To ClipData.GetUpperBound(0)
                        If k <> Index And ClipData(k, o).Counter <> 0 Then
                            bLoad = True
                            Exit For
                        End If
                    Next

                    'Write over deleted entry
                    For k = o + 1 To n
                        ClipData(Index, k - 1) = ClipData(Index, k)
                    Next k
                    ClipData(Index, k - 1) = DeltaData
                    For m = o + 1 To n
                        ClipSymp(Index, m - 1) = ClipSymp(Index, m)
                    Next m
                    ClipSymp(Index, m - 1) = DeltaBackup
                    n = n - 1
                Loop
                bLoad = False
                ' The combined entry goes into the first slot whose rubric text is Nothing.
                For m = 0 To ClipSymp.GetUpperBound(1)
                    If IsNothing(ClipSymp(Index, m).strRubric) Then
                        bLoad = True
                        ClipSymp(Index, m) = DeltaSymp
                        ClipData(Index, m) = TempData
                        Exit For
                    End If
                Next
                ' If no such slot exists, the last slot column is dropped and the entry is written
                ' into the new last column. With a single column, ReDim without Preserve clears
                ' every row.
                If bLoad = False Then
                    If ClipData.GetUpperBound(1) > 0 Then
                        ReDim Preserve ClipData(ClipData.GetUpperBound(0), ClipData.GetUpperBound(1) - 1)
                    Else
                        ReDim ClipData(ClipData.GetUpperBound(0), 0)
                    End If
                    If ClipSymp.GetUpperBound(1) > 0 Then
                        ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), ClipSymp.GetUpperBound(1) - 1)
                    Else
                        ReDim ClipSymp(ClipSymp.GetUpperBound(0), 0)
                    End If
                    ClipSymp(Index, ClipSymp.GetUpperBound(1)) = DeltaSymp
                    ClipData(Index, ClipData.GetUpperBound(1)) = TempData
                End If
            Else
                ' Each pass removes the first highlighted slot still in use within 0..n, with a
                ' bound check because n can exceed the slot range. The same shift-and-clear as
                ' above then applies.
                Do
                    bLoad = False
                    For k = 0 To n
                        If Not (k > ClipSymp.GetUpperBound(1)) Then
                            If ClipSymp(Index, k).bHighlight = True And ClipData(Index, k).Counter <> 0 Then 'Remove entry from ClipSymp/ClipData
                                o = k
                                bLoad = True
                                Exit For
                            End If
                        End If
                    Next k
                    If bLoad = False Then Exit Do 'WRITE DELTASYMP
                    bLoad = False
                    For m = 0 To ClipData.GetUpperBound(0)
                        If m <> Index And ClipData(m, o).Counter <> 0 Then
                            bLoad = True
                            Exit For
                        End If
                    Next m

                    'Write over deleted entry
                    For m = o + 1 To n
                        ClipData(Index, m - 1) = ClipData(Index, m)
                    Next m
                    ClipData(Index, m - 1) = DeltaData
                    For k = o + 1 To n
                        ClipSymp(Index, k - 1) = ClipSymp(Index, k)
                    Next k
                    ClipSymp(Index, k - 1) = DeltaBackup
                    n = n - 1
                Loop
                bLoad = False
                ' The placement rules here are the same as in the booAll branch.
                For k = 0 To ClipSymp.GetUpperBound(1)
                    If IsNothing(ClipSymp(Index, k).strRubric) Then
                        bLoad = True
                        ClipSymp(Index, k) = DeltaSymp
                        ClipData(Index, k) = TempData
                        Exit For
                    End If
                Next k
                If bLoad = False Then
                    If ClipData.GetUpperBound(1) > 0 Then
                        ReDim Preserve ClipData(ClipData.GetUpperBound(0), ClipData.GetUpperBound(1) - 1)
                    Else
                        ReDim ClipData(ClipData.GetUpperBound(0), 0)
                    End If
                    If ClipSymp.GetUpperBound(1) > 0 Then
                        ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), ClipSymp.GetUpperBound(1) - 1)
                    Else
                        ReDim ClipSymp(ClipSymp.GetUpperBound(0), 0)
                    End If
                    ClipSymp(Index, ClipSymp.GetUpperBound(1)) = DeltaSymp
                    ClipData(Index, ClipData.GetUpperBound(1)) = TempData
                End If
            End If
            ' Flags the clipboards as changed, then redraws the main clip picture and every open
            ' clipboard form after activating row Index with no source form.
            bChangedClipboards = True
            fDRAVIRIO.PicClips.Refresh()
            FrmSource = Nothing
            ActivateClipboard(Index, FrmSource)
            For Each FrmSource In cClipForm
                FrmSource.PicClips.Refresh()
            Next
        End If
        ' Releases the remedy buffer before the dialog is disposed.
        rems = Nothing
        PatientData.Dispose()
        Exit Sub

Horst:
        ' Error 400 shows the dialog modelessly and resumes at the statement after the one that
        ' failed.
        If Err.Number = 400 Then
            PatientData.Show()
            Resume Next
        End If
        ' Any other error shows its number and description.
        MsgBox(Err.Number & ": " & Err.Description, , "Vision")
        ' The routine ends after the message.
        PatientData.Dispose()
        Exit Sub

    End Sub
#End Region
End Module
