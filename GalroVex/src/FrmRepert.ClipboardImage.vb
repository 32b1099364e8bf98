' Builds a bitmap of the chart for the clipboard slot clipindex: a title and the combo box
' heading, vertical column names from row 0 of repsort, two rows of per-column numbers (Val0 and
' Val2 of assort), the rubric list down the left, and a coloured grade cell where each rubric row
' meets a column. The drawing runs in stages, each inside its own Try block, and later stages read
' positions that earlier ones leave behind. Some of these are locals such as marg, k, ht, ht1 and
' htch; others are form-level values such as fFont, nLineHt and nRemHt. The rubric stage fills
' asRepList with each row's rectangle, and the grid stage places its cells from those rectangles.
' Each stage swallows its own exceptions, so a failure leaves that part blank and the rest still
' draws. The finished bitmap is saved as BMP.bmp under sAppPath, opened, and put on the clipboard;
' in trial mode only the trial dialog is shown.
Option Compare Text
Option Strict Off
Option Explicit On

Imports GalroVex.ModLocal
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Partial Friend Class FrmRepert
    Inherits System.Windows.Forms.Form

    Private Sub CopyToCB(e As System.EventArgs)

        Dim i, j, k, htbk, htch, ht As Integer

        Dim Str, TempStr As String

        Dim tFont, ht1, ht2, fctr2 As Single

        Dim fmtStrLft As StringFormat

        If modDeclare.bIstrial Then

            My.Forms.frmTrialLimit.ShowDialog()

        Else

            Dim oXGrfx As Graphics

            Dim oBm As Bitmap

            fmtStrLft = New System.Drawing.StringFormat

            fmtStrLft.Alignment = StringAlignment.Near


            ' The form's Graphics is used only to measure text in the first pass, before the
            ' bitmap exists, so the bitmap's height can be worked out first.
            oXGrfx = CreateGraphics()

            Dim nCenWidth, fctr1, nCenHt, marg As Integer

            SetColorFont(12, False, False, False)

            ' When nCaraBlock is 0 or 1, the font height is fitted to szCaraBlock.Height + 2. The
            ' one-point step after each helper call pulls the height back toward that target from
            ' whichever side the helper left it.
            If (nCaraBlock = 0 Or nCaraBlock = 1) Then

                GrowFont(fFont, szCaraBlock.Height + 2)
                If fFont.Height > szCaraBlock.Height + 2 Then
                    fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                End If
                ShrinkFont(fFont, szCaraBlock.Height + 2)
                If fFont.Height < szCaraBlock.Height + 2 Then
                    fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                End If

            End If

            ' First pass over the rubrics, ending at the first Nothing or empty rubric, so that
            ' afterwards i holds the number of rubrics. Each string is built the same way as in
            ' the drawing stage, then measured wrapped to PicAna.Width. Only the height beyond one
            ' line is added to fctr2. For example, a rubric that wraps to two 15 px lines adds 30
            ' - 15 = 15.
            For i = 0 To ClipSymp.GetUpperBound(1)

                If IsNothing(ClipSymp(clipindex, i).strRubric) Then Exit For
                If ClipSymp(clipindex, i).strRubric.Length = 0 Then Exit For

                If bShowBkRep Then
                    Str = ClipData(clipindex, i).Book
                    If Str.Length > 0 Then Str = Str + "; "
                Else
                    Str = ""
                End If
                If bShowChapRep Then
                    Str = Str + ClipData(clipindex, i).Chapter
                    If Str.Length > 0 Then Str = Str + "; "
                End If

                Str = Str + ClipSymp(clipindex, i).strRubric

                If bnRubNum Then Str = (i + 1).ToString + " " + Str
                If bShowRemCountRep Then Str = Str + ": (" + CStr(RemCount(ClipSymp(clipindex, i))) + "); "

                fctr2 += oXGrfx.MeasureString(Str, fFont, PicAna.Width).Height - oXGrfx.MeasureString("A", fFont, PicAna.Width).Height

            Next i

            ' One extra single-line height covers the first line that the loop subtracted.
            fctr2 += oXGrfx.MeasureString("A", fFont, PicAna.Width).Height

            ' Height = half of PicAna.Height, plus one row of szCaraBlock.Height + 6 per rubric
            ' and 2.8 more rows, plus the wrap overflow and 50 px. For example, PicAna.Height 400,
            ' a block height of 16, 10 rubrics and fctr2 15 give 200 + 22 * 12.8 + 15 + 50 ≈ 547.
            oBm = New Bitmap(Me.Width, CInt(PicAna.Height / 2 + (szCaraBlock.Height + 6) * (i + 2.8) + fctr2 + 50))

            Dim oGrfxBm As Graphics = Graphics.FromImage(oBm)

            Try

                ' Fills the whole bitmap with fntCol(5), so nothing is left transparent when it is
                ' pasted elsewhere.
                oGrfxBm.FillRectangle(New System.Drawing.SolidBrush(fntCol(5)), New RectangleF(0, 0, oBm.Width, oBm.Height))

                SetColorFont(13, False, False, False)

                ' If the Papyrus font cannot be created, the empty Catch keeps the font set by
                ' SetColorFont, and the title is still drawn.
                Try
                    fFont = New Font("Papyrus", fFont.Size + 2, fFont.Style)
                Catch
                End Try

                bBr.Color = Color.Blue

                oGrfxBm.DrawString("Vision", fFont, bBr, 0, 0)

                ' nCenWidth is the width of the left rubric area; every column x position is
                ' offset by it.
                nCenWidth = PicAna.Width
                nCenHt = PicAna.Height / 2
                ' marg starts at dx and marks the vertical band above the numeric rows. The column
                ' background bars are marg - k tall, and the first numeric row is drawn at marg -
                ' nRemHt - k once nRemHt has been added to marg.
                marg = dx

                SetColorFont(13, False, False, False)

                nLineHt = fFont.Height

                fFont = Combo1.Font

                TempStr = LocGetStr(ELocGuruStringID.HardCode40_str)


                bBr.Color = Color.Black

                fFont = New Font(Combo1.Font.Name, Combo1.Font.Size + 2)

                Str = Combo1.Text + ", " + Combo2.Text + ", " + Combo3.Text + ", " + Combo4.Text

                ' The heading text starts two font heights down and may wrap within nCenWidth, up
                ' to eight lines.
                oGrfxBm.DrawString(Str, fFont, bBr, New RectangleF(0, fFont.Height * 2, nCenWidth, 2 * fFont.Height * 4), fmtStrLft)

                Try
                    ' The saved file's name, without its extension, goes directly below the
                    ' wrapped heading. The height of the heading is measured again here so that
                    ' the two never overlap.
                    If SaveFileName.Length > 0 Then
                        TempStr = Path.GetFileNameWithoutExtension(SaveFileName)
                        oGrfxBm.DrawString(TempStr, fFont, bBr, 0, fFont.Height * 2 + oGrfxBm.MeasureString(Str, fFont, nCenWidth).Height)
                    End If
                Catch
                End Try


            Catch
            End Try

            Dim strngfmtCENTER As New StringFormat

            Try

                SetColorFont(13, False, False, False)

                Dim tFt As Single

                nRemHt = 0

                ' Finds the widest column name (row 0 of repsort) among the columns whose Val0 is
                ' positive. Assigning to the Integer ht truncates the measured width.
                For i = 0 To assort.GetUpperBound(0)

                    If assort(i).Val0 > 0 Then

                        ht = oGrfxBm.MeasureString(repsort(0, assort(i).Val1), fFont).Width

                        If ht > nRemHt Then
                            nRemHt = ht
                        End If

                    End If

                Next i

                ' The widest name is turned into a header allowance: 170 minus that width, capped
                ' at 70. A widest name of 120 px gives 50; a name of 60 px gives 110, which the
                ' cap reduces to 70.
                nRemHt = 170 - nRemHt

                If nRemHt > 70 Then nRemHt = 70

                If (nCaraBlock = 0 Or nCaraBlock = 1) Then

                    ' With character blocks, an allowance above the block height keeps only a
                    ' quarter of the excess, and one below it is raised to the block height + 2.
                    ' For example, a block height of 20 with nRemHt 70 gives 20 + 50 * 0.25 =
                    ' 32.5.
                    If nRemHt > szCaraBlock.Height + 2 Then
                        nRemHt = szCaraBlock.Height + (nRemHt - szCaraBlock.Height) * 0.25

                    ElseIf nRemHt < szCaraBlock.Height + 2 Then

                        nRemHt = szCaraBlock.Height + 2

                    End If

                End If

                If (nCaraBlock = 0 Or nCaraBlock = 1) Then

                    GrowFont(fFont, szCaraBlock.Height + 2)
                    If fFont.Height > szCaraBlock.Height + 2 Then
                        fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                    End If
                    ShrinkFont(fFont, szCaraBlock.Height + 2)
                    If fFont.Height < szCaraBlock.Height + 2 Then
                        fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                    End If

                End If

                nLineHt = fFont.Height

                SetColorFont(14, False, False, False)
                nFntCorrn = 0

                ' k stays 0 here, so the "- k" terms do not shift anything in this routine. i
                ' counts only the columns actually drawn, so hidden columns leave no gaps.
                k = 0
                i = -1
                htch = -1

                For j = 0 To assort.GetUpperBound(0)

                    If (assort(j).Val0 > 0) Then

                        i = i + 1

                        ' With grid lines on, a selected column gets a gradient bar 85% of nRemWid
                        ' wide and an unselected one gets an outline. With grid lines off, only
                        ' selected columns get a narrower bar, 60% wide and shortened by nRemHt.
                        If bShowRubricGridLines Then

                            If aBnRemSelect(j) Then

                                Dim myRectF As RectangleF = New RectangleF(nRemWid * (i - HScroll2.Value) + 4 + nCenWidth, 0, nRemWid * 0.85, (marg - k))
                                Dim BackBrush As New System.Drawing.Drawing2D.LinearGradientBrush(myRectF, cForeColorLeft, cForeColorRight, System.Drawing.Drawing2D.LinearGradientMode.Vertical)

                                oGrfxBm.FillRectangle(BackBrush, myRectF)

                            Else

                                oGrfxBm.DrawRectangle(New Pen(Color.Black), New Rectangle(nRemWid * (i - HScroll2.Value) + 4 + nCenWidth, 0, nRemWid * 0.85, marg - k))

                            End If


                        Else

                            If aBnRemSelect(j) Then

                                Dim myRectF As RectangleF
                                myRectF.X = nRemWid * (i - HScroll2.Value) + 4 + nCenWidth
                                myRectF.Y = 0
                                myRectF.Width = nRemWid * 0.6
                                myRectF.Height = marg - nRemHt - k
                                Dim BackBrush As New System.Drawing.Drawing2D.LinearGradientBrush(myRectF, cForeColorLeft, cForeColorRight, System.Drawing.Drawing2D.LinearGradientMode.Vertical)

                                oGrfxBm.FillRectangle(BackBrush, myRectF)

                            End If

                        End If

                        ' Stops once a column would start beyond the right edge of the bitmap past
                        ' the rubric area.
                        If nRemWid * (i - HScroll2.Value) > oBm.Width - nCenWidth Then Exit For

                    End If

                Next j

                ' Rotating by 270 degrees makes the names that follow draw bottom-to-top. The
                ' translate is applied in the rotated space, so its -marg moves the text origin
                ' down to the header band, whose bottom is now marg + nRemHt.
                oGrfxBm.RotateTransform(270)

                marg = marg + nRemHt

                oGrfxBm.TranslateTransform(-marg, 5)

                If (nCaraBlock = 0 Or nCaraBlock = 1) Then

                    GrowFont(fFont, szCaraBlock.Width + 2)
                    If fFont.Height > szCaraBlock.Width + 2 Then
                        fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                    End If
                    ShrinkFont(fFont, szCaraBlock.Width + 2)
                    If fFont.Height < szCaraBlock.Width + 2 Then
                        fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                    End If

                End If

                ' This loop does not reset nRemHt, so the value from the earlier stage acts as a
                ' floor for the widest name measured in the rotated font. Mod 100 then wraps it: a
                ' result of 130 becomes 30.
                For i = 0 To assort.GetUpperBound(0)

                    If assort(i).Val0 > 0 Then

                        htch = oGrfxBm.MeasureString(repsort(0, assort(i).Val1), fFont).Width

                        If htch > nRemHt Then
                            nRemHt = htch
                        End If

                    End If
                Next i

                nRemHt = nRemHt Mod 100

                ' Shifting the names by a third of the font height, negatively, helps centre each
                ' name across its column.
                tFont = -fFont.Height / 3

                j = -1

                For i = 0 To assort.GetUpperBound(0)

                    If (assort(i).Val0 > 0) Then

                        j = j + 1

                        bBr.Color = Color.Black

                        Str = repsort(0, assort(i).Val1).ToLower

                        ' In the rotated space, X runs along the vertical axis of the image and Y
                        ' along the horizontal one. That is why the column position is passed as
                        ' Y.
                        Dim ptStr As PointF = New PointF(nRemHt - k, nRemWid * (j + 0.15 - HScroll2.Value) + nCenWidth + tFont)

                        ' Columns left of the scroll position (j < HScroll2.Value) are counted but
                        ' not drawn, so the columns that follow keep their positions.
                        If j > HScroll2.Value - 1 Then
                            oGrfxBm.DrawString(Str, fFont, bBr, ptStr, strngfmtCENTER)
                        End If


                        If nRemWid * (j - HScroll2.Value) > oBm.Width - nCenWidth Then Exit For

                    End If

                Next i

                oGrfxBm.ResetTransform()

                'Draw numerical blocks

                fFont = Combo1.Font
                ht1 = fFont.Height

                SetColorFont(21, False, False, False)

                ' ht1, the row height for the numeric blocks, is never smaller than the line
                ' height just fitted for the column names.
                If ht1 < nLineHt Then ht1 = nLineHt

                nStyle = FontStyle.Regular

                ' The style is rebuilt from the flags of the current font so that the resizing
                ' steps below keep bold, italic and underline.
                If fFont.Bold Then nStyle = nStyle + FontStyle.Bold
                If fFont.Italic Then nStyle = nStyle + FontStyle.Italic
                If fFont.Underline Then nStyle = nStyle + FontStyle.Underline

                fFont = New Font(fFont, nStyle)

                tFt = fFont.Size

                ' Grows the font until it fills the block height nFntCorrn / 2 + ht1 * 0.9. If a
                ' size increase does not change Size, the loop exits, so it cannot spin forever.
                While fFont.Height < nFntCorrn / 2 + ht1 * 0.9

                    fFont = New Font(fFont.Name, fFont.Size + 1.0!, nStyle)

                    If tFt = fFont.Size Then Exit While

                    tFt = fFont.Size

                End While

                ' One shared font is shrunk until every Val0 and Val2 value, with 10% padding,
                ' fits in 70% of a column. The shrinking stops below 5 points. The widest number
                ' therefore sets the size for all columns.
                For i = 0 To assort.GetUpperBound(0)

                    Str = CStr(assort(i).Val0)

                    ht2 = oGrfxBm.MeasureString(Str, fFont).Width * 1.1

                    If ht2 > nRemWid * 0.7 Then
                        fFont = New Font(fFont.Name, fFont.Size, fFont.Style)

                        While ht2 > nRemWid * 0.7
                            fFont = New Font(fFont.Name, fFont.Size - 1.0!, fFont.Style)
                            ht2 = oGrfxBm.MeasureString(Str, fFont).Width * 1.1
                            If fFont.Size < 5 Then Exit While
                        End While
                    End If


                    Str = CStr(assort(i).Val2)
                    ht2 = oGrfxBm.MeasureString(Str, fFont).Width * 1.1

                    If ht2 > nRemWid * 0.7 Then

                        fFont = New Font(fFont.Name, fFont.Size, fFont.Style)

                        While ht2 > nRemWid * 0.7
                            fFont = New Font(fFont.Name, fFont.Size - 1.0!, fFont.Style)
                            ht2 = oGrfxBm.MeasureString(Str, fFont).Width * 1.1
                            If fFont.Size < 5 Then Exit While
                        End While

                    End If


                Next i

                ' Steps down one size if the grown font ended up taller than the block.
                If fFont.Height > nFntCorrn / 2 + ht1 * 0.9 Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                j = -1

                strngfmtCENTER.Alignment = StringAlignment.Center
                strngfmtCENTER.LineAlignment = StringAlignment.Center

                ' This pass uses Val0 <> 0, while the earlier passes used Val0 > 0. For each such
                ' column it draws two stacked blocks: Val0 at marg - nRemHt - k and Val2 one line
                ' lower. htch and ht record the vertical centres of the two rows, and the row
                ' labels are placed at those heights.
                For i = 0 To assort.GetUpperBound(0)

                    If (assort(i).Val0 <> 0) Then

                        j = j + 1

                        bBr.Color = fntCol(11)
                        Dim RectF As New RectangleF
                        RectF.X = nRemWid * ((j - HScroll2.Value) + 0.07) + 5 + nCenWidth
                        RectF.Y = marg - nRemHt - k
                        RectF.Height = nFntCorrn / 2 + ht1 * 0.9
                        RectF.Width = nRemWid * 0.7
                        htch = RectF.Y + (RectF.Height - Combo1.Font.Height) / 2
                        ' Blocks are drawn only for columns at or right of the scroll position,
                        ' though j still advances for the hidden ones.
                        If j > HScroll2.Value - 1 Then DrawBlocks(oGrfxBm, bBr, RectF, 0)

                        bBr.Color = fntStd(13).Colour
                        Str = CStr(assort(i).Val0)
                        ResizeRectF(oGrfxBm, fFont, Str, RectF)
                        If j > HScroll2.Value - 1 Then oGrfxBm.DrawString(Str, fFont, bBr, RectF, strngfmtCENTER)

                        bBr.Color = fntCol(12)

                        RectF.X = nRemWid * ((j - HScroll2.Value) + 0.07) + 5 + nCenWidth
                        RectF.Y = marg - nRemHt + nLineHt - k
                        RectF.Height = nFntCorrn / 2 + ht1 * 0.9
                        RectF.Width = nRemWid * 0.7
                        ht = RectF.Y + (RectF.Height - Combo1.Font.Height) / 2

                        If j > HScroll2.Value - 1 Then DrawBlocks(oGrfxBm, bBr, RectF, 0)

                        bBr.Color = fntStd(13).Colour
                        Str = CStr(assort(i).Val2)
                        ResizeRectF(oGrfxBm, fFont, Str, RectF)
                        If j > HScroll2.Value - 1 Then oGrfxBm.DrawString(Str, fFont, bBr, RectF, strngfmtCENTER)

                        ' Exits once the middle of a column would pass the right edge of the
                        ' bitmap.
                        If nRemWid * (j + 0.5 - HScroll2.Value) > oBm.Width - nCenWidth Then Exit For

                    End If

                Next i

                TempStr = LocGetStr(ELocGuruStringID.HardCode40_str)

                bBr.Color = Color.Black

                fFont = Combo1.Font

                ' The row label is right-aligned so that it ends 10 px before the rubric area's
                ' right edge, level with the first numeric row.
                oGrfxBm.DrawString(TempStr, fFont, bBr, nCenWidth - oGrfxBm.MeasureString(TempStr, fFont).Width - 10, htch)


                ' The second row's label depends on nRepCombo1, with 0 and 5 sharing one string.
                ' For any other value, TempStr keeps the first label's text.
                Select Case nRepCombo1

                    Case 0, 5:
                        TempStr = LocGetStr(ELocGuruStringID.HardCode55_str)
                    Case 1:
                        TempStr = LocGetStr(ELocGuruStringID.HardCode56_str)
                    Case 2:
                        TempStr = LocGetStr(ELocGuruStringID.HardCode57_str)
                    Case 3:
                        TempStr = LocGetStr(ELocGuruStringID.HardCode58_str)
                    Case 4:
                        TempStr = LocGetStr(ELocGuruStringID.HardCode59_str)
                End Select


                oGrfxBm.DrawString(TempStr, fFont, bBr, nCenWidth - oGrfxBm.MeasureString(TempStr, fFont).Width - 10, ht)

            Catch
            Finally

            End Try

            Dim CSymbol(7) As Color
            Dim k1, i1 As Integer

            Try

                ' Clear the old list
                ReDim asRepList(asRepXRefData.GetUpperBound(0))

                i1 = -1

                SetColorFont(12, False, False, False)

                If (nCaraBlock = 0 Or nCaraBlock = 1) Then

                    GrowFont(fFont, szCaraBlock.Height + 2)
                    If fFont.Height > szCaraBlock.Height + 2 Then
                        fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                    End If
                    ShrinkFont(fFont, szCaraBlock.Height + 2)
                    If fFont.Height < szCaraBlock.Height + 2 Then
                        fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                    End If

                End If

                nLineHt = fFont.Height

                k = 0

                ' Light blue highlight used for selected rubrics; the grid stage later overwrites
                ' it with fntCol(5).
                CSymbol(0) = Color.FromArgb(127, 223, 255)

                Dim fcolor As Color = Color.Black

                j = -1

                If nCenHt < marg + nRemHt - 5 Then nCenHt = marg + nRemHt - 5

                ' Replaces the value set just above: the rubric list starts half a row below the
                ' second label position, plus 4 px. For example, ht 150 and ht1 20 give 164.
                nCenHt = ht + ht1 / 2 + 4

                For i = 0 To ClipSymp.GetUpperBound(1)

                    bBr.Color = fntStd(12).Colour

                    If ClipSymp(clipindex, i).strRubric <> Nothing Then

                        If ClipSymp(clipindex, i).strRubric.Length > 0 Then


                            j = j + 1

                            ' Only rows whose top falls between one line above the bitmap and its
                            ' bottom are drawn and recorded in asRepList.
                            If nLineHt * j - k + nCenHt >= -nLineHt And nLineHt * j - k + nCenHt <= oBm.Height Then

                                If bShowBkRep Then
                                    Str = ClipData(clipindex, i).Book
                                    If Str.Length > 0 Then Str = Str + "; "
                                Else
                                    Str = ""
                                End If
                                If bShowChapRep Then
                                    Str = Str + ClipData(clipindex, i).Chapter
                                    If Str.Length > 0 Then Str = Str + "; "
                                End If

                                ' Anything from "(see" onward is left out of the displayed text.
                                k1 = ClipSymp(clipindex, i).strRubric.IndexOf("(see")

                                If k1 > -1 Then
                                    Str = Str + ClipSymp(clipindex, i).strRubric.Substring(0, k1)
                                Else
                                    Str = Str + ClipSymp(clipindex, i).strRubric
                                End If

                                If bnRubNum Then Str = (i + 1).ToString + " " + Str
                                If bShowRemCountRep Then Str = Str + ": (" + CStr(RemCount(ClipSymp(clipindex, i))) + "); "


                                If bShowRubricGridLines Then

                                    ' Selection flags exist only up to the bounds of aBnRubSelect.
                                    ' Rows past them are treated as unselected: they get the
                                    ' outline in grid mode and no fill otherwise.
                                    If i <= aBnRubSelect.GetUpperBound(0) Then

                                        If aBnRubSelect(i) Then

                                            bBr.Color = CSymbol(0)
                                            oGrfxBm.DrawRectangle(New Pen(CSymbol(0)), New Rectangle(0, nLineHt * (j + 0.05) - k + nCenHt, nCenWidth, nLineHt * 0.85))
                                            bBr.Color = fcolor

                                            Dim myRectF As RectangleF = New RectangleF(0, nLineHt * (j + 0.05) - k + nCenHt, nCenWidth, nLineHt * 0.85)
                                            Dim BackBrush As New System.Drawing.Drawing2D.LinearGradientBrush(myRectF, cForeColorLeft, cForeColorRight, System.Drawing.Drawing2D.LinearGradientMode.Vertical)

                                            oGrfxBm.FillRectangle(BackBrush, myRectF)

                                        Else
                                            oGrfxBm.DrawRectangle(New Pen(fcolor), New Rectangle(-1, nLineHt * (j + 0.05) - k + nCenHt, nCenWidth, nLineHt * 0.85))
                                        End If

                                    Else
                                        oGrfxBm.DrawRectangle(New Pen(CSymbol(0)), New Rectangle(-1, nLineHt * (j + 0.05) - k + nCenHt, nCenWidth, nLineHt * 0.85))
                                    End If

                                Else

                                    If i <= aBnRubSelect.GetUpperBound(0) Then

                                        If aBnRubSelect(i) Then

                                            Dim myRectF As RectangleF

                                            myRectF.X = 0
                                            myRectF.Y = nLineHt * (j + 0.05) - k + nCenHt
                                            myRectF.Width = nCenWidth
                                            myRectF.Height = nLineHt * 0.85

                                            bBr.Color = CSymbol(0)
                                            oGrfxBm.FillRectangle(bBr, myRectF)
                                            bBr.Color = Color.Black

                                        End If

                                    End If

                                End If

                                Dim myRectF1 As RectangleF

                                myRectF1.X = 0
                                myRectF1.Y = nLineHt * (j + 0.05) - k + nCenHt
                                myRectF1.Width = nCenWidth
                                myRectF1.Height = nLineHt * 0.85

                                ' The rectangle is replaced by the measured wrapped size, so its
                                ' Height is the true drawn height of this rubric.
                                myRectF1.Size = oGrfxBm.MeasureString(Str, fFont, myRectF1.Width)

                                oGrfxBm.DrawString(Str, fFont, bBr, myRectF1, fmtStrLft)

                                ' Extra lines from wrapping push every later row down. For
                                ' example, a 36 px two-line rubric with nLineHt 18 adds 18 to
                                ' nCenHt.
                                nCenHt = nCenHt + (myRectF1.Height - nLineHt)

                                i1 = i1 + 1
                                TempStr = ClipSymp(clipindex, i).strRubric

                                ' The stored name is cut at the first "(", which is stricter than
                                ' the "(see" cut used for display.
                                k1 = TempStr.IndexOf("(")

                                If k1 > -1 Then TempStr = TempStr.Substring(0, k1)


                                asRepList(i1).sName = TempStr
                                asRepList(i1).nIndex = i

                                With asRepList(i1).rPosn
                                    ' The stored X is the text width less HsbSymp.Value, and the
                                    ' stored Width is a row height, not the text width.
                                    .X = oGrfxBm.MeasureString(Str, fFont).Width - HsbSymp.Value
                                    .Y = myRectF1.Top
                                    .Height = myRectF1.Height
                                    .Width = CInt(nLineHt * 0.85)
                                End With


                                ' ht1 tracks the lowest row bottom and later sets the picture box
                                ' height.
                                If ht1 < myRectF1.Bottom Then ht1 = myRectF1.Bottom

                            End If

                        End If

                    End If

                Next i

            Catch

            End Try

            Dim pnts(3), pntl, pntr, pntb As Point

            Try

                Dim origAdj As Single

                SetColorFont(13, False, False, False)

                ' With no column width yet, the width becomes 2.2 font heights. With character
                ' blocks, both branches set it to szCaraBlock.Width + 2.
                If (nRemWid = 0) Then
                    nRemWid = fFont.Height * 2.2
                    If (nCaraBlock = 0 Or nCaraBlock = 1) Then
                        If nRemWid > szCaraBlock.Width + 2 Then

                            nRemWid = szCaraBlock.Width + 2

                        ElseIf nRemWid < szCaraBlock.Width + 2 Then

                            nRemWid = szCaraBlock.Width + 2

                        End If
                    End If
                End If

                ' Finds the largest value and the total of the values chosen by nRepCombo2. Modes
                ' 0 and 2 use Val0; modes 1 and 3 use Val2; other modes add nothing.
                If nRepCombo4 > 0 Then
                    For i = 0 To assort.GetUpperBound(0)
                        If (nRepCombo2 = 0 Or nRepCombo2 = 2) Then
                            If assort(i).Val0 > marg Then marg = assort(i).Val0
                            htbk = htbk + assort(i).Val0
                        ElseIf nRepCombo2 = 1 Then
                            If assort(i).Val2 > marg Then marg = assort(i).Val2
                            htbk = htbk + assort(i).Val2
                        ElseIf nRepCombo2 = 3 Then
                            If assort(i).Val2 > marg Then marg = assort(i).Val2
                            htbk = htbk + assort(i).Val2
                        End If
                    Next i

                End If

                i = 0

                ' Grade palette: CSymbol(n) = fntCol(n + 5) for n = 0 to 7, replacing the
                ' highlight colour set earlier.
                Do
                    CSymbol(i) = fntCol(i + 5)
                    i = i + 1
                Loop While i <= 7

                origAdj = (fntStd(12).Size + fntStd(14).Size) / 2

                SetColorFont(12, False, False, False)

                If (nCaraBlock = 0 Or nCaraBlock = 1) Then

                    GrowFont(fFont, szCaraBlock.Height + 2)
                    If fFont.Height > szCaraBlock.Height + 2 Then
                        fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                    End If
                    ShrinkFont(fFont, szCaraBlock.Height + 2)
                    If fFont.Height < szCaraBlock.Height + 2 Then
                        fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                    End If

                End If

                ht2 = fFont.Height

                nLineHt = fFont.Height

                If ht2 < nLineHt Then ht2 = nLineHt

                k = 0
                i = HScroll2.Value

                SetColorFont(20, False, False, False)


                nStyle = FontStyle.Regular

                If fFont.Bold Then nStyle = nStyle + FontStyle.Bold
                If fFont.Italic Then nStyle = nStyle + FontStyle.Italic
                If fFont.Underline Then nStyle = nStyle + FontStyle.Underline

                fFont = New Font(fFont, nStyle)

                tFont = fFont.Size

                ' Same grow-to-fit loop as for the numeric rows, targeting nFntCorrn / 2 + ht2 *
                ' 0.9, with the same guard when a size increase does not change Size.
                While fFont.Height < nFntCorrn / 2 + ht2 * 0.9

                    fFont = New Font(fFont.Name, fFont.Size + 1.0!, nStyle)

                    If tFont = fFont.Size Then Exit While


                    tFont = fFont.Size

                End While

                If fFont.Height > nFntCorrn / 2 + ht2 * 0.9 Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)

                strngfmtCENTER.Alignment = StringAlignment.Center
                strngfmtCENTER.LineAlignment = StringAlignment.Center

                ' Here the column position uses the raw assort index, and columns are skipped
                ' while their left edge is not yet past x = 0, that is, while they are scrolled
                ' off to the left.
                For i = 0 To assort.GetUpperBound(0)

                    If (nRemWid * (i - HScroll2.Value) + 4) > (oBm.Width - nCenWidth) Then
                        Exit For
                    End If

                    If (nRemWid * (i - HScroll2.Value) + 4) > 0 Then

                        k1 = 0

                        If assort(i).Val0 > 0 Then

                            ' Row 0 of repsort holds the column names, and row j holds the grades
                            ' for rubric j - 1. k1 counts non-empty rubrics in the same order as
                            ' the rubric stage, so asRepList(k1 - 1) gives that rubric's row
                            ' rectangle.
                            For j = 1 To repsort.GetUpperBound(0)

                                If Len(ClipSymp(clipindex, j - 1).strRubric) > 0 Then


                                    k1 = k1 + 1

                                    If asRepList(k1 - 1).rPosn.Top - nLineHt - k >= oBm.Height Then Exit For


                                    If asRepList(k1 - 1).rPosn.Top - k >= 0 Then

                                        Str = repsort(j, assort(i).Val1)

                                        ' The grade picks its colour from CSymbol. For example,
                                        ' "3" uses CSymbol(3), which is fntCol(8). Values above 7,
                                        ' and text that Val reads as 0, including an empty string,
                                        ' use CSymbol(0).
                                        If (Val(Str)) <= 7 Then

                                            bBr.Color = CSymbol(Val(Str))

                                        Else

                                            bBr.Color = CSymbol(0)

                                        End If

                                        Dim myRectF As RectangleF

                                        myRectF.X = nRemWid * ((i - HScroll2.Value) + 0.07) + 4 + nCenWidth
                                        myRectF.Y = asRepList(k1 - 1).rPosn.Top - nLineHt * 0.05 - k

                                        myRectF.Height = nLineHt * -0.2 + ht2
                                        myRectF.Width = nRemWid * 0.7

                                        DrawBlocks(oGrfxBm, bBr, myRectF, 0)

                                        ' The number itself is drawn only for a positive grade,
                                        ' shifted down 1 px inside the cell.
                                        If Val(repsort(j, assort(i).Val1)) > 0 Then

                                            bBr.Color = fntStd(13).Colour
                                            myRectF.Y = myRectF.Y + 1

                                            oGrfxBm.DrawString(repsort(j, assort(i).Val1), fFont, bBr, myRectF, strngfmtCENTER)

                                        End If

                                        If nRemWid * (i - HScroll2.Value) > oBm.Width - nCenWidth Then Exit For
                                    End If

                                End If

                            Next j

                        End If

                    End If

                Next i

            Catch ex As Exception
            Finally

            End Try

            Dim myGrssPic As New PictureBox

            Try

                ' The picture box is at least as tall as the bitmap, or as tall as the lowest
                ' rubric row if that is further down.
                If ht1 < oBm.Height Then ht1 = oBm.Height

                myGrssPic.SetBounds(0, 0, oBm.Width, ht1)
                myGrssPic.Image = oBm
                ' Through a stream, whose path MONO_IOMAP maps as it maps File.Exists's below.
                Using fs As FileStream = File.Create(sAppPath & "BMP.bmp")
                    myGrssPic.Image.Save(fs, ImageFormat.Bmp)
                End Using

                ' Opens the saved image. If that fails with a Win32Exception, such as when nothing
                ' can open the file, the message also says where the output was saved.
                If IO.File.Exists(sAppPath & "BMP.bmp") Then Process.Start(sAppPath & "BMP.bmp")

            Catch ex As System.ComponentModel.Win32Exception
                MessageBox.Show(ex.Message & vbCrLf & GetLocalString("The output has been saved as") & " " & sAppPath & "BMP.bmp.")
            Finally
                myGrssPic.Dispose()
            End Try

            Try
                ' Clears the clipboard before the bitmap is set. The True argument keeps the data
                ' available after the application exits.
                Clipboard.SetDataObject(Nothing, True)
            Catch
            End Try

            Try

                Clipboard.SetDataObject(oBm, True)

            Catch
            End Try

        End If

    End Sub

End Class
