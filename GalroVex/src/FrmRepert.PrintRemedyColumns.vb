' Prints the remedy side of a repertorisation chart: DrawRepData copies the sorted remedy results
' into tmpasSort, sets margins and column sizes, and lays down a grade cell for each rubric row
' and remedy column. DrawRepRem draws the column headings: highlight bars, rotated remedy names
' and stacked score cells. Both walk remedies from nRemStart to nRemEnd, skip any whose first
' value is zero, and stop columns with the same right-edge test, recording where the next page
' resumes in nNewRemStart or nNewStart. DrawRepRem reads tmpasSort, tmpRepSort, nRemStart, nRemEnd
' and nPreHt, which DrawRepData sets, and it moves the shared nDataTop below its headings.
Option Compare Text

Imports System.Drawing.Printing
Imports System.Data.OleDb

Partial Friend Class FrmRepert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the headings in three passes over the same columns, so the column counter ix and the
    ''' overflow test must agree in each pass: first gradient bars behind selected remedies, then
    ''' rotated names, then the score cells. Errors are only logged, and the Finally block moves
    ''' nDataTop whether or not drawing finished.
    ''' </summary>
    Public Sub DrawRepRem(ByVal ev As PrintPageEventArgs)
        ' Every slot is set to black below, so colour mode gives no different colour through these
        ' eight entries.
        Dim ClipColour(7) As Color
        Dim recNextBit As RectangleF
        Dim ix As Integer
        Dim i, j As Integer
        Dim fHt As Single
        Dim strTxt As String
        Dim fntBlck, fntRem, fntHide As SolidBrush
        Dim colour As Color
        Const TEXT_OffSET = 3.6
        Dim RemLineSort As New StringFormat()
        Dim pointF As PointF

        Dim lgBrush As Drawing2D.LinearGradientBrush = Nothing

        ' The remedies table is sorted by Abbreviation because DataView.Find, used for the kingdom
        ' row, searches on the sort column.
        OledbCommand1 = New OleDbCommand("SELECT * FROM Remedies;", OledbConnection1)
        Dim dt As DataTable = New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        dv = New DataView(dt)
        dv.Sort = "Abbreviation"

        Try
            For ix = 0 To 7
                ClipColour(ix) = Color.Black
            Next ix

            If bColour Then
                bBr.Color = ClipColour(7)
            Else
                bBr.Color = Color.Black
            End If
            PrtFont = New Font(fntStd(13).Name, fntStd(13).Size)
            fHt = PrtFont.Height
            ' Row height is never less than the shared line height nLineHt.
            If fHt < nLineHt Then fHt = nLineHt

            colour = Color.LightGray
            ' The column width is computed only when not already set, e.g. by DrawRepData. For
            ' block styles 0 and 1 both branches set it to the block width plus 2, so the 2.2 ×
            ' font height start value survives only for other styles.
            If nPreWid = 0 Then
                nPreWid = CInt(PrtFont.Height * 2.2)
                If nCaraBlock = 0 Or nCaraBlock = 1 Then
                    If nPreWid > szCaraBlock.Width + 2 Then
                        nPreWid = CInt(szCaraBlock.Width + 2)
                    ElseIf nPreWid < szCaraBlock.Width + 2 Then
                        nPreWid = CInt(szCaraBlock.Width + 2)
                    End If
                End If
            End If

            ' ix counts only columns actually drawn, starting at -1 so the first shown remedy is
            ' column 0.
            ix = -1

            For i = nRemStart To nRemEnd
                ' Remedies with a zero first value take no column.
                If tmpasSort(0, i) > 0 Then
                    ix = ix + 1
                    ' Columns begin at half the width. Example: nMWidth 800, nPreWid 40 gives 400
                    ' + 40 × (ix + 0.1) + 8 > 800 first at ix 10, so columns 0 to 9 fit and
                    ' nNewRemStart marks where the next page resumes.
                    If 0.5 * nMWidth + nPreWid * (ix + 0.1) + 8 > nMWidth Then
                        nNewRemStart = i
                        ev.HasMorePages = True
                        Exit For
                    End If

                    'Calculate the next bit of rectangle
                    recNextBit.X = nMLeft + 0.5 * nMWidth + nPreWid * (ix)
                    ' The bar begins 100 above nDataTop + nLineHt + fHt and is stretched by the
                    ' same 100, so its bottom lies at nDataTop + nLineHt + fHt + nPreHt.
                    recNextBit.Y = nDataTop + nLineHt - 100 + fHt
                    recNextBit.Width = nPreWid * 0.9
                    recNextBit.Height = nPreHt + 100

                    ' Only selected remedies get a vertical gradient from cForeColorLeft to
                    ' cForeColorRight behind their column.
                    If aBnRemSelect(i) Then
                        lgBrush = New Drawing2D.LinearGradientBrush(recNextBit, cForeColorLeft, cForeColorRight, Drawing2D.LinearGradientMode.Vertical)
                        ev.Graphics.FillRectangle(lgBrush, recNextBit)
                        lgBrush.Dispose()
                    End If

                    If 0.5 * nMWidth + nPreWid * (ix + 0.1) + 8 > nMWidth Then
                        nNewRemStart = i
                        ev.HasMorePages = True
                        Exit For
                    End If
                End If
            Next i

            ' Rotating by 270 degrees makes text run bottom to top; both branches apply the same
            ' offset, so bNumbered does not move the names.
            ev.Graphics.RotateTransform(270)

            If bNumbered Then
                ev.Graphics.TranslateTransform(-160, 5)
            Else
                ev.Graphics.TranslateTransform(-160, 5)
            End If

            SetColorFont(14, False, False, False)

            ' For block styles 0 and 1 the name font is fitted to the column: after GrowFont one
            ' point is removed if the height passes the block width plus 2, and after ShrinkFont
            ' one point is added if it falls below.
            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                GrowFont(fFont, szCaraBlock.Width + 2)
                If fFont.Height > szCaraBlock.Width + 2 Then
                    fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                End If
                ShrinkFont(fFont, szCaraBlock.Width + 2)
                If fFont.Height < szCaraBlock.Width + 2 Then
                    fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                End If
            End If

            ' In the rotated space the second coordinate is page horizontal, so dOffSet of -10
            ' plus the translate of 5 places each name 5 units left of where its column's cells
            ' start.
            Dim dOffSet As Single = -10
            ix = -1

            For i = nRemStart To nRemEnd
                If tmpasSort(0, i) > 0 Then
                    ix = ix + 1
                    If 0.5 * nMWidth + nPreWid * (ix + 0.1) + 8 > nMWidth Then
                        nNewRemStart = i
                        ev.HasMorePages = True
                        Exit For
                    End If
                    ' Names come from row 0 of tmpRepSort, indexed by the remedy number held in
                    ' tmpasSort(1, i).
                    strTxt = tmpRepSort(0, tmpasSort(1, i)).ToLower
                    ' In rotated coordinates a page height y is X = 160 - y. Each name starts at
                    ' nDataTop + nPreHt and runs up, so the longest name fits above the score rows.
                    pointF = New PointF(160 - nDataTop - nPreHt, nMLeft + 0.5 * nMWidth + nPreWid * (ix + 0) + dOffSet)
                    ev.Graphics.DrawString(strTxt, fFont, bBr, pointF, RemLineSort)
                End If
            Next i

            ' The rotation is cleared before the score cells, which use page coordinates.
            ev.Graphics.ResetTransform()
            SetColorFont(13, False, False, False)

            RemLineSort.Alignment = StringAlignment.Center
            RemLineSort.LineAlignment = StringAlignment.Center

            ' The remedy number above each column uses a font one point smaller than fFont.
            Dim fntTmp As Font = New Font(fFont.Name, fFont.Size - 1)

            ix = -1
            For i = nRemStart To nRemEnd
                If tmpasSort(0, i) > 0 Then
                    ix = ix + 1
                    If 0.5 * nMWidth + nPreWid * (ix + 0.1) + 8 > nMWidth Then
                        nNewRemStart = i
                        ev.HasMorePages = True
                        Exit For
                    End If

                    If bNumbered Then
                        'Calculate the next bit of rectangle
                        recNextBit.X = nMLeft + 0.5 * nMWidth + nPreWid * (ix) + 1
                        ' The number sits one small-font height above the first score row at 1.04
                        ' × nPreHt and prints i + 1, the one-based position in the sorted list.
                        recNextBit.Y = nDataTop + nPreHt * 1.04 - fntTmp.Height
                        recNextBit.Height = nFntCorrn / 2 + fHt * 0.85
                        recNextBit.Width = nRemWid

                        bBr.Color = Color.Black
                        ev.Graphics.DrawString((i + 1).ToString, fntTmp, bBr, recNextBit.X, recNextBit.Y)
                    End If

                    If bColour Then
                        bBr.Color = ClipColour(6)
                    Else
                        bBr.Color = Color.Black
                    End If

                    'Calculate the next bit of rectangle
                    recNextBit.X = nMLeft + 0.5 * nMWidth + nPreWid * (ix) + 1
                    ' Score rows stack at 1.04 and 1.4 × nPreHt, then 0.36 × nPreHt further for
                    ' each optional row; with nPreHt 68 that is about 70.7, 95.2, 119.7 and 144.2
                    ' below nDataTop.
                    recNextBit.Y = nDataTop + nPreHt * 1.04
                    recNextBit.Height = nFntCorrn / 2 + fHt * 0.85
                    recNextBit.Width = nPreWid * 0.85

                    ' Colour prints fill each cell from fntCol (11, 12 and 14 for the three rows);
                    ' monochrome prints use a 5 percent black hatch instead.
                    If bColour Then
                        Using blockBr As New SolidBrush(fntCol(11))
                            DrawBlocks(ev.Graphics, blockBr, recNextBit, 0)
                        End Using
                    Else
                        Using blockBr As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent05, Color.Black, Color.White)
                            DrawBlocks(ev.Graphics, blockBr, recNextBit, 0)
                        End Using
                    End If

                    If bColour Then
                        bBr.Color = fntStd(13).Colour
                    Else
                        bBr.Color = Color.Black
                    End If

                    ' The first score row shows tmpasSort(0, i), the same value that decides
                    ' whether the remedy has a column.
                    strTxt = CStr(tmpasSort(0, i))

                    ResizeRectF(ev.Graphics, fFont, strTxt, recNextBit)

                    ' Text is measured with 10 percent slack; if too wide, a copy of fFont shrinks
                    ' one point at a time, each discarded size disposed, until it fits. Example: a
                    ' 44 measure becomes 48.4, too wide for a 34 cell, so shrinking continues
                    ' until the measure × 1.1 is at most 34. fFont itself stays unchanged.
                    Dim nStringWid As Single = CSng(ev.Graphics.MeasureString(strTxt, fFont).Width * 1.1)
                    If nStringWid > recNextBit.Width Then
                        Dim fntTmp1 As Font = New Font(fFont.Name, fFont.Size, fFont.Style)
                        Do Until nStringWid <= recNextBit.Width
                            Dim fntPrev As Font = fntTmp1
                            fntTmp1 = New Font(fntPrev.Name, fntPrev.Size - 1, fntPrev.Style)
                            fntPrev.Dispose()
                            nStringWid = CSng(ev.Graphics.MeasureString(strTxt, fntTmp1).Width * 1.1)
                        Loop
                        ev.Graphics.DrawString(strTxt, fntTmp1, bBr, recNextBit, RemLineSort)
                        fntTmp1.Dispose()
                    Else
                        ev.Graphics.DrawString(strTxt, fFont, bBr, recNextBit, RemLineSort)
                    End If

                    If bColour Then
                        bBr.Color = ClipColour(7)
                    Else
                        bBr.Color = Color.Black
                    End If

                    'Calculate the next bit of rectangle
                    recNextBit.X = nMLeft + 0.5 * nMWidth + nPreWid * (ix) + 1
                    recNextBit.Y = nDataTop + nPreHt * 1.4
                    recNextBit.Height = nFntCorrn / 2 + fHt * 0.85
                    recNextBit.Width = nPreWid * 0.85

                    If bColour Then
                        Using blockBr As New SolidBrush(fntCol(12))
                            DrawBlocks(ev.Graphics, blockBr, recNextBit, 0)
                        End Using
                    Else
                        Using blockBr As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent05, Color.Black, Color.White)
                            DrawBlocks(ev.Graphics, blockBr, recNextBit, 0)
                        End Using
                    End If

                    If bColour Then
                        bBr.Color = fntStd(13).Colour
                    Else
                        bBr.Color = Color.Black
                    End If
                    ' The second row shows tmpasSort(2, i), fitted the same way.
                    strTxt = CStr(tmpasSort(2, i))
                    nStringWid = CSng(ev.Graphics.MeasureString(strTxt, fFont).Width * 1.1)
                    If nStringWid > recNextBit.Width Then
                        Dim fntTmp1 As Font = New Font(fFont.Name, fFont.Size, fFont.Style)
                        Do Until nStringWid <= recNextBit.Width
                            Dim fntPrev As Font = fntTmp1
                            fntTmp1 = New Font(fntPrev.Name, fntPrev.Size - 1, fntPrev.Style)
                            fntPrev.Dispose()
                            nStringWid = CSng(ev.Graphics.MeasureString(strTxt, fntTmp1).Width * 1.1)
                        Loop
                        ev.Graphics.DrawString(strTxt, fntTmp1, bBr, recNextBit, RemLineSort)
                        fntTmp1.Dispose()
                    Else
                        ev.Graphics.DrawString(strTxt, fFont, bBr, recNextBit, RemLineSort)
                    End If

                    ' This row is placed from the previous one, since Y is incremented by 0.36 ×
                    ' nPreHt rather than reset.
                    If bBgHShow Then
                        'Calculate the next bit of rectangle
                        recNextBit.X = nMLeft + 0.5 * nMWidth + nPreWid * (ix) + 1
                        recNextBit.Y += nPreHt * 0.36
                        recNextBit.Height = nFntCorrn / 2 + fHt * 0.85
                        recNextBit.Width = nPreWid * 0.85

                        If bColour Then
                            Using blockBr As New SolidBrush(fntCol(14))
                                DrawBlocks(ev.Graphics, blockBr, recNextBit, 0)
                            End Using
                        Else
                            Using blockBr As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent05, Color.Black, Color.White)
                                DrawBlocks(ev.Graphics, blockBr, recNextBit, 0)
                            End Using
                        End If

                        If bColour Then
                            bBr.Color = fntStd(13).Colour
                        Else
                            bBr.Color = Color.Black
                        End If

                        ' Positive values get an explicit plus sign, e.g. 3 prints as +3 while 0
                        ' and -2 print unchanged; the test reads assort, whose Val3 DrawRepData
                        ' copied into tmpasSort row 3.
                        If assort(i).Val3 > 0 Then
                            strTxt = "+" & tmpasSort(3, i).ToString
                        Else
                            strTxt = tmpasSort(3, i).ToString
                        End If

                        nStringWid = CSng(ev.Graphics.MeasureString(strTxt, fFont).Width * 1.1)
                        If nStringWid > recNextBit.Width Then
                            Dim fntTmp1 As Font = New Font(fFont.Name, fFont.Size, fFont.Style)
                            Do Until nStringWid <= recNextBit.Width
                                Dim fntPrev As Font = fntTmp1
                                fntTmp1 = New Font(fntPrev.Name, fntPrev.Size - 1, fntPrev.Style)
                                fntPrev.Dispose()
                                nStringWid = CSng(ev.Graphics.MeasureString(strTxt, fntTmp1).Width * 1.1)
                            Loop
                            ev.Graphics.DrawString(strTxt, fntTmp1, bBr, recNextBit, RemLineSort)
                            fntTmp1.Dispose()
                        Else
                            ev.Graphics.DrawString(strTxt, fFont, bBr, recNextBit, RemLineSort)
                        End If

                    End If

                    ' The kingdom row follows the last drawn row, so it sits straight under the
                    ' second row when bBgHShow is off.
                    If bShowKingCol Then
                        'Calculate the next bit of rectangle
                        recNextBit.X = nMLeft + 0.5 * nMWidth + nPreWid * (ix) + 1
                        recNextBit.Y += nPreHt * 0.36
                        recNextBit.Height = nFntCorrn / 2 + fHt * 0.85
                        recNextBit.Width = nPreWid * 0.85
                        Dim nRecord As Integer
                        ' The remedy's abbreviation from repsort row 0 is looked up in dv; Find
                        ' returns -1 when absent, which leaves the cell white.
                        nRecord = dv.Find(repsort(0, assort(i).Val1))
                        If nRecord > -1 Then
                            ' Classifications 2 to 8 pick a colour name from colChartColour,
                            ' resolved by Color.FromName; 0, 1 and any other value give white.
                            Select Case dv(nRecord).Item("Classification").ToString
                                Case 0, 1
                                    bBr.Color = Color.FromName("White")
                                Case 2
                                    bBr.Color = Color.FromName(colChartColour.Item("Minerals"))
                                Case 3
                                    bBr.Color = Color.FromName(colChartColour.Item("Plants"))
                                Case 4
                                    bBr.Color = Color.FromName(colChartColour.Item("Animals"))
                                Case 5
                                    bBr.Color = Color.FromName(colChartColour.Item("Other Energies"))
                                Case 6
                                    bBr.Color = Color.FromName(colChartColour.Item("Bacteria"))
                                Case 7
                                    bBr.Color = Color.FromName(colChartColour.Item("Viruses"))
                                Case 8
                                    bBr.Color = Color.FromName(colChartColour.Item("Fungi"))
                                Case Else
                                    bBr.Color = Color.FromName("White")
                            End Select
                        Else
                            bBr.Color = Color.FromName("White")
                        End If

                        ' The kingdom cell is a plain colour block with no text, filled with bBr
                        ' itself.
                        DrawBlocks(ev.Graphics, bBr, recNextBit, 0)

                    End If
                End If
            Next i

        Catch excpt As Exception
            If bLog Then LogData("Step Remedies error " & excpt.Message)
        Finally
            If Not IsNothing(lgBrush) Then lgBrush.Dispose()
            ' nDataTop moves 20 below the last cell drawn so later drawing from nDataTop starts
            ' beneath the headings; if recNextBit was never set, its bottom is 0 and nDataTop
            ' becomes 20.
            nDataTop = CInt(recNextBit.Bottom + 20)
            If Not IsNothing(RemLineSort) Then RemLineSort.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sets shared layout state and draws the grade grid, one cell per rubric row and shown remedy
    ''' column. nScale multiplies font and block sizes. Rubric labels are only measured here, to
    ''' count wrapped lines that push later rows down.
    ''' </summary>
    Public Sub DrawRepData(ByVal ev As Graphics, ByVal rEV As Rectangle, ByVal bShowPage As Boolean, Optional ByVal nScale As Integer = 1)
        Dim ix, i, ch, nChar As Integer
        Dim clipbr As New SolidBrush(fntStd(20).Colour)
        Dim rectDraw As New RectangleF
        Dim s As String
        Dim tmpRect(3) As Point

        Try
            ' tmpasSort rows 0 to 3 mirror Val0 to Val3 of each assort entry, and the second index
            ' is the position in assort.
            ReDim tmpasSort(3, assort.GetUpperBound(0))
            For ix = 0 To assort.GetUpperBound(0)
                tmpasSort(0, ix) = assort(ix).Val0
                tmpasSort(1, ix) = assort(ix).Val1
                tmpasSort(2, ix) = assort(ix).Val2
                tmpasSort(3, ix) = assort(ix).Val3
            Next

            ' tmpRepSort refers to the same array as repsort; row 0 holds remedy names and row r +
            ' 1 the grade for rubric r.
            tmpRepSort = repsort

            nPagesPrinted = 0
            nPMajor = 0
            nPMinor = 0

            ' arRct gets one entry per rubric index; cell tops are read from it.
            ReDim arRct(ClipSymp.GetUpperBound(1))

            bColour = GetColourSetting(PrintDocument1)

            'setup start and end points for the repertory data
            nStart = 0
            nEnd = ClipSymp.GetUpperBound(1)

            'setup start and end points for the Remedy Headings
            nRemStart = 0
            nRemEnd = tmpasSort.GetUpperBound(1)

            ' Half of the given left and top margins is used, and the usable width and height
            ' extend by that half. Example: left 100, width 650 gives nMLeft 50 and nMWidth 700.
            nMLeft = CInt(rEV.Left / 2)
            nMTop = CInt(rEV.Top / 2)
            nMWidth = rEV.Width + nMLeft
            nMHeight = rEV.Height + nMTop

            PrtFont = New Font(fntStd(20).Name, fntStd(20).Size * nScale)
            Dim LengthInPixels As Integer
            Dim nTempLine As Single = 15 * nScale

            ' Heading height is half the widest shown remedy name, with a floor from Combo1's
            ' height. Example: widest 120 gives 60; Combo1.Height 21 at nScale 1 gives a floor of
            ' 63, so nPreHt becomes (63 + 5) × 1 = 68. The Finally block clears it, so each call
            ' measures again.
            If nPreHt = 0 Then
                For ix = 0 To tmpasSort.GetUpperBound(1)
                    If tmpasSort(0, ix) > 0 Then
                        LengthInPixels = CInt(ev.MeasureString(tmpRepSort(0, tmpasSort(1, ix)), PrtFont).Width)
                        If LengthInPixels > nPreHt Then
                            nPreHt = LengthInPixels
                        End If
                    End If
                Next ix
                nPreHt /= 2
                If nPreHt < 3 * Combo1.Height * nScale Then
                    nPreHt = (3 * Combo1.Height + 5) * nScale
                End If
            End If

            ' Same width rule as DrawRepRem with the block width scaled by nScale; nPreWid is not
            ' cleared here, so a width once set is kept on later calls.
            If nPreWid = 0 Then
                nPreWid = CInt(PrtFont.Height * 2.2)
                If nCaraBlock = 0 Or nCaraBlock = 1 Then
                    If nPreWid > szCaraBlock.Width * nScale + 2 Then
                        nPreWid = CInt(szCaraBlock.Width * nScale + 2)
                    ElseIf nPreWid < szCaraBlock.Width * nScale + 2 Then
                        nPreWid = CInt(szCaraBlock.Width * nScale + 2)
                    End If
                End If
            End If

            Drawheader(ev, bShowPage, nScale)

            ' The font is rebuilt after Drawheader and its bold, italic and underline flags
            ' collected into nStyle for the later resizes; the flags are distinct bits, so adding
            ' them combines them.
            PrtFont = New Font(fntStd(20).Name, fntStd(20).Size * nScale)
            nStyle = FontStyle.Regular
            If PrtFont.Bold Then nStyle = nStyle + FontStyle.Bold
            If PrtFont.Italic Then nStyle = nStyle + FontStyle.Italic
            If PrtFont.Underline Then nStyle = nStyle + FontStyle.Underline
            PrtFont = New Font(PrtFont, nStyle)

            ' The grade font is fitted to the row height nFntCorrn / 2 + 0.9 × nPrtRectHt, then,
            ' for block styles 0 and 1, to the block height plus 2, each time corrected by one
            ' point after GrowFont and ShrinkFont.
            GrowFont(PrtFont, nFntCorrn / 2 + nPrtRectHt * 0.9)
            If PrtFont.Height > nFntCorrn / 2 + nPrtRectHt * 0.9 Then PrtFont = New Font(PrtFont.Name, PrtFont.Size - 1, nStyle)

            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                GrowFont(PrtFont, szCaraBlock.Height * nScale + 2)
                If PrtFont.Height > szCaraBlock.Height + 2 Then PrtFont = New Font(PrtFont.Name, PrtFont.Size - 1, nStyle)
                ShrinkFont(PrtFont, szCaraBlock.Height * nScale + 2)
                If PrtFont.Height < szCaraBlock.Height * nScale + 2 Then PrtFont = New Font(PrtFont.Name, PrtFont.Size + 1, nStyle)
            End If

            Dim strF As New StringFormat
            strF.Alignment = StringAlignment.Center
            strF.LineAlignment = StringAlignment.Center

            ' fGridFactor is the share of the width left for rubric text: 0.65 with grid lines,
            ' 0.5 without; remedy columns start at that fraction.
            Dim fGridFactor As Single
            If bShowRubricGridLines Then
                fGridFactor = 0.65
            Else
                fGridFactor = 0.5
            End If

            Dim nRectTops(0) As Integer

            ' ch accumulates extra wrapped lines of earlier labels, so each row's position test
            ' includes them.
            ch = 0

            For i = nStart To nEnd
                If i >= 0 And i <= ClipSymp.GetUpperBound(1) Then
                    ' Rubrics with empty text are skipped and add no height.
                    If Len(ClipSymp(clipindex, i).strRubric) > 0 Then

                        ' Example: nDataTop 200, nPrtRectHt 20, ten rows after nStart and ch 2
                        ' give 200 + 20 × 12 = 440; once this passes nMHeight, nNewStart records
                        ' the row the next page begins with.
                        If nDataTop + nPrtRectHt * (i - nStart + ch) > nMHeight Then
                            nNewStart = i
                            Exit For
                        End If

                        Dim nPrintedColumns As Integer = -1
                        ' nPrintedColumns counts only shown remedies; with fGridFactor 0.5 its
                        ' overflow test matches DrawRepRem's.
                        For ix = nRemStart To nRemEnd
                            If nRemEnd <= tmpasSort.GetUpperBound(1) Then
                                If tmpasSort(0, ix) > 0 Then
                                    nPrintedColumns += 1
                                    'If the next sysmptom would exceed maximum print area, go to next page and end this page
                                    If fGridFactor * nMWidth + nPreWid * (nPrintedColumns + 0.1) + 8 > nMWidth Then
                                        ix = nEnd
                                        Exit For
                                    End If
                                    ' Rows whose top would lie above the page are left undrawn.
                                    If nDataTop + nPrtRectHt * (i - nStart + ch - 1) < 0 Then
                                    Else
                                        s = tmpRepSort(i + 1, tmpasSort(1, ix))

                                        ' The cell starts 0.05 column widths left of the column
                                        ' start plus 4, and covers 85 percent of the column width
                                        ' and 90 percent of the row height.
                                        rectDraw.X = nMLeft + fGridFactor * nMWidth + nPreWid * (nPrintedColumns - 0.05) + 4
                                        rectDraw.Y = arRct(i).Top
                                        rectDraw.Height = nPrtRectHt * 0.9
                                        rectDraw.Width = nPreWid * 0.85
                                        If ix = nStart Then
                                            ReDim Preserve nRectTops(nRectTops.GetUpperBound(0) + 1)
                                            nRectTops(nRectTops.GetUpperBound(0)) = CInt(rectDraw.Top - 4)
                                        End If

                                        s = tmpRepSort(i + 1, tmpasSort(1, ix))

                                        ' Grades up to 7 choose fntCol(5 + grade), e.g. grade 3
                                        ' uses fntCol(8); larger grades fall back to fntCol(5),
                                        ' the same as grade 0.
                                        If Val(s) <= 7 Then
                                            bBr.Color = fntCol(CInt(5 + Val(s)))
                                        Else
                                            bBr.Color = fntCol(5)
                                        End If

                                        DrawBlocks(ev, bBr, rectDraw, 0)

                                        ' A zero-height rectangle draws as a horizontal line
                                        ' across the remedy area at the row top.
                                        If bShowRubricGridLines Then
                                            ev.DrawRectangle(Pens.Black, New Rectangle(nMLeft + fGridFactor * nMWidth, arRct(i).Top, fGridFactor * nMWidth, 0))
                                        End If

                                        ' Non-zero grades are drawn one character at a time, each
                                        ' centred in the cell; a zero grade prints a dash.
                                        If Val(tmpRepSort(i + 1, tmpasSort(1, ix))) <> 0 Then
                                            For nChar = 1 To Len(s)
                                                ev.DrawString(Mid(s, nChar, 1), PrtFont, clipbr, rectDraw, strF)
                                            Next nChar
                                        Else
                                            ev.DrawString("-", PrtFont, clipbr, rectDraw, strF)
                                        End If
                                    End If
                                End If
                            End If
                        Next ix

                        ' The label joins optional book, chapter and remedy-count parts with the
                        ' rubric text and, with bnRubNum, a one-based number prefix.
                        If bShowBkRep Then
                            s = ClipData(clipindex, i).Book & " "
                        Else
                            s = ""
                        End If
                        If bShowChapRep Then s &= ClipData(clipindex, i).Chapter & " "

                        If bShowRemCountRep Then s &= "(" & RemCount(ClipSymp(clipindex, i)) & "); "

                        s &= ClipSymp(clipindex, i).strRubric
                        If bnRubNum Then
                            s = (i + 1).ToString & " " & s
                        End If
                        ' Measured wrapped to the text column width, each extra line adds to ch.
                        ' Example: a label three font heights tall adds 2.
                        If ev.MeasureString(s, PrtFont, CInt(fGridFactor * nMWidth)).Height > PrtFont.Height Then
                            ch += ev.MeasureString(s, PrtFont, CInt(fGridFactor * nMWidth)).Height / PrtFont.Height - 1
                        End If
                    End If
                End If
            Next

            Erase nRectTops

        Catch excpt As Exception
            ' Errors are logged only when bLog is set; drawing simply stops at the failing step.
            If bLog Then LogData("Step Data error " & excpt.Message)
        Finally
            nPreHt = 0
            If Not IsNothing(clipbr) Then clipbr.Dispose()
        End Try
    End Sub
End Class
