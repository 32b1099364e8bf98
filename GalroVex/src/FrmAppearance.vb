' Lets the user pick a block shape (ellipse or rounded rectangle), its width and height, and the
' fonts and colours for the rubric and remedy text, with a live preview. The flag bRX decides
' which shared globals the form edits: szRxCaraBlock and nRxCaraBlock, or szCaraBlock and
' nCaraBlock, so it must be set before the form loads. Load copies those globals into the radio
' buttons and trackbars, the scroll and radio handlers write changes straight back and repaint,
' and Panel1_Paint draws a sample block from them. Closing writes shape and size to the settings
' file, while font names and colours reach SaveFontSettings only through Button1.
Imports System.ComponentModel

Public Class FrmAppearance
    Inherits Windows.Forms.Form

    ''' <summary>
    ''' Chooses the remedy-compare set (True) or the repertory set (False) of style globals and
    ''' settings keys; every handler branches on it.
    ''' </summary>
    Friend bRX As Boolean

    ''' <summary>
    ''' Draws small samples beside the two radio buttons, an ellipse for RadioButton1 and a bordered
    ''' rounded rectangle for RadioButton2. Adding GroupBox1.Top turns each button's group-box Top
    ''' into a form coordinate.
    ''' </summary>
    Private Sub Mybase_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim bsb As Drawing.SolidBrush
        bsb = New Drawing.SolidBrush(Drawing.Color.Orange)

        e.Graphics.FillEllipse(bsb, GroupBox1.Width, GroupBox1.Top + RadioButton1.Top, 30, 20)

        FillRoundRect(e.Graphics, bsb, GroupBox1.Width, GroupBox1.Top + RadioButton2.Top, 30, 20, 6)
        Using pn As New Pen(Color.Brown, 1)
            DrawRoundRect(e.Graphics, pn, GroupBox1.Width, GroupBox1.Top + RadioButton2.Top, 30, 20, 6)
        End Using

        ' The same brush is reused in black for the two captions, each drawn one font height above
        ' its combo box.
        bsb.Color = Color.Black
        e.Graphics.DrawString(GetLocalString("Rubric font"), Me.Font, bsb, ComboBox1.Left, ComboBox1.Top - Me.FontHeight)
        e.Graphics.DrawString(GetLocalString("Remedy font"), Me.Font, bsb, ComboBox2.Left, ComboBox2.Top - Me.FontHeight)

        bsb.Dispose()
        bsb = Nothing
    End Sub

    ''' <summary>
    ''' Centres the current block in the panel: left = (panel width - block width) / 2, so a 60-wide
    ''' block in a 200-wide panel starts at x 70. Ellipse mode draws "999" in fntStd(20) unchanged,
    ''' while rounded-rectangle mode resizes that font to fit the block.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Dim bsb As Drawing.SolidBrush
        Dim sf As Drawing.StringFormat

        bsb = New Drawing.SolidBrush(Drawing.Color.Orange)
        sf = New Drawing.StringFormat
        sf.Alignment = Drawing.StringAlignment.Center
        sf.LineAlignment = Drawing.StringAlignment.Center

        If RadioButton1.Checked Then
            If bRX Then
                ' sender is typed Object, so width and height are resolved late-bound at run time.
                e.Graphics.FillEllipse(bsb, (sender.width - szRxCaraBlock.Width) / 2, (sender.height - szRxCaraBlock.Height) / 2, szRxCaraBlock.Width, szRxCaraBlock.Height)
                Using fnt As New Font(fntStd(20).Name, fntStd(20).Size), tb As New SolidBrush(fntStd(20).Colour)
                    e.Graphics.DrawString("999", fnt, tb, New RectangleF((sender.width - szRxCaraBlock.Width) / 2, (sender.height - szRxCaraBlock.Height) / 2, szRxCaraBlock.Width, szRxCaraBlock.Height), sf)
                End Using
            Else
                e.Graphics.FillEllipse(bsb, (sender.width - szCaraBlock.Width) / 2, (sender.height - szCaraBlock.Height) / 2, szCaraBlock.Width, szCaraBlock.Height)
                Using fnt As New Font(fntStd(20).Name, fntStd(20).Size), tb As New SolidBrush(fntStd(20).Colour)
                    e.Graphics.DrawString("999", fnt, tb, New RectangleF((sender.width - szCaraBlock.Width) / 2, (sender.height - szCaraBlock.Height) / 2, szCaraBlock.Width, szCaraBlock.Height), sf)
                End Using
            End If
        Else
            If bRX Then
                ' The height comes from TrackBar2.Value, which Load and the scroll handler keep
                ' equal to the block height. The corner radius is (width + height) / 8, so a 60 by
                ' 20 block gets 10.
                FillRoundRect(e.Graphics, bsb, (sender.width - szRxCaraBlock.Width) / 2, (sender.height - szRxCaraBlock.Height) / 2, szRxCaraBlock.Width, TrackBar2.Value, (szRxCaraBlock.Width + szRxCaraBlock.Height) / 8)
                Using pn As New Pen(Color.DarkOrange, 1)
                    DrawRoundRect(e.Graphics, pn, (sender.width - szRxCaraBlock.Width) / 2, (sender.height - szRxCaraBlock.Height) / 2, szRxCaraBlock.Width, TrackBar2.Value, (szRxCaraBlock.Width + szRxCaraBlock.Height) / 8)
                End Using

                Dim lcfnt As Font = New Font(fntStd(20).Name, fntStd(20).Size)

                ' nStyle is not declared in this method. It is built from FontStyle flag values:
                ' Bold 1, Italic 2, Underline 4, so bold italic gives 3.
                nStyle = FontStyle.Regular
                If fntStd(20).Bold Then nStyle += 1
                If fntStd(20).Italic Then nStyle += 2
                If fntStd(20).Underline Then nStyle += 4
                Dim lcOld As Font = lcfnt
                lcfnt = New Font(lcOld, nStyle)
                lcOld.Dispose()
                Dim lnLastSize As Single = lcfnt.Size

                ' Grows the font one point at a time until its line height reaches 90% of the
                ' block height, for example 36 for a 40-high block.
                Do Until lcfnt.Height >= szRxCaraBlock.Height * 0.9
                    lcOld = lcfnt
                    lcfnt = New Font(lcOld.Name, lcOld.Size + 1, nStyle)
                    lcOld.Dispose()
                    ' If creating the font did not change the size, further growth is impossible,
                    ' so the loop stops rather than spinning forever.
                    If lnLastSize = lcfnt.Size Then Exit Do
                    lnLastSize = lcfnt.Size
                Loop
                ' Steps back one point after an overshoot so the text stays below the 90% line.
                If lcfnt.Height > szRxCaraBlock.Height * 0.9 Then
                    lcOld = lcfnt
                    lcfnt = New Font(lcOld.Name, lcOld.Size - 1, nStyle)
                    lcOld.Dispose()
                End If
                Using tb As New SolidBrush(fntStd(20).Colour)
                    e.Graphics.DrawString("999", lcfnt, tb, New RectangleF((sender.width - szRxCaraBlock.Width) / 2, (sender.height - szRxCaraBlock.Height) / 2, szRxCaraBlock.Width, szRxCaraBlock.Height), sf)
                End Using
                lcfnt.Dispose()
            Else
                ' Same drawing and font fitting as the branch above, applied to szCaraBlock.
                FillRoundRect(e.Graphics, bsb, (sender.width - szCaraBlock.Width) / 2, (sender.height - szCaraBlock.Height) / 2, szCaraBlock.Width, TrackBar2.Value, (szCaraBlock.Width + szCaraBlock.Height) / 8)
                Using pn As New Pen(Color.DarkOrange, 1)
                    DrawRoundRect(e.Graphics, pn, (sender.width - szCaraBlock.Width) / 2, (sender.height - szCaraBlock.Height) / 2, szCaraBlock.Width, TrackBar2.Value, (szCaraBlock.Width + szCaraBlock.Height) / 8)
                End Using

                Dim lcfnt As Font = New Font(fntStd(20).Name, fntStd(20).Size)

                nStyle = FontStyle.Regular
                If fntStd(20).Bold Then nStyle += 1
                If fntStd(20).Italic Then nStyle += 2
                If fntStd(20).Underline Then nStyle += 4
                Dim lcOld As Font = lcfnt
                lcfnt = New Font(lcOld, nStyle)
                lcOld.Dispose()
                Dim lnLastSize As Single = lcfnt.Size

                Do Until lcfnt.Height >= szCaraBlock.Height * 0.9
                    lcOld = lcfnt
                    lcfnt = New Font(lcOld.Name, lcOld.Size + 1, nStyle)
                    lcOld.Dispose()
                    If lnLastSize = lcfnt.Size Then Exit Do
                    lnLastSize = lcfnt.Size
                Loop
                If lcfnt.Height > szCaraBlock.Height * 0.9 Then
                    lcOld = lcfnt
                    lcfnt = New Font(lcOld.Name, lcOld.Size - 1, nStyle)
                    lcOld.Dispose()
                End If
                Using tb As New SolidBrush(fntStd(20).Colour)
                    e.Graphics.DrawString("999", lcfnt, tb, New RectangleF((sender.width - szCaraBlock.Width) / 2, (sender.height - szCaraBlock.Height) / 2, szCaraBlock.Width, szCaraBlock.Height), sf)
                End Using
                lcfnt.Dispose()
            End If
        End If

        sf.Dispose()
        bsb.Dispose()
    End Sub

    ''' <summary>
    ''' Both trackbars share this handler: TrackBar1 always sets width and TrackBar2 height of the
    ''' active block. Refresh repaints the whole form, Panel1 included.
    ''' </summary>
    Private Sub TrackBar_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll, TrackBar2.Scroll
        If bRX Then
            szRxCaraBlock.Width = TrackBar1.Value
            szRxCaraBlock.Height = TrackBar2.Value
        Else
            szCaraBlock.Width = TrackBar1.Value
            szCaraBlock.Height = TrackBar2.Value
        End If
        Refresh()
    End Sub

    ''' <summary>
    ''' Runs on every close, including the one Button1 triggers, so shape and size are saved even
    ''' when font changes are not. The size is stored as "width:height".
    ''' </summary>
    Private Sub FrmAppearance_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        If bRX Then
            WriteSettingsFile("Settings", "Remedy Compare Style", nRxCaraBlock.ToString)
            WriteSettingsFile("Settings", "Remedy Compare Dimension", szRxCaraBlock.Width.ToString & ":" & szRxCaraBlock.Height)
        Else
            WriteSettingsFile("Settings", "Repertory Style", nCaraBlock.ToString)
            WriteSettingsFile("Settings", "Repertory Dimension", szCaraBlock.Width.ToString & ":" & szCaraBlock.Height)
        End If
    End Sub

    ''' <summary>
    ''' SetLocalText runs first, then the stored style is mapped to a radio button: 0 selects the
    ''' ellipse and any other value the rounded rectangle. Assigning a TrackBar.Value outside the
    ''' bar's Minimum and Maximum throws.
    ''' </summary>
    Private Sub FrmAppearance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fntFamily As FontFamily
        Dim fmfs() As FontFamily
        Dim fc As Drawing.Text.InstalledFontCollection

        SetLocalText(Me)

        If bRX Then
            If nRxCaraBlock = 0 Then
                RadioButton1.Checked = True
            Else
                RadioButton2.Checked = True
            End If
            TrackBar1.Value = szRxCaraBlock.Width
            TrackBar2.Value = szRxCaraBlock.Height
        Else
            If nCaraBlock = 0 Then
                RadioButton1.Checked = True
            Else
                RadioButton2.Checked = True
            End If
            TrackBar1.Value = szCaraBlock.Width
            TrackBar2.Value = szCaraBlock.Height
        End If

        fc = New Drawing.Text.InstalledFontCollection
        fmfs = fc.Families()

        ' Both combo boxes list every installed font family. The current fntStd(12) and fntStd(14)
        ' names are selected only when found, otherwise nothing is selected.
        For Each fntFamily In fmfs
            ComboBox1.Items.Add(fntFamily.Name)
            ComboBox2.Items.Add(fntFamily.Name)
        Next

        If ComboBox1.Items.IndexOf((fntStd(12).Name)) >= 0 Then ComboBox1.SelectedIndex = ComboBox1.Items.IndexOf((fntStd(12).Name))
        If ComboBox2.Items.IndexOf((fntStd(14).Name)) >= 0 Then ComboBox2.SelectedIndex = ComboBox2.Items.IndexOf((fntStd(14).Name))
        ' The colour buttons show the current colours; Button23_Click uses each button's Tag as
        ' its fntStd index.
        Button2.BackColor = fntStd(12).Colour
        Button3.BackColor = fntStd(14).Colour
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Empty combo text keeps the existing font name. Colours chosen earlier already sit in
        ' fntStd and are saved here too.
        If ComboBox1.Text.Length > 0 Then fntStd(12).Name = ComboBox1.Text
        If ComboBox2.Text.Length > 0 Then fntStd(14).Name = ComboBox2.Text
        SaveFontSettings("Rep Symptom Font", fntStd(12))
        SaveFontSettings("Rep Cell Font", fntStd(14))
        Me.Close()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the button losing its check as well, so only the newly checked one
    ''' acts, storing 0 for ellipse or 1 for rounded rectangle.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged
        If CBool(sender.checked) Then
            If sender Is RadioButton1 Then
                If bRX Then
                    nRxCaraBlock = 0
                Else
                    nCaraBlock = 0
                End If
            ElseIf sender Is RadioButton2 Then
                If bRX Then
                    nRxCaraBlock = 1
                Else
                    nCaraBlock = 1
                End If
            End If
            Panel1.Refresh()
        End If
    End Sub

    Private Sub Button23_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click, Button3.Click
        Dim cd As ColorDialog
        cd = New ColorDialog
        With cd
            ' Any failure while reading the current colour is swallowed, so the dialog then opens
            ' with its own default colour.
            Try : .Color = fntStd(sender.tag).Colour : Catch ex As Exception : End Try
            If .ShowDialog = DialogResult.OK Then
                ' The chosen colour goes into fntStd at once, but it is written to settings only
                ' when Button1 saves.
                CType(sender, Button).BackColor = .Color
                fntStd(sender.tag).Colour = .Color
            End If
        End With
        cd = Nothing
    End Sub

End Class
