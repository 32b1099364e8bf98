' Paints the rubric-by-remedy grade grid and the analysis header of the comparison form, and
' handles its print, repertorisation, remedy-detail and materia medica commands. Both paint
' handlers size the shared fFont to the cell block and take the line height nLineHt from it. They
' then place text by the scroll bar values. The grid reads its column order from l_asRemSort and
' its grades from l_RepRemSort, and row i there matches rubric l_aRSSymp(i - 1). The menu handlers
' work on l_aRSSymp, using aBnRubRSSelect for the selected rubrics; GoToRepChart copies the
' rubrics and their remedies into clipboard page 10 and hands that page to a FrmRepert window.
Option Strict On
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports GalroVex.ModLocal
Partial Friend Class FrmRSDisp
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region 

    Private Sub PicData_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PicData.Paint
        Dim e As PaintEventArgs = CType(eventArgs, PaintEventArgs)

        Dim nIndex As Integer
        Dim i, nCount, iVsIndex, nHsIndex As Integer
        Dim rRect As RectangleF
        Dim nHt As Single
        Dim sRem As String
        Dim sf As StringFormat
        Dim fHt, fSz As Single

        sf = New StringFormat

        Call SetColorFont(12, False, False, False)
        ' In block mode the font grows one point at a time until its height reaches the block
        ' height plus 2, then shrinks while it is taller. The single steps after each loop leave
        ' it at the size nearest that target. Each loop stops early if a new font comes back at
        ' the same size, so it cannot spin forever.
        If nRxCaraBlock = 0 Or nRxCaraBlock = 1 Then
            fSz = fFont.Size
            Dim fOrig As Font = fFont
            Do While fFont.Height < szRxCaraBlock.Height + 2
                ' ReplaceGridFont disposes each intermediate font but keeps the one SetColorFont
                ' returned.
                ReplaceGridFont(New Font(fFont.Name, fFont.Size + 1, nStyle), fOrig)
                If fSz = fFont.Size Then Exit Do
                fSz = fFont.Size
            Loop
            If fFont.Height > szRxCaraBlock.Height + 2 Then ReplaceGridFont(New Font(fFont.Name, fFont.Size - 1, nStyle), fOrig)
            Do While fFont.Height > szRxCaraBlock.Height + 2
                ReplaceGridFont(New Font(fFont.Name, fFont.Size - 1, nStyle), fOrig)
                If fSz = fFont.Size Then Exit Do
                fSz = fFont.Size
            Loop
            If fFont.Height < szRxCaraBlock.Height + 2 Then ReplaceGridFont(New Font(fFont.Name, fFont.Size + 1, nStyle), fOrig)
        End If
        ' nLineHt sets every row position below, so the grid rows track the fitted font height.
        nLineHt = fFont.Height
        PicData.BackColor = fntCol(5)

        Call SetColorFont(13, False, False, False)
        iVsIndex = VScrollBar1.Value
        If HScrollBar2.Value < 0 Then HScrollBar2.Value = 0
        nHsIndex = HScrollBar2.Value
        ' nRemWid is only worked out while it is 0. In block mode both branches set it to block
        ' width + 2, so a 30-pixel block gives 32 whatever the font. Otherwise it is 2.2 times the
        ' font height, e.g. 20 gives 44.
        If nRemWid = 0 Then
            nRemWid = CInt(fFont.Height * 2.2)
            If nRxCaraBlock = 0 Or nRxCaraBlock = 1 Then
                If nRemWid > szRxCaraBlock.Width + 2 Then
                    nRemWid = CInt(szRxCaraBlock.Width + 2)
                ElseIf nRemWid < szRxCaraBlock.Width + 2 Then
                    nRemWid = CInt(szRxCaraBlock.Width + 2)
                End If
            End If
        End If
        ' Columns are never narrower than 40 pixels.
        If nRemWid < 40 Then nRemWid = 40

        nHt = nLineHt
        Call SetColorFont(20, False, False, False)
        ' Bold, Italic and Underline are 1, 2 and 4, so adding them builds the combined style,
        ' e.g. bold italic gives 3.
        nStyle = FontStyle.Regular
        If fFont.Bold Then nStyle = CType((nStyle + 1), FontStyle)
        If fFont.Italic Then nStyle = CType((nStyle + 2), FontStyle)
        If fFont.Underline Then nStyle = CType((nStyle + 4), FontStyle)
        fFont = New Font(fFont, nStyle)
        fSz = fFont.Size
        ' The grade text font grows until its height reaches nFntCorrn / 2 plus 0.8 of a line,
        ' e.g. 2 + 16 = 18 for nFntCorrn 4 and a 20-pixel line. It then steps back one point if it
        ' overshot.
        Do While fFont.Height < nFntCorrn / 2 + nHt * 0.8
            fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
            If fSz = fFont.Size Then Exit Do
            fSz = fFont.Size
        Loop
        If fFont.Height > nFntCorrn / 2 + nHt * 0.8 Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        ' nCount numbers only the columns actually drawn, starting at 0, and it places them left
        ' to right.
        nCount = -1
        ' nIndex walks the sorted columns from the horizontal scroll position. l_asRemSort(1,
        ' nIndex) gives the l_RepRemSort column to read.
        For nIndex = HScrollBar2.Value To l_asRemSort.GetUpperBound(1)

            'check whether it is past the end of the paint area
            If (nRemWid * (nIndex - 0.05 - HScrollBar2.Value)) + 4 > e.ClipRectangle.Width Then Exit Sub
            ' A column is counted only when its left edge plus 4 is positive.
            If (nRemWid * (nIndex - HScrollBar2.Value - 0.05)) + 4 > 0 Then
                nCount = nCount + 1
                ' Rows whose rubric text is empty are skipped.
                For i = 1 To l_RepRemSort.GetUpperBound(0)
                    If Len(l_aRSSymp(i - 1).strRubric) > 0 Then
                        If nLineHt * (i - iVsIndex) > PicSymp.Height + 14 Then Exit For 'enough to fit everything in
                        ' Rows above the vertical scroll position give a negative offset and are
                        ' not drawn.
                        If nLineHt * (i - iVsIndex) >= 0 Then
                            ' This guards against a sort entry that points past the last grade
                            ' column.
                            If l_asRemSort(1, nIndex) <= l_RepRemSort.GetUpperBound(1) Then
                                sRem = l_RepRemSort(i, l_asRemSort(1, nIndex))

                                ' Worked example, with nRemWid 40, nLineHt 20, nCount 1, i 3 and
                                ' iVsIndex 1: X = 40 * 0.95 + 4 = 42, Y = 20 * 1.05 = 21, height =
                                ' 16 and width = 34.
                                rRect.X = CSng((nRemWid * (nCount - 0.05)) + 4)
                                rRect.Y = CSng(nLineHt * (i - 0.95 - iVsIndex))
                                rRect.Height = CSng(nLineHt * -0.2 + nHt)
                                rRect.Width = CSng(nRemWid * 0.85)
                                If bShowRxCompGridLines Then
                                    Using pn As New Pen(Color.Black)
                                        ' The optional grid line sits at 0.92 of the row, just
                                        ' under the cell, and spans the whole control.
                                        e.Graphics.DrawLine(pn, -1, CSng(nLineHt * (i - 0.08 - iVsIndex)), PicData.Width, CSng(nLineHt * (i - 0.08 - iVsIndex)))
                                    End Using
                                End If
                                ' The fill colour index is 5 plus the grade. Grade 0, or text Val
                                ' reads as 0, gives fntCol(5), the background colour, while grade
                                ' 3 gives fntCol(8).
                                Using br As New SolidBrush(fntCol(CInt(5 + Val(l_RepRemSort(i, l_asRemSort(1, nIndex))))))
                                    DrawBlocks(e.Graphics, br, rRect, 1)
                                End Using

                                rRect.Y = rRect.Y + 1
                                bBr.Color = fntStd(20).Colour
                                ' Zero grades are shown as "-" rather than as their text.
                                If Val(l_RepRemSort(i, l_asRemSort(1, nIndex))) <> 0 Then
                                    e.Graphics.DrawString(sRem, fFont, bBr, rRect, sf)
                                Else
                                    e.Graphics.DrawString("-", fFont, bBr, rRect, sf)
                                End If
                                ' Once this column's right edge, less the horizontal offset,
                                ' passes PicData's width, the rest of its rows are left undrawn.
                                If (nRemWid * (nCount + 0.1)) + 8 - nHsIndex > PicData.Width Then Exit For
                            End If
                        End If
                    End If
                Next i
            End If
        Next nIndex
    End Sub

    ''' <summary>
    ''' The font that was current before fitting began is never disposed here; only fonts made
    ''' during fitting are released when replaced.
    ''' </summary>
    Private Sub ReplaceGridFont(ByVal fNew As Font, ByVal fOrig As Font)
        If fFont IsNot fOrig Then fFont.Dispose()
        fFont = fNew
    End Sub

    ''' <summary>
    ''' Draws the analysis header: two right-aligned caption lines, Combo2 pinned to the right edge,
    ''' and a label cut to fit left of it.
    ''' </summary>
    Private Sub PicAna_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PicAna.Paint
        Dim e As PaintEventArgs = CType(eventArgs, PaintEventArgs)

        Dim sTest As String = ""
        Dim i, xpos As Integer
        Dim sOut As String
        Dim fSz As Single

        PicAna.BackColor = fntCol(5)
        Call SetColorFont(13, False, False, False)
        ' This is the same fitting as in the grid, tested on nCaraBlock but sized from
        ' szRxCaraBlock. Replaced fonts are not disposed here.
        If nCaraBlock = 0 Or nCaraBlock = 1 Then
            fSz = fFont.Size
            Do While fFont.Height < szRxCaraBlock.Height + 2
                fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                If fSz = fFont.Size Then Exit Do
                fSz = fFont.Size
            Loop
            If fFont.Height > szRxCaraBlock.Height + 2 Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
            Do While fFont.Height > szRxCaraBlock.Height + 2
                fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                If fSz = fFont.Size Then Exit Do
                fSz = fFont.Size
            Loop
            If fFont.Height < szRxCaraBlock.Height + 2 Then fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
        End If
        nLineHt = fFont.Height

        Call SetColorFont(12, False, False, False)
        sOut = LocGetStr(ELocGuruStringID.HardCode40_str)
        ' Each caption ends 10 pixels from the right edge, and the first sits at dx - nRemHt.
        e.Graphics.DrawString(sOut, fFont, bBr, PicAna.Width - e.Graphics.MeasureString(sOut, fFont).Width - 10, dx - nRemHt)
        ' The second caption depends on nRSDCombo1. A value outside 0 to 4 leaves sOut holding the
        ' first caption, which is then drawn again one line lower.
        Select Case nRSDCombo1
            Case 0
                sOut = LocGetStr(ELocGuruStringID.HardCode55_str)
            Case 1
                sOut = LocGetStr(ELocGuruStringID.HardCode56_str)
            Case 2
                sOut = LocGetStr(ELocGuruStringID.HardCode57_str)
            Case 3
                sOut = LocGetStr(ELocGuruStringID.HardCode58_str)
            Case 4
                sOut = LocGetStr(ELocGuruStringID.HardCode59_str)
        End Select
        e.Graphics.DrawString(sOut, fFont, bBr, PicAna.Width - e.Graphics.MeasureString(sOut, fFont).Width - 10, dx - nRemHt + nLineHt)

        xpos = PicAna.Width - Combo2.Width
        ' Only X and Y change. Y is a tenth of minus PicAna.Top, e.g. -5 for a Top of 50.
        Combo2.SetBounds(CInt(xpos), CInt((0 - PicAna.Top) * 0.1), 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

        xpos = Combo2.Left
        sTest = LocGetStr(ELocGuruStringID.HardCode42_str)
        ' Each label is cut to its longest prefix no wider than Combo2.Left. If no prefix fits,
        ' the full string stays.
        For i = sTest.Length To 1 Step -1
            If e.Graphics.MeasureString(sTest.Substring(0, i), fFont).Width <= xpos Then
                sTest = sTest.Substring(0, i)
                Exit For
            End If
        Next
        ' The label is drawn 3 pixels below the combo's top.
        e.Graphics.DrawString(sTest, fFont, bBr, 5, 3 + Combo2.Top)
        sTest = LocGetStr(ELocGuruStringID.HardCode43_str)
        For i = sTest.Length To 1 Step -1
            If e.Graphics.MeasureString(sTest.Substring(0, i), fFont).Width <= xpos Then
                sTest = sTest.Substring(0, i)
                Exit For
            End If
        Next
        sTest = LocGetStr(ELocGuruStringID.HardCode44_str)
        For i = sTest.Length To 1 Step -1
            If e.Graphics.MeasureString(sTest.Substring(0, i), fFont).Width <= xpos Then
                sTest = sTest.Substring(0, i)
                Exit For
            End If
        Next
        ' The fitted font is disposed once painting is done.
        If Not IsNothing(fFont) Then fFont.Dispose()
    End Sub

    ''' <summary>
    ''' Prints the whole grid through a landscape preview.
    ''' </summary>
    Public Sub MnuFPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFPrint.Click, TsbPrint.Click

        tmpasSort = New Integer(UBound(l_asRemSort, 1), UBound(l_asRemSort, 2)) {}
        tmpasSort = l_asRemSort
        tmpRepSort = New String(UBound(l_RepRemSort, 1), UBound(l_RepRemSort, 2)) {}
        tmpRepSort = l_RepRemSort
        ' These module-level bounds set the print range to every rubric and every remedy column.
        nStart = 0
        nEnd = l_aRSSymp.GetUpperBound(0)
        nRemStart = 0
        nRemEnd = l_asRemSort.GetUpperBound(1)
        Dim objPrintPreviewDialog1 As CoolPrintPreviewDialog
        On Error GoTo ErrHandler
        objPrintPreviewDialog1 = New CoolPrintPreviewDialog
        With objPrintPreviewDialog1
            With PrintDocument1.DefaultPageSettings.PaperSize
                ' The paper name must contain "a4" or "letter" in any case; any other size stops
                ' here with a message.
                If .PaperName.ToLower.IndexOf("a4") < 0 And .PaperName.ToLower.IndexOf("letter") < 0 Then
                    Dim s As String = GetLocalString("Vision has detected that the Paper Size specified in your Printing Preferences is incompatible for use with Vision.") & vbNewLine
                    s = s & GetLocalString("Please select Start, then Devices and Printers. Select your printer and change your Printer Preferences to specify a Paper Size of A4 or Letter.")
                    MessageBox.Show(s)
                    Exit Sub
                End If
            End With
            Cursor.Current = Cursors.WaitCursor
            PrintDocument1.DefaultPageSettings.Landscape = True

            .Document = PrintDocument1
            Cursor.Current = Cursors.Default
            .ShowDialog()
            .Dispose()
        End With
ExitHere:
        Exit Sub

ErrHandler:
        ' Error 400 resumes at the next statement. Any other error is reported and ends the
        ' handler.
        If Err().Number = 400 Then Resume Next
        MsgBox(Err().Number & ": " & Err().Description)
        Resume ExitHere
    End Sub

    Public Sub MnuFRep_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFRep.Popup
        ' Opening the menu has the same effect as clicking it.
        MnuFRep_Click(eventSender, eventArgs)
    End Sub
    Public Sub MnuFRep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFRep.Click, TsbRep.Click
        Call GoToRepChart()
    End Sub
    ''' <summary>
    ''' Fills clipboard page 10 from the compared rubrics, then repertorises it in a FrmRepert
    ''' window.
    ''' </summary>
    Private Sub GoToRepChart()
        Dim AnaSymp As Symptom
        Dim AnaItem As ClipItem
        Dim frmRepert As FrmRepert
        Dim nCt, i, j, nRxCount, nResult, nRemOffset, nPage As Integer

        frmRepert = New FrmRepert
        AnaSymp = New Symptom
        AnaItem = New ClipItem
        ' Without bFull nothing is copied; FullRestriction runs instead.
        If Not bFull Then
            Call FullRestriction()
            Exit Sub
        End If

        nPage = 10
        For j = 0 To ClipSymp.GetUpperBound(1)
            ' Every slot in row 10 first gets the fresh empty objects, so old entries past the new
            ' rubric count are cleared.
            ClipSymp(nPage, j) = AnaSymp
            ClipData(nPage, j) = AnaItem
        Next
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            nRxCount = l_aRSSymp.GetUpperBound(0) + 1
            If nRxCount > 0 Then
                ' The progress step is about one hundredth of the rubric count, at least 1, e.g.
                ' 250 rubrics gives CInt(2.5) = 2.
                nResult = CInt(((l_aRSSymp.GetUpperBound(0) + 1) / 100))
                If nResult < 1 Then nResult = 1

                If IsNothing(fPr) Then
                    fPr = New FrmProgress
                End If
                fPr.ProgressBar1.Value = 0
                fPr.Refresh()
                fPr.ProgressBar1.Maximum = 100
                fPr.Show()
                fPr.Text = LocGetStr(ELocGuruStringID.Hardcode65_str)

                If l_aRSSymp.GetUpperBound(0) > ClipData.GetUpperBound(1) Then
                    ' ReDim Preserve can only widen the last dimension, which here is the rubric
                    ' index.
                    ReDim Preserve ClipData(10, l_aRSSymp.GetUpperBound(0))
                    ReDim Preserve ClipSymp(10, l_aRSSymp.GetUpperBound(0))
                End If
                nCt = -1
                ' nRemOffset is still 0 here, so ClipRem is resized to 100001 slots.
                ReDim Preserve ClipRem(nRemOffset + 100000)
                For j = 0 To l_aRSSymp.GetUpperBound(0)
                    nCt = nCt + 1
                    ClipData(nPage, nCt).Counter = j + 1
                    ClipData(nPage, nCt).Book = l_RSItem(j).Book
                    ClipData(nPage, nCt).Chapter = l_RSItem(j).Chapter
                    ' While ClipRem(0) holds codes other than -1, one more slot is appended for
                    ' each rubric.
                    If ClipRem(0).iCodeRem <> -1 And ClipRem(0).iCodeSrc <> -1 Then
                        ReDim Preserve ClipRem(ClipRem.GetUpperBound(0) + 1)
                    End If

                    ' The first rubric's remedies are appended after the current end of ClipRem,
                    ' and each later rubric's directly after the previous rubric's.
                    ' Firstrem..Lastrem is their inclusive range, and a rubric with no
                    ' cross-references ends with Lastrem = Firstrem - 1.
                    If j = 0 Then nRemOffset = ClipRem.GetUpperBound(0)
                    ClipData(nPage, nCt).Firstrem = nRemOffset + 1
                    For i = 0 To l_aRSSymp(j).lCrossRef - 1
                        nRemOffset = nRemOffset + 1
                        ' The array grows by 10000 slots whenever the next remedy would pass its
                        ' end.
                        If nRemOffset > ClipRem.GetUpperBound(0) Then ReDim Preserve ClipRem(nRemOffset + 10000)
                        ' The integer division keeps the millions part of lOrdRef, e.g. 23456789
                        ' gives 23.
                        ClipRem(nRemOffset) = GetRemedies(l_aRSSymp(j).iNumRem, i, CInt(l_aRSSymp(j).lOrdRef \ 1000000), False)
                    Next
                    ClipData(nPage, nCt).Lastrem = nRemOffset
                    If bEqualisation Then RepEqualisation(ClipData(nPage, nCt), ClipRem)
                    ' A weight of 0 means an unset weight, so each rubric then gets weight 1.
                    If nWeight = 0 Then
                        ClipData(nPage, nCt).Weight = 1
                    Else
                        ClipData(nPage, nCt).Weight = CShort(nWeight)
                    End If
                    ClipData(nPage, nCt).Elim = False
                    ClipData(nPage, nCt).Caus = False
                    ClipData(nPage, nCt).RuleOut = False
                    ClipSymp(nPage, nCt) = l_aRSSymp(j)
                    If j Mod nResult = 0 Then
                        fPr.UpdateProgress()
                        fPr.Refresh()
                    End If
                Next j

                ' Trims the unused tail so ClipRem ends at the last remedy written.
                If nRemOffset < ClipRem.GetUpperBound(0) Then ReDim Preserve ClipRem(nRemOffset)

            End If
            nRemHt = 0
        Catch exc As Exception
            MsgBox(exc.Message, MsgBoxStyle.OkOnly, "Vision")
            If Not IsNothing(fPr) Then fPr.Hide()
            Cursor.Current = Cursors.Arrow
            Exit Sub
        End Try
        ' Looks for a window already bound to page 10. With bAutoRepert on, it is redrawn,
        ' restored and shown.
        For Each frmRepert In cRepertForm
            If frmRepert.clipindex = nPage Then
                If bAutoRepert Then
                    frmRepert.Redraw()
                    frmRepert.Show()
                    If frmRepert.WindowState <> 0 Then
                        frmRepert.WindowState = FormWindowState.Normal
                    End If
                    If Not IsNothing(l_aRSSymp) Then 'wholepage
                        With frmRepert
                            .Height = CInt(.Height + nRemHt * UBound(l_aRSSymp) * 4)
                        End With
                    End If
                End If
                Exit For
            End If
        Next frmRepert
        ' When no match is found, the For Each leaves frmRepert on the last collection item. So
        ' the clipindex test decides whether a new window is made, keyed "R10".
        If IsNothing(frmRepert) Or Not (frmRepert.clipindex = nPage) Then
            frmRepert = New FrmRepert
            frmRepert.clipindex = CShort(nPage)
            cRepertForm.Add(frmRepert, "R" & nPage)
        End If
        If Not IsNothing(frmRepert) Then
            frmRepert.Repertorise(False)
            frmRepert.Show()
            Call ResizeRepForm(frmRepert)
        End If
        fPr.Hide()
        Cursor.Current = Cursors.Arrow
    End Sub

	''' <summary>
	''' Opens the remedy detail dialog for the first selected rubric only. Its iNumRem and lCrossRef
	''' become nFirst and nLast.
	''' </summary>
	Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPUShow.Click
        Dim tmpRem As FrmRemedy
		Dim i, index As Integer
		tmpRem = New FrmRemedy
		On Error GoTo ErrHandler
		
		index = -1
		For i = 0 To l_aRSSymp.GetUpperBound(0)
            If aBnRubRSSelect(i) Then
                index = i
                Exit For
            End If
		Next i
		
		If index > -1 Then
            With tmpRem
                .sSource = "Compare"
                .sRemedy = l_aRSSymp(index).strRubric
                .nFirst = l_aRSSymp(index).iNumRem
                .nLast = l_aRSSymp(index).lCrossRef
                .nItemCtr = index
                .ShowDialog(Me)
            End With
		End If
        tmpRem.Dispose()
ExitHere:
        Exit Sub
		
ErrHandler: 
		' On error 400 the dialog is shown modeless instead.
		If Err().Number = 400 Then
            tmpRem.Show()
            Resume ExitHere
		End If
        MsgBox(Err().Number & ": " & Err().Description, MsgBoxStyle.OkOnly, "Vision")
		Resume ExitHere
	End Sub
	
	Private Sub MnuFindMM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFindMM.Click
        Call FindMM()
	End Sub
	
	''' <summary>
	''' Searches the materia medica for the first selected rubric. "Mind, fear (see anxiety)" is cut
	''' before "(see" to "Mind, fear " with its trailing space, because InStr is 1-based.
	''' </summary>
	Private Sub FindMM()
		Dim i As Integer
        Dim sTxt As String = ""

        For i = 0 To l_aRSSymp.GetUpperBound(0)
            If aBnRubRSSelect(i) Then 'item has been selected
                sTxt = (l_RSItem(i).Chapter) & ", " & (l_aRSSymp(i).strRubric)
                If InStr(1, sTxt, "(see", CompareMethod.Text) > 0 Then sTxt = sTxt.Substring(0, InStr(1, sTxt, "(see", CompareMethod.Text) - 1)
                ' On a hit this form minimises, its owner closes and the search form takes focus;
                ' otherwise focus returns here.
                If fDRAVIRIO.MMRepRemedySearch(sTxt, Nothing, fDRAVIRIO.Panel1.Left, 0) Then
                    Me.WindowState = FormWindowState.Minimized
                    If Not IsNothing(MyOwner) Then
                        MyOwner.Close()
                    End If
                    fDRAVIRIO.Select()
                Else
                    Me.Select()
                End If
                Exit For
            End If
        Next i
	End Sub
End Class
