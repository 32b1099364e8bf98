' Holds the clipboard form's preferences panel and its clip-list handlers. Font and colour dialogs
' write into per-clipboard arrays indexed by clipindex, then repaint PicDisplay. CopyGraphic draws
' a row's icon strip using a scale taken from the main font size. The clip-list handlers map a
' mouse or drop position to a row with nPicClipHt, then copy, highlight or activate that
' clipboard. ShowHideRemedies toggles a global flag, resizes the form to fit the new content and
' stores the flag with the clipboard's settings.
Partial Public Class FrmClip
    Inherits Form
    ''' <summary>
    ''' The % suffix makes this an Integer. It is the first index into fntClipStd, fntClipCol,
    ''' ClipData, ClipSymp and gaCBSet for this form.
    ''' </summary>
    Friend clipindex% 'clipboard index number

    Public Function CopyGraphic(e As System.Windows.Forms.PaintEventArgs, y As Integer, clipindex As Integer, index As Integer) As Boolean
        Dim yincr As Single
        Dim Xincr As Single
        Dim k As Single  'add pixels to y odrdinate if map is larger than one line
        Dim scale As Single
        Dim Wght As Integer

        ' Icons grow with the main font, never shrinking below 16 px. For example, an 18-point
        ' font gives 18/12 = 1.5, so each icon is 24 by 24.
        scale = fntClipStd(clipindex, 0).Size / 12
        If scale < 1 Then scale = 1

        Try
            Wght = ClipData(clipindex, index).Weight

            ' Xincr, yincr and k are never assigned, so icons sit at x 0, 20, 40 and 60 from y.
            ' Those x steps do not include scale.
            e.Graphics.DrawImage(Loadresource(Me, "GalroVex.info6.png"), New RectangleF(-Xincr, y + 2 * yincr + k, 16 * scale, 16 * scale))
            ' Weight 0 picks image 37 and weights 1 to 5 pick images 30 to 34. Any other value
            ' falls back to image 30, the same icon as weight 1.
            Select Case Wght
                Case 0
                    e.Graphics.DrawImage(fDRAVIRIO.ImageList48.Images(37), New RectangleF(20 - Xincr, y + 2 * yincr + k, 16 * scale, 16 * scale))
                Case 1
                    e.Graphics.DrawImage(fDRAVIRIO.ImageList48.Images(30), New RectangleF(20 - Xincr, y + 2 * yincr + k, 16 * scale, 16 * scale))
                Case 2
                    e.Graphics.DrawImage(fDRAVIRIO.ImageList48.Images(31), New RectangleF(20 - Xincr, y + 2 * yincr + k, 16 * scale, 16 * scale))
                Case 3
                    e.Graphics.DrawImage(fDRAVIRIO.ImageList48.Images(32), New RectangleF(20 - Xincr, y + 2 * yincr + k, 16 * scale, 16 * scale))
                Case 4
                    e.Graphics.DrawImage(fDRAVIRIO.ImageList48.Images(33), New RectangleF(20 - Xincr, y + 2 * yincr + k, 16 * scale, 16 * scale))
                Case 5
                    e.Graphics.DrawImage(fDRAVIRIO.ImageList48.Images(34), New RectangleF(20 - Xincr, y + 2 * yincr + k, 16 * scale, 16 * scale))
                Case Else
                    e.Graphics.DrawImage(fDRAVIRIO.ImageList48.Images(30), New RectangleF(20 - Xincr, y + 2 * yincr + k, 16 * scale, 16 * scale))
            End Select
            If ClipData(clipindex, index).Elim Then
                e.Graphics.DrawImage(Loadresource(Me, "GalroVex.CB.Eliminative.32.png"), New RectangleF(40 - Xincr, y + 2 * yincr + k, 16 * scale, 16 * scale))
            End If
            ' Both this icon and the Eliminative one use x 40, so when Elim and RuleOut are both
            ' set, RuleOut is drawn over it.
            If ClipData(clipindex, index).RuleOut Then
                e.Graphics.DrawImage(Loadresource(Me, "GalroVex.CB.RuleOut.32.png"), New RectangleF(40 - Xincr, y + 2 * yincr + k, 16 * scale, 16 * scale))
            End If
            If ClipData(clipindex, index).Caus Then
                e.Graphics.DrawImage(Loadresource(Me, "GalroVex.CB.Causative.32.png"), New RectangleF(60 - Xincr, y + 2 * yincr + k, 16 * scale, 16 * scale))
            End If
        Catch
        Finally
            SetColorFont(clipindex, False, False, False)
        End Try
    End Function
    Private Sub SsFont_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SsFont0.Click, SsFont1.Click, SsFont2.Click
        ' Tag holds the font slot, 0 to 2. Only slot 0's size feeds the icon scale in CopyGraphic.
        Dim Index As Short = eventSender.tag
        Dim CD As FontDialog = New FontDialog()
        nStyle = FontStyle.Regular
        If eventSender.Font.Bold = True Then
            ' FontStyle values are separate bit flags, so adding them equals Or-ing them.
            nStyle += FontStyle.Bold
        End If
        If eventSender.Font.Italic = True Then
            nStyle += FontStyle.Italic
        End If

        If eventSender.Font.Underline = True Then
            nStyle += FontStyle.Underline
        End If
        'set up properties
        CD.Font = New Font(CStr(eventSender.Font.Name), eventSender.font.size, nStyle)
        CD.Color = eventSender.forecolor
        CD.ShowColor = True
        ' Limits the dialog to sizes 8 to 18. The adjustments below can still move a size one
        ' point past these limits.
        CD.MinSize = 8
        CD.MaxSize = 18
        If CD.ShowDialog() = DialogResult.OK Then
            nStyle = FontStyle.Regular
            If CD.Font.Bold = True Then nStyle += FontStyle.Bold
            If CD.Font.Italic = True Then nStyle += FontStyle.Italic
            If CD.Font.Underline = True Then nStyle += FontStyle.Underline
            eventSender.font = New Font(CD.Font.Name, CD.Font.Size, nStyle)
            eventSender.ForeColor = CD.Color
        End If
        ' This copy runs whether or not the dialog was accepted, so cancelling just rewrites the
        ' control's current font.
        With eventSender
            fntClipStd(clipindex, Index).Bold = .font.bold
            fntClipStd(clipindex, Index).Italic = .Font.Italic
            fntClipStd(clipindex, Index).Underline = .Font.Underline
            fntClipStd(clipindex, Index).Name = .font.name
            fntClipStd(clipindex, Index).Size = .font.size
        End With

        ' colour
        fntClipStd(clipindex, Index).Colour = eventSender.forecolor
        'Size



        If Index < 1 Then
            If fntClipStd(clipindex, Index).Size < fntClipStd(clipindex, Index + 1).Size Then
                MsgBox(fntClipStd(clipindex, Index).Name & " font cannot be smaller than " & fntClipStd(clipindex, Index + 1).Name)
                fntClipStd(clipindex, Index).Size = fntClipStd(clipindex, Index + 1).Size + 1
            End If
        End If
        ' Slot 1 must not be larger than slot 0. If slot 1 is 14 while slot 0 is 12, slot 1
        ' becomes 11.
        If Index < 2 And Index > 0 Then
            If fntClipStd(clipindex, Index).Size > fntClipStd(clipindex, Index - 1).Size Then
                MsgBox(fntClipStd(clipindex, Index).Name & " font cannot be larger than " & fntClipStd(clipindex, Index - 1).Name)
                fntClipStd(clipindex, Index).Size = fntClipStd(clipindex, Index - 1).Size - 1
            End If
        End If
        PicDisplay.Refresh()
        If Not IsNothing(CD) Then CD.Dispose()
    End Sub

    Private Sub SsBck_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SsBCK0.Click

        Dim Index As Short = eventSender.tag
        Dim CD As ColorDialog = New ColorDialog()

        Try
            ' Slot 0 edits this clipboard's own display colour. Any other tag edits the shared
            ' cBackCol.
            If Index = 0 Then
                CD.Color = fntClipCol(clipindex)
            Else
                CD.Color = eventSender.ForeColor
            End If
        Catch
        End Try
        CD.FullOpen = True
        ' Custom swatches are kept in nCustomColour, so choices made here appear again the next
        ' time a dialog opens.
        CD.CustomColors = nCustomColour
        If CD.ShowDialog() = DialogResult.OK Then
            nCustomColour = CD.CustomColors
            eventSender.BackColor = CD.Color
            ' If the chosen colour matches the button's text colour, the button turns white so its
            ' caption stays readable.
            If eventSender.ForeColor.Equals(eventSender.BackColor) = True Then eventSender.BackColor = System.Drawing.Color.White

            If Index = 0 Then
                fntClipCol(clipindex) = CD.Color
                PicDisplay.BackColor = fntClipCol(clipindex)
            Else
                cBackCol = CD.Color
                ' Stored as the ARGB integer in text form.
                WriteSettingsFile("Clipboard Settings", "Background colour", cBackCol.ToArgb.ToString)
            End If
        End If
        PicDisplay.Refresh()
        CD.Dispose()
    End Sub

    Private Sub PnlPref_MouseUp(sender As Object, e As MouseEventArgs) Handles PnlPref.MouseUp
        ' Matches the 10-by-11 red close box painted in the top-right corner of PnlPref_Paint. A
        ' release there collapses the panel to zero height below PicDisplay.
        If e.X >= sender.width - 10 And e.Y <= 10 Then
            PnlPref.Height = 0
            PnlPref.Top = PicDisplay.Height
        End If
    End Sub

    Private Sub PnlPref_Paint(sender As Object, e As PaintEventArgs) Handles PnlPref.Paint
        Dim f As Font = New Font("Arial", 10)
        Dim Br As SolidBrush = New SolidBrush(Color.Black)
        ColourBackground(sender, e)
        e.Graphics.DrawString(GetLocalString("Name"), f, Br, 5, 5)
        ' Each label sits 2 px right of its checkbox and 2 px below its top, so the checkboxes
        ' need no text of their own.
        e.Graphics.DrawString(GetLocalString("Apply weighting to all clipboards"), f, Br, CheckBox1.Left + CheckBox1.Width + 2, CheckBox1.Top + 2)
        e.Graphics.DrawString(GetLocalString("Show authors"), f, Br, CheckBox5.Left + CheckBox5.Width + 2, CheckBox5.Top + 2)
        e.Graphics.DrawString(GetLocalString("Show no remedies"), f, Br, CheckBox6.Left + CheckBox6.Width + 2, CheckBox6.Top + 2)
        e.Graphics.DrawString(GetLocalString("Show book in clipboards charts"), f, Br, CheckBox3.Left + CheckBox3.Width + 2, CheckBox3.Top + 2)
        e.Graphics.DrawString(GetLocalString("Show chapter in clipboards charts"), f, Br, CheckBox7.Left + CheckBox7.Width + 2, CheckBox7.Top + 2)
        e.Graphics.DrawString(GetLocalString("Show remedy count on clipboards/repertorisation charts"), f, Br, CheckBox4.Left + CheckBox4.Width + 2, CheckBox4.Top + 2)
        e.Graphics.DrawString(GetLocalString("Make this clipboard the default"), f, Br, ChkDefault.Left + ChkDefault.Width + 2, ChkDefault.Top + 2)

        Using RedBr As New SolidBrush(System.Drawing.Color.Red), WhitePen As New Pen(Color.White, 2)
            e.Graphics.FillRectangle(RedBr, sender.width - 11, 0, 10, 11)
            e.Graphics.DrawLine(WhitePen, sender.width - 10, 1, sender.width - 2, 8)
            e.Graphics.DrawLine(WhitePen, sender.width - 10, 8, sender.width - 2, 1)
        End Using
        f.Dispose()
        Br.Dispose()
    End Sub

    Public Sub ShowHideRemedies(sender As ToolStripButton)
        bShowClipNoRem = Not bShowClipNoRem
        ' The toolbar buttons are only swapped when Im is set. The flag and the layout below are
        ' updated either way.
        If Not IsNothing(Im) Then
            If bShowClipNoRem Then
                TsbShow.Text = GetLocalString("Show rx")
                TsbShow.Visible = True
                TsbHide.Visible = False
            Else
                TsbHide.Text = GetLocalString("Hide rx")
                TsbShow.Visible = False
                TsbHide.Visible = True
            End If
            ToolStrip2.Refresh()
        End If
        ' Scrolls to the first highlighted symptom of this clipboard. If none is highlighted, the
        ' scroll position is left as it is.
        For i = 0 To ClipSymp.GetUpperBound(1)
            If ClipSymp(clipindex, i).bHighlight Then
                Me.VScrollBar1.Value = i
                Exit For
            End If
        Next
        If Me.WindowState <> FormWindowState.Maximized Then
            Using g As Graphics = PicDisplay.CreateGraphics
                ' PaintPage returns the content height. Adding the form's non-client height and 20
                ' px of margin sizes the window to fit its content.
                Me.Height = PaintPage(PicDisplay, New PaintEventArgs(g, New System.Drawing.Rectangle(0, 0, PicDisplay.Width, PicDisplay.Height))) + Me.Height - PicDisplay.Height + 20
            End Using

            ' Keeps the window from running past the bottom of the desktop.
            If Me.Bottom > DeskTopRct.Bottom Then Me.Height = DeskTopRct.Height - Me.Top
        End If

        ' The bar can only reach Maximum minus LargeChange plus 1. Adding LargeChange lets the
        ' last symptom row be scrolled to.
        VScrollBar1.Maximum = ClipSymp.GetUpperBound(1) + VScrollBar1.LargeChange
        gaCBSet(clipindex).bShowClipNoRem = bShowClipNoRem
        PicDisplay.Refresh()
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' The name goes into the global Username, the form caption and this clipboard's settings,
        ' then the main clip list repaints to show it.
        Username = sender.text
        Text = sender.text
        gaCBSet(clipindex).Username = Username
        fDRAVIRIO.PicClips.Refresh()
    End Sub
    Private Sub PicClips_DragDrop(sender As Object, e As DragEventArgs) Handles PicClips.DragDrop
        ' DragEventArgs gives screen coordinates. After conversion, integer division picks the
        ' row: with nPicClipHt 20, a drop at client y 45 targets clipboard 2.
        Dim pt = PicClips.PointToClient(New Point(e.X, e.Y))
        Dim nIndex = (pt.Y \ nPicClipHt)
        CopyClipReptoClipboard(ClipSymp, clipindex, nIndex, False, 0)
        ' Each clipboard's form is found by the key "C" plus its row number.
        cClipForm("C" & nIndex).Refresh()
        sender.refresh
        PicDisplay.Refresh()
        PicDisplay.Focus()

        cClipForm("C" & nIndex).show
        fDRAVIRIO.PicClips.Refresh()
    End Sub
    Private Sub PicClips_DragEnter(sender As Object, e As DragEventArgs) Handles PicClips.DragEnter
        ' Text drags are marked as copies, and any other data is accepted with every effect.
        If e.Data.GetDataPresent(DataFormats.Text) Then e.Effect = DragDropEffects.Copy Else e.Effect = DragDropEffects.All
    End Sub


    Private Sub PicClips_MouseLeave(sender As Object, e As EventArgs) Handles PicClips.MouseLeave
        npCBIndex = -1
        sender.refresh
    End Sub

    Private Sub PicClips_MouseMove(sender As Object, e As MouseEventArgs) Handles PicClips.MouseMove
        ' npCBIndex is the hovered row. The list repaints only when the pointer enters a different
        ' row.
        Dim nIndex = (e.Y \ nPicClipHt)
        If Not npCBIndex = nIndex Then
            npCBIndex = nIndex
            sender.refresh
        Else
            ' A second move within the same row resets the hover to -1 without repainting. The
            ' next move then counts as a change and repaints.
            npCBIndex = -1
        End If
    End Sub
    Private Sub PicClips_MouseUp(sender As Object, e As MouseEventArgs) Handles PicClips.MouseUp
        Try
            Dim nIndex = (e.Y \ nPicClipHt)
            ' Activates the clicked row's clipboard through fClip, then brings that form forward.
            ' Any failure is ignored.
            ActivateClipboard(nIndex, fClip)

            If PicDisplay.Visible Then PicDisplay.Focus()
            fClip.Show
            fClip.Activate

        Catch ex As Exception
        End Try
    End Sub


End Class
