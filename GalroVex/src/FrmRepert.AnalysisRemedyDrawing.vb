' Paints two side-by-side panels of a report form: PicAna, which holds row titles and the labels
' for four combo boxes, and PicRem, which holds one column per graded remedy, with its rotated
' name, optional index number and stacked value blocks. DrawRem sets the layout state that DrawAna
' reads: nRemHt, nFntCorrn and nRemWid. It also resizes both panels to one shared height, so
' DrawAna's title rows line up with DrawRem's block rows. Both methods share fFont, nStyle and the
' brush bBr. Any exception ends the paint silently.
Option Compare Text
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.math
Imports System.Runtime.InteropServices

Partial Friend Class FrmRepert
    Inherits System.Windows.Forms.Form

#Region "GLOBAL VARIABLE DECLARATIONS"
    ' Analysis and remedies
#End Region

#Region "ANALYSIS"
    Public Sub DrawAna(ByRef Index As Short, ByVal e As PaintEventArgs, ByRef repsort(,) As String, ByRef pfrm As Form)
        'DrawAna() Draw the analysis column -------------------------------------------
        Dim nLen As Integer
        Dim X As Single
        Dim sLDraw As String
        Try
            ' The font fitting below runs only for block modes 0 and 1. Each sizing call is
            ' followed by a one-point size correction, so fFont's line height ends near
            ' szCaraBlock.Height + 2, which is the same target DrawRem uses for its block rows.
            PicAna.BackColor = fntCol(5) 'Colour background
            Call SetColorFont(13, False, False, False)
            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                GrowFont(fFont, szCaraBlock.Height + 2)
                If (fFont.Height > (szCaraBlock.Height + 2)) Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                ShrinkFont(fFont, szCaraBlock.Height + 2)
                If (fFont.Height < (szCaraBlock.Height + 2)) Then fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                ChangePolFont(fFont)
            End If
            ' nLHt is the height of the style-13 font after fitting, and it is captured before
            ' fFont is switched to Combo1.Font. DrawRem sets nLineHt from the same fit, so each
            ' title below moves down by one block row.
            Dim nLHt As Single = fFont.Height
            Call SetColorFont(12, False, False, False)
            fFont = Combo1.Font
            sLDraw = LocGetStr(ELocGuruStringID.HardCode40_str)
            ' The title is right-aligned with a 10 px margin. Its Y, dx - nRemHt + nFntCorrn, is
            ' the Y that DrawRem uses for its first value block, give or take DrawRem's +1. For
            ' example, with dx 200, nRemHt 50 and nFntCorrn 0, the title sits at 150.
            e.Graphics.DrawString(sLDraw, fFont, bBr, PicAna.Width - e.Graphics.MeasureString(sLDraw, fFont).Width - 10, dx - nRemHt + nFntCorrn)
            Dim nT As Single = dx - nRemHt + nFntCorrn
            If bShowGradeTotal Then 'Grade total selected values restricted to tablet 15,23,24
                ' Values 0 and 5 share a caption. Any other value leaves sLDraw holding the first
                ' title, so that text is drawn again one row lower.
                Select Case nRepCombo1
                    Case 0, 5
                        sLDraw = LocGetStr(ELocGuruStringID.HardCode55_str)
                    Case 1
                        sLDraw = LocGetStr(ELocGuruStringID.HardCode56_str)
                    Case 2
                        sLDraw = LocGetStr(ELocGuruStringID.HardCode57_str)
                    Case 3
                        sLDraw = LocGetStr(ELocGuruStringID.HardCode58_str)
                    Case 4
                        sLDraw = LocGetStr(ELocGuruStringID.HardCode59_str)
                End Select
                nT = nT + nLHt
                e.Graphics.DrawString(sLDraw, fFont, bBr, PicAna.Width - e.Graphics.MeasureString(sLDraw, fFont).Width - 10, nT)
            End If
            ' The optional titles stack in the same order DrawRem stacks its optional blocks:
            ' grade total, then difference, then kingdom. Each one is placed only if its row is
            ' shown.
            If bBgHShow Then 'GetWindow Column difference title
                sLDraw = GetLocalString("Difference")
                nT = nT + nLHt
                e.Graphics.DrawString(sLDraw, fFont, bBr, PicAna.Width - e.Graphics.MeasureString(sLDraw, fFont).Width - 10, nT)
            End If
            If bShowKingCol Then 'GetWindow Column classification title
                sLDraw = GetLocalString("Kingdom")
                nT = nT + nLHt
                e.Graphics.DrawString(sLDraw, fFont, bBr, PicAna.Width - e.Graphics.MeasureString(sLDraw, fFont).Width - 10, nT)
            End If
            ' Only X and Y are applied, so the combos keep their own size. They are right-aligned
            ' to the panel edge and stacked 21 px apart, at Y 0, 21, 42 and 63.
            nLen = PicAna.Width - Combo1.Width
            Call Combo1.SetBounds(nLen, 0, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
            Call Combo2.SetBounds(nLen, 21, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
            Call Combo3.SetBounds(nLen, 42, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
            Call Combo4.SetBounds(nLen, 63, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
            ' The labels start at X 5 and must end before the combos begin, so Combo1.Left is the
            ' widest a label may be.
            X = Combo1.Left 'Max length of displayed text to match cbo1
            Dim sText As String
            Dim i As Integer
            sText = LocGetStr(ELocGuruStringID.HardCode41_str)
            nLen = Len(sText)
            ' This keeps the longest prefix that fits within X. For example, if a 10-character
            ' label measures 120 px and X is 100, the loop tries lengths 10, 9, 8 and so on, and
            ' stops at the first one that measures no more than 100. If no prefix fits, the full
            ' text stays. An empty string skips the loop.
            For i = nLen To 1 Step -1
                If e.Graphics.MeasureString(Mid(sText, 1, i), fFont).Width <= X Then
                    sText = Mid(sText, 1, i)
                    Exit For
                End If
            Next i
            ' Each label is drawn 3 px below its combo's top so its text sits level with the
            ' combo's text. The same truncation repeats for the other three combos.
            e.Graphics.DrawString(sText, fFont, bBr, 5, 3 + Combo1.Top)
            sText = LocGetStr(ELocGuruStringID.HardCode42_str)
            nLen = Len(sText)
            For i = nLen To 1 Step -1
                If e.Graphics.MeasureString(Mid(sText, 1, i), fFont).Width <= X Then
                    sText = Mid(sText, 1, i)
                    Exit For
                End If
            Next
            e.Graphics.DrawString(sText, fFont, bBr, 5, 3 + Combo2.Top)
            sText = LocGetStr(ELocGuruStringID.HardCode43_str)
            nLen = Len(sText)
            For i = nLen To 1 Step -1
                If e.Graphics.MeasureString(Mid(sText, 1, i), fFont).Width <= X Then
                    sText = Mid(sText, 1, i)
                    Exit For
                End If
            Next
            e.Graphics.DrawString(sText, fFont, bBr, 5, 3 + Combo3.Top)
            sText = LocGetStr(ELocGuruStringID.HardCode44_str)
            nLen = Len(sText)
            For i = nLen To 1 Step -1
                If e.Graphics.MeasureString(Mid(sText, 1, i), fFont).Width <= X Then
                    sText = Mid(sText, 1, i)
                    Exit For
                End If
            Next
            e.Graphics.DrawString(sText, fFont, bBr, 5, 3 + Combo4.Top)
        Catch
        End Try
    End Sub
#End Region

#Region "REMEDIES"
    ''' <summary>
    ''' Draws PicRem in several passes. First it measures names and sets the column sizes, then it
    ''' paints the gradient columns and draws the names rotated. Next it picks one shared value font
    ''' and draws the value blocks for each row. Finally it sets the height of both panels.
    ''' </summary>
    Public Sub DrawRem(ByRef Index As Short, ByVal e As PaintEventArgs, ByRef assort() As ArraySorter, ByRef repsort(,) As String)
        Dim nRemOff, nHiddenRems, nStRem, nFv, nLen, intRowCount As Integer
        Dim ftmp As Font
        Dim nLn As Single
        Dim rct, rect1 As RectangleF
        Dim A As Single
        Dim sLDraw As String
        Dim sfCenter As New StringFormat
        Dim sfVCentre As StringFormat
        Dim ftNum As Font
        Dim n As Single
        Dim nMinRemHt As Single
        ' Total vertical budget in pixels for the name area. The longest name is subtracted from
        ' it to get nRemHt.
        Const nMaxRemWid As Short = 170 'to give 7 rems in 2 scrollbar positions 2 spare
        Try
            PicRem.BackColor = fntCol(5)
            'fill remedy background
            Call SetColorFont(14, False, False, False)
            ' kRct is rebuilt on every paint and receives the rectangle of each kingdom block
            ' drawn below.
            kRct = New List(Of RectangleF)
            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                GrowFont(fFont, szCaraBlock.Width + 2)
                If (fFont.Height > (szCaraBlock.Width + 2)) Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                ShrinkFont(fFont, szCaraBlock.Width + 2)
                If (fFont.Height < (szCaraBlock.Width + 2)) Then fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                ChangePolFont(fFont)
            End If
            'NB nRemHt deals only with width of the remedy rows, size of font not checked
            nRemHt = 0I
            nMinRemHt = 90 'minimum vertical size of remedy rows incl blocks
            ' Only rows with Val0 > 0 count here. The widest name sets nMinRemHt, which has a
            ' floor of 90, and nRemHt, which is 170 minus that width, capped at 70. For example, a
            ' widest name of 120 gives nMinRemHt 120 and nRemHt 50. A widest name of 80 gives
            ' nMinRemHt 90 and nRemHt 70, after the cap. A widest name of 200 gives nRemHt -30.
            For intRowCount = 0 To assort.GetUpperBound(0)
                If assort(intRowCount).Val0 > 0 Then 'Have a grade so count rem names up to bBgShow
                    nLen = e.Graphics.MeasureString(repsort(0, assort(intRowCount).Val1), fFont).Width
                    If nLen > nRemHt Then nRemHt = nLen
                End If
            Next
            If nRemHt > nMinRemHt Then nMinRemHt = nRemHt
            nRemHt = nMaxRemWid - nRemHt
            If nRemHt > 70 Then nRemHt = 70
            ' nRemWid is computed only when it is 0, so it keeps its value across paints. In block
            ' modes 0 and 1, the two tests together force it to exactly szCaraBlock.Width + 2.
            ' Otherwise it is 2.2 times the font height.
            If nRemWid = 0 Then
                nRemWid = fFont.Height * 2.2
                If nCaraBlock = 0 Or nCaraBlock = 1 Then
                    If nRemWid > (szCaraBlock.Width + 2) Then nRemWid = (szCaraBlock.Width + 2)
                    If nRemWid < (szCaraBlock.Width + 2) Then nRemWid = (szCaraBlock.Width + 2)
                End If
            End If 'set width of physical area horizontally
            Call SetColorFont(13, False, False, False)
            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                GrowFont(fFont, szCaraBlock.Height + 2)
                If (fFont.Height > (szCaraBlock.Height + 2)) Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                ShrinkFont(fFont, szCaraBlock.Height + 2)
                If (fFont.Height < (szCaraBlock.Height + 2)) Then fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                ChangePolFont(fFont)
            End If
            ' nLineHt, the step between block rows, comes from the style-13 font fitted to the
            ' block height, which is the same fit DrawAna uses.
            nLineHt = fFont.Height
            Call SetColorFont(14, False, False, False)
            nFntCorrn = 0
            nRemOff = 0
            ' The scrollbar value is the index of the first graded remedy shown. Columns before it
            ' get negative X and fall left of the panel.
            nStRem = HScroll2.Value
            nHiddenRems = -1
            ' nHiddenRems counts graded rows only, so column positions ignore ungraded rows. A
            ' gradient column is painted only where aBnRemSelect is set for that row. The loop
            ' stops once a column's left edge passes the panel width.
            For intRowCount = 0 To assort.GetUpperBound(0)
                If assort(intRowCount).Val0 > 0 Then 'Have a grade so count rem names up to bBgShow
                    nHiddenRems = nHiddenRems + 1
                    If aBnRemSelect(intRowCount) Then
                        rct.X = (nRemWid * (nHiddenRems - nStRem)) + 4   'spacing between rects
                        rct.Y = 0
                        rct.Width = nRemWid * 0.9
                        rct.Height = nMinRemHt + 66
                        Using lgbrush As New Drawing2D.LinearGradientBrush(rct, cForeColorLeft, cForeColorRight, Drawing2D.LinearGradientMode.Vertical)
                            e.Graphics.FillRectangle(lgbrush, rct) ' outline each for a spacing minus the outline
                        End Using
                    End If
                    If nRemWid * (nHiddenRems - nStRem) > PicRem.Width Then Exit For
                End If
            Next
            ' After a 270-degree rotation, the drawing X runs up the screen (screen Y equals minus
            ' X) and the drawing Y runs across (screen X equals Y). The translation that follows
            ' is applied in the rotated space.
            e.Graphics.RotateTransform(270) ' base text on vertical (not current one)
            If bNumbered Then ' allow for number plusone space
                e.Graphics.TranslateTransform(-140, 5) 'move rotate start point translate negative
            Else
                e.Graphics.TranslateTransform(-160, 5)
            End If
            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                GrowFont(fFont, szCaraBlock.Width + 2)
                If (fFont.Height > (szCaraBlock.Width + 2)) Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                ShrinkFont(fFont, szCaraBlock.Width + 2)
                If (fFont.Height < (szCaraBlock.Width + 2)) Then fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                ChangePolFont(fFont)
            End If
            ' A offsets each name within its column by the width left over after one line of text.
            A = szCaraBlock.Width - fFont.Height
            nHiddenRems = -1
            For intRowCount = 0 To assort.GetUpperBound(0)
                If assort(intRowCount).Val0 > 0 Then 'Have a grade so count rem names up to bBgShow
                    nHiddenRems = nHiddenRems + 1
                    sLDraw = repsort(0, assort(intRowCount).Val1).ToLower
                    ' The X of this point sets the screen height where the text starts. For
                    ' example, with nRemHt 50 and numbering on, X is 50 - 140 = -90, so the name
                    ' starts 90 px down and reads upward. sfCenter still has its default alignment
                    ' at this point, because its centring is set only later.
                    Dim stF As New PointF(nRemHt - nRemOff, (nRemWid * ((nHiddenRems + 0) - nStRem)) + A) 'start point for first and then each successive additional name
                    e.Graphics.DrawString(sLDraw, fFont, bBr, stF, sfCenter)
                    If nRemWid * (nHiddenRems - nStRem) > PicRem.Width Then Exit For
                End If
            Next
            e.Graphics.ResetTransform() 'Set the transform back to identity.
            fFont = Combo1.Font
            Call SetColorFont(13, False, False, False)
            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                GrowFont(fFont, szCaraBlock.Height + 2)
                If (fFont.Height > (szCaraBlock.Height + 2)) Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
                ShrinkFont(fFont, szCaraBlock.Height + 2)
                If (fFont.Height < (szCaraBlock.Height + 2)) Then fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
                ChangePolFont(fFont)
            End If
            ' nLn is the larger of the fitted font's height and nLineHt. nFntCorrn was zeroed
            ' above, so the size target here is 0.9 × nLn.
            nLn = fFont.Height
            If nLn < nLineHt Then nLn = nLineHt
            ' nStyle is rebuilt from the current font's flags so that the later resizes keep bold,
            ' italic and underline.
            nStyle = FontStyle.Regular : If fFont.Bold Then nStyle += FontStyle.Bold
            If fFont.Italic Then nStyle += FontStyle.Italic
            If fFont.Underline Then nStyle += FontStyle.Underline
            fFont = New Font(fFont, nStyle)
            Call GrowFont(fFont, (nFntCorrn / 2) + (nLn * 0.9))
            If fFont.Height > (nFntCorrn / 2) + (nLn * 0.9) Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
            rct.Width = nRemWid * 0.7
            Dim nWidth As Single
            ftmp = fFont
            ' ftmp is a separate copy of fFont, so shrinking and disposing it never touches fFont.
            ftmp = New Font(fFont.Name, fFont.Size, fFont.Style)
            ' One font is shared by all rows. It drops one point at a time until each row's Val0,
            ' Val2 and, when shown, signed Val3 text fits within nRemWid. Each replaced font is
            ' disposed at once.
            For intRowCount = 0 To assort.GetUpperBound(0)
                sLDraw = assort(intRowCount).Val0.ToString
                nWidth = e.Graphics.MeasureString(sLDraw, ftmp).Width
                If nWidth > nRemWid Then
                    While nWidth > nRemWid
                        Dim ftOld As Font = ftmp
                        ftmp = New Font(ftOld.Name, ftOld.Size - 1, ftOld.Style)
                        ftOld.Dispose()
                        nWidth = e.Graphics.MeasureString(sLDraw, ftmp).Width
                    End While
                End If
                sLDraw = assort(intRowCount).Val2.ToString
                nWidth = e.Graphics.MeasureString(sLDraw, ftmp).Width
                If nWidth > nRemWid Then
                    While nWidth > nRemWid
                        Dim ftOld As Font = ftmp
                        ftmp = New Font(ftOld.Name, ftOld.Size - 1, ftOld.Style)
                        ftOld.Dispose()
                        nWidth = e.Graphics.MeasureString(sLDraw, ftmp).Width
                    End While
                End If
                If bBgHShow Then
                    If assort(intRowCount).Val3 > 0 Then sLDraw = "+" & assort(intRowCount).Val3.ToString Else sLDraw = assort(intRowCount).Val3.ToString
                    nWidth = e.Graphics.MeasureString(sLDraw, ftmp).Width
                    If nWidth > nRemWid Then
                        While nWidth > nRemWid
                            Dim ftOld As Font = ftmp
                            ftmp = New Font(ftOld.Name, ftOld.Size - 1, ftOld.Style)
                            ftOld.Dispose()
                            nWidth = e.Graphics.MeasureString(sLDraw, ftmp).Width
                        End While
                    End If
                End If
            Next

            nHiddenRems = -1
            sfCenter.Alignment = StringAlignment.Center
            sfCenter.LineAlignment = StringAlignment.Center
            sfVCentre = New StringFormat()
            sfVCentre.LineAlignment = StringAlignment.Far
            sfVCentre.Alignment = StringAlignment.Center
            ' The index-number font starts one point below the value font and shrinks until its
            ' height is at most 24.
            ftNum = New Font(ftmp.Name, ftmp.Size - 1)
            Do While ftNum.Height > 24
                Dim ftNumOld As Font = ftNum
                ftNum = New Font(ftNumOld.Name, ftNumOld.Size - 1)
                ftNumOld.Dispose()
            Loop
            For intRowCount = 0 To assort.GetUpperBound(0)
                ' Unlike the earlier passes, this one counts every row whose Val0 is non-zero.
                If assort(intRowCount).Val0 <> 0 Then
                    nHiddenRems = nHiddenRems + 1
                    ' The number is the row's 1-based position in assort. It is bottom-aligned in
                    ' a box that ends 2 px above the first value block.
                    If bNumbered Then 'Remedy number
                        rect1.X = (nRemWid * ((nHiddenRems - nStRem) + 0.02))
                        rect1.Y = (dx - nRemHt) - nRemOff + 1 - ftNum.Height - 2
                        rect1.Height = ftNum.Height
                        rect1.Width = nRemWid + 10    'slight width adjustment
                        bBr.Color = Color.Black
                        e.Graphics.DrawString((intRowCount + 1).ToString, ftNum, bBr, rect1, sfVCentre)
                    End If
                    'first block for line value
                    bBr.Color = fntCol(11) 'Midle of gradient
                    rct.X = (nRemWid * ((nHiddenRems - nStRem) + 0.07)) + 5 'offset first block for font size adjustment no center in RectF draw center line
                    ' The first block always sits at dx - nRemHt + 1, and each shown optional
                    ' block sits one nLineHt lower. ResizeRectF is given the block and the text
                    ' before each value is drawn centred in it.
                    rct.Y = (dx - nRemHt) - nRemOff + 1
                    rct.Height = (nFntCorrn / 2) + (nLn * 0.85)
                    rct.Width = nRemWid * 0.7
                    DrawBlocks(e.Graphics, bBr, rct, 0) 'Draw the line block background right to left gradient
                    bBr.Color = fntStd(13).Colour 'Set text colour
                    sLDraw = assort(intRowCount).Val0.ToString
                    Call ResizeRectF(e.Graphics, ftmp, sLDraw, rct)
                    e.Graphics.DrawString(sLDraw, ftmp, bBr, rct, sfCenter) 'draw block value
                    If bShowGradeTotal Then 'grade total
                        bBr.Color = fntCol(12)
                        rct.X = (nRemWid * ((nHiddenRems - nStRem) + 0.07)) + 5 'offset first block for font size adjustment no center in RectF draw center line
                        rct.Y = (dx - nRemHt) + nLineHt - nRemOff + 1
                        rct.Height = (nFntCorrn / 2) + (nLn * 0.85)
                        rct.Width = nRemWid * 0.7
                        DrawBlocks(e.Graphics, bBr, rct, 0) 'Draw the line block background right to left gradient
                        bBr.Color = fntStd(13).Colour 'Set text colour
                        sLDraw = assort(intRowCount).Val2.ToString
                        Call ResizeRectF(e.Graphics, ftmp, sLDraw, rct)
                        e.Graphics.DrawString(sLDraw, ftmp, bBr, rct, sfCenter) 'draw block value
                        If nRemWid * (nHiddenRems - nStRem) > PicRem.Width Then Exit For
                    End If
                    ' The Y here is relative to the previous block, so when the grade total is
                    ' hidden, the difference block moves up into its slot. The kingdom block works
                    ' the same way.
                    If bBgHShow Then 'Bg2 difference
                        bBr.Color = fntCol(14)
                        rct.X = (nRemWid * ((nHiddenRems - nStRem) + 0.07)) + 5 'offset first block for font size adjustment no center in RectF draw center line
                        rct.Y = rct.Y + nLineHt
                        rct.Height = (nFntCorrn / 2) + (nLn * 0.85)
                        rct.Width = nRemWid * 0.7
                        DrawBlocks(e.Graphics, bBr, rct, 0) 'Draw the line block background right to left gradient
                        bBr.Color = fntStd(13).Colour 'Set text colour
                        ' Positive differences get a plus sign, so 3 becomes "+3", while -2 and 0
                        ' are shown as they are.
                        If assort(intRowCount).Val3 > 0 Then sLDraw = "+" & assort(intRowCount).Val3.ToString Else sLDraw = assort(intRowCount).Val3.ToString
                        Call ResizeRectF(e.Graphics, ftmp, sLDraw, rct)
                        e.Graphics.DrawString(sLDraw, ftmp, bBr, rct, sfCenter) 'draw block value
                        If nRemWid * (nHiddenRems - nStRem) > PicRem.Width Then Exit For
                    End If
                    If bShowKingCol Then
                        ' The remedy name is looked up in dvRem. A result of -1 means no match,
                        ' and the block is then white.
                        nFv = dvRem.Find(repsort(0, assort(intRowCount).Val1))
                        If nFv > -1 Then
                            ' Classification codes 2 to 8 map to chart colours, which are looked
                            ' up by category name in colChartColour. Codes 0 and 1, and any other
                            ' code, give white.
                            Select Case dvRem(nFv).Item("Classification").ToString
                                Case Is = 0, 1 : bBr.Color = Color.FromName("White")
                                Case Is = 2 : bBr.Color = Color.FromName(colChartColour("Minerals"))
                                Case Is = 3 : bBr.Color = Color.FromName(colChartColour("Plants"))
                                Case Is = 4 : bBr.Color = Color.FromName(colChartColour("Animals"))
                                Case Is = 5 : bBr.Color = Color.FromName(colChartColour("Other Energies"))
                                Case Is = 6 : bBr.Color = Color.FromName(colChartColour("Bacteria"))
                                Case Is = 7 : bBr.Color = Color.FromName(colChartColour("Viruses"))
                                Case Is = 8 : bBr.Color = Color.FromName(colChartColour("Fungi"))
                                Case Else : bBr.Color = Color.FromName("White")
                            End Select

                        Else
                            bBr.Color = Color.FromName("White")
                        End If
                        rct.X = (nRemWid * ((nHiddenRems - nStRem) + 0.07)) + 5 'offset first block for font size adjustment no center in RectF draw center line
                        rct.Y = rct.Y + nLineHt
                        rct.Height = (nFntCorrn / 2) + (nLn * 0.85)
                        rct.Width = nRemWid * 0.7
                        DrawBlocks(e.Graphics, bBr, rct, 0) 'Draw the line block background right to left gradient
                        kRct.Add(rct)

                        ' The off-panel exit checks exist only inside the optional rows, so when
                        ' none of those rows is shown, the loop visits every row.
                        If nRemWid * (nHiddenRems - nStRem) > PicRem.Width Then Exit For
                    End If
                End If
            Next

            ' The panel height is nMinRemHt plus one block row, plus one more row for each
            ' optional row shown. For example, with nMinRemHt 120, nLineHt 16 and two optional
            ' rows, the height is 120 + 16 + 0 + 32 = 168. Both panels get this height so their
            ' rows stay aligned.
            n = nMinRemHt + nLineHt + nFntCorrn
            If bShowGradeTotal Then n = n + nLineHt
            If bBgHShow Then n = n + nLineHt
            If bShowKingCol Then n = n + nLineHt
            PicAna.Height = n
            PicRem.Height = n
        Catch
        Finally
            ' ftmp is disposed only when it is not the live fFont.
            If Not IsNothing(sfCenter) Then sfCenter.Dispose()
            If Not IsNothing(sfVCentre) Then sfVCentre.Dispose()
            If Not IsNothing(ftNum) Then ftNum.Dispose()
            If Not IsNothing(ftmp) AndAlso ftmp IsNot fFont Then ftmp.Dispose()
        End Try
    End Sub
#End Region
End Class
