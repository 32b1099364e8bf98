' Prints the repertorisation chart page by page and drives this form's menu, wheel and pop-up
' behaviour. DrawRepRem prints one column per remedy: its name rotated to read upward, then two
' coloured blocks holding the values from rows 0 and 2 of tmpasSort. DrawRepSymp lists rubric
' lines from nDataTop downward, and DrawRepRem's Finally sets nDataTop 20 below its last data
' block. Both report overflow through ev.HasMorePages or by storing where the next page resumes in
' nNewRemStart or nNewStart. The remedy pop-up is a picture box whose Tag holds "rubric|text";
' TmrPopup_Tick fills it for translations, and its Paint handler draws either a remedy's sources
' (nPopupValue = 1) or the English text (nPopupValue = -1).
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class FrmRSDisp
    Inherits System.Windows.Forms.Form

    'New Reperoire Rubric code begin


    Public Sub DrawRepRem(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim r As Integer, i As Single
        Dim RR As RectangleF
        Dim holdfntsize As Single
        Dim thisstring As String
        Dim b As Single
        Dim pt As PointF
        Dim l_Format As StringFormat = New StringFormat

        Try
            bBr.Color = Color.Black

            PrtFont = New Font(fntStd(13).Name, fntStd(13).Size)
            ' The column width is computed only while nPreWid is zero: 2.2 font heights, so a
            ' 20-high font gives 44. When nCaraBlock is 0 or 1, the two branches together make it
            ' exactly szRxCaraBlock.Width + 2, for example 32 for a block 30 wide.
            If nPreWid = 0 Then
                nPreWid = PrtFont.Height * 2.2
                'assign remedy column width, more width so sanskrit works
                If nCaraBlock = 0 Or nCaraBlock = 1 Then
                    If nPreWid > szRxCaraBlock.Width + 2 Then
                        nPreWid = szRxCaraBlock.Width + 2
                    ElseIf nPreWid < szRxCaraBlock.Width + 2 Then
                        nPreWid = szRxCaraBlock.Width + 2
                    End If
                End If
            End If

            ' TranslateTransform prepends to the rotation, so a drawn point (x, y) lands on the
            ' page at (y + 5, 160 - x). Text therefore runs up the page, and the point's Y picks
            ' the page column.
            ev.Graphics.RotateTransform(270)
            ev.Graphics.TranslateTransform(-160, 5)

            ' Because the names are rotated, the font's height becomes the column's horizontal
            ' size. The font grows a point at a time until its height reaches szCaraBlock.Width +
            ' 2, then shrinks back, and ends on the size whose height brackets that target.
            ' holdfntsize stops either loop when a new Font keeps the same size.
            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                holdfntsize = PrtFont.Size
                Do While PrtFont.Height < szCaraBlock.Width + 2
                    PrtFont = New Font(PrtFont.Name, PrtFont.Size + 1, nStyle)

                    If holdfntsize = PrtFont.Size Then Exit Do
                    holdfntsize = PrtFont.Size
                Loop

                If PrtFont.Height > szCaraBlock.Width + 2 Then PrtFont = New Font(PrtFont.Name, PrtFont.Size - 1, nStyle)
                Do While PrtFont.Height > szCaraBlock.Width + 2
                    PrtFont = New Font(PrtFont.Name, PrtFont.Size - 1, nStyle)

                    If holdfntsize = PrtFont.Size Then Exit Do
                    holdfntsize = PrtFont.Size
                Loop
                If PrtFont.Height < szCaraBlock.Width + 2 Then PrtFont = New Font(PrtFont.Name, PrtFont.Size + 1, nStyle)

            End If
            ' i counts printed columns from 0. It starts at -1 because only remedies with a
            ' positive value in tmpasSort(0, r) take a column.
            i = -1
            For r = nRemStart To nRemEnd
                If tmpasSort(0, r) > 0 Then
                    i = i + 1

                    ' The rubric text takes nPrintscaler of the width, and the columns follow it.
                    ' With nMWidth 700, nPrintscaler 0.5 and nPreWid 30, i = 10 gives 350 + 333 +
                    ' 8 = 691 and fits, while i = 11 gives 721, so the page ends. That remedy is
                    ' kept in nNewRemStart for the next page.
                    If (nPrintscaler * nMWidth) + (nPreWid * (i + 1.1)) + 8 > nMWidth Then
                        nNewRemStart = r
                        ev.HasMorePages = True
                        Exit For
                    End If

                    ' Row 1 of tmpasSort holds an index into row 0 of tmpRepSort, and the remedy
                    ' name printed is the lower-cased entry found there.
                    thisstring = tmpRepSort(0, tmpasSort(1, r)).ToLower

                    ' Traced through the transform, the page x is nMLeft - 15 +
                    ' nMWidth*nPrintscaler + nPreWid*(i + 0.15). For example, with nMLeft 50,
                    ' nMWidth 700, nPrintscaler 0.5 and nPreWid 30, column 0 sits at 389.5.
                    pt = New PointF(0 - nMTop - 50 - 50 + nPreHt, nMLeft - 20 + (nMWidth * nPrintscaler) + (nPreWid * (i + 0.15)))
                    ev.Graphics.DrawString(thisstring, PrtFont, bBr, pt, l_Format)
                End If
            Next r

            ' The transform is cleared so the value blocks below are drawn in plain page
            ' coordinates.
            ev.Graphics.ResetTransform()

            'draw data
            SetColorFont(14, False, False, False)
            ' The target height for the value font is nFntCorrn/2 plus 0.8 of the larger of the
            ' style-14 font height and nLineHt. The style is rebuilt from that font's bold, italic
            ' and underline flags and kept in the shared nStyle field.
            holdfntsize = PrtFont.Height
            If holdfntsize < nLineHt Then holdfntsize = nLineHt
            nStyle = FontStyle.Regular
            If PrtFont.Bold = True Then nStyle = nStyle + FontStyle.Bold
            If PrtFont.Italic = True Then nStyle = nStyle + FontStyle.Italic
            If PrtFont.Underline = True Then nStyle = nStyle + FontStyle.Underline
            PrtFont = New Font(PrtFont, nStyle)
            i = PrtFont.Size
            Do While PrtFont.Height < nFntCorrn / 2 + (holdfntsize * 0.8)
                PrtFont = New Font(PrtFont.Name, PrtFont.Size + 1, nStyle)

                If i = PrtFont.Size Then Exit Do
                i = PrtFont.Size
            Loop
            If PrtFont.Height > nFntCorrn / 2 + (holdfntsize * 0.8) Then PrtFont = New Font(PrtFont.Name, PrtFont.Size - 1, nStyle)

            ' From here holdfntsize holds the final value font height, which sets each block's
            ' height together with nFntCorrn/2.
            holdfntsize = PrtFont.Height
            l_Format.Alignment = StringAlignment.Center
            l_Format.LineAlignment = StringAlignment.Center

            RR.Width = nPreWid * 0.85

            ' Every remedy's two values are measured here, not only those on this page. The font
            ' only ever shrinks, so it ends small enough for the widest value: 1.2 times the
            ' measured width must fit in 85% of the column.
            For r = 0 To tmpasSort.GetUpperBound(1)
                thisstring = tmpasSort(0, r).ToString
                b = ev.Graphics.MeasureString(thisstring, PrtFont).Width * 1.2

                If b > RR.Width Then
                    PrtFont = New Font(PrtFont.Name, PrtFont.Size, PrtFont.Style)
                    Do Until b <= RR.Width
                        PrtFont = New Font(PrtFont.Name, PrtFont.Size - 1, PrtFont.Style)
                        b = ev.Graphics.MeasureString(thisstring, PrtFont).Width * 1.2
                    Loop
                End If

                thisstring = tmpasSort(2, r).ToString
                b = ev.Graphics.MeasureString(thisstring, PrtFont).Width * 1.2

                If b > RR.Width Then
                    PrtFont = New Font(PrtFont.Name, PrtFont.Size, PrtFont.Style)
                    Do Until b <= RR.Width
                        PrtFont = New Font(PrtFont.Name, PrtFont.Size - 1, PrtFont.Style)
                        b = ev.Graphics.MeasureString(thisstring, PrtFont).Width * 1.2
                    Loop
                End If
            Next r

            ' The columns are stepped through the same way and with the same page-width test as
            ' the rotated names, so each pair of value blocks sits under its remedy name.
            i = -1
            For r = nRemStart To nRemEnd
                If tmpasSort(0, r) <> 0 Then
                    i = i + 1
                    If (nPrintscaler * nMWidth) + (nPreWid * (i + 1.1)) + 8 > nMWidth Then
                        nNewRemStart = r
                        ev.HasMorePages = True
                        Exit For
                    End If
                    ' The row-0 value sits at 0.54 of nPreHt below nDataTop on fntCol(11), and the
                    ' row-2 value sits at 0.8 on fntCol(12). Both are centred in a block 85% of
                    ' the column wide.
                    RR.X = nMLeft + (nPrintscaler * nMWidth) + (nPreWid * i) + 1
                    RR.Y = nDataTop + (nPreHt * 0.54)
                    RR.Height = (nFntCorrn / 2) + holdfntsize
                    RR.Width = nPreWid * 0.85
                    Using l_Brush As New SolidBrush(fntCol(11))
                        DrawBlocks(ev.Graphics, l_Brush, RR, 1)
                    End Using
                    bBr.Color = fntStd(13).Colour
                    thisstring = tmpasSort(0, r)
                    ev.Graphics.DrawString(thisstring, PrtFont, bBr, RR, l_Format)

                    RR.X = nMLeft + (nPrintscaler * nMWidth) + (nPreWid * i) + 1
                    RR.Y = nDataTop + (nPreHt * 0.8)
                    RR.Height = (nFntCorrn / 2) + holdfntsize
                    RR.Width = nPreWid * 0.85
                    Using l_Brush As New SolidBrush(fntCol(12))
                        DrawBlocks(ev.Graphics, l_Brush, RR, 1)
                    End Using
                    bBr.Color = fntStd(13).Colour
                    thisstring = tmpasSort(2, r)
                    ev.Graphics.DrawString(thisstring, PrtFont, bBr, RR, l_Format)
                End If
            Next r

        Catch ex As Exception

        Finally
            ' This runs even after an error. RR ends as the last row-2 block, so the rubric list
            ' that DrawRepSymp prints starts 20 below it. If no column was drawn, RR's bottom is 0
            ' and nDataTop becomes 20.
            nDataTop = RR.Bottom + 20

            If IsNothing(l_Format) = False Then l_Format.Dispose()

        End Try
    End Sub

    Public Sub DrawRepSymp(ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim i As Integer, j As Integer
        ' Font slot 12 is fitted to szCaraBlock.Height + 2 with the same grow-then-shrink steps
        ' DrawRepRem uses for the column width. Here the text is not rotated, so the font's height
        ' is matched directly.
        PrtFont = New Font(fntStd(12).Name, fntStd(12).Size)

        If nCaraBlock = 0 Or nCaraBlock = 1 Then
            Dim holdfntsize As Single
            holdfntsize = PrtFont.Size
            'holds font size at base font size

            Do While PrtFont.Height < szCaraBlock.Height + 2
                PrtFont = New Font(PrtFont.Name, PrtFont.Size + 1, nStyle)

                'once smaller than caradataheight end loop
                'canot keep enlarging
                If holdfntsize = PrtFont.Size Then Exit Do
                holdfntsize = PrtFont.Size
            Loop

            If PrtFont.Height > szCaraBlock.Height + 2 Then PrtFont = New Font(PrtFont.Name, PrtFont.Size - 1, nStyle)

            Do While PrtFont.Height > szCaraBlock.Height + 2
                PrtFont = New Font(PrtFont.Name, PrtFont.Size - 1, nStyle)

                'once smaller than caradataheight end loop
                'canot keep enlarging
                If holdfntsize = PrtFont.Size Then Exit Do
                holdfntsize = PrtFont.Size
            Loop
            If PrtFont.Height < szCaraBlock.Height + 2 Then PrtFont = New Font(PrtFont.Name, PrtFont.Size + 1, nStyle)
        End If

        ' The row pitch nPrtRectHt is the largest of the fitted slot-12 height and the base
        ' heights of slots 13 and 14.
        nPrtRectHt = PrtFont.Height
        Dim f1 As Font = New Font(fntStd(13).Name, fntStd(13).Size)
        Dim nPrtRectHtPart As Single = f1.Height
        If nPrtRectHtPart > nPrtRectHt Then nPrtRectHt = nPrtRectHtPart

        f1.Dispose()
        f1 = New Font(fntStd(14).Name, fntStd(14).Size)
        nPrtRectHtPart = f1.Height
        f1.Dispose()
        If nPrtRectHtPart > nPrtRectHt Then nPrtRectHt = nPrtRectHtPart

        ' PrtFont goes back to slot 12's base size, so the fitted font affects only the row pitch,
        ' not the rubric text itself.
        PrtFont = New Font(fntStd(12).Name, fntStd(12).Size)
        Dim nFRCol As Color
        nFRCol = Color.Black
        j = -1
        ' Indexes past the end of l_aRSSymp are skipped, as are rubrics with no text. j counts
        ' only the rubrics that are printed.
        For i = nStart To nEnd
            If i <= l_aRSSymp.GetUpperBound(0) Then

                If Len(l_aRSSymp(i).strRubric) > 0 Then   'other option was strLine but the assigning of whitespace in call made this not 0
                    Dim sb As Text.StringBuilder = New Text.StringBuilder
                    ' A VB local declared in a loop body without an initializer keeps its value
                    ' between iterations. So nDataStep adds up the extra wrapped lines of every
                    ' rubric printed before this one.
                    Dim nDataStep As Integer
                    j = j + 1

                    ' Each rubric's top is nDataTop + nPrtRectHt*(j + nDataStep), and it is drawn
                    ' only if that top is at or above nMHeight.
                    If (nPrtRectHt * j) >= -nPrtRectHt And (nDataTop + (nPrtRectHt * (j + nDataStep)) <= nMHeight) Then

                        If bShowBkRxComp Then sb.Append(l_RSItem(i).Book & " ")
                        If bShowChapRxComp Then sb.Append(l_RSItem(i).Chapter & " ")

                        If bShowRemCountRep Then sb.Append("Rx: " & l_aRSSymp(i).lCrossRef & "; ")
                        sb.Append(l_aRSSymp(i).strRubric)
                        ' The number is nStart + j + 1, so with nStart 10 the first printed rubric
                        ' is numbered 11. It goes before the book, chapter and remedy-count
                        ' prefixes.
                        If bnRubNum Then sb.Insert(0, (j + 1 + nStart) & " ")
                        ' The rectangle is the rubric column's width, nMWidth*nPrintscaler, with
                        ' its height measured from the text wrapped to that width. It is kept in
                        ' arRct under the rubric's index.
                        arRct(i) = New RectangleF(nMLeft, nDataTop + (nPrtRectHt * (j + nDataStep)), nMWidth * nPrintscaler, ev.Graphics.MeasureString(sb.ToString, PrtFont, CInt(nPrintscaler * nMWidth)).Height)
                        Using l_Brush As New SolidBrush(nFRCol)
                            ev.Graphics.DrawString(sb.ToString, PrtFont, l_Brush, arRct(i))
                        End Using

                        ' Extra lines are the wrapped height in font heights, minus 1. A rubric
                        ' measuring three font heights adds 2, and the Integer assignment rounds
                        ' fractional results.
                        If ev.Graphics.MeasureString(sb.ToString, PrtFont, CInt(nPrintscaler * nMWidth)).Height > PrtFont.Height Then nDataStep = nDataStep + ((ev.Graphics.MeasureString(sb.ToString, PrtFont, CInt(nPrintscaler * nMWidth)).Height / PrtFont.Height) - 1)
                    ElseIf nDataTop + (nPrtRectHt * (j + nDataStep)) > nMHeight Then
                        nNewStart = i
                        Exit For
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub CmMnuFamily_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmMnuFamily.Click, TsbFamMembers.Click
        FamilyInfo()
    End Sub

    Private Sub FamilyInfo()
        ' Arrays are reference types, so tmpasSort and tmpRepSort now share the remedy sort arrays
        ' that the family dialog and DrawRepRem read.
        tmpasSort = l_asRemSort
        tmpRepSort = l_RepRemSort
        Dim l_frmfamily As FrmFamily = New FrmFamily()
        With l_frmfamily

            .fPrevRepert = Me
            .bRSDisp = True
            .intRemedy = intRemedy
            .nRemCount = nRemSCount
            .Text = strFamCaption
            .clipindex = 10
            .SetBounds(0, 0, 250, 150)
            ' The dialog is modal with this form as owner and is disposed once it closes.
            .ShowDialog(Me)
        End With
        l_frmfamily.Dispose()
    End Sub

    Public Sub CmMnuMatMed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmMnuMatMed.Click, TsbMMRx.Click
        SetMatMedRemedy(strRemedy)
        MatMedLink()
        WindowState = FormWindowState.Minimized

        ' After the materia medica link opens, this form is minimised and the form held in MyOwner
        ' is closed.
        If IsNothing(MyOwner) = False Then MyOwner.Close()
    End Sub

    Public Sub CmMnuRemedyInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmMnuRemedyInfo.Click, TsbRxInfo.Click
        RemedyInfo()
    End Sub

    Private Sub RemedyInfo()
        Dim RemNode As TreeNode
        Dim TempTree As TreeView

        TempTree = fDRAVIRIO.TreeView3
        ' The tree is loaded only when it has no top-level nodes, so the search below has nodes to
        ' scan.
        If TempTree.GetNodeCount(False) = 0 Then fDRAVIRIO.LoadBooks(3, False)

        ' If no node matches strRemedy in the "Abbrev" field, the item-click handler is re-run for
        ' the node already selected, if there is one.
        RemNode = TVFindvalue(fDRAVIRIO.TreeView3, strRemedy, "Abbrev")
        If IsNothing(RemNode) = False Then
            TempTree.SelectedNode = RemNode
        Else
            If IsNothing(TempTree.SelectedNode) = False Then
                fDRAVIRIO.Treeview3_ItemClick(fDRAVIRIO.TreeView3, New TreeViewEventArgs(fDRAVIRIO.TreeView3.SelectedNode))
            End If
        End If
        TempTree = Nothing

        ' The main form is switched to the remedy page (tab index 2), and nTabCtlIndex is set to
        ' 3.
        fDRAVIRIO.TabControl2.SelectTab(2)
        nTabCtlIndex = 3

        If IsNothing(MyOwner) = False Then MyOwner.Close()
        fDRAVIRIO.Select()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim l_FrmMN As New FrmAppearance
        l_FrmMN.bRX = True
        l_FrmMN.ShowDialog()
        l_FrmMN.Dispose()

        'rescale remedy info
        nRemHt = 0
        nRemWid = 0

        ' All three panes repaint after the appearance dialog closes, using the zeroed sizes
        ' above.
        PicData.Refresh()
        PicRem.Refresh()
        PicSymp.Refresh()
    End Sub

    Private Sub PicSymp_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PicData.MouseWheel, Me.MouseWheel, PicSymp.MouseWheel
        Dim nMoveIndex As Integer
        ' One wheel notch is 120 units of Delta, and it moves one row. The sign is flipped so
        ' rolling the wheel forward lowers the scroll value.
        nMoveIndex = -e.Delta / 120
        ' Maximum - LargeChange + 1 is the highest value the scroll bar itself can reach. With
        ' Maximum 100 and LargeChange 10, the wheel stops at 91.
        If VScrollBar1.Value + nMoveIndex > VScrollBar1.Maximum - VScrollBar1.LargeChange + 1 Then
            VScrollBar1.Value = VScrollBar1.Maximum - VScrollBar1.LargeChange + 1
        ElseIf VScrollBar1.Value + nMoveIndex < VScrollBar1.Minimum Then
            VScrollBar1.Value = VScrollBar1.Minimum
        Else
            VScrollBar1.Value += nMoveIndex
        End If
        PicSymp.Refresh()
        PicData.Refresh()
    End Sub

#Region "remedy popup"
    Private Sub PicRemPopup_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles PicRemPopup.LostFocus
        PicRemPopup.Visible = False
    End Sub

    ''' <summary>
    ''' The pop-up paints one of two things: for nPopupValue 1, the selected remedy's author or
    ''' sources; for -1, the rubric and its English text.
    ''' </summary>
    Private Sub PicRemPopup_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PicRemPopup.Paint
        Dim r As Integer
        Dim l_Authname As String = ""
        Dim Selectedrem As Drug
        Dim l_rec As Rectangle
        Dim r1 As RectangleF
        Dim p As PointF

        Dim l_fnt(3) As Font

        Try
            l_rec.X = 0
            l_rec.Width = sender.Width - 1
            l_rec.Y = 0
            l_rec.Height = sender.Height - 1
            Using l_Pen As New Pen(Color.DarkSlateGray, 1)
                e.Graphics.DrawRectangle(l_Pen, l_rec)
            End Using

            If nPopupValue = 1 Then 'remedy


                If Not IsNothing(arrRLink) Then
                    ' The link selected by nRemSel supplies the author code for the dvAuth lookup,
                    ' the first text drawn, and the remedy. If the remedy cannot be read, an empty
                    ' Drug is used instead.
                    r = CType(arrRLink(nRemSel), modDeclare.Hyper).AuthorCode
                    l_Authname = CType(arrRLink(nRemSel), modDeclare.Hyper).hypertext
                    Try
                        Selectedrem = CType(arrRLink(nRemSel), modDeclare.Hyper).dRem
                    Catch
                        Selectedrem = New Drug
                    End Try


                End If

                SetColorFont(19, False, False, False)

                ' The four fonts serve different roles: underline for the heading, bold for
                ' authors, italic for titles, and regular for the magazine and year.
                l_fnt(0) = New Font(fntStd(19).Name, fntStd(19).Size, FontStyle.Underline)
                l_fnt(1) = New Font(fntStd(19).Name, fntStd(19).Size, FontStyle.Bold)
                l_fnt(2) = New Font(fntStd(19).Name, fntStd(19).Size, FontStyle.Italic)
                l_fnt(3) = New Font(fntStd(19).Name, fntStd(19).Size, FontStyle.Regular)

                l_rec.X = 0
                l_rec.Width = PicRemPopup.Width - VscRemPopup.Width
                l_rec.Y = 0
                l_rec.Height = PicRemPopup.Height
                Using l_Pen As New Pen(Color.DarkSlateGray, 2)
                    e.Graphics.DrawRectangle(l_Pen, l_rec)
                End Using

                'NEW REMEDY ITEMS
                Dim l_sizef As SizeF

                l_rec.Height = fFont.Height
                l_sizef = e.Graphics.MeasureString(sender.tag, fFont)

                r1.X = 0
                ' Scrolling moves the content up one fFont line per scroll value, starting just
                ' under the title panel.
                r1.Y = (0 - VscRemPopup.Value * fFont.Height) + PnlRPUTitle.Height + 4
                r1.Width = sender.Width - 5
                r1.Height = 50

                ' Each text block moves r1 down by the height GetPrintLimit reports plus one line.
                ' Empty text leaves the position where it was.
                If l_Authname.Length > 0 Then p = GetPrintLimit(l_Authname, fFont, r1, e.Graphics)
                If r1.Height = 0 Then r1.Height = 10
                e.Graphics.DrawString(l_Authname, fFont, bBr, r1)
                If l_Authname.Length > 0 Then r1.Y = r1.Y + (p.Y + fFont.Height)

                ' The Tag holds "rubric|text", and the part after the bar, when present, is drawn
                ' under the first text.
                If CStr(sender.tag).Split("|").GetLength(0) > 1 Then
                    l_Authname = CStr(sender.tag).Split("|")(1)

                    If l_Authname.Length > 0 Then p = GetPrintLimit(l_Authname, fFont, r1, e.Graphics)
                    If r1.Height = 0 Then r1.Height = 10
                    e.Graphics.DrawString(l_Authname, fFont, bBr, r1)
                    If l_Authname.Length > 0 Then r1.Y = r1.Y + (p.Y + fFont.Height)
                End If
                Dim Index As Integer

                ' Leaving the Sub from inside the Try still runs the Finally, so the four fonts
                ' are disposed.
                If IsNothing(dvAuth) Then Exit Sub
                If IsNothing(dvPub) Then Exit Sub

                If bVersion2 Then
                    If Selectedrem.iLibCt > 0 Then
                        l_Authname = GetLocalString("Source")
                        If l_Authname.Length > 0 Then p = GetPrintLimit(l_Authname, l_fnt(0), r1, e.Graphics)
                        If r1.Height = 0 Then r1.Height = 10
                        e.Graphics.DrawString(l_Authname, l_fnt(0), bBr, r1)
                        If l_Authname.Length > 0 Then r1.Y = r1.Y + (p.Y + fFont.Height)

                        ' The scroll range allows five lines per source plus two. For example, 3
                        ' sources give a maximum of 17.
                        Dim l_int As Integer = (Selectedrem.iLibCt * 5) + 2
                        If l_int < 0 Then l_int = 0

                        VscRemPopup.Maximum = l_int
                        Dim Pubchap, ipos As Integer
                        For x As Integer = 0 To Selectedrem.iLibCt - 1
                            ' Each source number, from iLibNum onward, is combined with
                            ' nLoadedChapter into the key looked up in dvPub. Keys with no match
                            ' are skipped.
                            Pubchap = GetPublication(Selectedrem.iLibNum + x, nLoadedChapter)
                            ipos = dvPub.Find(Pubchap)
                            If ipos > -1 Then
                                l_Authname = NulltoBlank(dvPub.Item(ipos).Item("Author"))
                                ' The Author ID, when present, is added in parentheses after the
                                ' author's name.
                                If IsDBNull(dvPub.Item(ipos).Item("Author ID")) = False Then l_Authname = l_Authname & " (" & dvPub.Item(ipos).Item("Author ID") & ")"
                                If l_Authname.Length > 0 Then p = GetPrintLimit(l_Authname, l_fnt(1), r1, e.Graphics)
                                r1.X = 0
                                r1.Height = r1.Height + p.Y
                                If r1.Height = 0 Then r1.Height = 10
                                e.Graphics.DrawString(l_Authname, l_fnt(1), bBr, r1)
                                If l_Authname.Length > 0 Then r1.Y = r1.Y + (p.Y + l_fnt(1).Height)

                                l_Authname = NulltoBlank(dvPub.Item(ipos).Item("Title"))
                                If l_Authname.Length > 0 Then p = GetPrintLimit(l_Authname, l_fnt(2), r1, e.Graphics)
                                ' Titles are indented 10 and magazine and year 15, so each source
                                ' reads as a small block under its author.
                                r1.X = 10
                                r1.Height = r1.Height + p.Y
                                If r1.Height = 0 Then r1.Height = 10
                                e.Graphics.DrawString(l_Authname, l_fnt(2), bBr, r1)
                                If l_Authname.Length > 0 Then r1.Y = r1.Y + (p.Y + l_fnt(2).Height)

                                l_Authname = NulltoBlank(dvPub.Item(ipos).Item("Magazine"))
                                If l_Authname.Length > 0 Then p = GetPrintLimit(l_Authname, l_fnt(3), r1, e.Graphics)
                                r1.X = 15
                                r1.Height = r1.Height + p.Y
                                If r1.Height = 0 Then r1.Height = 10
                                e.Graphics.DrawString(l_Authname, l_fnt(3), bBr, r1)
                                If l_Authname.Length > 0 Then r1.Y = r1.Y + (p.Y + l_fnt(3).Height)

                                l_Authname = NulltoBlank(dvPub.Item(ipos).Item("Year"))
                                If l_Authname.Length > 0 Then p = GetPrintLimit(l_Authname, l_fnt(3), r1, e.Graphics)
                                r1.X = 15
                                r1.Height = r1.Height + p.Y
                                If r1.Height = 0 Then r1.Height = 10
                                e.Graphics.DrawString(l_Authname, l_fnt(3), bBr, r1)
                                If l_Authname.Length > 0 Then r1.Y = r1.Y + (p.Y + l_fnt(3).Height)

                                ' Drawing stops once the next line would start below the pop-up.
                                If r1.Y > sender.height Then Exit For
                            End If
                        Next
                    End If

                Else
                    ' When bVersion2 is off, only one author is shown: a heading, then the name
                    ' found in dvAuth under the link's author code.
                    Index = dvAuth.Find(r)
                    If Index > -1 Then
                        l_Authname = LocGetStr(ModLocal.ELocGuruStringID.HardCode36_str)
                        If l_Authname.Length > 0 Then p = GetPrintLimit(l_Authname, l_fnt(0), r1, e.Graphics)
                        If r1.Height = 0 Then r1.Height = 10
                        e.Graphics.DrawString(l_Authname, l_fnt(0), bBr, r1)
                        If l_Authname.Length > 0 Then r1.Y = r1.Y + p.Y
                        If IsDBNull(dvAuth(Index).Item("Author Name")) = False Then
                            r1.X = 0
                            ' The name goes one heading line plus 2 below the heading's top, and
                            ' r1 is reset to a fresh 50-high box.
                            r1.Y = r1.Top + l_fnt(0).Height + 2
                            r1.Width = sender.Width - 5
                            r1.Height = 50

                            l_Authname = dvAuth.Item(Index).Item("Author Name")
                            If l_Authname.Length > 0 Then p = GetPrintLimit(l_Authname, l_fnt(1), r1, e.Graphics)
                            r1.Height = r1.Height + p.Y
                            If r1.Height = 0 Then r1.Height = 10
                            e.Graphics.DrawString(l_Authname, l_fnt(1), bBr, r1)
                            If l_Authname.Length > 0 Then r1.Y = r1.Y + p.Y
                        End If
                    End If
                End If
                Try
                    For r = 0 To 3
                        l_fnt(r).Dispose()
                    Next r

                Catch ex As Exception

                End Try
            ElseIf nPopupValue = -1 Then 'INFO FOR RECOMMENDATION

                Dim frmt As New StringFormat
                frmt.Alignment = StringAlignment.Near

                r1.X = 0
                r1.Width = PicRemPopup.Width
                ' The translation text starts under the title panel and may use the pop-up's full
                ' width.
                r1.Y = PnlRPUTitle.Height
                r1.Height = PicRemPopup.Height

                SetColorFont(19, False, False, False)
                l_Authname = sender.tag.split("|")(0)
                If l_Authname.Length > 0 Then p = GetPrintLimit(l_Authname, fFont, r1, e.Graphics)
                If r1.Height = 0 Then r1.Height = fFont.Height
                e.Graphics.DrawString(l_Authname, fFont, bBr, r1)
                If l_Authname.Length > 0 Then r1.Y = r1.Y + p.Y

                ' Two blank lines separate the rubric from its English text.
                r1.Y = r1.Y + (fFont.Height * 2)

                l_Authname = sEnglish

                If l_Authname.Length > 0 Then p = GetPrintLimit(l_Authname, fFont, r1, e.Graphics)
                If r1.Height = 0 Then r1.Height = fFont.Height
                e.Graphics.DrawString(l_Authname, fFont, bBr, r1)
                If l_Authname.Length > 0 Then r1.Y = r1.Y + p.Y

            End If

        Catch

        Finally
            For r = 0 To 3
                If IsNothing(l_fnt(r)) = False Then l_fnt(r).Dispose()
            Next r
        End Try
    End Sub

    ''' <summary>
    ''' Both scrolling and a changed value repaint the pop-up, so the offset at the top of the Paint
    ''' handler takes effect.
    ''' </summary>
    Private Sub VscRemPopup_Scroll1(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VscRemPopup.Scroll
        PicRemPopup.Refresh()
    End Sub

    Private Sub VscRemPopup_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VscRemPopup.ValueChanged
        PicRemPopup.Refresh()
    End Sub

    Private Sub PicRemPopup_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicRemPopup.Leave
        ' Leaving the pop-up hides it, as losing focus does.
        sender.visible = False
    End Sub

    ''' <summary>
    ''' The pop-up's title bar: the rubric of a remedy pop-up, or "Translation", in the pop-up's font
    ''' (the panes dispose of the shared fFont after they paint).
    ''' </summary>
    Private Sub PnlRPUTitle_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PnlRPUTitle.Paint
        SetColorFont(19, False, False, False)
        ' The rectangle is 2 smaller than the panel so the text stays inside the border.
        Dim rH As New RectangleF(0, 0, sender.Width - 2, sender.Height - 2)
        e.Graphics.DrawRectangle(New Pen(Color.DarkSlateGray, 2), New Rectangle(0, 0, sender.Width - 2, sender.Height - 2))
        If nPopupValue = 1 Then
            e.Graphics.DrawString(CStr(PicRemPopup.Tag).Split("|")(0), fFont, bBr, rH)
        ElseIf nPopupValue = -1 Then
            e.Graphics.DrawString(GetLocalString("Translation"), New Font(fFont.Name, fFont.Size, FontStyle.Bold), bBr, rH)
        End If
    End Sub

    ''' <summary>
    ''' The pointer has rested on rubric nMseOver (PicSymp_MouseMove): its English text, from the
    ''' chapter's sye file, pops up under the pointer, when there is one.
    ''' </summary>
    Private Sub TmrPopup_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TmrPopup.Tick
        TmrPopup.Stop()
        ' Each new pop-up starts scrolled to the top.
        VscRemPopup.Value = 0
        ' Only translation pop-ups are filled here, and only for a rubric index inside l_aRSSymp.
        If nPopupValue <> -1 OrElse nMseOver < 0 OrElse nMseOver > l_aRSSymp.GetUpperBound(0) Then Exit Sub
        Dim s As Symptom = l_aRSSymp(nMseOver)
        ' lOrdRef carries two numbers: the remainder after dividing by 1,000,000 and the quotient.
        ' So 3000045 gives GetEnglish(45, 3, True).
        sEnglish = GetEnglish(CInt(s.lOrdRef Mod 1000000), CInt(s.lOrdRef \ 1000000), True)
        PicRemPopup.Tag = s.strRubric & "|" & sEnglish
        SetColorFont(19, False, False, False)
        ' The title panel is one pop-up font line plus 2 high.
        PnlRPUTitle.Height = fFont.Height + 2
        ' The pop-up is 100 high (scaled by nDPIy), its bottom kept on the pane.
        Dim popTop As Single = If(mseY + 100 * nDPIy > PicSymp.Height, PicSymp.Height - 100 * nDPIy, mseY)
        PicRemPopup.BringToFront()
        PicRemPopup.SetBounds(0, CInt(popTop), PicSymp.Width, CInt(100 * nDPIy))
        ' The pop-up appears only when GetEnglish returned text.
        PicRemPopup.Visible = (sEnglish.Length > 0)
    End Sub
#End Region

    Private Sub TsbRxInst_Click(sender As Object, e As EventArgs) Handles TsbRxInst.Click
        ' With bFull set, the remedy-instance chart opens; otherwise FullRestriction is called.
        If bFull Then

            ChartRemInstance()

        Else
            FullRestriction()

        End If
    End Sub


End Class
