' Paints the two halves of a repertorisation grid. DrawSymp writes the visible rubric rows into
' PicSymp, and DrawData fills PicData with one column per remedy, showing each rubric's grade as a
' block and a number. Both fit their row font to szCaraBlock in the same way and use the shared
' line height, vertical scroll and polarity band height, so a rubric's row in PicSymp lines up
' with its cells in PicData. Painting also rebuilds two arrays that outlive the call: asRepList
' holds each drawn rubric's name, index and marker square, and aHS holds the rectangles of marked
' polarity cells. Option Compare Text makes the VB string operators, such as the remedy-name
' equality test, case-insensitive.
Option Compare Text
Imports OxyPlot
Imports OxyPlot.Series
Imports System.Text

Partial Class FrmRepert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one row per non-empty rubric in row clipindex of ClipSymp, offset by HsbSymp
    ''' horizontally and VScroll1 vertically; Index is not read. Rubrics outside the picture are
    ''' still counted, so numbering and positions stay continuous when scrolling. Any exception ends
    ''' painting silently, and the Finally only releases a leftover brush.
    ''' </summary>
    Public Sub DrawSymp(ByRef Index As Short, ByVal e As  _
            System.Windows.Forms.PaintEventArgs)
        Dim nIdx As Integer
        Dim nPntr As Integer
        Dim nZ As Integer
        Dim ny As Short
        Dim nSub As Short
        Dim nRepIdx As Short
        Dim sTemp As StringBuilder
        Dim sRub As String
        Dim pdfSize As RectangleF
        Dim outlineColour As Color
        Dim fillColour As Color
        Dim verticalGradientBrush As Drawing2D.LinearGradientBrush = Nothing
        Try
            Me.PicSymp.BackColor = fntCol(5)
            ' asRepList starts sized like asRepXRefData and is then regrown one entry per drawn
            ' row. With no cross-reference data, both get a single empty slot, so the later
            ' GetLength check has an array to read.
            If IsNothing(asRepXRefData) Then
                ReDim asRepList(0)
                ReDim asRepXRefData(0)
            Else
                ReDim asRepList(asRepXRefData.GetUpperBound(0))
            End If
            ' nRepIdx is the last asRepList entry written in this paint; -1 means none yet.
            nRepIdx = -1
            SetColorFont(12, False, False, False)
            ' With nCaraBlock 0 or 1, the row font is fitted to the block height plus 2. GrowFont
            ' runs, then the font drops a point if it came out taller than the target; ShrinkFont
            ' runs, then the font rises a point if it came out shorter. DrawData repeats the same
            ' steps so both panels share a row height.
            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                GrowFont(fFont, szCaraBlock.Height + 2)
                If fFont.Height > szCaraBlock.Height + 2 Then
                    fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                End If
                ShrinkFont(fFont, szCaraBlock.Height + 2)
                If fFont.Height < szCaraBlock.Height + 2 Then
                    fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                End If
                ChangePolFont(fFont)
            End If
            'Need larger space between rubrics
            Dim nStatic As Single = fFont.Height
            ' nPntr is subtracted from every x. nZ turns VScroll1 rows into pixels less 5: value 3
            ' with a 20-pixel line gives 55, so the rubric with nSub 3 (top at 60) starts 5 pixels
            ' down.
            nPntr = HsbSymp.Value
            nZ = VScroll1.Value * nStatic - 5
            outlineColour = Color.FromArgb(RGB(127, 223, 255))
            fillColour = Color.Black
            nSub = -1
            ' Top rule sits just above the first row and moves up with the vertical scroll.
            e.Graphics.DrawLine(New Pen(fillColour), -1, CSng(nStatic * -0.08 - nZ), CSng(PicSymp.Width * 1.1), CSng(nStatic * -0.08 - nZ))
            For nIdx = 0 To ClipSymp.GetUpperBound(1)
                'Search for alnum rubs and selected data
                sTemp = New StringBuilder
                bBr.Color = fntStd(12).Colour
                ' Only non-empty rubrics count. nSub becomes their 0-based position, which sets
                ' both the vertical placement and the optional row number.
                If Not IsNothing(ClipSymp(clipindex, nIdx).strRubric) Then
                    If ClipSymp(clipindex, nIdx).strRubric.Length > 0 Then
                        nSub = nSub + 1
                        ' A row is drawn when its top lies between one line above the picture and
                        ' the picture's bottom, so a partly scrolled-off top row still appears.
                        If nStatic * nSub - nZ >= -1 * nStatic And nStatic * nSub - nZ <= PicSymp.Height Then
                            'Book, Chapter

                            If bShowBkRep Then sTemp.Append(ClipData(clipindex, nIdx).Book & "; ")
                            ' VB's And does not short-circuit, so Chapter.Length is read even when
                            ' the flag is off. A Nothing chapter then raises, and the Catch
                            ' appends it only if bShowChapRep is set, with Nothing concatenating
                            ' as empty text.
                            Try
                                If bShowChapRep And ClipData(clipindex, nIdx).Chapter.Length > 0 Then
                                    sTemp.Append(ClipData(clipindex, nIdx).Chapter & "; ")
                                End If
                            Catch
                                If bShowChapRep Then sTemp.Append(ClipData(clipindex, nIdx).Chapter & "; ")
                            End Try
                            'Next line mustn't include the page number
                            ny = ClipSymp(clipindex, nIdx).strRubric.IndexOf("(see")
                            If ny > -1 Then
                                sTemp.Append(ApplyBoennFilter(ClipSymp(clipindex, nIdx).strRubric.Substring(0, ny - 1)))
                            Else
                                sTemp.Append(ApplyBoennFilter(ClipSymp(clipindex, nIdx).strRubric))
                            End If
                            ' Embedded line breaks are removed so each rubric draws on one line.
                            If ClipSymp(clipindex, nIdx).strRubric.IndexOf(vbNewLine) > -1 Then
                                sTemp = sTemp.Replace(vbNewLine, "")
                            End If
                            ' The optional row number is 1-based: the first drawn rubric reads "1
                            ' ".
                            If bnRubNum = True Then
                                sTemp.Insert(0, (nSub + 1) & " ")
                            End If
                            ' RemCount adds the cross-reference count to the number of uRem
                            ' entries.
                            If bShowRemCountRep Then sTemp.Append(" (" & RemCount(ClipSymp(clipindex, nIdx)) & "); ")
                            ' ********** Following block draws the gradient fill on screen ***********************
                            If Not bShowRubricGridLines Then
                                If nIdx <= aBnRubSelect.GetUpperBound(0) Then
                                    If aBnRubSelect(nIdx) Then
                                        pdfSize.X = 0
                                        pdfSize.Y = nStatic * nSub - nZ
                                        pdfSize.Width = PicSymp.Width * 1.1
                                        pdfSize.Height = nStatic
                                        verticalGradientBrush = New Drawing2D.LinearGradientBrush(pdfSize, cForeColorLeft, cForeColorRight, Drawing2D.LinearGradientMode.Vertical)
                                        e.Graphics.FillRectangle(verticalGradientBrush, pdfSize)
                                        verticalGradientBrush.Dispose()
                                    End If
                                End If
                            Else
                                If nIdx <= aBnRubSelect.GetUpperBound(0) Then
                                    If aBnRubSelect(nIdx) Then
                                        pdfSize = New RectangleF(0, nStatic * nSub - nZ, PicSymp.Width * 1.1, nStatic)
                                        verticalGradientBrush = New Drawing2D.LinearGradientBrush(pdfSize, cForeColorLeft, cForeColorRight, Drawing2D.LinearGradientMode.Vertical)
                                        e.Graphics.FillRectangle(verticalGradientBrush, pdfSize)
                                        verticalGradientBrush.Dispose()
                                    Else
                                        e.Graphics.DrawLine(New Pen(fillColour), -1, CSng(nStatic * (nSub + 0.92) - nZ), CSng(PicSymp.Width * 1.1), CSng(nStatic * (nSub + 0.92) - nZ))
                                    End If
                                Else
                                    e.Graphics.DrawLine(New Pen(fillColour), -1, CSng(nStatic * (nSub + 0.92) - nZ), CSng(PicSymp.Width * 1.1), CSng(nStatic * (nSub + 0.92) - nZ))
                                End If
                            End If

                            ' Text starts 5% of a line below the row top and shifts left with the
                            ' horizontal scroll.
                            e.Graphics.DrawString(sTemp.ToString, fFont, bBr, 0 - nPntr, nStatic * (nSub + 0.05) - nZ)
                            ' When this rubric has cross-reference entries, an icon 70% of a line
                            ' tall is drawn right where the measured text ends.
                            If nIdx < asRepXRefData.GetLength(0) Then
                                If asRepXRefData(nIdx).nEntries > 0 Then
                                    DrawRubCrossRef(e.Graphics, e.Graphics.MeasureString(sTemp.ToString, fFont).Width - nPntr, CInt(nStatic * (nSub - 0.05) - nZ), nStatic * 0.7)
                                End If
                            End If
                            nRepIdx += 1
                            ' asRepList grows by one per drawn row, so its indexes follow screen
                            ' order. nIndex maps each entry back to its ClipSymp column.
                            ReDim Preserve asRepList(nRepIdx)
                            sRub = ClipSymp(clipindex, nIdx).strRubric
                            ' The stored name is the text before the first "(": "Headache (see x)"
                            ' keeps its first 9 characters, "Headache " with the trailing space. A
                            ' rubric starting with "(" stores an empty name.
                            ny = sRub.ToString.IndexOf("(")
                            If ny > -1 Then
                                sRub = Mid(sRub, 1, ny)
                            End If
                            asRepList(nRepIdx).sName = sRub
                            asRepList(nRepIdx).nIndex = nIdx
                            ' rPosn is a square 0.85 of a line wide, starting where the text ends.
                            ' For example, with a 20-pixel line, nSub 2 and nZ 0, it gets Y 39 and
                            ' size 17.
                            With asRepList(nRepIdx).rPosn
                                .X = e.Graphics.MeasureString(sTemp.ToString, fFont).Width - nPntr
                                .Y = nStatic * (nSub - 0.05) - nZ
                                .Height = CInt(nStatic * 0.85)
                                .Width = CInt(nStatic * 0.85)
                            End With
                            ' With polarities shown, a light-blue band of the polarity font's
                            ' height is drawn under the row, holding the polarity rubric. nZ is
                            ' then lowered by that height, which pushes every later row and its
                            ' visibility test down by one band. The row's rPosn grows to cover the
                            ' band.
                            If bBgHShow Then
                                If Not IsNothing(ClipSymp(clipindex, nIdx).oPol) Then
                                    'Draw behind the text
                                    pdfSize = New RectangleF(0 - nPntr, (nStatic * (nSub + 1) - nZ), PicSymp.Width * 1.1, fPol.Height)
                                    e.Graphics.FillRectangle(New SolidBrush(Color.LightBlue), pdfSize)
                                    sTemp.Remove(0, sTemp.Length)
                                    sTemp.Append(vbTab & GetLocalString("Polarity: ") & DirectCast(ClipSymp(clipindex, nIdx).oPol, Symptom).strRubric)
                                    e.Graphics.DrawString(sTemp.ToString, fPol, bBr, 0 - nPntr, nStatic * (nSub + 1) - nZ)
                                    nZ = nZ - fPol.Height
                                    asRepList(nRepIdx).rPosn.Height += fPol.Height
                                    ' Because nZ was just lowered, the selection fill or rule is
                                    ' repeated one band height lower, plus one pixel.
                                    If bShowRubricGridLines Then
                                        If nIdx <= aBnRubSelect.GetUpperBound(0) Then
                                            If aBnRubSelect(nIdx) Then
                                                pdfSize = New RectangleF(0, nStatic * nSub - nZ, PicSymp.Width * 1.1, nStatic + 1)
                                                verticalGradientBrush = New Drawing2D.LinearGradientBrush(pdfSize, cForeColorLeft, cForeColorRight, Drawing2D.LinearGradientMode.Vertical)
                                                e.Graphics.FillRectangle(verticalGradientBrush, pdfSize)
                                                verticalGradientBrush.Dispose()
                                            Else
                                                e.Graphics.DrawLine(New Pen(fillColour), -1, CSng(nStatic * (nSub + 0.92) - nZ + 1), CSng(PicSymp.Width * 1.1), CSng(nStatic * (nSub + 0.92) - nZ + 1))
                                            End If
                                        Else
                                            e.Graphics.DrawLine(New Pen(fillColour), -1, CSng(nStatic * (nSub + 0.92) - nZ + 1), CSng(PicSymp.Width * 1.1), CSng(nStatic * (nSub + 0.92) - nZ + 1))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' With grid lines on, a frame is drawn round the picture, starting 3 pixels from the
            ' top.
            If bShowRubricGridLines Then
                e.Graphics.DrawRectangle(New Pen(fillColour), 0, 3, PicSymp.Width - 1, PicSymp.Height - 3)
            End If
        Catch exp As Exception
        Finally
            ' Each brush is disposed right after use; this catches one left behind when an
            ' exception interrupts a fill.
            If Not IsNothing(verticalGradientBrush) Then verticalGradientBrush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Cross-reference count plus the number of uRem entries; a missing uRem counts as zero.
    ''' </summary>
    Public Function RemCount(ByVal s As Symptom) As Integer
        Dim nItems As Integer = s.lCrossRef
        If Not IsNothing(s.uRem) Then nItems += s.uRem.Count
        Return nItems
    End Function

    ''' <summary>
    ''' Paints PicData with one column per assort entry whose Val0 is above zero, and rows matching
    ''' DrawSymp's rubrics. assort(i).Val1 selects a repsort column: row 0 of that column holds the
    ''' remedy name, and row n holds the grade for ClipSymp column n-1. Index and pfrm are not read.
    ''' Errors in the polarity part show a message box; any other exception ends painting silently.
    ''' </summary>
    Public Sub DrawData(ByRef Index As Short, ByVal e As  _
            System.Windows.Forms.PaintEventArgs, ByRef assort() As ArraySorter,
                                ByRef repsort(,) As String, ByRef pfrm As Form)
        Dim nMaxLn As Integer
        Dim nSumLn As Integer
        Dim clrRem(7) As Color
        Dim nLeftXPos As Integer
        Dim szkRect As RectangleF
        Dim pdfSize As RectangleF
        Dim nRowIdx As Integer
        Dim nColIdx As Integer
        Dim nColMax As Integer
        Dim nIdx As Short
        Dim sTemp As String
        Dim fFontHt As Single
        Dim fPolHt As Single
        Dim fCorrn As Single
        Dim nAccumPolHt As Single
        Dim pdfPts(3) As Point
        Dim pdfStrFmt As New StringFormat
        Try
            Me.PicData.BackColor = fntCol(5)
            SetColorFont(20, False, False, False)
            nLeftXPos = HScroll2.Value
            ' Column width is computed only while nRemWid is 0, as 2.2 font heights (a 16-pixel
            ' font gives 35). With nCaraBlock 0 or 1, it is set to the block width plus 2 instead.
            If nRemWid = 0 Then
                nRemWid = CInt(fFont.Height * 2.2)
                If nCaraBlock = 0 Or nCaraBlock = 1 Then
                    If nRemWid > szCaraBlock.Width + 2 Then
                        nRemWid = CInt(szCaraBlock.Width + 2)
                    ElseIf nRemWid < szCaraBlock.Width + 2 Then
                        nRemWid = CInt(szCaraBlock.Width + 2)
                    End If
                End If
            End If
            ' nMaxLn and nSumLn take the maximum and total of Val0 when nRepCombo2 is 0 or 2, and
            ' of Val2 when it is 1 or 3. nSumLn is overwritten by the scroll offset before
            ' anything is drawn.
            If nRepCombo4 > 0 Then
                nColMax = assort.GetUpperBound(0)
                nRowIdx = 0
                Do While nRowIdx <= nColMax
                    If nRepCombo2 = 0 Or nRepCombo2 = 2 Then
                        If assort(nRowIdx).Val0 > nMaxLn Then nMaxLn = assort(nRowIdx).Val0
                        nSumLn += assort(nRowIdx).Val0
                    ElseIf nRepCombo2 = 1 Then
                        If assort(nRowIdx).Val2 > nMaxLn Then nMaxLn = assort(nRowIdx).Val2
                        nSumLn += assort(nRowIdx).Val2
                    ElseIf nRepCombo2 = 3 Then
                        If assort(nRowIdx).Val2 > nMaxLn Then nMaxLn = assort(nRowIdx).Val2
                        nSumLn += assort(nRowIdx).Val2
                    End If
                    nRowIdx += 1
                Loop
                If nRepCombo4 < 1 Then Return
            End If
            ' clrRem(0..7) takes fntCol(5..12) and is indexed by grade.
            For nRowIdx = 0 To 7  'Get the remedy indications' colours
                clrRem(nRowIdx) = fntCol(nRowIdx + 5)
            Next
            Dim fRemPolHt As Single = (fntStd(12).Size + fntStd(14).Size) / 2
            SetColorFont(12, False, False, False)
            ' Same fitting as in DrawSymp, so nLineHt ends up equal to DrawSymp's row height.
            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                GrowFont(fFont, szCaraBlock.Height + 2)
                If fFont.Height > szCaraBlock.Height + 2 Then
                    fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                End If
                ShrinkFont(fFont, szCaraBlock.Height + 2)
                If fFont.Height < szCaraBlock.Height + 2 Then
                    fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                End If
                ChangePolFont(fFont)
            End If
            fFontHt = fFont.Height
            ' nLineHt is a shared field holding the row pitch used for every y in this method.
            nLineHt = fFont.Height
            'Need larger space between rubrics
            If fFontHt < nLineHt Then fFontHt = nLineHt
            ' nSumLn now holds the vertical scroll in pixels: VScroll1 rows times the line height,
            ' with no 5-pixel shift.
            nSumLn = VScroll1.Value * nLineHt
            ' Switches to the indication font and rebuilds it from its own bold, italic and
            ' underline flags. It is then grown toward nFntCorrn/2 plus 90% of a row and stepped
            ' back a point if it ends up taller, so the grade digits fit inside a cell.
            SetColorFont(20, False, False, False) 'The remedy indication's details
            nStyle = FontStyle.Regular
            If fFont.Bold Then nStyle += FontStyle.Bold
            If fFont.Italic Then nStyle += FontStyle.Italic
            If fFont.Underline Then nStyle += FontStyle.Underline
            fFont = New Font(fFont, nStyle)
            GrowFont(fFont, nFntCorrn / 2 + (fFontHt * 0.9))
            If fFont.Height > nFntCorrn / 2 + (fFontHt * 0.9) Then
                fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
            End If
            'Need to center the text figures for the remedy indication
            pdfStrFmt.Alignment = StringAlignment.Center
            pdfStrFmt.LineAlignment = StringAlignment.Center
            nColIdx = -1
            If bShowRubricGridLines Then
                ' Top grid rule, placed 2 pixels lower than in DrawSymp.
                e.Graphics.DrawLine(New Pen(Color.Black), -1, CSng(nLineHt * -0.08 - nSumLn + 2), PicData.Width, CSng(nLineHt * -0.08 - nSumLn + 2))
            End If
            fPolHt = fPol.Height
            Dim rlf As New ClsCompare.RLFinder
            Dim vHL As Integer = -1
            ' aHS collects the cells that get a K, C or E mark. vHL is the last used index, so the
            ' first mark overwrites the slot that ReDim just cleared.
            ReDim aHS(0)
            For nRowIdx = 0 To assort.GetUpperBound(0)
                If assort(nRowIdx).Val0 > 0 Then
                    nColIdx += 1
                    ' A column's x is nRemWid times its place after the nLeftXPos scrolled-off
                    ' columns. With width 40 and nLeftXPos 2, the third drawn remedy lands at 0
                    ' and earlier ones at negative x are skipped. The loop ends at the first
                    ' column starting past the right edge.
                    If nRemWid * (nColIdx - nLeftXPos) > (PicData.Width) Then
                        Exit For
                    ElseIf nRemWid * (nColIdx - nLeftXPos) < 0 Then
                    Else
                        'Following are the integers for following remedy indicaton choices
                        'loops will execute only when remdy indications become visible
                        Dim nCount As Short = 0
                        ' nAccumPolHt and nExtraPolRem restart for each column, since polarity
                        ' bands are counted from the top of each column.
                        nAccumPolHt = 0
                        Dim nExtraPolRem As Integer = 0
                        ' A selected remedy gets a gradient down its whole column before any cells
                        ' are drawn over it.
                        If aBnRemSelect(nRowIdx) Then
                            pdfSize.X = nRemWid * (nColIdx - nLeftXPos)
                            pdfSize.Y = 0
                            pdfSize.Width = nRemWid * 1.1
                            pdfSize.Height = PicRem.Height * 6
                            Dim verticalGradientBrush As New Drawing2D.LinearGradientBrush(pdfSize, cForeColorLeft, cForeColorRight, Drawing2D.LinearGradientMode.Vertical)
                            e.Graphics.FillRectangle(verticalGradientBrush, pdfSize)
                            verticalGradientBrush.Dispose()
                        End If
                        For nIdx = CShort(1) To CShort(repsort.GetUpperBound(0))
                            'Need to use the rubric combobox's index
                            If nIdx - 2 < ClipSymp.GetUpperBound(1) Then
                                ' nCount numbers the non-empty rubrics from 1, matching nSub + 1
                                ' in DrawSymp, so cell row n sits beside rubric row n.
                                If Len(ClipSymp(clipindex, nIdx - 1).strRubric) > 0 Then
                                    nCount = nCount + 1
                                    ' The limit uses PicSymp's height, so cell rows end where the
                                    ' rubric rows end.
                                    If nLineHt * nCount - nSumLn > PicSymp.Height Then Exit For
                                    If nLineHt * nCount - nSumLn >= 0 Then
                                        'visible
                                        If aBnRubSelect(nIdx - 1) Then
                                            pdfSize.X = nRemWid * (nColIdx - nLeftXPos)
                                            pdfSize.Y = nLineHt * (nCount - 0.92) - nSumLn - 1 + nAccumPolHt
                                            pdfSize.Width = nRemWid * 1.1
                                            pdfSize.Height = (fFontHt + 2)
                                            Dim verticalGradientBrush As New Drawing2D.LinearGradientBrush(pdfSize, cForeColorLeft, cForeColorRight, Drawing2D.LinearGradientMode.Vertical)
                                            e.Graphics.FillRectangle(verticalGradientBrush, pdfSize)
                                            verticalGradientBrush.Dispose()
                                        End If
                                        sTemp = repsort(nIdx, assort(nRowIdx).Val1)
                                        ' Grades up to 7 index clrRem by absolute value, so -2
                                        ' uses clrRem(2) and empty text (Val 0) uses clrRem(0).
                                        ' Larger grades also use clrRem(0).
                                        If Val(sTemp) <= 7 Then
                                            bBr.Color = clrRem(CInt(Math.Abs(Val(sTemp))))
                                        Else
                                            bBr.Color = clrRem(0)
                                        End If
                                        ' The block is inset 7% of the column plus 2 pixels and
                                        ' spans 80% of it. Its height is a fifth of a line less
                                        ' than the row font, bumped to an odd number: a 20-pixel
                                        ' line and font give 16, then 17.
                                        pdfSize.X = nRemWid * ((nColIdx - nLeftXPos) + 0.07) + 2
                                        pdfSize.Y = nLineHt * (nCount - 0.92) - nSumLn + 1 + nAccumPolHt
                                        pdfSize.Height = nLineHt * -0.2 + fFontHt
                                        If CInt(pdfSize.Height) Mod 2 = 0 Then pdfSize.Height = pdfSize.Height + 1
                                        pdfSize.Width = nRemWid * 0.8
                                        DrawBlocks(e.Graphics, bBr, pdfSize, 0)

                                        ' The grade number is written centred on the block only
                                        ' when the text is numeric and non-zero.
                                        If IsNumeric(repsort(nIdx, assort(nRowIdx).Val1)) Then
                                            If repsort(nIdx, assort(nRowIdx).Val1) <> 0 Then
                                                bBr.Color = fntStd(20).Colour
                                                pdfSize.Y = nLineHt * (nCount - 0.92) - nSumLn + 1 + nAccumPolHt
                                                e.Graphics.DrawString(repsort(nIdx, assort(nRowIdx).Val1), fFont, bBr, pdfSize, pdfStrFmt)
                                            End If
                                        End If
                                        If nRemWid * (nColIdx - nLeftXPos) > (PicData.Width) Then Exit For
                                        Try
                                            If bBgHShow AndAlso Not IsNothing(ClipSymp(clipindex, nIdx - 1).oPol) Then
                                                ' Each polarity band adds its height to nAccumPolHt,
                                                ' pushing the later cells in this column down to
                                                ' match the rows DrawSymp shifted.
                                                nAccumPolHt += fPolHt
                                                e.Graphics.FillRectangle(New SolidBrush(Color.LightBlue), nRemWid * (nColIdx - nLeftXPos), pdfSize.Y + pdfSize.Height + 2, nRemWid, fPolHt + 1)
                                                With ClipSymp(clipindex, nIdx - 1)
                                                    Dim nEffect As Integer
                                                    ' Each oRem code is split by 10000: the remainder is
                                                    ' looked up in the sorted Remedy list using rlf, and
                                                    ' the quotient is the grade shown. For example,
                                                    ' 30123 gives remedy 123 and grade 3. Only the entry
                                                    ' whose name equals this column's remedy is drawn.
                                                    For nEffect = 0 To .oRem.GetUpperBound(0)
                                                        ' Get the remedy indication for this effective remedy

                                                        If repsort(0, assort(nRowIdx).Val1) = DirectCast(Remedy(Remedy.BinarySearch(.oRem(nEffect).iCodeRem Mod 10000, rlf)), RemedyList).sRem Then
                                                            sTemp = .oRem(nEffect).iCodeRem \ 10000
                                                            ' The polarity cell sits 2 pixels below the grade
                                                            ' cell and is one polarity line plus 2 pixels tall.
                                                            pdfSize.Y += pdfSize.Height + 2
                                                            pdfSize.Height = fPolHt + 2
                                                            If Not IsNothing(repsort(nIdx, assort(nRowIdx).Val1)) Then
                                                                ' Comparing the rubric grade with the polarity grade
                                                                ' picks a mark, stored with its cell in aHS. Rubric
                                                                ' below 3 with polarity above 2 gives K (1); equal
                                                                ' grades of 3 or of 4 give C (2); rubric 3 with a
                                                                ' higher polarity grade gives E (3). Rubric 3 with
                                                                ' polarity code 40123 therefore shows "4E".
                                                                If Val(repsort(nIdx, assort(nRowIdx).Val1)) < 3 And .oRem(nEffect).iCodeRem \ 10000 > 2 Then
                                                                    sTemp = sTemp & "K"
                                                                    vHL = vHL + 1
                                                                    ReDim Preserve aHS(vHL)
                                                                    aHS(vHL).Rect = pdfSize
                                                                    aHS(vHL).nMkr = 1
                                                                ElseIf (Val(repsort(nIdx, assort(nRowIdx).Val1)) = 3 And .oRem(nEffect).iCodeRem \ 10000 = 3) Or (Val(repsort(nIdx, assort(nRowIdx).Val1)) = 4 And .oRem(nEffect).iCodeRem \ 10000 = 4) Then
                                                                    sTemp = sTemp & "C"
                                                                    vHL = vHL + 1
                                                                    ReDim Preserve aHS(vHL)
                                                                    aHS(vHL).Rect = pdfSize
                                                                    aHS(vHL).nMkr = 2
                                                                ElseIf Val(repsort(nIdx, assort(nRowIdx).Val1)) = 3 And .oRem(nEffect).iCodeRem \ 10000 > 2 Then
                                                                    sTemp = sTemp & "E"
                                                                    vHL = vHL + 1
                                                                    ReDim Preserve aHS(vHL)
                                                                    aHS(vHL).Rect = pdfSize
                                                                    aHS(vHL).nMkr = 3
                                                                End If
                                                            End If
                                                            DrawRoundRect(e.Graphics, New Pen(Color.Black),
                                                                          pdfSize.X, pdfSize.Y + 1, pdfSize.Width, pdfSize.Height - 4, fPol.Height / 2)
                                                            pdfSize.Y -= 1
                                                            'Need to truncate the string if the rub inds exceed the nRemWid.
                                                            If pdfSize.Width < e.Graphics.MeasureString(sTemp, fPol).Width Then
                                                                pdfSize.X += (pdfSize.Width - e.Graphics.MeasureString(sTemp, fPol).Width) / 2
                                                                Dim nFntDec As Integer = 1
                                                                Dim fFit As New Font(fPol.Name, fPol.Size - nFntDec)
                                                                Do While e.Graphics.MeasureString(sTemp, fFit).Width > pdfSize.Width AndAlso fPol.Size - nFntDec > 1
                                                                    nFntDec += 1
                                                                    fFit.Dispose()
                                                                    fFit = New Font(fPol.Name, fPol.Size - nFntDec)
                                                                Loop
                                                                pdfSize.Width = e.Graphics.MeasureString(sTemp, fPol).Width
                                                                e.Graphics.DrawString(sTemp, fFit, New SolidBrush(Color.Black), pdfSize, pdfStrFmt)
                                                                fFit.Dispose()
                                                            Else
                                                                e.Graphics.DrawString(sTemp, fPol, New SolidBrush(Color.Black), pdfSize, pdfStrFmt)
                                                            End If
                                                            ' Only the first matching effective remedy is drawn
                                                            ' for a cell.
                                                            Exit For
                                                        End If
                                                    Next
                                                    ' nExtraPolRem grows by one polarity height per band
                                                    ' in this column, so the rule falls below the band.
                                                    If bShowRubricGridLines Then
                                                        nExtraPolRem += fPol.Height
                                                        e.Graphics.DrawLine(New Pen(Color.Black), -1, CSng(nLineHt * (nCount - 0.08) - nSumLn + 3 + nExtraPolRem), PicData.Width, CSng(nLineHt * (nCount - 0.08) - nSumLn + 3 + nExtraPolRem))
                                                    End If
                                                End With
                                            Else
                                                ' Rows without a polarity get their rule at 92% of
                                                ' the row, with no band offset added.
                                                If bShowRubricGridLines Then
                                                    e.Graphics.DrawLine(New Pen(Color.Black), -1, CSng(nLineHt * (nCount - 0.08) - nSumLn + 2 + nExtraPolRem), PicData.Width, CSng(nLineHt * (nCount - 0.08) - nSumLn + 2 + nExtraPolRem))
                                                End If
                                            End If
                                        Catch ex As Exception
                                            ' The message is shown once for each failing cell on
                                            ' each paint, and drawing then continues with the next
                                            ' rubric.
                                            MessageBox.Show(ex.Message, "DrawData module")
                                        End Try
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        Catch exp As Exception
        Finally
        End Try
    End Sub

End Class
