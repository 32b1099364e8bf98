' Builds the repertorisation table for the clip row clipindex and then lays out the remedy
' columns. Each rubric index of ClipSymp with positive weight contributes its remedies: the
' ClipRem range Firstrem..Lastrem when lCrossRef > 0, plus its uRem list. Each remedy code is
' turned into a name through Remedy and located in the sorted name row of repsort; the grade goes
' into repsort and counts and scores go into the matching assort entry. When bBgH is set, a
' polarity pass calls both GetGradeValuePolarity overloads to flag contradictions and sum polarity
' digits. The method-specific adjustments, rule-out, StripFilter and sorting follow, then sizing,
' scrollbars and refreshes, with cursor and progress restored in Finally.
Option Strict Off
Option Explicit On

Partial Friend Class FrmRepert
    Inherits System.Windows.Forms.Form
    '*****************************************
    ' Frm        :Repertory
    ' Start      : 03-02-1998
    '*****************************************

    Public Sub Repertorise(Optional ByRef loading As Boolean = False)
        ' Collects the remedies of one rubric at a time in the main and polarity loops; the
        ' optimal branch adds to it without clearing first.
        Dim lSt As New List(Of Drug)
        ' Rebuilt as a new list for every Elim rubric k while a remedy is counted in the optimal
        ' branch.
        Dim lStMod As New List(Of Drug) 'most recent list

        Dim drug As Drug
        Dim i, j, k, m, n, h As Integer
        Dim nn As Short
        Dim ind, cnt As Integer
        Dim tRem As String = ""
        Dim tRep As Boolean
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            tRep = False
            ' Row 0 of repsort holds one remedy name per column, and row ind+1 holds that remedy's
            ' grade in rubric ind; assort has one entry per column. The hand-written binary
            ' searches below only find a name if RefSort is in ascending order as String.Compare
            ' sees it with case ignored.
            ReDim repsort(ClipSymp.GetUpperBound(1) + 1, RefSort.Count - 1)
            ReDim assort(RefSort.Count - 1)
            For ind = 0 To RefSort.Count - 1
                repsort(0, ind) = RefSort.Item(ind)
            Next ind

            Dim upd As Boolean
            Dim inct As Single
            ' The progress window is used only when there are more than 11 rubrics (upper bound
            ' above 10). inct is one percent of the rubric count with a floor of 1: 50 rubrics
            ' give 0.5, raised to 1, so every rubric refreshes.
            upd = ClipSymp.GetUpperBound(1) > 10 'update progressbar after 10 remedyadditions
            inct = (ClipSymp.GetUpperBound(1) + 1) / 100
            If inct < 1 Then inct = 1
            If upd Then
                If IsNothing(fPr) Then
                    fPr = New FrmProgress
                End If
                fPr.ProgressBar1.Value = 0
                fPr.Refresh()
                fPr.ProgressBar1.Maximum = ClipSymp.GetUpperBound(1)
                fPr.Show()
                fPr.Text = LocGetStr(ELocGuruStringID.Hardcode65_str) 'Processing
            End If


            Dim bo As New ClsCompare.RLFinder
            Dim ord As Integer = -1
            Dim tUnd() As Polarities


            For ind = 0 To ClipSymp.GetUpperBound(1)
                ' Polarity data is reloaded only when lOrdRef \ 1000000 changes between rubrics;
                ' lOrdRef 12345678 gives ord 12 and the file "Data\SDP00012". ReDim tUnd(0) leaves
                ' a one-element placeholder when the file is missing, and GetGradeValuePolarity
                ' skips arrays with upper bound 0. The sort lets that method binary-search tUnd.
                If bBgH Then
                    If Not ord = (ClipSymp(clipindex, ind).lOrdRef \ 1000000) Then 'Read ord
                        ord = ClipSymp(clipindex, ind).lOrdRef \ 1000000
                        ReDim tUnd(0)
                        If FileExists(sAppPath & "Data\SDP" & Format(ord, "00000")) Then
                            PolarityReader(ord, tUnd, True)
                            Array.Sort(tUnd, New PolSorter)
                        End If
                    End If
                End If

                ' Rubrics with weight 0 or less add no grades, counts or scores.
                If ClipData(clipindex, ind).Weight > 0 Then
                    lSt.Clear()
                    If ClipSymp(clipindex, ind).lCrossRef > 0 Then
                        For cnt = ClipData(clipindex, ind).Firstrem To ClipData(clipindex, ind).Lastrem
                            lSt.Add(ClipRem(cnt))
                        Next
                    End If
                    If Not IsNothing(ClipSymp(clipindex, ind).uRem) Then
                        For cnt = 0 To ClipSymp(clipindex, ind).uRem.Count - 1
                            lSt.Add(ClipSymp(clipindex, ind).uRem.Item(cnt))
                        Next
                    End If

                    For j = 0 To lSt.Count - 1
                        ' Codes of 0 or less are skipped, as are remedies that NotExcludedAuthor
                        ' rejects.
                        If lSt(j).iCodeRem > 0 Then
                            If NotExcludedAuthor(lSt(j)) Then

                                Try
                                    h = 0
                                    ' iCodeRem Mod 10000 is the remedy code looked up in Remedy;
                                    ' iCodeRem \ 10000 is the polarity digit used in
                                    ' GetGradeValuePolarity, so 30123 means code 123 with polarity
                                    ' 3. An unknown code gives a negative search result, Item
                                    ' throws, and h = -1 skips this remedy.
                                    tRem = CType(Remedy.Item(Remedy.BinarySearch(lSt.Item(j).iCodeRem Mod 10000, bo)), RemedyList).sRem
                                Catch ex As Exception
                                    h = -1
                                End Try
                                If h > -1 Then
                                    ' Case-insensitive binary search of repsort row 0 for tRem; k
                                    ' ends as the column, or -1 if the name is absent, and then
                                    ' nothing is recorded.
                                    i = 0 : m = UBound(repsort, 2) 'giving a more flat list
                                    k = -1
                                    Do While i <= m
                                        n = (i + m) \ 2
                                        Select Case String.Compare(repsort(0, n), tRem, True)
                                            Case 0
                                                k = n
                                                Exit Do
                                            Case -1
                                                i = n + 1 'top stays
                                            Case 1
                                                m = n - 1 ' bottom stays
                                        End Select
                                    Loop
                                    If k > -1 Then
                                        ' Val0 counts how many rubrics hit the remedy, and Val2
                                        ' builds the score chosen by nRepCombo1. Weighted by case
                                        ' with grade 3 and weight 2 adds 6. Standard sums grades
                                        ' here and multiplies later. Expert with g_sngExpWt 2,
                                        ' weight 2 and g_sngFactorWt 1.5 turns grade 2 into 12.
                                        repsort(ind + 1, k) = GetGradeValue(lSt(j).iCodeRem)
                                        assort(k).sAbb = tRem
                                        ' The per-rubric contradiction check runs only for rubrics
                                        ' that have an oRem list; it can set bContra on this
                                        ' remedy's entry.
                                        If bBgH AndAlso Not IsNothing(ClipSymp(clipindex, ind).oRem) Then
                                            GetGradeValuePolarity(lSt(j).iCodeRem, ind, tUnd, assort(k))
                                        End If
                                        assort(k).Val0 += 1
                                        Select Case nRepCombo1
                                            Case 0, 5 'none
                                                assort(k).Val2 += GetGradeValue(lSt.Item(j).iCodeRem)
                                            Case 1 'Weighted by case
                                                assort(k).Val2 += GetGradeValue(lSt.Item(j).iCodeRem) * ClipData(clipindex, ind).Weight
                                            Case 2 'Standard
                                                assort(k).Val2 += GetGradeValue(lSt.Item(j).iCodeRem)
                                            Case 3 'Expert
                                                Select Case g_sngExpWt
                                                    Case 1
                                                        assort(k).Val2 += GetGradeValue(lSt.Item(j).iCodeRem)
                                                    Case Else
                                                        assort(k).Val2 += GetGradeValue(lSt.Item(j).iCodeRem) * ClipData(clipindex, ind).Weight * g_sngFactorWt * g_sngExpWt
                                                End Select
                                            Case 4 'optimal
                                                assort(k).Val2 += GetGradeValue(lSt.Item(j).iCodeRem)
                                        End Select

                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                If upd Then
                    If ind Mod inct = 0 Then 'one refresh every %
                        fPr.UpdateProgress() 'works without forms
                        fPr.Refresh()
                    End If
                End If

            Next

            ' Second polarity pass over rubrics that have oRem and positive weight. Polarity
            ' digits of the rubric's remedies are added to Val3, and those of its oRem entries are
            ' subtracted. Unlike the main loop, this pass applies no iCodeRem > 0 or author
            ' filter.
            If bBgH Then
                lSt.Clear()
                For ind = 0 To ClipSymp.GetUpperBound(1)
                    If IsNothing(ClipSymp(clipindex, ind).oRem) Then Continue For
                    If ClipData(clipindex, ind).Weight > 0 Then
                        If ClipSymp(clipindex, ind).lCrossRef > 0 Then
                            For cnt = ClipData(clipindex, ind).Firstrem To ClipData(clipindex, ind).Lastrem
                                lSt.Add(ClipRem(cnt))
                            Next
                        End If
                        If Not IsNothing(ClipSymp(clipindex, ind).uRem) Then
                            For cnt = 0 To ClipSymp(clipindex, ind).uRem.Count - 1
                                lSt.Add(ClipSymp(clipindex, ind).uRem.Item(cnt))
                            Next
                        End If
                        For j = 0 To lSt.Count - 1
                            Try
                                h = 0
                                tRem = CType(Remedy.Item(Remedy.BinarySearch(lSt.Item(j).iCodeRem Mod 10000, bo)), RemedyList).sRem
                            Catch ex As Exception
                                h = -1
                            End Try
                            If h > -1 Then
                                i = 0 : m = UBound(repsort, 2) 'giving a more flat list
                                k = -1
                                Do While i <= m
                                    n = (i + m) \ 2
                                    Select Case String.Compare(repsort(0, n), tRem, True)
                                        Case 0
                                            k = n
                                            Exit Do
                                        Case -1
                                            i = n + 1 'top stays
                                        Case 1
                                            m = n - 1 ' bottom stays
                                    End Select
                                Loop
                                If k > -1 Then
                                    ' nMod 1 adds this remedy's polarity digit to Val3.
                                    GetGradeValuePolarity(lSt(j).iCodeRem, assort(k), 1)
                                End If
                            End If
                        Next
                        For j = 0 To ClipSymp(clipindex, ind).oRem.GetUpperBound(0)
                            drug = ClipSymp(clipindex, ind).oRem(j)
                            Try
                                h = 0
                                tRem = CType(Remedy.Item(Remedy.BinarySearch(drug.iCodeRem Mod 10000, bo)), RemedyList).sRem
                            Catch ex As Exception
                                h = -1
                            End Try
                            If h > -1 Then
                                i = 0 : m = UBound(repsort, 2) 'giving a more flat list
                                k = -1
                                Do While i <= m
                                    n = (i + m) \ 2
                                    Select Case String.Compare(repsort(0, n), tRem, True)
                                        Case 0
                                            k = n
                                            Exit Do
                                        Case -1
                                            i = n + 1 'top stays
                                        Case 1
                                            m = n - 1 ' bottom stays
                                    End Select
                                Loop
                                If k > -1 Then
                                    ' nMod -1 subtracts the oRem entry's polarity digit, so
                                    ' opposing entries can cancel in Val3.
                                    GetGradeValuePolarity(drug.iCodeRem, assort(k), -1)
                                End If
                            End If
                        Next
                        ' Cleared per rubric so the next rubric's remedies are not summed again.
                        lSt.Clear()
                    End If
                Next
            End If

            If upd Then
                ' Hidden as soon as scoring ends; Finally hides it again on every exit path.
                fPr.Hide()
            End If

            Dim bChanging As Boolean
            For ind = 0 To repsort.GetUpperBound(1)
                ' Val1 keeps the original column, so after assort is sorted the name is still
                ' repsort(0, Val1), as used when measuring widths. Remedies never hit get sAbb ""
                ' instead of Nothing.
                assort(ind).Val1 = ind
                If IsNothing(assort(ind).sAbb) Then
                    assort(ind).sAbb = ""
                End If
                ' Standard score is the sum of grades times the hit count: grades 3, 2 and 1 give
                ' 6 × 3 = 18.
                If nRepCombo1 = 2 Then
                    assort(ind).Val2 = assort(ind).Val2 * assort(ind).Val0
                End If
            Next

            If nRepCombo1 = 3 Then 'Expert
                Expert(clipindex, assort, repsort)
            ElseIf nRepCombo1 = 4 Then
                nn = 0
                For ind = 0 To ClipSymp.GetUpperBound(1)
                    If ClipData(clipindex, ind).Elim Then nn += 1
                Next
                For ind = 0 To ClipSymp.GetUpperBound(1)
                    If ClipSymp(clipindex, ind).lCrossRef > 0 Then
                        For cnt = ClipData(clipindex, ind).Firstrem To ClipData(clipindex, ind).Lastrem
                            lSt.Add(ClipRem(cnt))
                        Next
                    End If
                    If Not IsNothing(ClipSymp(clipindex, ind).uRem) Then
                        For cnt = 0 To ClipSymp(clipindex, ind).uRem.Count - 1
                            lSt.Add(ClipSymp(clipindex, ind).uRem.Item(cnt))
                        Next
                    End If
                    If lSt.Count > 0 Then 'if at least one variable appoints

                        For cnt = 0 To lSt.Count - 1
                            ' Remedies whose source code is in asAuthEx are neither counted nor
                            ' removed.
                            bChanging = asAuthEx.IndexOf(lSt.Item(cnt).iCodeSrc) > -1
                            If Not bChanging Then
                                i = 0
                                drug = lSt.Item(cnt)
                                ' Drug is a value copied out of the list, so the stripped code
                                ' must be written back for the comparison at the match test to use
                                ' the plain remedy code.
                                drug.iCodeRem = lSt.Item(cnt).iCodeRem Mod 10000
                                lSt.Item(cnt) = drug
                                For k = 0 To ClipSymp.GetUpperBound(1)
                                    lStMod = New List(Of Drug)
                                    If ClipData(clipindex, k).Elim Then
                                        If ClipSymp(clipindex, k).lCrossRef > 0 Then
                                            For m = ClipData(clipindex, k).Firstrem To ClipData(clipindex, k).Lastrem
                                                lStMod.Add(ClipRem(m))
                                            Next m
                                        End If
                                        If Not IsNothing(ClipSymp(clipindex, k).uRem) Then
                                            For m = 0 To ClipSymp(clipindex, k).uRem.Count - 1
                                                lStMod.Add(ClipSymp(clipindex, k).uRem.Item(m))
                                            Next m
                                        End If
                                        If lStMod.Count > 0 Then
                                            For m = 0 To lStMod.Count - 1
                                                If NotExcludedAuthor(lStMod.Item(m)) Then
                                                    If lSt.Item(cnt).iCodeRem = lStMod.Item(m).iCodeRem Mod 10000 Then
                                                        i += 1 'number of times remedy is found
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                Next k

                                ' i is reused as the low bound of the binary search once the count
                                ' has been tested.
                                If i < nn Then
                                    'Get position of the remedy alfabetically
                                    Try
                                        h = 0
                                        tRem = CType(Remedy.Item(Remedy.BinarySearch(lSt.Item(cnt).iCodeRem Mod 10000, bo)), RemedyList).sRem
                                    Catch ex As Exception
                                        h = -1
                                    End Try

                                    If h > -1 Then
                                        i = 0 : m = repsort.GetUpperBound(1)
                                        k = -1
                                        Do While i <= m
                                            n = (i + m) \ 2
                                            Select Case String.Compare(repsort(0, n), tRem, True)
                                                Case 0
                                                    k = n
                                                    Exit Do
                                                Case -1
                                                    i = n + 1 'top stays
                                                Case 1
                                                    m = n - 1 ' bottom stays
                                            End Select
                                        Loop
                                        ' If the binary search misses, a linear scan with the same
                                        ' comparison is tried; h is reused as its loop variable.
                                        If k = -1 Then
                                            'Search like sorting
                                            For h = 0 To repsort.GetUpperBound(1)
                                                If String.Compare(repsort(0, h), tRem, True) = 0 Then
                                                    k = h
                                                    Exit For
                                                End If
                                            Next
                                        End If

                                        If Not k = -1 Then
                                            assort(k).Val0 = 0 'remove this remedy from the list
                                        End If

                                    End If
                                End If
                            End If
                        Next cnt
                    End If
                Next ind
            End If

            Dim slhs As SortedSet(Of String)
            ' Rule-out collects the names of remedies in the ClipRem ranges of RuleOut rubrics;
            ' uRem lists are not included. Matching columns get Val0 and Val2 set to 0. This
            ' lookup has no local Try, so an unknown code leaves through the outer handler and
            ' skips the rest of the method.
            If bRuleOut Then
                slhs = New SortedSet(Of String)
                For ind = 0 To ClipSymp.GetUpperBound(1)
                    If ClipData(clipindex, ind).RuleOut Then
                        If ClipSymp(clipindex, ind).lCrossRef > 0 Then
                            For cnt = ClipData(clipindex, ind).Firstrem To ClipData(clipindex, ind).Lastrem
                                tRem = CType(Remedy.Item(Remedy.BinarySearch(ClipRem(cnt).iCodeRem Mod 10000, bo)), RemedyList).sRem
                                If Not slhs.Contains(tRem) Then
                                    slhs.Add(tRem)
                                End If
                            Next
                        End If
                    End If
                Next

                For i = 0 To repsort.GetUpperBound(1)
                    If slhs.Contains(repsort(0, i)) Then
                        assort(i).Val0 = 0
                        assort(i).Val2 = 0
                    End If
                Next
            End If
            ' The four StripFilter kinds run after rule-out and before sorting, so sorting sees
            ' their result.
            StripFilter(0, clipindex, assort, repsort)
            StripFilter(1, clipindex, assort, repsort)
            StripFilter(2, clipindex, assort, repsort)
            StripFilter(3, clipindex, assort, repsort)

            ' PolSortBgH replaces PolSort0 only when bBgHShow is set; a nRepCombo2 outside 0 to 4
            ' leaves assort in column order.
            If nRepCombo2 = 0 And bBgHShow Then
                Array.Sort(assort, New PolSortBgH)
            ElseIf nRepCombo2 = 0 Then
                Array.Sort(assort, New PolSort0)
            ElseIf nRepCombo2 = 1 Then
                Array.Sort(assort, New PolSort1)
            ElseIf nRepCombo2 = 2 Then
                Array.Sort(assort, New PolSort2)
            ElseIf nRepCombo2 = 3 Then
                Array.Sort(assort, New PolSort3)
            ElseIf nRepCombo2 = 4 Then
                Array.Sort(assort, New PolSort4)
            End If

            clipindex = clipindex

            SetColorFont(13, False, False, False)

            Dim strStr As String
            Dim wFit As Short
            ' Computed only while nRemHt is 0: the widest shown name (Val0 > 0) is measured in
            ' fFont, then 170 minus that width, capped at 70, so a width of 120 gives 50. With
            ' nCaraBlock 0 or 1, values above the block height + 2 move toward it by a quarter of
            ' the gap: height 20 and 50 give 27.5. Values below are raised to height + 2.
            If nRemHt = 0 Then
                Using g As System.Drawing.Graphics = Me.CreateGraphics
                For ind = 0 To assort.GetUpperBound(0)
                    If assort(ind).Val0 > 0 Then
                        wFit = g.MeasureString(repsort(0, assort(ind).Val1), fFont).Width
                        If wFit > nRemHt Then
                            nRemHt = wFit
                        End If
                    End If
                Next
                End Using
                nRemHt = 170 - nRemHt
                If nRemHt > 70 Then nRemHt = 70
                If (nCaraBlock = 0) Or (nCaraBlock = 1) Then
                    If nRemHt > szCaraBlock.Height + 2 Then
                        nRemHt = szCaraBlock.Height + (nRemHt - szCaraBlock.Height) * 0.25
                    ElseIf nRemHt < szCaraBlock.Height + 2 Then
                        nRemHt = szCaraBlock.Height + 2
                    End If
                End If
            End If
            ' Computed only while nRemWid is 0, as 2.2 font heights. With nCaraBlock 0 or 1, both
            ' branches set it to the block width + 2, so it always ends at that width.
            If nRemWid = 0 Then
                nRemWid = fFont.Height * 2.2
                If (nCaraBlock = 0) Or (nCaraBlock = 1) Then
                    If nRemWid > szCaraBlock.Width + 2 Then
                        nRemWid = szCaraBlock.Width + 2
                    ElseIf nRemWid < szCaraBlock.Width + 2 Then
                        nRemWid = szCaraBlock.Width + 2
                    End If
                End If
            End If

            ' Any error from Show is caught and its message is kept in strStr only.
            Try
                Me.Show()
            Catch ex As Exception
                strStr = ex.Message
            End Try
            ' Counts entries still shown (Val0 not 0), with a minimum of 1.
            nRemCount = 0
            Dim sum As Short = 0
            For ind = 0 To assort.GetUpperBound(0)
                If Not assort(ind).Val0 = 0 Then
                    sum += 1
                End If
            Next
            nRemCount = sum
            If nRemCount = 0 Then nRemCount = 1

            HScroll2.Minimum = 0
            ' The reachable scroll value is Maximum - LargeChange + 1, so this lets the first
            ' visible column reach count minus visible columns. With 50 remedies, PicRem 600 wide,
            ' nRemWid 30 and LargeChange 10, Maximum is 50 - 20 + 10 - 1 = 39 and the value
            ' reaches 30. With fewer remedies than fit, the check resets the range so the value
            ' stays 0.
            HScroll2.Maximum = nRemCount - PicRem.Width / nRemWid + HScroll2.LargeChange - 1
            If HScroll2.Maximum - HScroll2.LargeChange + 1 < 0 Then 'large change is greater than the range if scrollbar
                HScroll2.Maximum = 0 + HScroll2.LargeChange - 1
            End If
            HScroll2.SmallChange = 1
            HScroll2.Minimum = 0

            ' When LargeChange reads the same both times, its terms cancel, leaving the rubric
            ' upper bound + 5 + 60 - 1. For 10 rubrics (upper bound 9) that is 73, so LargeChange
            ' becomes 10.
            VScroll1.Maximum = ClipSymp.GetUpperBound(1) + VScroll1.LargeChange - 1 + 5
            Dim nbprorem As Short = 60
            VScroll1.Maximum = (VScroll1.Maximum) + nbprorem - VScroll1.LargeChange
            VScroll1.SmallChange = 1
            If VScroll1.Maximum > 20 Then
                VScroll1.LargeChange = 10
            ElseIf VScroll1.Maximum > 10 Then
                VScroll1.LargeChange = 4
            Else
                VScroll1.LargeChange = 1
            End If

            ' While loading, the cross-reference reload and repaint of the four panels are
            ' skipped.
            If Not loading Then
                LoadXRefData()

                Me.PicSymp.Refresh()
                Me.PicRem.Refresh()
                Me.PicAna.Refresh()
                Me.PicData.Refresh()
            End If

            LoadRemedyMenu()
            BuildCaption(clipindex, Me)
            ' Rubric selections keep their values through Preserve, while remedy selections are
            ' resized without it and so start cleared, since the column order can change.
            ReDim Preserve aBnRubSelect(ClipSymp.GetUpperBound(1))
            ReDim aBnRemSelect(RefSort.Count - 1)
            TSLabel.Text = ""
        Catch ex As Exception
        Finally
            If Not IsNothing(fPr) Then
                fPr.Hide()
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow

        End Try
    End Sub
    ''' <summary>
    ''' Flags a contradiction for one remedy in one rubric. It runs only when lPol has more than one
    ''' element and the rubric's lOrdRef is found in it. Then the first oRem entry with the same
    ''' remedy code is compared by polarity digit (code \ 10000). bContra is set when the remedy is
    ''' below 3 and the entry above 2, when both are 3, when both are 4, or when the remedy is 3 and
    ''' the entry above 2. So 20123 against 30123 flags, but 40123 against 30123 does not. bContra
    ''' is only ever set, never cleared.
    ''' </summary>
    Public Sub GetGradeValuePolarity(ByVal iCodeRem As Integer, ByVal nRubricIndex As Integer, ByVal lPol() As Polarities, ByRef asSort As ArraySorter)
        Dim f As PolFinder
        Dim l As Integer
        Dim j As Integer
        If lPol.GetUpperBound(0) > 0 Then
            f = New PolFinder
            l = Array.BinarySearch(lPol, ClipSymp(clipindex, nRubricIndex).lOrdRef, f)
            If l > -1 Then
                For j = 0 To ClipSymp(clipindex, nRubricIndex).oRem.GetUpperBound(0) Step 1
                    If ClipSymp(clipindex, nRubricIndex).oRem(j).iCodeRem Mod 10000 = iCodeRem Mod 10000 Then
                        If iCodeRem \ 10000 < 3 And ClipSymp(clipindex, nRubricIndex).oRem(j).iCodeRem \ 10000 > 2 Then
                            asSort.bContra = True
                        ElseIf iCodeRem \ 10000 = 3 And ClipSymp(clipindex, nRubricIndex).oRem(j).iCodeRem \ 10000 = 3 Or
                            iCodeRem \ 10000 = 4 And ClipSymp(clipindex, nRubricIndex).oRem(j).iCodeRem \ 10000 = 4 Then
                            asSort.bContra = True
                        ElseIf iCodeRem \ 10000 = 3 And ClipSymp(clipindex, nRubricIndex).oRem(j).iCodeRem \ 10000 > 2 Then
                            asSort.bContra = True
                        End If
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' The product nMod * iCodeRem is taken before the integer division, and \ truncates toward
    ''' zero. So iCodeRem 30123 adds 3 with nMod 1 and subtracts 3 with nMod -1, the same as nMod
    ''' times the polarity digit.
    ''' </summary>
    Public Sub GetGradeValuePolarity(ByVal iCodeRem As Integer, ByRef asSort As ArraySorter, ByVal nMod As Integer)
        'Sum polarites for detection of contradicting polarities. Negative polarities subtract from summmed variable.
        asSort.Val3 += nMod * iCodeRem \ 10000
    End Sub

End Class
