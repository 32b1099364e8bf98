' Lets the user restyle display fonts and switch chart options from a preferences panel, and
' prints the repertorisation chart page by page. Clicking a sample control opens a font dialog,
' and the chosen font is copied into the fntStd slot named by that control's Tag before the
' picture boxes repaint. Printing runs BeginPrint once to reset the counters and the rubric
' rectangle array, then PrintPage for each page, which calls DrawRepData. DrawRepData sizes the
' columns, calls Drawheader (which draws the analysis, remedy and symptom headers) and fills the
' grade blocks. Paging is carried between calls in nStart and nRemStart, and EndPrint restores the
' full ranges.
Imports System.Drawing.Printing

Partial Friend Class FrmRSDisp
    Inherits System.Windows.Forms.Form

#Region " Set Preferences from Panel at top "
    Private Sub SsBCK1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SsBCK1.Click
        Dim l As Integer
        ' The control's Tag holds the fntStd index that this control's font is saved to.
        l = CInt(sender.tag)
        Dim dlgFont As New FontDialog
        nStyle = FontStyle.Regular
        ' Adding the flags works because each FontStyle value is a separate bit and is added at
        ' most once, so Bold plus Italic gives the same value as Bold Or Italic.
        If sender.Font.Bold Then
            nStyle = nStyle + FontStyle.Bold
        End If
        If sender.Font.Italic Then
            nStyle = nStyle + FontStyle.Italic
        End If
        If sender.Font.Underline Then
            nStyle = nStyle + FontStyle.Underline
        End If

        dlgFont.Font = New Font(CStr(sender.Font.Name), CSng(sender.font.size), nStyle)
        dlgFont.Color = sender.forecolor
        dlgFont.ShowColor = True
        ' Setting MinSize and MaxSize to the current size locks the dialog to that size, so the
        ' user can change face, style and colour but not size.
        dlgFont.MinSize = sender.font.size
        dlgFont.MaxSize = sender.font.size

        If dlgFont.ShowDialog() = Windows.Forms.DialogResult.OK Then
            nStyle = FontStyle.Regular
            If dlgFont.Font.Bold Then nStyle = nStyle + FontStyle.Bold
            If dlgFont.Font.Italic Then nStyle = nStyle + FontStyle.Italic
            If dlgFont.Font.Underline Then nStyle = nStyle + FontStyle.Underline
            sender.font = New Font(dlgFont.Font.Name, dlgFont.Font.Size, nStyle)
            sender.ForeColor = dlgFont.Color
        End If
        ' This runs even when the dialog is cancelled; the control's font is then unchanged, so
        ' its current values are written back.
        With fntStd(l)
            .Bold = sender.font.bold
            .Italic = sender.Font.Italic
            .Underline = sender.Font.Underline
            .Name = sender.font.name
            .Size = sender.font.size
            .colour = sender.forecolor
        End With
        ' Zeroing these sizes before the refreshes below means they start from zero again on the
        ' next paint, instead of keeping values worked out with the old font.
        nRemHt = 0
        nRemWid = 0

        PicAna.Refresh()
        PicData.Refresh()
        PicRem.Refresh()
        PicSymp.Refresh()

        dlgFont.Dispose()
    End Sub

    'reuse the rubric fonts - so fonts are saved globally
    Private Sub PnlPref_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlPref.MouseUp
        ' The hit area is the top-right 10 by 10 corner drawn by PnlPref_Paint. For a panel 200
        ' wide, a click with X of 190 or more and Y of 10 or less closes it.
        If e.X >= (sender.width - 10) And e.Y <= 10 Then 'if click in control close
            ' A height of 0 hides the panel, and the next line parks it at PicData's bottom edge.
            PnlPref.Height = 0
            PnlPref.Top = PicData.Height + PicData.Top
        End If
    End Sub
    'draw small close button (on new panel)
    Private Sub PnlPref_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlPref.Paint
        Dim fntMid As New Font("Arial", 8)
        Dim sBr As New SolidBrush(Color.Black)

        'draw closing box at top right
        ColourBackground(sender, e)
        ' Each label is drawn 2 units right of its checkbox and 2 down, so it sits beside the box
        ' and not under it.
        e.Graphics.DrawString(GetLocalString("Show gridlines round rubrics on rep chart/remedy search"), fntMid, sBr, CType(CheckBox1.Left + CheckBox1.Width + 2, Single), _
         CType(CheckBox1.Top + 2, Single))
        e.Graphics.DrawString(GetLocalString("Show book"), fntMid, sBr, CType(CheckBox2.Left + CheckBox2.Width + 2, Single), _
         CType(CheckBox2.Top + 2, Single))
        e.Graphics.DrawString(GetLocalString("Show chapter"), fntMid, sBr, CType(CheckBox3.Left + CheckBox3.Width + 2, Single), _
         CType(CheckBox3.Top + 2, Single))
        Using rBr As New SolidBrush(Color.Red), wPen As New Pen(Color.White, 2)
            ' The red square runs from width-11 to width-1, which matches the hit test in
            ' PnlPref_MouseUp; the two white lines draw an X across it.
            e.Graphics.FillRectangle(rBr, sender.width - 11, 0, 10, 10)
            e.Graphics.DrawLine(wPen, sender.width - 10, 1, sender.width - 2, 8)
            e.Graphics.DrawLine(wPen, sender.width - 10, 8, sender.width - 2, 1)
        End Using

        sBr.Dispose()
        fntMid.Dispose()
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        bShowBkRxComp = CheckBox2.Checked
        ' The setting is saved at once, so the choice is kept without a separate save step.
        WriteSettingsFile("Settings", "Show book remedy compare chart", bShowBkRxComp.ToString)
        PicSymp.Refresh()
    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        bShowChapRxComp = CheckBox3.Checked
        WriteSettingsFile("Settings", "Show chapter remedy compare chart", bShowChapRxComp.ToString)
        PicSymp.Refresh()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        bShowRxCompGridLines = CheckBox1.Checked
        ' Gridlines affect both the remedy search chart and the data chart, so both are repainted.
        PicSymp.Refresh()
        PicData.Refresh()
    End Sub

#End Region

#Region " Printing "

    'reset counter to ensure no infinite loop
    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        ' PrintPage checks this count against its 100-page cap, so it must start at zero for each
        ' job.
        nPagesPrinted = 0
        ' ReDim without Preserve leaves every rectangle zeroed. DrawRepData treats a row with zero
        ' height as not fitting on the page.
        ReDim arRct(l_aRSSymp.GetUpperBound(0)) 'rubric rectangle storage for print screen  
        bColour = PrintDocument1.PrinterSettings.SupportsColor
        ' The brush is created only once and kept. Drawheader recolours it only on colour
        ' printers, so on a mono printer it keeps whatever colour it last had.
        If IsNothing(lBr) Then lBr = New SolidBrush(Color.Black)

        nPrintscaler = 0.3 'proportion of screen width given to the rubrics
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        nPagesPrinted += 1
        ' Leaving without drawing leaves HasMorePages False, so the job ends after 100 pages
        ' whatever the paging state is.
        If nPagesPrinted > 100 Then Exit Sub ' stop infinite loop as more pages than possibly reasonable
        PrtFont = New Font("Arial", 10)

        DrawRepData(e)
    End Sub

    Private Sub PrintDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        ' Restores the full row range and remedy range so that the next print or display starts
        ' from the first row and remedy.
        nStart = 0
        nEnd = l_aRSSymp.GetUpperBound(0)
        nRemStart = 0
        nRemEnd = l_asRemSort.GetUpperBound(1)
    End Sub

    'draw the analysis actual data (anadot, which disp as a block color)
    Public Sub DrawRepData(ByVal ev As PrintPageEventArgs)
        Dim i As Integer
        Dim j As Integer
        Dim nRem As Integer
        Dim l As Integer
        Dim nBlockHts As Integer
        Dim GraphColors(7) As Color
        Dim sBr1 As New SolidBrush(fntStd(13).Colour) 'rubric brush

        Dim strTmp As String
        Dim rctFtr As RectangleF
        Try
            With ev
                ' The margins are halved. With a left margin of 100 and a margin width of 650,
                ' nMLeft is 50 and nMWidth is 700, so the printable area is wider than the
                ' printer's own margins.
                nMLeft = CInt(ev.MarginBounds.Left / 2) 'margin in pixels on print page
                nMTop = CInt(ev.MarginBounds.Top / 2)
                nMWidth = ev.MarginBounds.Width + nMLeft
                nMHeight = ev.MarginBounds.Height + nMTop

                'rubric fonts(13 is rubric font
                PrtFont = New Font(fntStd(13).Name, fntStd(13).Size)

                ' Computed only while nPreHt is 0, so it is worked out once and kept for later
                ' pages. It becomes the widest measured label among remedies with a positive entry
                ' in tmpasSort(0, i), but never less than four combo heights or nLineHt.
                If nPreHt = 0 Then
                    Dim nPrtRubHt As Integer
                    'compute height of each print item ie analysis sort data
                    For i = 0 To UBound(tmpasSort, 2)
                        If tmpasSort(0, i) > 0 Then
                            nPrtRubHt = CInt(ev.Graphics.MeasureString(tmpRepSort(0, tmpasSort(1, i)), PrtFont).Width)
                            If nPrtRubHt > nPreHt Then nPreHt = nPrtRubHt
                        End If
                    Next
                    If nPreHt < 4 * Combo2.Height Then nPreHt = 4 * Combo2.Height
                    If nPreHt < nLineHt Then nPreHt = nLineHt 'rubric must be at least as large as an analysis letter
                End If
                If nPreWid = 0 Then
                    nPreWid = PrtFont.Height * 2.2
                    ' In both branches nPreWid ends up as szRxCaraBlock.Width + 2, so when
                    ' nCaraBlock is 0 or 1 the font-based width of 2.2 font heights is replaced.
                    If nCaraBlock = 0 Or nCaraBlock = 1 Then 'not Tearjerker
                        If nPreWid > szRxCaraBlock.Width + 2 Then
                            nPreWid = szRxCaraBlock.Width + 2
                        ElseIf nPreWid < szRxCaraBlock.Width + 2 Then
                            nPreWid = szRxCaraBlock.Width + 2
                        End If
                    End If
                End If
                ' Gives the share of the width left for rubrics after the remedy columns. With a
                ' width of 700, an upper bound of 10 and nPreWid of 30, the result is (700 - 300)
                ' / 700, about 0.57. With an upper bound of 30 it goes negative and is clamped to
                ' 0.3.
                nPrintscaler = (nMWidth - l_asRemSort.GetUpperBound(1) * nPreWid) / nMWidth
                'set rubric size min 0.3 max0.75 of width excluding header
                'limited to these values to ensre at least verticals and blocks will show
                If nPrintscaler < 0.3 Then nPrintscaler = 0.3
                If nPrintscaler > 0.75 Then nPrintscaler = 0.75
                ' Drawheader sets nDataTop, and the row loop below uses nDataTop as its starting
                ' height, so this call must come first.
                Drawheader(ev) 'and draw symptom remedy and analysis headers
                For j = 0 To 7
                    GraphColors(j) = fntCol(j + 5)
                Next
                'using repsort here and not neo asort disp can be same as in repeat or not
                'using repeat holds spaces for repeat values
                ' As repeats are not held in Sort array ignored here
                i = -1
                PrtFont = New Font(fntStd(14).Name, fntStd(14).Size)
                Dim asLSHt(0) As Integer 'asLSHt used as LSPos could mean skipped
                nBlockHts = 0
                For j = nStart To nEnd
                    If j >= 0 And j <= l_aRSSymp.GetUpperBound(0) Then
                        If Len(l_aRSSymp(j).strRubric) > 0 Then
                            ' A row that would pass the page bottom is deferred. Its index is
                            ' saved in nNewStart so the next page starts there.
                            If arRct(j).Height = 0 Or nDataTop + (nPrtRectHt) * nBlockHts > nMHeight Then
                                ev.HasMorePages = True
                                nNewStart = j
                                Exit For
                            End If
                            i = -1
                            nBlockHts = nBlockHts + 1
                            For nRem = nRemStart To nRemEnd
                                'want to sort so that Items (not repititions) are diplayed horizontally
                                'others need to be in Sort order (already sorted)
                                'the sort array could be just plain values (no reps) AND its associate array indexes (to start of reps)
                                'then get any reps in proper order for display
                                'also get analysis displayed in rank order

                                If tmpasSort(0, nRem) > 0 Then
                                    i = i + 1 'remedy number
                                    ' Checks that column i fits to the right of the rubric area.
                                    ' With a width of 700, a scaler of 0.3 and nPreWid of 30, i =
                                    ' 14 needs 689 but i = 15 needs 701, so 15 columns (0 to 14)
                                    ' fit on one page.
                                    If nPrintscaler * nMWidth + nPreWid * (i + 1.1) + 8 <= nMWidth Then
                                        If nDataTop + (nPrtRectHt * (nBlockHts - 0.95)) >= 0 Then

                                            strTmp = tmpRepSort(j + 1, tmpasSort(1, nRem))
                                            ' Each block starts at its column's left edge and is
                                            ' shifted back by 0.05 of a column; it is 0.85 of a
                                            ' column wide and 0.9 of a row high, which leaves gaps
                                            ' between cells.
                                            rctFtr.X = nMLeft + nPrintscaler * nMWidth + nPreWid * (i - 0.05) + 4
                                            rctFtr.Y = arRct(j).Top
                                            rctFtr.Height = nPrtRectHt * 0.9
                                            rctFtr.Width = nPreWid * 0.85
                                            If nRem = nStart Then
                                                ReDim Preserve asLSHt(UBound(asLSHt, 1) + 1)
                                                asLSHt(UBound(asLSHt, 1)) = rctFtr.Top - 4
                                            End If
                                            ' The grade text picks the colour by offset from
                                            ' fntCol(5), so a grade of 0 or non-numeric text uses
                                            ' fntCol(5).
                                            Using blkBr As New SolidBrush(fntCol(5 + Val(strTmp)))
                                                DrawBlocks(ev.Graphics, blkBr, rctFtr, 1)
                                            End Using
                                            If Val(tmpRepSort(j + 1, tmpasSort(1, nRem))) <> 0 Then
                                                For l = 1 To Len(strTmp)
                                                    ' Characters are drawn one at a time. The first is
                                                    ' centred at 0.45 of the column, and each later one
                                                    ' is moved right by the measured width of the text
                                                    ' before it.
                                                    ev.Graphics.DrawString(Mid(strTmp, l, 1), PrtFont, sBr1, nMLeft + nPrintscaler * nMWidth + nPreWid * (i + 0.45) - (ev.Graphics.MeasureString(Mid(strTmp, l, 1), PrtFont).Width \ 2) + ev.Graphics.MeasureString(Mid(strTmp, 1, l - 1), PrtFont).Width, rctFtr.Top)
                                                Next l
                                            Else
                                                ev.Graphics.DrawString("-", PrtFont, sBr1, nMLeft + nPrintscaler * nMWidth + nPreWid * (i + 0.45) - ev.Graphics.MeasureString("-", PrtFont).Width \ 2, rctFtr.Top)
                                            End If
                                        End If
                                    Else
                                        'no more room to print remedy
                                        ev.HasMorePages = True 'spin round again
                                        ' Setting nRem and then Exit For leaves the remedy loop;
                                        ' the row loop goes on to the next row.
                                        nRem = nEnd
                                        Exit For
                                    End If
                                End If
                            Next
                            'next do symptom rubric for the remedy printing
                            If Not IsNothing(PrtFont) Then PrtFont.Dispose()
                            PrtFont = New Font(fntStd(14).Name, fntStd(14).Size)
                            'symptom that matches remedies type,degree,freq
                            If bShowInfo Then
                                strTmp = l_RSItem(j).Book & " " & l_RSItem(j).Chapter & " "
                            Else
                                strTmp = ""
                            End If
                            If bShowRemCountRep Then
                                strTmp = strTmp & "Rx: " & CStr(l_aRSSymp(j).lCrossRef) & "; "
                            End If
                            strTmp = strTmp & l_aRSSymp(j).strRubric
                        End If
                    End If
                Next j
                Erase asLSHt
            End With
        Catch ex As Exception
            MsgBox(ex.Message & " in fPre.DrawRepData", MsgBoxStyle.OkOnly, "Vision")
            ' Clearing HasMorePages ends the job after an error instead of asking for another
            ' page.
            ev.HasMorePages = False
        Finally
            If Not IsNothing(sBr1) Then sBr1.Dispose()
            ' Advancing across the remedy columns comes before advancing down the rows; the rows
            ' move on, and the remedy start goes back to 0, only when the remedy start is
            ' unchanged. If neither start changes, the same page is drawn again until the 100-page
            ' cap in PrintPage stops it.
            If ev.HasMorePages And Not (nRemStart = nNewRemStart) Then
                nRemStart = nNewRemStart
            ElseIf ev.HasMorePages And Not (nStart = nNewStart) Then
                nStart = nNewStart
                nRemStart = 0
            End If
        End Try
    End Sub

    Private Sub Drawheader(ByVal ev As Printing.PrintPageEventArgs)
        Dim rLoc As RectangleF 'used to position prt text
        Dim strTxt As String
        ' This local shadows the shared nLineHt, so the header line height does not change the
        ' minimum row height used in DrawRepData.
        Dim nLineHt As Integer
        Dim strPrt As String

        Dim strFromStyle As New StringFormat
        strFromStyle.Alignment = StringAlignment.Far

        ' Enlarges the current font for the title. A 10-point rubric font becomes 14, and the date
        ' and file name then use 13.
        PrtFont = New Font(PrtFont.Name, CSng(PrtFont.Size * 1.2 + 2))
        nLineHt = PrtFont.Height

        'main header
        strTxt = LocGetStr(ELocGuruStringID.HardCode41_str)
        rLoc.X = nMLeft
        rLoc.Y = nMTop
        rLoc.Height = nLineHt
        rLoc.Width = nMWidth
        If bColour = True Then
            lBr.Color = Color.Blue
        End If
        ev.Graphics.DrawString(strTxt, PrtFont, lBr, rLoc)
        PrtFont = New Font(PrtFont.Name, CSng(PrtFont.Size - 1))

        'date
        strTxt = LocGetStr(ELocGuruStringID.HardCode53_str) & " " & Format(Now, "Short date")
        rLoc.X = nMLeft
        rLoc.Y = nMTop
        rLoc.Height = nLineHt
        rLoc.Width = nMWidth
        If bColour = True Then
            lBr.Color = Color.Red
        End If
        ' This uses the same rectangle as the title, but Far alignment puts the date at the right
        ' end of the title line.
        ev.Graphics.DrawString(strTxt, PrtFont, lBr, rLoc, strFromStyle)

        If Len(SaveFileName) > 0 Then
            strTxt = Dir(SaveFileName)
        Else
            strTxt = ""
        End If
        ' Strips a trailing .cdt only where the first match is at the end. For "case.cdt" (length
        ' 8) InStr gives 5, which equals 8 - 3, leaving "case". An empty name gives 0 against -3
        ' and is left as it is.
        If InStr(strTxt, ".cdt", CompareMethod.Text) = Len(strTxt) - 3 Then
            strTxt = Mid(strTxt, 1, Len(strTxt) - 4)
        End If
        rLoc.X = nMLeft
        rLoc.Y = nMTop + nLineHt
        rLoc.Height = nLineHt
        ' The file name is wrapped within the rubric share of the width, and its height is 1.5
        ' times the measured wrapped height.
        rLoc.Width = nMWidth * nPrintscaler
        If bColour = True Then
            lBr.Color = Color.Red
        End If
        rLoc.Height = ev.Graphics.MeasureString(strTxt, PrtFont, CInt(rLoc.Width)).Height * 1.5
        ev.Graphics.DrawString(strTxt, PrtFont, lBr, rLoc)

        PrtFont = New Font(PrtFont.Name, 12)
        If bColour = True Then
            lBr.Color = Color.Black
        End If

        nDataTop = rLoc.Bottom

        If bColour = True Then
            lBr.Color = System.Drawing.Color.FromArgb(16, 16, 163)
        End If
        strPrt = LocGetStr(ELocGuruStringID.HardCode41_str) & ": " & Text
        rLoc.Y = rLoc.Bottom
        rLoc.Height = ev.Graphics.MeasureString(strPrt, PrtFont, nMWidth).Height * 1.5
        ev.Graphics.DrawString(strPrt, PrtFont, lBr, New RectangleF(nMLeft, rLoc.Y, nMWidth, rLoc.Height))
        nDataTop = rLoc.Bottom + 10

        ' Sets a minimum start height of 175 for the data rows, even when the header lines are
        ' short.
        If nDataTop < 175 Then nDataTop = 175

        If bColour = True Then
            lBr.Color = Color.Black
        End If

        ' These draw below the header at positions based on nDataTop, so they must run after it is
        ' set.
        DrawRepAna(ev)
        DrawRepRem(ev)
        DrawRepSymp(ev)

        strFromStyle.Dispose()
    End Sub

    Public Sub DrawRepAna(ByVal ev As PrintPageEventArgs)
        Dim nLineHt As Single
        Dim strTxt As String
        Dim nMaxWid As Integer
        Dim i As Integer

        PrtFont = New Font(fntStd(12).Name, fntStd(12).Size)
        nLineHt = PrtFont.Height

        strTxt = Combo2.Text
        nMaxWid = CInt(nPrintscaler * nMWidth)
        ' Searches from the full length downward for the longest prefix that fits the rubric
        ' width. If not even one character fits, the text stays whole and is clipped by the
        ' drawing rectangle; empty text skips the loop.
        For i = Len(strTxt) To 1 Step -1
            If ev.Graphics.MeasureString(Mid(strTxt, 1, i), PrtFont).Width <= nMaxWid Then
                strTxt = strTxt.Substring(0, i)
                Exit For
            End If
        Next
        ev.Graphics.DrawString(strTxt, PrtFont, lBr, New RectangleF(nMLeft, nDataTop + 30, nPrintscaler * nMWidth, 2 * nLineHt))
    End Sub


#End Region

End Class
