' Draws the rubric list, and optionally a remedy grid, into one bitmap, then saves it under
' sAppPath as BMP.bmp, opens it with the shell and puts it on the clipboard. DrawToClipboard works
' in passes over one Graphics: a heading, then (only when bIncRem is True) rotated remedy names
' with two score rows, then one text row per rubric, then the coloured block grid. The rubric pass
' stores each row's top in aXRefList and the block pass reads those tops back, so the rubric pass
' must come first. Each pass sets fFont, nStyle and the line heights again through SetColorFont
' and resizing loops. Each pass sits in its own Try, so a failure keeps what was already drawn and
' moves on to the next pass.
#Region "Imports"
Imports OxyPlot
Imports System.IO
Imports System.Text

#End Region

Partial Friend Class FrmRSDisp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With bIncRem True the heading also lists the remedies, and the remedy names, score rows and
    ''' block grid are drawn; with False only the heading and the rubric rows appear. The local i is
    ''' reused as a loop counter, so the rubric count found first is only valid until the heading
    ''' code reuses it.
    ''' </summary>
    Private Sub DrawToClipboard(bIncRem As Boolean)

        Dim sb As New StringBuilder
        Dim i As Integer, t As Integer
        Dim j As Integer
        Dim nWid As Integer
        Dim strR As String
        Dim m As Single
        Dim nLineHG As Single
        Dim e As Integer
        Dim ht As Integer
        Dim szT As SizeF
        Dim bm As Bitmap
        Dim gr As Graphics
        Dim y0 As Integer
        Dim x0 As Integer
        Dim wid As Integer
        Dim cRect As RectangleF
        Dim nMaxWid As Single
        Dim nStarRem As Integer

        'find number of xref
        For i = 0 To l_aRSSymp.GetUpperBound(0)
            ' The count stops at the first Nothing or empty rubric, leaving i as the number of
            ' rubrics before it; if none is empty, For leaves i one past the upper bound, which is
            ' the array length. Example: rubrics "a", "b", "" give i = 2.
            If IsNothing(l_aRSSymp(i).strRubric) Then Exit For
            If l_aRSSymp(i).strRubric.Length = 0 Then Exit For
        Next

        'set small font
        m = szCaraBlock.Height
        SetColorFont(13, False, False, False)      'small font
        Try
            ' The heading font is the small font two points larger in Papyrus; if creating it
            ' throws, fFont keeps the small font.
            fFont = New Font("Papyrus", fFont.Size + 2, fFont.Style)
        Catch
        End Try
        ' m becomes the taller of the block height and this font, and serves as the smallest row
        ' height in the estimate below.
        If fFont.Height > m Then m = fFont.Height
        wid = PicAna.Width
        y0 = Me.PicAna.Height / 2
        x0 = dx * 0.65 'left margin

        'find height of image
        ht = x0         'right margin
        ' ht starts at the larger of the left margin and half the chart height, before the heading
        ' lines and rubric rows are added.
        If ht < y0 Then ht = y0 'bottom of chart
        Try
            ' Worked example: m = 20 adds 23 * 3 = 69, and each of the i rubrics the height its
            ' text wraps to, at least 23. A sum too large for Integer throws on assignment and the
            ' Catch also caps it at 32000.
            ht += (m + 3) * 3
            Using gM As Graphics = Me.CreateGraphics
                For r As Integer = 0 To i - 1
                    ' Each rubric is measured with the same optional book, chapter and count parts
                    ' used when it is drawn, wrapped to PicAna.Width, which is also the wid the
                    ' rubric pass wraps to.
                    ht += CInt(Math.Max(m + 3, gM.MeasureString(If(bShowBkRep, l_RSItem(r).Book & "; ", "") & If(bShowChapRxComp, l_RSItem(r).Chapter & "; ", "") & l_aRSSymp(r).strRubric & If(bShowRemCountRep, ": (" & l_aRSSymp(r).lCrossRef & "); ", ""), fFont, PicAna.Width).Height))
                Next
            End Using
            If ht > 32000 Then ht = 32000 'make sure height less than 32000 
        Catch ex As Exception
            ht = 32000
        End Try

        'set bitmap as graphic
        bm = New Bitmap(Me.Width, ht)
        ' The bitmap takes the form's width, not the chart's, so the remedy columns to the right
        ' of wid get bm.Width - wid pixels; every column loop below stops once a column would pass
        ' that edge.
        gr = Graphics.FromImage(bm)
        'find heading
        Try
            ' fntCol(5) fills the whole background; the block grid later draws cells valued 0 in
            ' the same colour.
            gr.FillRectangle(New SolidBrush(fntCol(5)), New RectangleF(0, 0, bm.Width, bm.Height))

            'report name
            bBr.Color = Color.Blue
            gr.DrawString("Vision", fFont, bBr, 0, 0)

            SetColorFont(13, False, False, False)               'small
            bBr.Color = Color.Blue
            nLineHt = fFont.Height
            ' The heading names the book, the book plus "Mind", or the book plus every node text
            ' in TreChSel, depending on which search option is checked; with none checked it stays
            ' empty.
            If fRmSrch.OptAll.Checked Then
                sb.Append(fRmSrch.CboBook.Text)
            ElseIf fRmSrch.OptMind.Checked Then
                sb.Append(fRmSrch.CboBook.Text & "; " & "Mind")
            ElseIf fRmSrch.OptSelect.Checked Then
                Dim nd As TreeNode
                For Each nd In fRmSrch.TreChSel.Nodes
                    If sb.Length > 0 Then
                        sb.Append(", ")
                    End If
                    sb.Append(nd.Text)
                Next nd
                ' The book is put in front after the loop so the ", " separators fall only between
                ' node texts.
                sb.Insert(0, fRmSrch.CboBook.Text & "; ")
            End If

            If bIncRem Then
                sb.Append(vbCrLf & "Remedies, ")

                For i = 0 To l_asRemSort.GetUpperBound(1)
                    If i > 0 Then sb.Append(", ")
                    ' l_asRemSort row 1 holds, for each sorted position, the column of
                    ' l_RepRemSort whose row 0 is the remedy name; every pass below goes through
                    ' this indirection.
                    sb.Append(l_RepRemSort(0, l_asRemSort(1, i)).ToLower)
                Next i
                sb.Append(vbCrLf)
            End If
            szT = gr.MeasureString(sb.ToString, fFont)
            ' The heading is drawn one line below "Vision" in a rectangle exactly its measured
            ' size, so the vbCrLf breaks around the remedy list are kept.
            gr.DrawString(sb.ToString, fFont, bBr, New RectangleF(New PointF(0, nLineHt), szT))
        Catch

        End Try

        Dim sfS As New StringFormat
        Try
            If bIncRem Then
                Dim h As Single
                SetColorFont(13, False, False, False)     'small

                'remedy col wid *if* there are any remedy results
                nRemHt = 0
                ' Only remedies whose l_asRemSort row 0 value is above 0 count toward the widest
                ' name.
                For i = 0 To UBound(l_asRemSort, 2)
                    If l_asRemSort(0, i) > 0 Then
                        h = gr.MeasureString(l_RepRemSort(0, l_asRemSort(1, i)), fFont).Width
                        If h > nRemHt Then nRemHt = h
                    End If
                Next
                ' The widest name sets how much is left over from 170, capped at 70. Example: a
                ' 120 px name gives 50; a 40 px name gives 130, which the cap turns into 70. Names
                ' wider than 170 make it negative.
                nRemHt = 170 - nRemHt
                If nRemHt > 70 Then
                    nRemHt = 70
                End If
                If nCaraBlock = 0 Or nCaraBlock = 1 Then
                    If nRemHt > szCaraBlock.Height + 2 Then
                        ' In block modes 0 and 1 the height is pulled toward the block height.
                        ' Example: block height 18 and nRemHt 70 give 18 + 52 * 0.25 = 31;
                        ' anything below 20 is raised to 20.
                        nRemHt = szCaraBlock.Height + (nRemHt - szCaraBlock.Height) * 0.25
                    ElseIf nRemHt < szCaraBlock.Height + 2 Then
                        nRemHt = szCaraBlock.Height + 2
                    End If
                End If

                'make sure text fits in row ht
                If nCaraBlock = 0 Or nCaraBlock = 1 Then
                    m = fFont.Size
                    ' These four steps leave the smallest point size whose line height reaches
                    ' szCaraBlock.Height + 2. Example with target 20: sizes 10, 11, 12, 13 of
                    ' heights 16, 18, 19, 21 grow to 13, step down to 12, skip the shrink loop,
                    ' then step back to 13. Comparing m with the new size ends a loop if a step
                    ' doesn't change the size.
                    Do While fFont.Height < szCaraBlock.Height + 2
                        fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                        If m = fFont.Size Then Exit Do
                        m = fFont.Size
                    Loop
                    If fFont.Height > szCaraBlock.Height + 2 Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                    Do While fFont.Height > szCaraBlock.Height + 2
                        fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                        If m = fFont.Size Then Exit Do
                        m = fFont.Size
                    Loop
                    If fFont.Height < szCaraBlock.Height + 2 Then fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                End If

                'remedy text & block size
                nLineHt = fFont.Height
                SetColorFont(14, False, False, False)        'remedy font


                ' nFntCorrn is zeroed here, so each nFntCorrn / 2 term below adds nothing and the
                ' block rows are nLineHG * 0.9 high.
                nFntCorrn = 0

                'get position in array to start from based on H-scroll value

                t = 0
                ' HScrollBar2 gives the first remedy column shown; columns before it are still
                ' counted in nPosn but not drawn.
                nStarRem = HScrollBar2.Value  'hscroll value
                Dim nPosn As Integer      'size of array
                nPosn = -1
                For i = 0 To l_asRemSort.GetUpperBound(1)
                    If l_asRemSort(0, i) > 0 Then
                        nPosn += 1  'no of results, including blank rems
                        If nRemWid * (nPosn - nStarRem) > bm.Width - wid Then Exit For
                    End If
                Next

                ' After the 270 degree rotation the drawing x axis points up the page and y points
                ' right. The translation puts the origin at page point (5, x0), so each name reads
                ' upward and its pt.Y picks its column across the page.
                gr.RotateTransform(270) 'rotate so can draw bg
                ' x0 is advanced past the name area here; later rows use x0 - nRemHt to get back
                ' the top of the score rows.
                x0 += nRemHt   'remedy height (rotated)
                gr.TranslateTransform(0 - x0, 5)
                If nCaraBlock = 0 Or nCaraBlock = 1 Then
                    m = fFont.Size
                    Do While fFont.Height < szCaraBlock.Height + 2
                        fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                        If m = fFont.Size Then Exit Do
                        m = fFont.Size
                    Loop
                    If fFont.Height > szCaraBlock.Height + 2 Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                    Do While fFont.Height > szCaraBlock.Height + 2
                        fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                        If m = fFont.Size Then Exit Do
                        m = fFont.Size
                    Loop

                    If fFont.Height < szCaraBlock.Height + 2 Then fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                End If

                'draw blocks
                Dim nDY As Single
                ' Shifting each name left by a third of the font height centres the rotated line
                ' in its column.
                nDY = (-fFont.Height) / 3
                nPosn = -1
                For i = 0 To l_asRemSort.GetUpperBound(1)
                    If l_asRemSort(0, i) > 0 Then
                        nPosn += 1  'no of results
                        bBr.Color = Color.Black
                        strR = l_RepRemSort(0, l_asRemSort(1, i)).ToLower
                        ' pt.X = nRemHt starts each name at x0 minus nRemHt on the page. Example:
                        ' nRemWid 30, nStarRem 2, nPosn 2 give pt.Y = 4.5 + wid + nDY.
                        Dim pt As New PointF((nRemHt - t), nRemWid * (nPosn + 0.15 - nStarRem) + wid + nDY)

                        If nPosn > nStarRem - 1 Then
                            gr.DrawString(strR, fFont, bBr, pt, sfS)
                        End If
                        If nRemWid * (nPosn - nStarRem) > bm.Width - wid Then Exit For
                    End If
                Next i
                ' The rotation must be undone before the score rows and rubric rows, which use
                ' page coordinates.
                gr.ResetTransform()
                'block colours
                'black bg     hi = 11    lo = 12

                'num font size
                nLineHG = fFont.Height

                SetColorFont(21, False, False, False)   'small block number

                ' nLineHG is the taller of the block-number font and the fitted remedy font, and
                ' sets the score row height.
                If nLineHG < nLineHt Then nLineHG = nLineHt

                'remedy font
                nStyle = FontStyle.Regular
                ' nStyle rebuilds the block-number font's style so that the resizing loops keep
                ' it.
                If fFont.Bold Then nStyle = nStyle + FontStyle.Bold
                If fFont.Italic Then nStyle = nStyle + FontStyle.Italic
                If fFont.Underline Then nStyle = nStyle + FontStyle.Underline
                fFont = New Font(fFont, nStyle)

                m = fFont.Size
                ' The font grows until it is at least 0.9 of the row height, and is stepped back
                ' one size at the end if it goes past that.
                Do While fFont.Height < nFntCorrn / 2 + nLineHG * 0.9
                    fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                    If m = fFont.Size Then Exit Do
                    m = fFont.Size
                Loop

                'make sure font not too big
                For i = 0 To l_asRemSort.GetUpperBound(1)
                    strR = CStr(l_asRemSort(0, i))

                    Dim ndx As Single
                    ndx = gr.MeasureString(strR, fFont).Width * 1.1

                    ' Each column's two values must fit within 70% of the column width, with 10%
                    ' spare. The font only ever shrinks, and never goes below 5 points, so it ends
                    ' up fitting the widest value of any column.
                    If ndx > nRemWid * 0.7 Then 'check box size
                        fFont = New Font(fFont.Name, fFont.Size, fFont.Style)

                        'make font smaller
                        Do While ndx > nRemWid * 0.7
                            fFont = New Font(fFont.Name, fFont.Size - 1, fFont.Style)
                            ndx = gr.MeasureString(strR, fFont).Width * 1.1
                            If fFont.Size < 5 Then Exit Do
                        Loop
                    End If

                    strR = CStr(l_asRemSort(2, i))
                    ndx = gr.MeasureString(strR, fFont).Width * 1.1

                    If ndx > nRemWid * 0.7 Then 'check box size
                        fFont = New Font(fFont.Name, fFont.Size, fFont.Style)

                        'make font smaller
                        Do While ndx > nRemWid * 0.7
                            fFont = New Font(fFont.Name, fFont.Size - 1, fFont.Style)
                            ndx = gr.MeasureString(strR, fFont).Width * 1.1
                            If fFont.Size < 5 Then Exit Do
                        Loop
                    End If
                Next i
                If fFont.Height > nFntCorrn / 2 + nLineHG * 0.9 Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)


                'draw blocks
                nPosn = -1
                sfS.Alignment = StringAlignment.Center
                sfS.LineAlignment = StringAlignment.Center

                For i = 0 To l_asRemSort.GetUpperBound(1)
                    ' Each remedy draws two stacked blocks: its l_asRemSort row 0 value on
                    ' fntCol(11) and its row 2 value on fntCol(12).
                    If l_asRemSort(0, i) <> 0 Then
                        nPosn += 1  'no of results

                        'add col hdg rectangle
                        bBr.Color = fntCol(11)
                        ' Example: nRemWid 30, nPosn 3, nStarRem 1, wid 200 give X = 30 * 2.07 +
                        ' 205 = 267.1 and a block 21 wide.
                        cRect.X = nRemWid * (nPosn - nStarRem + 0.07) + 5 + wid
                        ' The first row's top is the value x0 had before the name height was
                        ' added.
                        cRect.Y = x0 - nRemHt - t
                        cRect.Height = nFntCorrn / 2 + nLineHG * 0.9
                        cRect.Width = nRemWid * 0.7

                        ' nWid keeps the top where this row's text is vertically centred; the row
                        ' label below is drawn there.
                        nWid = cRect.Y + (cRect.Height - fFont.Height) / 2
                        If nPosn > nStarRem - 1 Then
                            DrawBlocks(gr, bBr, cRect, 0)
                        End If
                        bBr.Color = fntStd(13).Colour
                        strR = CStr(l_asRemSort(0, i))
                        ResizeRectF(gr, fFont, strR, cRect)
                        If nPosn > nStarRem - 1 Then
                            gr.DrawString(strR, fFont, bBr, cRect, sfS)
                        End If

                        bBr.Color = fntCol(12)
                        cRect.X = nRemWid * (nPosn - nStarRem + 0.07) + 5 + wid
                        ' The second row sits one nLineHt below the first.
                        cRect.Y = x0 - nRemHt + nLineHt - t
                        cRect.Height = nFntCorrn / 2 + nLineHG * 0.9
                        cRect.Width = nRemWid * 0.7

                        ' j keeps the centred text top of the second row; besides placing its
                        ' label, it sets where the rubric rows start.
                        j = cRect.Y + (cRect.Height - fFont.Height) / 2

                        If nPosn > nStarRem - 1 Then
                            DrawBlocks(gr, bBr, cRect, 0)
                        End If
                        bBr.Color = fntStd(13).Colour
                        strR = CStr(l_asRemSort(2, i))
                        ResizeRectF(gr, fFont, strR, cRect)
                        If nPosn > nStarRem - 1 Then
                            gr.DrawString(strR, fFont, bBr, cRect, sfS)
                        End If

                        ' The check uses half a column more than the name loop, so the last partly
                        ' shown column still gets its blocks.
                        If nRemWid * (nPosn + 0.5 - nStarRem) > bm.Width - wid Then
                            Exit For
                        End If
                    End If
                Next i

                With gr
                    strR = LocGetStr(ELocGuruStringID.HardCode40_str)
                    bBr.Color = Color.Black

                    ' Both labels end 10 px left of wid, just left of the first block column.
                    .DrawString(strR, fFont, bBr, wid - .MeasureString(strR, fFont).Width - 10, nWid)

                    strR = LocGetStr(ELocGuruStringID.HardCode55_str)
                    .DrawString(strR, fFont, bBr, wid - .MeasureString(strR, fFont).Width - 10, j)
                End With
            End If

        Catch
        End Try

        Dim clr() As Color
        ReDim clr(7)


        Dim aXRefList() As XRefList
        ' aXRefList gets one slot per rubric, filled in drawing order; k is the last slot used.
        ReDim aXRefList(l_aRSSymp.GetUpperBound(0))
        Dim s As String
        Dim k As Short, n As Short
        Dim ii As Short
        Try
            k = -1
            SetColorFont(12, False, False, False)      'cells font so get cell wid and ht
            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                m = fFont.Size
                Do While fFont.Height < szCaraBlock.Height + 2
                    fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                    If m = fFont.Size Then Exit Do
                    m = fFont.Size
                Loop
                If fFont.Height > szCaraBlock.Height + 2 Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                Do While fFont.Height > szCaraBlock.Height + 2
                    fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                    If m = fFont.Size Then Exit Do
                    m = fFont.Size
                Loop
                If fFont.Height < szCaraBlock.Height + 2 Then fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
            End If

            nLineHt = fFont.Height
            ' HScrollBar1's value is taken from each row's text end when it is stored in
            ' aXRefList.
            nStarRem = HScrollBar1.Value  'hscroll value
            t = 0

            clr(0) = Color.FromArgb(127, 223, 255)
            Dim clrLine As Color
            clrLine = Color.Black
            n = -1
            If y0 < x0 + nRemHt - 5 Then y0 = x0 + nRemHt - 5
            ' Rubric rows start half a score row plus 4 px below the second score row's text.
            ' Without remedies j and nLineHG stay 0, so y0 = 4 + 5 * nLineHt; for example 4 + 5 *
            ' 16 = 84.
            y0 = j + nLineHG / 2 + 4
            If bIncRem = False Then
                y0 += nLineHt * 5
            End If

            For i = 0 To l_aRSSymp.GetUpperBound(0)
                bBr.Color = fntStd(12).Colour
                ' As in the count at the top, a Nothing rubric ends the rows: reading its Length
                ' throws and the Catch below leaves the loop.
                If l_aRSSymp(i).strRubric.Length > 0 Then
                    n += 1

                    ' Only rows whose top lies between one line above the bitmap and its bottom
                    ' edge are drawn and stored.
                    If nLineHt * n - t + y0 >= -nLineHt And nLineHt * n - t + y0 <= bm.Height Then
                        If bShowBkRep Then
                            strR = l_RSItem(i).Book
                            If strR.Length > 0 Then strR &= "; "
                        Else
                            strR = ""
                        End If
                        If bShowChapRxComp Then
                            strR &= l_RSItem(i).Chapter
                            If strR.Length > 0 Then strR &= "; "
                        End If

                        ' The text shown stops before any "(see", while the stored sName below
                        ' stops at the first "(" of any kind.
                        ii = l_aRSSymp(i).strRubric.IndexOf("(see")
                        If ii > -1 Then
                            strR &= l_aRSSymp(i).strRubric.Substring(0, ii)
                        Else
                            strR &= l_aRSSymp(i).strRubric
                        End If
                        If bnRubNum Then
                            strR = (n + 1).ToString & " " & strR
                        End If
                        If bShowRemCountRep Then
                            strR &= ": (" & l_aRSSymp(i).lCrossRef & "); "
                        End If
                        If bShowRxCompGridLines Then
                            Using pnGrid As New Pen(clr(0))
                                gr.DrawRectangle(pnGrid, New Rectangle((-1), CInt(nLineHt * (n + 0.05) - t + y0), wid, CInt(nLineHt * 0.85)))
                            End Using
                        End If
                        cRect.X = 0
                        cRect.Y = nLineHt * (n + 0.05) - t + y0
                        'keep to 1 line height giving pt size needed, else height may need 2
                        cRect.Width = wid
                        cRect.Height = nLineHt
                        ' Measuring with width wid lets long rubrics wrap, so cRect.Height may
                        ' cover several lines.
                        cRect.Size = gr.MeasureString(strR, fFont, CInt(cRect.Width))
                        gr.DrawString(strR, fFont, bBr, cRect)

                        'text position array used after this text added
                        k += 1

                        s = l_aRSSymp(i).strRubric
                        ii = s.IndexOf("(")
                        If ii > -1 Then
                            s = s.Substring(0, ii)
                        End If
                        aXRefList(k).sName = s
                        aXRefList(k).nIndex = i
                        With aXRefList(k).rPosn
                            ' The stored X is the text's end minus the HScrollBar1 value; Y and
                            ' Height are the row's top and wrapped height.
                            .X = gr.MeasureString(strR, fFont).Width - nStarRem
                            .Y = cRect.Top
                            .Height = cRect.Height
                            ' Text that wraps advances n by its extra lines, so the next rubric
                            ' starts below the last wrapped line.
                            If cRect.Height > (1.5 * nLineHt) Then
                                ' Example: a rubric wrapped to three lines of nLineHt adds 2 to n.
                                n += CInt(cRect.Height / nLineHt) - 1
                            End If
                            .Width = CInt(nLineHt * 0.85)
                        End With

                        'save max end of line
                        If nMaxWid < cRect.Bottom Then
                            ' nMaxWid keeps the lowest row bottom, which later sets the picture
                            ' height if it passes the bitmap.
                            nMaxWid = cRect.Bottom
                        End If
                    End If
                End If
            Next

        Catch
        End Try

        'remedy blocks
        If bIncRem Then
            Dim ka As Short

            Dim PtL(3) As Point
            Dim nSY As Single

            Try
                SetColorFont(13, False, False, False) 'remedy font

                'remedy col wid *if* there are any remedy results
                'if using the remedy box size set in Options 
                'then ignore this
                If nRemWid = 0 Then
                    ' A non-zero nRemWid is kept as it is. Otherwise it defaults to 2.2 font
                    ' heights, e.g. 22 for a height of 10; in block modes 0 and 1 either branch
                    ' sets it to szCaraBlock.Width + 2.
                    nRemWid = fFont.Height * 2.2

                    If nCaraBlock = 0 Or nCaraBlock = 1 Then
                        If nRemWid > szCaraBlock.Width + 2 Then
                            nRemWid = szCaraBlock.Width + 2
                        ElseIf nRemWid < szCaraBlock.Width + 2 Then
                            nRemWid = szCaraBlock.Width + 2
                        End If
                    End If
                End If


                For i = 0 To 7
                    ' clr(0) to clr(7) take fntCol(5) to fntCol(12), so a cell value picks one of
                    ' eight colours.
                    clr(i) = fntCol(i + 5)
                Next
                nSY = (fntStd(12).Size + fntStd(14).Size) / 2
                SetColorFont(12, False, False, False) 'rubric font so can get same ht

                If nCaraBlock = 0 Or nCaraBlock = 1 Then
                    m = fFont.Size
                    Do While fFont.Height < szCaraBlock.Height + 2
                        fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                        If m = fFont.Size Then Exit Do
                        m = fFont.Size
                    Loop
                    If fFont.Height > szCaraBlock.Height + 2 Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                    Do While fFont.Height > szCaraBlock.Height + 2
                        fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                        If m = fFont.Size Then Exit Do
                        m = fFont.Size
                    Loop
                    If fFont.Height < szCaraBlock.Height + 2 Then fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                End If

                nLineHG = fFont.Height
                ' nLineHt is reset to the fitted rubric font height, which must match the height
                ' the rubric pass used for the row tops it stored.
                nLineHt = fFont.Height

                If nLineHG < nLineHt Then nLineHG = nLineHt


                t = 0          'so that text at same point as matching endoverlap box
                'end box name
                nStarRem = HScrollBar2.Value

                ' The cell-number font grows to 0.9 of the row height and then steps back one size
                ' if it went past it.
                SetColorFont(20, False, False, False)

                'remedy font
                nStyle = FontStyle.Regular
                If fFont.Bold Then nStyle = nStyle + FontStyle.Bold
                If fFont.Italic Then nStyle = nStyle + FontStyle.Italic
                If fFont.Underline Then nStyle = nStyle + FontStyle.Underline
                fFont = New Font(fFont, nStyle)

                m = fFont.Size
                Do While fFont.Height < nFntCorrn / 2 + nLineHG * 0.9
                    fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                    If m = fFont.Size Then Exit Do
                    m = fFont.Size
                Loop
                If fFont.Height > nFntCorrn / 2 + nLineHG * 0.9 Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)


                'align blocks under results

                sfS.Alignment = StringAlignment.Center
                sfS.LineAlignment = StringAlignment.Center


                For i = 0 To l_RepRemSort.GetUpperBound(1)

                    ' The loop stops at the first column past the right edge.
                    If nRemWid * (i - HScrollBar2.Value) + 4 > bm.Width - wid Then Exit For
                    ' The check passes only when i is at least the HScrollBar2 value, so
                    ' scrolled-off columns are skipped.
                    If nRemWid * (i - HScrollBar2.Value) + 4 > 0 Then
                        ka = 0
                        If l_asRemSort(0, i) > 0 Then
                            ' l_RepRemSort row j holds the cell for rubric j - 1. ka counts the
                            ' non-empty rubrics so far, and aXRefList(ka - 1) is the row stored
                            ' for that rubric.
                            For j = 1 To l_RepRemSort.GetUpperBound(0)
                                If Len(l_aRSSymp(j - 1).strRubric) > 0 Then
                                    ka += 1
                                    'is row in window
                                    If aXRefList(ka - 1).rPosn.Top - nLineHt - t >= bm.Height Then
                                        Exit For
                                    End If
                                    If aXRefList(ka - 1).rPosn.Top - t >= 0 Then
                                        s = l_RepRemSort(j, l_asRemSort(1, i))
                                        ' Val picks the colour. Example: "3" gives clr(3) =
                                        ' fntCol(8); "" and "0" give clr(0) = fntCol(5), the
                                        ' background fill; values above 7 also use clr(0).
                                        If Val(s) <= 7 Then     'add a colour
                                            bBr.Color = clr(Val(s))
                                        Else
                                            bBr.Color = clr(0)
                                        End If

                                        cRect.X = nRemWid * (i - nStarRem + 0.07) + 4 + wid
                                        cRect.Y = aXRefList(ka - 1).rPosn.Top - nLineHt * 0.05 - t
                                        ' With nLineHG equal to nLineHt the cell is 0.8 lines
                                        ' high, starting 0.05 of a line above the row top.
                                        cRect.Height = nLineHt * (-0.2) + nLineHG
                                        cRect.Width = nRemWid * 0.7
                                        DrawBlocks(gr, bBr, cRect, 0)

                                        ' Only positive values are written; the text is nudged
                                        ' down 1 px and centred by sfS.
                                        If Val(l_RepRemSort(j, l_asRemSort(1, i))) > 0 Then
                                            bBr.Color = fntStd(13).Colour
                                            cRect.Y = cRect.Y + 1

                                            gr.DrawString(l_RepRemSort(j, l_asRemSort(1, i)), fFont, bBr, cRect, sfS)
                                        End If
                                        If nRemWid * (i - nStarRem) > bm.Width - wid Then Exit For

                                    End If
                                End If
                            Next j
                        End If
                    End If
                Next i

            Catch ex As Exception
            End Try
        End If

        ' The Graphics has to be released before the bitmap is saved or copied.
        gr.Dispose()
        Dim pic As PictureBox
        pic = New PictureBox

        ' The picture box is as tall as the bitmap or the lowest rubric row, whichever is larger.
        If nMaxWid < bm.Height Then nMaxWid = bm.Height
        pic.SetBounds(0, 0, bm.Width, CInt(nMaxWid))
        pic.Image = bm
        ' Through a stream, whose path MONO_IOMAP maps as it maps File.Exists's below.
        Using fs As FileStream = File.Create(sAppPath & "BMP.bmp")
            pic.Image.Save(fs, Imaging.ImageFormat.Bmp)
        End Using
        'Show bm in paint if needed
        If File.Exists(sAppPath & "BMP.bmp") Then
            ' Opens the saved file with the shell's default handler for .bmp; without one, says
            ' where the file was saved.
            Try
                System.Diagnostics.Process.Start(sAppPath & "BMP.bmp")
            Catch ex As System.ComponentModel.Win32Exception
                MessageBox.Show(ex.Message & vbCrLf & GetLocalString("The output has been saved as") & " " & sAppPath & "BMP.bmp.")
            End Try
        End If
        pic.Dispose()

        'copy to clipboard
        Try
            ' Any failure here is swallowed so the bitmap copy below still runs.
            Clipboard.SetDataObject(Nothing, True)
        Catch

        End Try

        Try
            ' Passing True keeps the image on the clipboard after the application exits.
            Clipboard.SetDataObject(bm, True)
        Catch

        End Try
    End Sub

    Public Sub MnuFCopyRub_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles MnuFCopyRubrics.Click
		' Copies the rubrics alone, without remedy names, score rows or the block grid.
		DrawToClipboard(False)
    End Sub

	Public Sub MnuFileExit_Popup(eventSender As System.Object, eventArgs As System.EventArgs) Handles MnuFileExit.Popup
		' Opening the Exit menu closes the form at once, through the Click handler.
		MnuFileExit_Click(eventSender, eventArgs)
	End Sub

	Public Sub MnuFileExit_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles MnuFileExit.Click
		' Closes this form.
		Me.Close()
	End Sub

	Public Sub MnuFPrint_Popup(eventSender As System.Object, eventArgs As System.EventArgs) Handles MnuFPrint.Popup
		' Opening the Print menu runs the same code as clicking it.
		MnuFPrint_Click(eventSender, eventArgs)
	End Sub

End Class
