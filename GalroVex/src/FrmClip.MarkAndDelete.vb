' Paints the clipboard strip and handles the rubric list of the current clipboard: hit-testing,
' drag start, tooltips, "see" link regions, marking, selecting and deleting. Two arrays are
' indexed by (clipboard, row) and share row positions. ClipSymp holds each rubric's text, its
' lPosn box and its bHighlight flag, and ClipData holds Book, Chapter, Counter and the
' Caus/Elim/RuleOut marks; clipindex picks the current clipboard. SelectAll, SelectNone and the
' drag in PicDisplay_MouseMove set highlights, and the Mark and Delete methods then act on the
' highlighted rows. Both delete methods push full copies of the arrays onto aDelSympList and
' aDelDataList before changing anything, then enable TsbUndo and set bChangedClipboards. Option
' Compare Text makes string = and Like case-insensitive throughout.
Option Compare Text

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Imports PVS.MediaPlayer


Partial Public Class FrmClip
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws ten slots stacked from the top, each 50 pixels wide and nPicClipHt tall, showing an
    ''' icon, the gaCBSet Username and, when present, a rubric count. It then repaints the slot at
    ''' npCBIndex over a gradient so it stands out. Any exception ends painting silently. The
    ''' Finally block disposes only the objects created locally; fFont and bBr stay on the form, and
    ''' SetHyper also measures with fFont.
    ''' </summary>
    Private Sub PicClips_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicClips.Paint
        Dim x, y, j As Integer

        Dim lHgt As Integer = nPicClipHt

        Dim rec As Rectangle
        Dim strPoints(2) As Point
        ' NoWrap and NoClip keep a long name on one line and let it run past its rectangle instead
        ' of being cut off.
        Dim Format1 As New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.NoClip)

        Dim myGradientBrush As LinearGradientBrush = Nothing

        Dim fontbig As Font
        Dim BlackBrush As New SolidBrush(Color.Black)

        Try

            Try
                ' If Arial can't be created, Tahoma is used so that fontbig is still set for the
                ' counts.
                fontbig = New Font("Arial", 10)
            Catch myerror As Exception
                fontbig = New Font("Tahoma", 10)
            End Try

            ColourBackground(sender, e)


            ' fFont is rebuilt on every paint, with the previous instance disposed first; bBr is
            ' created once and then reused.
            If Not IsNothing(fFont) Then fFont.Dispose()
            fFont = New Font("Tahoma", 8)
            If IsNothing(bBr) Then bBr = New SolidBrush(Color.DarkBlue)

            Format1.Alignment = StringAlignment.Center

            For x = 0 To 9
                ' Slot x starts at y = 1 + x * lHgt, so with lHgt 60, slot 3 starts at 181.
                rec = New Rectangle(1, 1 + x * (lHgt + 0), 50, lHgt)
                e.Graphics.DrawImage(Loadresource(Me, "GalroVex.MainClipboardBlue32.png"), New Point(rec.Left + 9, rec.Top + 2))

                rec.Height = e.Graphics.MeasureString(gaCBSet(x).Username, fFont, rec.Width).Height
                ' The name is placed two fFont lines above the slot's bottom: with lHgt 60 and
                ' fFont.Height 13, slot 0's name starts at 1 + 60 - 26 = 35.
                rec.Y = rec.Top + lHgt - (fFont.Height * 2)
                e.Graphics.DrawString(gaCBSet(x).Username, fFont, bBr, New RectangleF(rec.Left, rec.Top, rec.Width, rec.Height), Format1)

                Try
                    ' y ends as the count of leading non-empty rubrics. The loop stops at the
                    ' first empty strRubric, or runs one past GetUpperBound(1) when none is empty;
                    ' for "A","B","" the count is 2. Len of Nothing is 0, so unset entries also
                    ' end the count.
                    For y = 0 To ClipSymp.GetUpperBound(1)
                        If Len(ClipSymp(x, y).strRubric) = 0 Then Exit For
                    Next
                    If y > 0 Then
                        rec.Y = 12 + x * (lHgt + 0)
                        ' The white patch is 96% of the digits' measured width and 80% of their
                        ' height, centred in the 50-pixel slot and 2 pixels below rec.Top, so the
                        ' number is readable over anything already drawn there.
                        Dim bigWidth As Integer = e.Graphics.MeasureString(y.ToString(), fontbig).Width * 0.96
                        Dim bigHeight As Integer = e.Graphics.MeasureString(y.ToString(), fontbig).Height * 0.8
                        Dim targetRect As RectangleF = New RectangleF(rec.Left + ((rec.Width - bigWidth) / 2), rec.Top + 2, bigWidth, bigHeight)
                        e.Graphics.FillRectangle(Brushes.White, targetRect)
                        e.Graphics.DrawString(y, fontbig, BlackBrush, New RectangleF(rec.Left, rec.Top, rec.Width, rec.Height), Format1)
                    End If
                Catch
                End Try
            Next x

            ' The selected slot is painted after the loop, so its gradient covers the plain
            ' drawing; the icon, name and count then have to be drawn again on top of it.
            If npCBIndex >= 0 And npCBIndex <= 9 Then 'npCBIndex (0-9) indicates the clipboard currently ticked/loaded
                rec = New Rectangle(1, 1 + npCBIndex * (lHgt + 0), 50, lHgt)
                If rec.Width > 0 And rec.Height > 0 Then
                    myGradientBrush = New LinearGradientBrush(rec, cForeColorLeft, cBackColorRight, LinearGradientMode.Vertical)
                    e.Graphics.FillRectangle(myGradientBrush, rec)
                    ' Two three-point polylines form a bevel: the left and top edges in
                    ' cBackColorRight, the bottom and right edges in cForeColorLeft.
                    strPoints(0) = New Point(rec.Left, rec.Bottom)
                    strPoints(1) = New Point(rec.Left, rec.Top)
                    strPoints(2) = New Point(rec.Right, rec.Top)
                    Using penRight As New Pen(cBackColorRight)
                        e.Graphics.DrawLines(penRight, strPoints)
                    End Using
                    strPoints(0) = New Point(rec.Left, rec.Bottom)
                    strPoints(1) = New Point(rec.Right, rec.Bottom)
                    strPoints(2) = New Point(rec.Right, rec.Top)
                    Using penLeft As New Pen(cForeColorLeft)
                        e.Graphics.DrawLines(penLeft, strPoints)
                    End Using
                End If
                '--------------put image
                e.Graphics.DrawImage(Loadresource(Me, "GalroVex.MainClipboardBlue32.png"), New Point(rec.Left + 9, rec.Top + 2))


                '--------------put name of clipboard
                rec.Height = e.Graphics.MeasureString(gaCBSet(npCBIndex).Username, fFont, rec.Width).Height
                rec.Y = rec.Top + lHgt - (fFont.Height * 2)
                e.Graphics.DrawString(gaCBSet(npCBIndex).Username, fFont, bBr, New RectangleF(rec.Left, rec.Top, rec.Width, rec.Height), Format1)

                Try
                    ' This is the same leading-rubric count as in the loop above, taken for the
                    ' selected clipboard.
                    For y = 0 To ClipSymp.GetUpperBound(1)
                        If Len(ClipSymp(npCBIndex, y).strRubric) = 0 Then Exit For
                    Next
                    If y > 0 Then
                        rec.Y = 12 + npCBIndex * (lHgt + 0)
                        Dim bigWidth As Integer = e.Graphics.MeasureString(y.ToString(), fontbig).Width * 0.96
                        Dim bigHeight As Integer = e.Graphics.MeasureString(y.ToString(), fontbig).Height * 0.8
                        Dim targetRect As RectangleF = New RectangleF(rec.Left + ((rec.Width - bigWidth) / 2), rec.Top + 2, bigWidth, bigHeight)
                        e.Graphics.FillRectangle(Brushes.White, targetRect)
                        e.Graphics.DrawString(y, fontbig, BlackBrush, New RectangleF(rec.Left, rec.Top, rec.Width, rec.Height), Format1)
                    End If
                Catch
                End Try
            End If
        Catch myerror As System.Exception
        Finally
            ' These checks run even when an early exception left an object unassigned.
            If Not IsNothing(myGradientBrush) Then myGradientBrush.Dispose()
            If Not IsNothing(Format1) Then Format1.Dispose()
            If Not IsNothing(fontbig) Then fontbig.Dispose()
            BlackBrush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' On every resize, PnlPref is aligned to PicDisplay's right edge and placed at its bottom with
    ''' zero height, so it stays collapsed just below the visible area. sender is used late-bound.
    ''' </summary>
    Private Sub PicDisplay_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicDisplay.Resize
        With PnlPref
            .Left = sender.Width - .Width
            .Top = sender.Height
            .Height = 0
        End With
        sender.refresh()
    End Sub

    ''' <summary>
    ''' Adds clickable regions to aHyp, each tagged with nctr in nMkr. A cross-reference gets one
    ''' rectangle, 150 pixels wide, starting 50 pixels right of X, with its height measured on
    ''' fDRAVIRIO.PnlExplorer. Other text gets one rectangle per qualifying "see", measured on
    ''' picDisplay. Both paths need fFont to exist already, and PicClips_Paint creates it.
    ''' </summary>
    Private Sub SetHyper(ByVal strText As String, ByVal X As Single, ByVal Y As Single, ByVal bXRef As Boolean, ByRef aHyp As ArrayList, ByVal nctr As Long)
        Dim Hyp As Hyper
        Dim i As Integer

        If bXRef Then
            Hyp.Rect.Y = Y
            Hyp.Rect.X = X + 50
            Using gx As Graphics = fDRAVIRIO.PnlExplorer.CreateGraphics
                Hyp.Rect.Height = gx.MeasureString(strText, fFont).Height
            End Using
            Hyp.Rect.Width = 150

            Hyp.hypertext = strText
            Hyp.bXRef = bXRef
            Hyp.nMkr = nctr

            Hyp.dRem = Nothing
            aHyp.Add(Hyp)
        Else

            ' InStr is 1-based. For "Pain, see Head", i is 7 and the character after "see" is the
            ' space at 10, so the region starts at X plus the width of "Pain, " and spans the
            ' trimmed "see Head". A "see" followed by a letter, as in "seem", is skipped. A "see"
            ' at the very end is also skipped, because Mid returns an empty string and that fails
            ' a one-character Like pattern.
            i = InStr(strText.ToLower, "see")
            Do While i > 0

                If i > 0 And Mid(strText, i + 3, 1) Like "[!a-zA-Z]" Then

                    Hyp.Rect.Y = Y
                    Using gd As Graphics = picDisplay.CreateGraphics
                        Hyp.Rect.X = X + gd.MeasureString(strText.Substring(0, i - 1), fFont).Width
                        Hyp.Rect.Height = gd.MeasureString(strText, fFont).Height
                        Hyp.Rect.Width = gd.MeasureString(strText.Substring(i - 1).TrimEnd, fFont).Width
                    End Using

                    Hyp.hypertext = strText
                    Hyp.bXRef = False
                    Hyp.nMkr = nctr
                    aHyp.Add(Hyp)
                End If
                ' The search resumes one character after the previous hit, so each occurrence gets
                ' its own region; all of them share Y, the full-text height and strText.
                i = InStr(i + 1, strText.ToLower, "see")
            Loop

        End If
    End Sub

    ''' <summary>
    ''' Stores in picrowindex the first row of the current clipboard whose band lies strictly
    ''' between lPosn(0) and lPosn(1). If no row matches, picrowindex keeps its old value. Any
    ''' runtime error jumps to the label at the end, and the handler returns quietly.
    ''' </summary>
    Private Sub PicDisplay_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PicDisplay.MouseDown
        Dim index As Integer
        On Error GoTo MouseDownError

        If intFirst < 0 Then intFirst = 0

        For index = 0 To ClipSymp.GetUpperBound(1)
            If e.Y > ClipSymp(clipindex, index).lPosn(0) And e.Y < ClipSymp(clipindex, index).lPosn(1) Then
                ' it's this rubric, so remember its row
                picrowindex = index
                Exit For
            End If
        Next


MouseDownError:
    End Sub

    ''' <summary>
    ''' Saves the pointer position in mseX and mseY. While the left button is held, it starts a drag
    ''' of the rubric under the pointer. With no button down, it shows a Book and Chapter tooltip
    ''' for the row whose left margin is under the pointer.
    ''' </summary>
    Private Sub PicDisplay_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PicDisplay.MouseMove
        Dim x As Integer, nMkr As Integer

        mseX = e.X
        mseY = e.Y
        ' The bitwise And tests the left-button flag, so this block also runs when other buttons
        ' are held together with the left one.
        If e.Button And MouseButtons.Left Then
            ' intLast is clamped so the scan can't index past the row bound.
            If intLast > ClipSymp.GetUpperBound(1) Then intLast = ClipSymp.GetUpperBound(1)
            For x = intFirst To intLast
                Try

                    ' lPosn holds the row's box as top, bottom, left and right at indexes 0 to 3,
                    ' and both tests are strict, so a pointer on the border misses. A row whose
                    ' lPosn is missing throws, and the empty Catch skips it.
                    If e.X > ClipSymp(clipindex, x).lPosn(2) And e.X < ClipSymp(clipindex, x).lPosn(3) Then
                        If ClipSymp(clipindex, x).lPosn(0) < e.Y And ClipSymp(clipindex, x).lPosn(1) > e.Y Then
                            With sender
                                ClipSymp(clipindex, x).bHighlight = True
                                sender.Refresh()
                                TxtDrag.Tag = 1
                                ddObject = TxtDrag
                                fDRAVIRIO.PicDisplay.AllowDrop = True
                                ' The row is highlighted and repainted before DoDragDrop, which
                                ' blocks until the drop ends. The Symptom itself is the drag data,
                                ' and TxtDrag with Tag 1 is left in ddObject for the drop side.
                                PicDisplay.DoDragDrop(ClipSymp(clipindex, x), DragDropEffects.All)
                            End With
                            Exit For
                        End If
                    End If
                Catch
                End Try
            Next x
        End If

        If e.Button = MouseButtons.Left Then
            If intFirst < 0 Then intFirst = 0
            If intLast > ClipSymp.GetUpperBound(1) Then intLast = ClipSymp.GetUpperBound(1)

            For x = intFirst To intLast

                Try

                    If e.X > ClipSymp(clipindex, x).lPosn(2) And e.X < ClipSymp(clipindex, x).lPosn(3) Then
                        If ClipSymp(clipindex, x).lPosn(0) < e.Y And ClipSymp(clipindex, x).lPosn(1) > e.Y Then
                            Exit For
                        End If
                    End If

                Catch
                End Try
            Next x

        ElseIf e.Button = Windows.Forms.MouseButtons.None Then
            ' With no button down, the tooltip path runs and nPopupValue is reset.
            nPopupValue = 0
            Try
                Dim intPos As Integer
                intPos = -1

                ' The scan starts at VScrollBar1.Value, and only the 25-pixel strip at the left
                ' counts. A hit needs X <= 25 and Y in the half-open band from lPosn(0) up to, but
                ' not including, lPosn(1).
                For x = VScrollBar1.Value To ClipSymp.GetUpperBound(1)
                    If Not IsNothing(ClipSymp(clipindex, x).strRubric) And Not IsNothing(ClipSymp(clipindex, x).lPosn) Then

                        If e.X <= 25 And e.Y >= ClipSymp(clipindex, x).lPosn(0) And e.Y < ClipSymp(clipindex, x).lPosn(1) Then
                            intPos = x  '=default(that's the top) symptom
                            Exit For 'exit this particular loop
                        End If
                    End If
                Next x
                ' The index is checked against ClipData's row bound before Book and Chapter are
                ' read, so a row beyond it, or no hit, gets an empty string, which clears the tip.
                Select Case intPos
                    Case Is < 0
                        ToolTip1.SetToolTip(sender, "")
                    Case Is <= ClipData.GetUpperBound(1)
                        ToolTip1.SetToolTip(sender, ClipData(clipindex, intPos).Book & " " & ClipData(clipindex, intPos).Chapter)
                    Case Else
                        ToolTip1.SetToolTip(sender, "")
                End Select

            Catch
                ToolTip1.SetToolTip(sender, "")
            End Try

        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns whether (X, Y) lies strictly inside the rubric's lPosn box. If reading lPosn throws,
    ''' for example because it is Nothing, the result is True, so a rubric with no recorded position
    ''' counts as clicked.
    ''' </summary>
    Private Function ClickonRubric(ByVal recsymp As Symptom, ByVal X As Single, ByVal Y As Single) As Boolean

        ' single click with left button on a rubric, this can toggle between ticking and highlighting
        Try
            ClickonRubric = (X > recsymp.lPosn(2) And X < recsymp.lPosn(3)) And (Y > recsymp.lPosn(0) And Y < recsymp.lPosn(1))
        Catch
            ClickonRubric = True
        End Try

    End Function

    ''' <summary>
    ''' Toggles Caus on each highlighted row of the current clipboard, reading the highlight from
    ''' ClipSymp and the flag from ClipData at the same row. The loop runs to ClipData's row bound,
    ''' so ClipSymp needs at least that many rows.
    ''' </summary>
    Private Sub MarkCausative()
        Dim intIndex As Integer

        For intIndex = 0 To ClipData.GetUpperBound(1)
            If ClipSymp(clipindex, intIndex).bHighlight Then
                ClipData(clipindex, intIndex).Caus = Not (ClipData(clipindex, intIndex).Caus)
            End If
        Next
        PicDisplay.Refresh()
        bChangedClipboards = True
    End Sub

    ''' <summary>
    ''' Elim and RuleOut are kept exclusive here: toggling Elim always clears RuleOut, and
    ''' MarkRuleOut does the reverse.
    ''' </summary>
    Private Sub MarkEliminative()
        Dim intIndex As Integer
        'mark eliminatives

        For intIndex = 0 To ClipData.GetUpperBound(1)
            If ClipSymp(clipindex, intIndex).bHighlight Then
                ClipData(clipindex, intIndex).Elim = Not (ClipData(clipindex, intIndex).Elim)
                ClipData(clipindex, intIndex).RuleOut = False
            End If
        Next
        PicDisplay.Refresh()
        bChangedClipboards = True
    End Sub

    Private Sub MarkRuleOut()
        Dim intIndex As Integer

        For intIndex = 0 To ClipData.GetUpperBound(1)
            If ClipSymp(clipindex, intIndex).bHighlight Then
                ClipData(clipindex, intIndex).RuleOut = Not (ClipData(clipindex, intIndex).RuleOut)
                ClipData(clipindex, intIndex).Elim = False
            End If
        Next
        PicDisplay.Refresh()
        bChangedClipboards = True
    End Sub

    ''' <summary>
    ''' Removes the highlighted rubrics of the current clipboard from every clipboard, matching by
    ''' text rather than by row. Each clipboard's columns are shifted up in place, and the array
    ''' sizes never change. Errors are reported in a message box titled by stage, and the later
    ''' stages still run.
    ''' </summary>
    Private Sub DeleteAllRubrics()
        Dim ind2 As Integer, n As Integer, phpInd As Integer, intRubric As Integer, ind As Integer, arrSymp(,) As Symptom
        Dim strRubric() As String, delSym As Symptom
        Dim boolFound As Boolean, arrClip(,) As ClipItem, delClip As New ClipItem
        Dim rubricID As Integer

        Try
            ' Full copies are taken first, but they are pushed as an undo step only after a
            ' highlighted row is found, so an empty selection records nothing.
            ReDim arrSymp(UBound(ClipSymp, 1), UBound(ClipSymp, 2))
            ReDim arrClip(UBound(ClipData, 1), UBound(ClipData, 2))


            For n = 0 To UBound(ClipSymp, 1)
                For ind2 = 0 To UBound(ClipSymp, 2)
                    arrSymp(n, ind2) = ClipSymp(n, ind2)
                Next
            Next n

            For n = 0 To UBound(ClipData, 1)
                For ind2 = 0 To UBound(ClipData, 2)
                    arrClip(n, ind2) = ClipData(n, ind2)
                Next
            Next n

            ReDim strRubric(0)
            intRubric = -1
            boolFound = False

            ' Texts are collected in row order. A text highlighted on two rows is listed twice, so
            ' two matching rows are removed from each clipboard.
            For ind = 0 To UBound(ClipSymp, 2)
                If ClipSymp(clipindex, ind).bHighlight Then
                    intRubric += 1
                    ReDim Preserve strRubric(intRubric)
                    strRubric(intRubric) = ClipSymp(clipindex, ind).strRubric
                    RowIndex = ind
                    boolFound = True
                End If
            Next

            If Not boolFound Then Exit Sub

            aDelSympList.Add(arrSymp)
            aDelDataList.Add(arrClip)

            TsbUndo.Enabled = (aDelSympList.Count > 0)

            For n = 0 To UBound(ClipData, 1)
                For phpInd = 0 To intRubric
                    RowIndex = -1
                    boolFound = False
                    For ind2 = 0 To UBound(ClipSymp, 2)
                        ' Under Option Compare Text this = is case-insensitive, so "Headache"
                        ' matches "headache". Only the first match per listed text is taken in
                        ' each clipboard.
                        If strRubric(phpInd) = ClipSymp(n, ind2).strRubric Then
                            boolFound = True
                            RowIndex = ind2
                            Exit For
                        End If
                    Next

                    If boolFound Then

                        rubricID = -1

                        ' Rows shift up until the first empty Book has been copied, and that slot
                        ' is reset. Deleting B from A,B,C,"" gives A,C,delClip,"".
                        For ind2 = RowIndex + 1 To UBound(ClipData, 2)
                            ClipData(n, ind2 - 1) = ClipData(n, ind2)
                            If Len(ClipData(n, ind2).Book) = 0 Then
                                rubricID = ind2 - 1
                                Exit For
                            End If
                        Next ind2
                        ' If no empty Book ends the column, the loop leaves ind2 one past the
                        ' bound, so the last row is the one reset.
                        If rubricID = -1 Then rubricID = ind2 - 1

                        'reset to deleted state last rubric in column
                        ClipData(n, rubricID) = delClip

                        rubricID = -1

                        ' ClipSymp is shifted separately and stops at its own first empty
                        ' strRubric, using the row found by the ClipSymp text search; delSym is
                        ' never assigned, so it carries default values.
                        For ind2 = RowIndex + 1 To UBound(ClipSymp, 2)
                            ClipSymp(n, ind2 - 1) = ClipSymp(n, ind2)
                            If Len(ClipSymp(n, ind2).strRubric) = 0 Then
                                rubricID = ind2 - 1
                                Exit For
                            End If
                        Next ind2
                        If rubricID = -1 Then rubricID = ind2 - 1

                        'reset to deleted state last rubric in column
                        ClipSymp(n, rubricID) = delSym

                    End If
                Next phpInd
            Next n
            ' Highlights are cleared in the current clipboard only; this stops the same rows being
            ' deleted again.
            For ind2 = 0 To UBound(ClipSymp, 2)
                ClipSymp(clipindex, ind2).bHighlight = False
            Next ind2
        Catch z As Exception
            MsgBox(z.Message, , "DeleteAll: Stage 1")
        End Try

        Try
            ' Every open clipboard form repaints and updates its undo button, because rows were
            ' removed from all clipboards.
            For Each displayclip As FrmClip In cClipForm
                displayclip.PicDisplay.Refresh()
                displayclip.TsbUndo.Enabled = (aDelSympList.Count > 0)
            Next
        Catch
        End Try

        Try
            Refresh()
            PicClips.Refresh()
            Erase strRubric 'kills dynamic array

            ' Which views of the main form repaint depends on booCompressRubric.
            CheckTickedRubrics()
            If booCompressRubric Then
                fDRAVIRIO.PnlExpNode.Refresh()
                fDRAVIRIO.PnlExplorer.Refresh()
            Else
                fDRAVIRIO.PicDisplay.Refresh()
            End If
            fDRAVIRIO.PicClips.Refresh()
        Catch z As Exception
            MsgBox(z.Message, , "DeleteAll: Stage 2")
        End Try
        bChangedClipboards = True
    End Sub

    ''' <summary>
    ''' Deletes the highlighted rows of the current clipboard, one per pass. Each pass finds the
    ''' first highlighted row, removes it and repeats; rows keep bHighlight as they shift up, so the
    ''' next pass finds the next one. Whole-array copies are pushed for undo first.
    ''' </summary>
    Private Sub DeleteRubric()

        Dim ind2 As Integer, n As Integer, ind As Integer, arrSymp(,) As Symptom
        Dim delSym As Symptom, boolfound As Boolean, arrClip(,) As ClipItem
        Dim delClip As New ClipItem

        For ind2 = 0 To UBound(ClipSymp, 2)
            If ClipSymp(clipindex, ind2).bHighlight Then Exit For
        Next
        ' ind2 is past the bound only when the search found no highlighted row.
        If ind2 > UBound(ClipSymp, 2) Then Exit Sub
        ReDim arrSymp(UBound(ClipSymp, 1), UBound(ClipSymp, 2))
        ReDim arrClip(UBound(ClipData, 1), UBound(ClipData, 2))

        ' copy the pre-deleted rows (arrSymp)
        For n = 0 To UBound(ClipSymp, 1)
            For ind2 = 0 To UBound(ClipSymp, 2)
                arrSymp(n, ind2) = ClipSymp(n, ind2)
            Next
        Next n

        ' copy the pre-deleted rows (arrClip)
        For n = 0 To UBound(ClipData, 1)
            For ind2 = 0 To UBound(ClipData, 2)
                arrClip(n, ind2) = ClipData(n, ind2)
            Next
        Next n

        aDelSympList.Add(arrSymp)
        aDelDataList.Add(arrClip)

        TsbUndo.Enabled = (aDelSympList.Count > 0)

        ' compress array when we have completed the deletion.
        Do While ind <= UBound(ClipSymp, 2)
            ' find first highlighted row.
            boolfound = False
            For ind2 = 0 To UBound(ClipSymp, 2)
                If ClipSymp(clipindex, ind2).bHighlight Then
                    RowIndex = ind2
                    boolfound = True
                    Exit For
                End If
            Next

            If Not boolfound Then Exit Do

            ' find highlighted row and compress array.
            ' if we are deleting a place holder, then update appropriate values for array element being deleted
            If (ClipSymp(clipindex, RowIndex).lOrdRef \ 100000000 = 17 OrElse ClipSymp(clipindex, RowIndex).lOrdRef \ 100000000 = 61) _
              AndAlso (ClipSymp(clipindex, RowIndex).lOrdRef Mod 1000000) < qItem.GetLength(0) Then
                qItem(ClipSymp(clipindex, RowIndex).lOrdRef Mod 1000000).Highlight = False
                fDRAVIRIO.PnlQRep.Refresh()
            End If

            boolfound = False
            ' is this rubric used in another clipboard?
            For ind2 = 0 To UBound(ClipData, 1)
                If ind2 <> clipindex And (ClipData(ind2, RowIndex).Counter <> 0) Then
                    boolfound = True
                    Exit For
                End If
            Next

            If Not boolfound Then
                'Compress clipdata array
                For ind2 = RowIndex + 1 To UBound(ClipData, 2)
                    ClipData(clipindex, ind2 - 1) = ClipData(clipindex, ind2)
                Next ind2

                ' When no other clipboard uses the row, the row dimension shrinks by one with
                ' Preserve, which VB allows only on the last dimension. That drops the last row of
                ' every clipboard.
                If UBound(ClipData, 2) > 0 Then
                    ReDim Preserve ClipData(UBound(ClipData, 1), UBound(ClipData, 2) - 1)
                Else
                    ReDim ClipData(UBound(ClipData, 1), 0)
                End If

                'Compress Symptom array
                For ind2 = RowIndex + 1 To UBound(ClipSymp, 2)
                    ClipSymp(clipindex, ind2 - 1) = ClipSymp(clipindex, ind2)
                Next ind2

                'reset to deleted state last rubric in column
                ClipSymp(clipindex, ind2 - 1) = delSym

                If UBound(ClipSymp, 2) > 0 Then
                    ReDim Preserve ClipSymp(UBound(ClipSymp, 1), UBound(ClipSymp, 2) - 1)
                Else
                    ReDim ClipSymp(UBound(ClipSymp, 1), 0)
                End If
            Else
                'Compress clipdata array
                For ind2 = RowIndex + 1 To UBound(ClipData, 2)
                    ClipData(clipindex, ind2 - 1) = ClipData(clipindex, ind2)
                Next ind2

                'Compress Symptom array
                For ind2 = RowIndex + 1 To UBound(ClipSymp, 2)
                    ClipSymp(clipindex, ind2 - 1) = ClipSymp(clipindex, ind2)
                Next ind2

                'reset to deleted state last rubric in column
                ClipSymp(clipindex, ind2 - 1) = delSym
                ' ind2 comes from the ClipSymp loop, so this resets ClipData's last row only when
                ' both arrays share the same row bound.
                ClipData(clipindex, ind2 - 1) = delClip
            End If
        Loop

        ' The same repaint sequence as DeleteAllRubrics follows, then the change flag is set.
        CheckTickedRubrics()
        PicDisplay.Refresh()
        PicClips.Refresh()
        If booCompressRubric Then
            fDRAVIRIO.PnlExpNode.Refresh()
            fDRAVIRIO.PnlExplorer.Refresh()
        Else
            fDRAVIRIO.PicDisplay.Refresh()
        End If
        fDRAVIRIO.PicClips.Refresh()
        bChangedClipboards = True
    End Sub

    ''' <summary>
    ''' Highlights every row with a non-empty rubric; Len of Nothing is 0, so unset rows stay
    ''' unhighlighted. Only PicDisplay repaints.
    ''' </summary>
    Private Sub SelectAll()
        Dim n As Integer
        For n = 0 To ClipSymp.GetUpperBound(1)
            If Len(ClipSymp(clipindex, n).strRubric) > 0 Then ClipSymp(clipindex, n).bHighlight = True
        Next
        PicDisplay.Refresh()
    End Sub

    ''' <summary>
    ''' Clears the highlight on every row of the current clipboard, empty rows included, so no Mark
    ''' or Delete call acts afterwards.
    ''' </summary>
    Private Sub SelectNone()
        Dim n As Integer
        For n = 0 To ClipSymp.GetUpperBound(1)
            ClipSymp(clipindex, n).bHighlight = False
        Next
        PicDisplay.Refresh()
    End Sub

End Class
