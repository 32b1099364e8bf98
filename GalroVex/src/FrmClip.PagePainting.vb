' Paints the clip display for the clip set selected by clipindex and fills the settings panel from
' that set's fonts and flags. PaintPage clears the surface and walks ClipSymp rows from the scroll
' position. For each row with a rubric it draws a heading and a rubric line in fonts from
' fntClipStd, records hit rectangles and row extents in arrCRep and lPosn, and hands off to
' Drawremedies. It shares ypos, xpos, fFont and bBr with SetClipColorFont and the other helpers.
' SetClipColorFont rebuilds fFont and bBr, so any colour set on bBr directly lasts only until its
' next call. Option Compare Text makes the Like and Mid comparisons below case-insensitive.
Option Compare Text
Imports System
Imports System.Text
Imports System.Windows.Forms
Imports C1.C1Zip
Imports OxyPlot
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Threading.Thread
Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Public Class FrmClip

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the ypos reached after the last row laid out. When nothing is drawn, ypos is not
    ''' reset and its earlier value is returned. sender is used late-bound for Width and Height, so
    ''' it must expose both.
    ''' </summary>
    Friend Function PaintPage(ByVal sender As Object, ByVal e As PaintEventArgs) As Integer
        Dim bLine As Boolean
        Dim cSep As String
        Dim I As Integer
        Dim j As Integer
        Dim y As Integer
        Dim z As Integer
        Dim nCount As Integer
        Dim vOff As Single
        Dim xStart As Single
        Dim yStart As Single
        Dim nPage As Integer
        Dim br As PointF
        Dim PRect As RectangleF
        Dim DRect As RectangleF
        Dim ySize As Single
        Dim yAscent As Single
        Dim wText As StringBuilder

        ' Any exception outside the per-row handler ends painting silently, and the function still
        ' returns ypos.
        Try
            e.Graphics.Clear(PicDisplay.BackColor)
            ' And binds tighter than Or here, so nothing is drawn when the array is absent, or
            ' when it has a single column whose rubric is empty.
            If IsNothing(ClipSymp) Or ClipSymp.GetUpperBound(1) = 0 And Len(ClipSymp(clipindex, 0).strRubric) = 0 Then

            Else
                arrRLink.Clear()
                ' ReDim without Preserve discards the previous rectangles and gives one per row
                ' index, so arrCRep(y) lines up with ClipSymp(clipindex, y).
                ReDim arrCRep(ClipSymp.GetUpperBound(1))
                SetClipColorFont(0)
                bBr.Color = Color.Black
                ' The row gap scales with the primary font height but never drops below 20.
                ' Example: height 12 gives 16.8, which is raised to 20; height 18 gives 25.2.
                vClipScale = fFont.Height * 1.4
                If vClipScale < 20 Then vClipScale = 20
                ypos = 0
                intFirst = VScrollBar1.Value
                ' Rows above the scrollbar value are neither measured nor positioned during this
                ' paint.
                For y = VScrollBar1.Value To ClipSymp.GetUpperBound(1)
                    ' A failure inside one row skips the rest of that row only, and the loop
                    ' continues with the next.
                    Try
                        If Len(ClipSymp(clipindex, y).strRubric) > 0 Then
                            nPage = 1
                            ClipSymp(clipindex, y).lPosn(0) = 0
                            ClipSymp(clipindex, y).lPosn(1) = 0
                            ' Integer division keeps the value's high-order part to choose the
                            ' separator. Example: 1812345678 \ 100000000 = 18 selects a single
                            ' space; anything else gives ", ".
                            If ClipSymp(clipindex, y).lOrdRef \ 100000000 = 18 Then cSep = " " Else cSep = ", "
                            If y = 0 Then
                                ClipSymp(clipindex, y).lPosn(4) = y
                            Else
                                ' lPosn(4) carries the index of the first row in a run of rows
                                ' whose sNode(0) matches case-insensitively. Example: if rows 3, 4
                                ' and 5 share a heading, all three hold 3.
                                If String.Compare(ClipSymp(clipindex, y).sNode(0), ClipSymp(clipindex, y - 1).sNode(0), True) = 0 Then
                                    ClipSymp(clipindex, y).lPosn(4) = ClipSymp(clipindex, y - 1).lPosn(4)
                                Else
                                    ClipSymp(clipindex, y).lPosn(4) = y
                                End If
                            End If
                            If y > 0 Then
                                ' The previous row's bottom is closed off one pixel above where
                                ' this row starts, overwriting the bottom set when that row was
                                ' drawn.
                                ClipSymp(clipindex, y - 1).lPosn(1) = ClipSymp(clipindex, y - 1).lPosn(0)
                                ClipSymp(clipindex, y - 1).lPosn(1) = ypos - 1
                            End If
                            ClipSymp(clipindex, y).lPosn(0) = ypos
                            If y >= intFirst Then
                                ' Until the real bottom is written after the rubric is drawn, the
                                ' row's bottom is provisionally the panel height.
                                If y > 0 And y <= ClipSymp.GetUpperBound(1) Then ClipSymp(clipindex, y).lPosn(1) = PicDisplay.Height
                                intLast = y
                            End If
                            If intLast > ClipSymp.GetUpperBound(1) Then intLast = ClipSymp.GetUpperBound(1)
                            ' picLines changes only when exactly one condition holds. Example:
                            ' picLines 12 and a span of 3 gives True Xor False, so it becomes 3.
                            ' picLines 5 and a span of 3 gives True Xor True, so it is unchanged.
                            If intLast - intFirst < picLines Xor picLines < 10 Then
                                picLines = intLast - intFirst
                            End If
                            'Determine Cross reference Position
                            xStart = xpos
                            ' xStart keeps xpos as the previous row left it (15 or 35, or its
                            ' prior value for the first row) before it is reset to 75.
                            ' Drawremedies receives this value.
                            yStart = ypos
                            z = 4
                            'draw the line
                            CopyGraphic(e, ypos, clipindex, y)
                            SetClipColorFont(0)
                            xpos = 75
                            ' This combined string (book, chapter, bare cross-reference count and
                            ' rubric) is only measured, never drawn. Its size is reused for
                            ' arrCRep in both branches below.
                            wText = New StringBuilder
                            If bShowBkCb = True Then wText.Append(ClipData(clipindex, y).Book & "; ")
                            If bShowChapCb = True Then wText.Append(ClipData(clipindex, y).Chapter & "; ")
                            If bShowRemCountClip = True Then wText.Append(" (" & ClipSymp(clipindex, y).lCrossRef & "); ")
                            ' The rubric is cut at its first Chr(0) when one is present; otherwise
                            ' only trailing blanks are removed.
                            If InStr(ClipSymp(clipindex, y).strRubric, Chr(0), CompareMethod.Text) > 0 Then
                                wText.Append(ClipSymp(clipindex, y).strRubric.Substring(0, ClipSymp(clipindex, y).strRubric.IndexOf(Chr(0))))
                            Else
                                wText.Append(ClipSymp(clipindex, y).strRubric.TrimEnd)
                            End If
                            nRetSx = e.Graphics.MeasureString(wText.ToString, fFont)
                            With arrCRep(y)
                                .X = xpos
                                .Y = ypos

                                'MeasureString. Find out the line space required to write the symptom vype
                                .Width = nRetSx.Width
                                .Height = nRetSx.Height
                            End With
                            ClipSymp(clipindex, y).lPosn(2) = xpos
                            ' Layout stops once a row's top, offset by the form's Top, passes the
                            ' primary screen height. intLast then stays at this row.
                            If ypos + Me.Top > Screen.PrimaryScreen.Bounds.Height Then
                                Exit For
                            End If
                            wText = New StringBuilder
                            ' Only the first row shown checks the heading's last character; later
                            ' rows take the Else branch, which always appends cSep.
                            If y = intFirst Then
                                SetClipColorFont(0)
                                Try
                                    ' An empty sNode(0) makes Substring throw, and the Catch falls
                                    ' back to appending cSep.
                                    If ClipSymp(clipindex, y).sNode(0).Substring(ClipSymp(clipindex, y).sNode(0).Length - 1, 1) Like "[a-zA-A]" Then
                                        wText.Append(ClipSymp(clipindex, y).sNode(0) & cSep)
                                    Else
                                        wText.Append(ClipSymp(clipindex, y).sNode(0) & " ")
                                    End If
                                Catch ex As Exception
                                    wText.Append(ClipSymp(clipindex, y).sNode(0) & cSep)
                                End Try
                                ' Chapter is inserted first and Book second, so the final order is
                                ' "Book; Chapter; heading".
                                If bShowChapCb = True Then wText.Insert(0, ClipData(clipindex, y).Chapter & "; ")
                                If bShowBkCb = True Then wText.Insert(0, ClipData(clipindex, y).Book & "; ")

                                ' The draw rectangle runs from the current pen position to the
                                ' panel's right and bottom edges, so DrawString wraps the text
                                ' inside it.
                                DRect = New RectangleF(xpos, ypos, PicDisplay.Width - xpos, PicDisplay.Height - ypos)
                                PRect = DRect
                                vOff = DRect.Top
                                yAscent = fFont.Height
                                e.Graphics.DrawString(wText.ToString, fFont, bBr, DRect)
                                ' GetPrintLimit's X becomes the highlight width and its Y the
                                ' vertical advance; the highlight height adds one font line on top
                                ' of that Y.
                                If wText.Length > 0 Then br = GetPrintLimit(wText.ToString(), fFont, DRect, e.Graphics)

                                PRect.Width = br.X
                                PRect.Height = br.Y + fFont.Height
                                SetHyper(wText.ToString, xpos, ypos, False, arrHyp, y)
                                With arrCRep(y)
                                    .X = xpos
                                    .Y = ypos

                                    'MeasureString. Find out the line space required to write the symptom vype
                                    .Width = nRetSx.Width
                                    .Height = nRetSx.Height
                                End With
                                'check the highlight parameter for each concept in clipdata
                                If ClipSymp(clipindex, y).bHighlight Then
                                    e.Graphics.FillRectangle(Brushes.Black, PRect)
                                    bBr.Color = Color.White
                                    e.Graphics.DrawString(wText.ToString, fFont, bBr, PRect)
                                    bBr.Color = fntStd(0).Colour
                                End If
                                If wText.Length > 0 Then ypos += br.Y
                                ClipSymp(clipindex, y).lPosn(3) = xpos
                                ' xpos moves past the heading so the rubric parts continue to its
                                ' right.
                                xpos += e.Graphics.MeasureString(wText.ToString, fFont).Width
                                bLine = True
                                wText = New StringBuilder
                                ' Non-empty sNode(1) to sNode(4) are joined, but a separator
                                ' precedes only parts after the first slot. Example: sNode(1) ""
                                ' and sNode(2) "B" yield ", B".
                                For I = 1 To z
                                    If ClipSymp(clipindex, y).sNode(I).Length > 0 Then
                                        If I > 1 Then wText.Append(cSep)
                                        wText.Append(ClipSymp(clipindex, y).sNode(I))
                                    End If
                                Next I
                                If wText.Length > wText.ToString.TrimEnd.Length Then wText.Remove(wText.ToString.TrimEnd.Length, wText.Length - wText.ToString.TrimEnd.Length)
                                ' A colon is added when the text lacks one. Example: "Head"
                                ' becomes "Head: ", while "Head:" is left alone. Empty text gets
                                ' nothing.
                                Select Case wText.Length
                                    Case 1
                                        If Mid(wText.ToString, wText.Length, 1) <> ":" Then wText.Append(": ")
                                    Case Is > 1
                                        If Mid(wText.ToString, wText.Length, 1) <> ":" Then
                                            If Mid(wText.ToString, wText.Length - 1, 2) <> ": " Then wText.Append(": ")
                                        End If
                                End Select
                                Dim lQty As Integer
                                ' The shown count adds the remedies held in uRem to lCrossRef.
                                ' Example: 3 and 2 give " (5)". The measured string above used
                                ' lCrossRef alone.
                                lQty = ClipSymp(clipindex, y).lCrossRef
                                If Not IsNothing(ClipSymp(clipindex, y).uRem) Then lQty += ClipSymp(clipindex, y).uRem.Count
                                If bShowRemCountClip = True Then wText.Append(" (" & lQty & ")")
                                'add additional line space
                                ySize = fFont.Height
                                SetClipColorFont(1)
                                ySize -= fFont.Height
                                If ySize < 0 Then ySize = 0
                                ypos += (ySize)
                                DRect = New RectangleF(xpos, ypos - 1, sender.Width - xpos, sender.Height - ypos)
                                PRect = DRect
                                e.Graphics.DrawString(wText.ToString, fFont, bBr, DRect)
                                If wText.Length > 0 Then br = GetPrintLimit(wText.ToString(), fFont, DRect, e.Graphics)
                                PRect.Width = br.X
                                PRect.Height = br.Y + fFont.Height
                                ' The highlight box is moved up to the heading's top, so one black
                                ' block covers both heading and rubric.
                                PRect.Y = vOff
                                If PRect.Height < yAscent Then PRect.Height = yAscent
                                SetHyper(wText.ToString, xpos, ypos, False, arrHyp, y)
                                If wText.Length > 0 Then ypos += br.Y
                                ' The row's real bottom is the final pen line plus one
                                ' secondary-font line; it replaces the provisional panel height.
                                ClipSymp(clipindex, y).lPosn(1) = ypos + fFont.Height
                                ClipSymp(clipindex, y).lPosn(3) = xpos
                                'check the highlight parameter for each concept in clipdata
                                If ClipSymp(clipindex, y).bHighlight Then
                                    e.Graphics.FillRectangle(Brushes.Black, PRect)
                                    bBr.Color = Color.White
                                    e.Graphics.DrawString(wText.ToString, fFont, bBr, DRect)
                                    bBr.Color = fntStd(0).Colour
                                End If

                                xpos += e.Graphics.MeasureString(wText.ToString, fFont).Width
                                bLine = True
                                nPage = 1
                                If bShowClipNoRem = False Then
                                    ' Drawremedies continues from the pen position left after the
                                    ' rubric and is skipped when bShowClipNoRem is set.
                                    Drawremedies(y, e, xpos, xStart, ypos, nPage, vClipScale, nCount, ySize, ClipSymp(clipindex, y).sNode)
                                End If
                            Else
                                SetClipColorFont(0)
                                ' The outer loop runs once with I = 0. The indent loop (1 To -1)
                                ' never runs and the inner loop only sees j = 0, so the text is
                                ' just sNode(0) followed by cSep.
                                For I = 0 To 0
                                    wText = New StringBuilder
                                    For j = 1 To I - 1
                                        wText.Append(Space(3 * nIndentFactor))
                                    Next j
                                    For j = I To 0
                                        If ClipSymp(clipindex, y).sNode(j).Length > 0 Then
                                            If j > I Then If ClipSymp(clipindex, y).sNode(0).Substring(ClipSymp(clipindex, y).sNode(j).Length - 1, 1) Like "[a-zA-A]" Then wText.Append(cSep)
                                            wText.Append(ClipSymp(clipindex, y).sNode(j))
                                        End If
                                    Next j
                                    wText.Append(cSep)
                                    If bShowChapCb Then wText.Insert(0, ClipData(clipindex, y).Chapter & "; ")
                                    If bShowBkCb Then wText.Insert(0, ClipData(clipindex, y).Book & "; ")
                                    DRect = New RectangleF(xpos, ypos, (PicDisplay.Width) - xpos, PicDisplay.Height - ypos)
                                    PRect = DRect
                                    vOff = DRect.Top
                                    yAscent = fFont.Height
                                    e.Graphics.DrawString(wText.ToString, fFont, bBr, DRect)
                                    If wText.Length > 0 Then br = GetPrintLimit(wText.ToString(), fFont, DRect, e.Graphics)
                                    PRect.Width = br.X
                                    PRect.Height = br.Y + fFont.Height
                                    SetHyper(wText.ToString, xpos, ypos, False, arrHyp, y)
                                    With arrCRep(y)
                                        .X = xpos
                                        .Y = ypos
                                        'MeasureString. Find out the line space required to write the symptom vype
                                        .Width = nRetSx.Width
                                        .Height = nRetSx.Height
                                    End With
                                    If ClipSymp(clipindex, y).bHighlight Then
                                        e.Graphics.FillRectangle(Brushes.Black, PRect)
                                        bBr.Color = Color.White
                                        e.Graphics.DrawString(wText.ToString, fFont, bBr, PRect)
                                        bBr.Color = fntStd(0).Colour
                                    End If
                                    If wText.Length > 0 Then ypos += br.Y
                                    ClipSymp(clipindex, y).lPosn(3) = xpos
                                    xpos += e.Graphics.MeasureString(wText.ToString, fFont).Width
                                    bLine = True
                                    ' nPage starts at 0 here and is raised to 1 after the rubric,
                                    ' matching the 1 used in the first-row branch.
                                    nPage = 0
                                Next I
                                'add additional line space
                                ySize = fFont.Height
                                SetClipColorFont(1)
                                ySize -= fFont.Height
                                If ySize < 0 Then ySize = 0
                                ypos += ySize
                                'Symptom Rubric
                                I = 1
                                wText = New StringBuilder
                                For j = I To z
                                    If ClipSymp(clipindex, y).sNode(j).Length > 0 Then
                                        If j > I Then wText.Append(cSep)
                                        wText.Append(ClipSymp(clipindex, y).sNode(j))
                                    End If
                                Next j
                                ' This row is never the first one shown, so y - 1 is a valid
                                ' index. When it has no rubric parts and repeats the previous
                                ' heading, sNode(0) is used as its rubric text.
                                If wText.ToString.TrimEnd.Length = 0 And String.Compare(ClipSymp(clipindex, y).sNode(0), ClipSymp(clipindex, y - 1).sNode(0), True) = 0 Then
                                    wText = New StringBuilder
                                    wText.Append(ClipSymp(clipindex, y).sNode(I - 1))
                                End If
                                'Add colon to the end of the Symptom and the rubric if this have not already happened
                                Select Case wText.Length
                                    Case 1
                                        If Mid(wText.ToString, wText.Length, 1) <> ":" Then wText.Append(": ")
                                    Case Is > 1
                                        If Mid(wText.ToString, wText.Length, 1) <> ":" Then
                                            If Mid(wText.ToString, wText.Length - 1, 2) <> ": " Then wText.Append(": ")
                                        End If
                                End Select
                                Dim lQty As Integer
                                lQty = ClipSymp(clipindex, y).lCrossRef
                                If Not IsNothing(ClipSymp(clipindex, y).uRem) Then lQty += ClipSymp(clipindex, y).uRem.Count

                                If bShowRemCountClip = True Then
                                    wText.Append(" (" & lQty & ")")
                                End If

                                DRect = New RectangleF(xpos, ypos - 1, PicDisplay.Width - xpos, PicDisplay.Height - ypos)
                                PRect = DRect
                                e.Graphics.DrawString(wText.ToString, fFont, bBr, DRect)
                                ' Height, advance and highlight are only worked out for non-empty
                                ' text; an empty rubric leaves ypos unchanged.
                                If wText.Length > 0 Then
                                    If wText.Length > 0 Then br = GetPrintLimit(wText.ToString(), fFont, DRect, e.Graphics)

                                    PRect.Width = br.X
                                    PRect.Height = br.Y + fFont.Height

                                    ypos += br.Y

                                    PRect.Y = vOff
                                    If PRect.Height < yAscent Then PRect.Height = yAscent

                                    If ClipSymp(clipindex, y).bHighlight Then
                                        e.Graphics.FillRectangle(Brushes.Black, PRect)
                                        bBr.Color = Color.White
                                        e.Graphics.DrawString(wText.ToString, fFont, bBr, DRect)
                                        bBr.Color = fntStd(0).Colour
                                    End If
                                End If
                                SetHyper(wText.ToString, xpos, ypos, False, arrHyp, y)
                                ClipSymp(clipindex, y).lPosn(1) = ypos + fFont.Height
                                ClipSymp(clipindex, y).lPosn(3) = xpos
                                xpos += e.Graphics.MeasureString(wText.ToString, fFont).Width
                                bLine = True
                                nPage += 1
                                ' An empty rubric still registers a blank hyperlink span of 3 ×
                                ' nIndentFactor spaces at the pen position.
                                If wText.Length = 0 Then
                                    wText.Append(Space(3 * nIndentFactor))
                                    SetHyper(wText.ToString, xpos, ypos, False, arrHyp, y)
                                    ClipSymp(clipindex, y).lPosn(3) = xpos
                                    bLine = True
                                End If
                                If bShowClipNoRem = False Then
                                    Drawremedies(y, e, xpos, xStart, ypos, nPage, vClipScale, nCount, ySize, ClipSymp(clipindex, y).sNode)
                                End If
                            End If

                            ' The record picture is placed at x = -10 and y = lPosn(0)/10 +
                            ' vClipScale\20. Example: top 200 and scale 20 give 20 + 1 = 21.
                            If ClipSymp(clipindex, y).lBmpRef > 0 And ClipSymp(clipindex, y).lPosn(0) >= 0 Then e.Graphics.DrawImage(fDRAVIRIO.PicRecord.Image, New PointF(-10, ClipSymp(clipindex, y).lPosn(0) / 10 + (vClipScale) \ 20))
                            nCount += 1
                            ' Both branches set bLine on every drawn row, so rows are separated by
                            ' three quarters of vClipScale. Example: 20 gives a 15-pixel gap.
                            If bLine Then
                                ypos += (vClipScale * 3 / 4)
                            Else
                                ypos -= (ySize * vClipScale / 2)
                            End If
                            ' The reset margin depends on booPointer and becomes the next row's
                            ' xStart.
                            If booPointer Then xpos = 35 Else xpos = 15
                        End If
                    Catch ex As Exception
                    End Try
                Next y
            End If
        Catch ex As Exception
        End Try
        PaintPage = ypos
    End Function

    ''' <summary>
    ''' Index 0, 1 and 2 select the primary, secondary and remedy styles, as labelled in
    ''' SettingsClick. The style flags are distinct bits, so adding them combines them. The previous
    ''' font and brush are disposed before being replaced, so callers must not keep references to
    ''' them.
    ''' </summary>
    Public Sub SetClipColorFont(index As Integer)
        With fntClipStd(clipindex, index)
            nStyle = FontStyle.Regular
            If .Bold Then nStyle += FontStyle.Bold
            If .Italic Then nStyle += FontStyle.Italic
            If .Underline Then nStyle += FontStyle.Underline
            If Not IsNothing(fFont) Then fFont.Dispose()
            fFont = New Font(.Name, .Size, nStyle)
            If Not IsNothing(bBr) Then bBr.Dispose()
            bBr = New SolidBrush(.Colour)
        End With
    End Sub

    ''' <summary>
    ''' Fills the preferences panel from the current clip set and then positions it. Each of the
    ''' three buttons previews one fntClipStd entry in its own font and colour.
    ''' </summary>
    Private Sub SettingsClick()
        Dim SsFont As Button
        If Me.Height < 320 Then Me.Height = 320
        SsFont = SsFont0
        nStyle = FontStyle.Regular
        With fntClipStd(clipindex, 0)
            If .Bold Then nStyle += FontStyle.Bold
            If .Italic Then nStyle += FontStyle.Italic
            If .Underline Then nStyle += FontStyle.Underline
            SsFont.Font = New Font(.Name, .Size, nStyle)
        End With
        SsFont = Nothing
        SsFont0.ForeColor = fntClipStd(clipindex, 0).Colour
        SsFont0.Text = GetLocalString("Primary")
        SsFont = SsFont1
        nStyle = FontStyle.Regular
        With fntClipStd(clipindex, 1)
            If .Bold Then nStyle += FontStyle.Bold
            If .Italic Then nStyle += FontStyle.Italic
            If .Underline Then nStyle += FontStyle.Underline
            SsFont.Font = New Font(.Name, .Size, nStyle)
        End With
        SsFont = Nothing
        SsFont1.ForeColor = fntClipStd(clipindex, 1).Colour
        SsFont1.Text = GetLocalString("Secondary")

        SsFont = SsFont2
        nStyle = FontStyle.Regular
        With fntClipStd(clipindex, 2)
            If .Bold Then nStyle += FontStyle.Bold
            If .Italic Then nStyle += FontStyle.Italic
            If .Underline Then nStyle += FontStyle.Underline
            SsFont.Font = New Font(.Name, .Size, nStyle)
        End With
        SsFont = Nothing
        SsFont2.ForeColor = fntClipStd(clipindex, 2).Colour
        SsFont2.Text = GetLocalString("Remedy")

        SsBCK0.BackColor = fntClipCol(clipindex)
        SsBCK0.Text = GetLocalString("Background")
        ' The background button is placed 4 pixels below the remedy button.
        SsBCK0.Top = SsFont2.Top + SsFont2.Height + 4
        SsBCK0.Visible = True
        TextBox1.Text = Username
        ' settingsload is True only while the checkboxes are being assigned from the stored flags.
        settingsload = True
        CheckBox1.Checked = g_bWeighting
        CheckBox2.Checked = booPointer
        CheckBox3.Checked = bShowBkCb
        CheckBox4.Checked = bShowRemCountClip
        CheckBox5.Checked = bShowAuthorsClip
        CheckBox6.Checked = bShowClipNoRem
        CheckBox7.Checked = bShowChapCb
        ' The default box is ticked when LDefCB contains the current clipindex.
        ChkDefault.Checked = LDefCB.Contains(clipindex)
        settingsload = False
        ' The form must fit the DPI-scaled panel plus 72. Example: nDPIy 1 needs 366.
        If Me.Height < (294 * nDPIy + 72) Then Me.Height = (294 * nDPIy + 72)
        ' The panel is 470 wide, sits 480 in from the form's right edge and ends at the status
        ' strip's top.
        PnlPref.SetBounds(Me.Width - 480, StatusStrip1.Top - (294 * nDPIy), 470, 294 * nDPIy)
        PnlPref.Refresh()
    End Sub
End Class
