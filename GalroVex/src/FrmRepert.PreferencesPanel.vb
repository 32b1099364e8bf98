' Runs the repertorisation form's preferences panel and chart display options. Each option
' checkbox copies its state into a shared flag, and most of them also persist it through
' WriteSettingsFile. Every option handler then repaints PicAna, PicData, PicRem and PicSymp so the
' charts reflect the change. The panel paints its own captions and a red close box, which the
' MouseUp handler hit-tests to collapse the panel below PicData; resizing PicData also repositions
' and collapses it. A font button edits the fntStd entry chosen by its Tag, and LoadXRefData fills
' asRepXRefData from row clipindex of ClipSymp.
Imports VB = Microsoft.VisualBasic
Imports C1.C1Zip
Partial Friend Class FrmRepert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The button's Tag picks the fntStd entry to edit, and the button's own font and fore colour
    ''' serve both as the dialog's starting values and as the display of the result.
    ''' </summary>
    Private Sub SsBCK1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SsBCK1.Click
        Dim nIndex As Integer
        nIndex = CInt(sender.tag)
        'show font and colour dialog
        'store in current font settings
        Dim fCommDlg As New FontDialog
        ' Style flags are summed, and each is a distinct bit added at most once, so the sum equals
        ' their Or; for example, bold plus underline gives 1 + 4 = 5.
        modDeclare.nStyle = FontStyle.Regular
        If sender.Font.Bold Then modDeclare.nStyle = modDeclare.nStyle + 1
        If sender.Font.Italic Then modDeclare.nStyle = modDeclare.nStyle + FontStyle.Italic
        If sender.Font.Underline Then modDeclare.nStyle = modDeclare.nStyle + FontStyle.Underline
        fCommDlg.Font = New Font(CStr(sender.Font.Name), CSng(sender.font.size), modDeclare.nStyle)
        fCommDlg.Color = sender.forecolor
        fCommDlg.ShowColor = True
        ' MinSize and MaxSize both equal the current size, which limits the dialog's size choice
        ' to that one value: face, style and colour can change, but size cannot.
        fCommDlg.MinSize = sender.font.size
        fCommDlg.MaxSize = sender.font.size
        If fCommDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            modDeclare.nStyle = FontStyle.Regular
            If fCommDlg.Font.Bold Then modDeclare.nStyle = modDeclare.nStyle + FontStyle.Bold
            If fCommDlg.Font.Italic Then modDeclare.nStyle = modDeclare.nStyle + FontStyle.Italic
            If fCommDlg.Font.Underline Then modDeclare.nStyle = modDeclare.nStyle + FontStyle.Underline
            sender.font = New Font(fCommDlg.Font.Name, fCommDlg.Font.Size, modDeclare.nStyle)
            sender.ForeColor = fCommDlg.Color
        End If
        ' This copy runs whether or not the dialog was confirmed; on Cancel it writes the button's
        ' unchanged font back into fntStd(nIndex).
        With sender
            modDeclare.fntStd(nIndex).Bold = .font.Bold
            modDeclare.fntStd(nIndex).Italic = .Font.Italic
            modDeclare.fntStd(nIndex).Underline = .Font.Underline
            modDeclare.fntStd(nIndex).Name = .font.name
            modDeclare.fntStd(nIndex).Size = .font.size
        End With
        With modDeclare.fntStd(nIndex)
            .Colour = sender.forecolor
        End With
        ' Both values are cleared before the four repaints below, so those repaints see zero after
        ' any font edit.
        modDeclare.nRemHt = 0
        modDeclare.nRemWid = 0
        PicAna.Refresh()
        PicData.Refresh()
        PicRem.Refresh()
        PicSymp.Refresh()
        fCommDlg.Dispose()
    End Sub

    ''' <summary>
    ''' Hit-tests the 10 by 10 close box that PnlPref_Paint draws in the top-right corner. A release
    ''' there collapses the panel to zero height and places its top just under PicData, the same
    ''' spot PicData_Resize uses.
    ''' </summary>
    Private Sub PnlPref_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlPref.MouseUp
        If e.X >= sender.width - 10 And e.Y <= 10 Then
            PnlPref.Height = 0
            PnlPref.Top = PicData.Height + PicData.Top
        End If
    End Sub

    Private Sub PnlPref_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlPref.Paint
        Dim fTitle As New Font("Arial", 8)
        Dim bBrush As New SolidBrush(Color.Black)

        ColourBackground(sender, e)
        ' Each caption goes through GetLocalString and is drawn 2 pixels right of its checkbox and
        ' 2 pixels down, so moving a checkbox moves its caption with it.
        e.Graphics.DrawString(GetLocalString("3D"), fTitle, bBrush, CheckBox1.Left + CheckBox1.Width + 2, CheckBox1.Top + 2)
        e.Graphics.DrawString(GetLocalString("Number rubrics"), fTitle, bBrush, CheckBox2.Left + CheckBox2.Width + 2, CheckBox2.Top + 2)
        e.Graphics.DrawString(GetLocalString("Show book"), fTitle, bBrush, CheckBox3.Left + CheckBox3.Width + 2, CheckBox3.Top + 2)
        e.Graphics.DrawString(GetLocalString("Show chapter"), fTitle, bBrush, CheckBox9.Left + CheckBox9.Width + 2, CheckBox9.Top + 2)
        e.Graphics.DrawString(GetLocalString("Show remedy count"), fTitle, bBrush, CheckBox4.Left + CheckBox4.Width + 2, CheckBox4.Top + 2)
        e.Graphics.DrawString(GetLocalString("Show gridlines round rubrics"), fTitle, bBrush, CheckBox5.Left + CheckBox5.Width + 2, CheckBox5.Top + 2)
        e.Graphics.DrawString(GetLocalString("Automatically update repertorisation"), fTitle, bBrush, CheckBox6.Left + CheckBox6.Width + 2, CheckBox6.Top + 2)
        e.Graphics.DrawString(GetLocalString("Apply repertorisation equalisation"), fTitle, bBrush, CheckBox7.Left + CheckBox7.Width + 2, CheckBox7.Top + 2)
        e.Graphics.DrawString(GetLocalString("Filters are cumulative"), fTitle, bBrush, CheckBox8.Left + CheckBox8.Width + 2, CheckBox8.Top + 2)
        e.Graphics.DrawString(GetLocalString("Show remedy numbers"), fTitle, bBrush, CheckBox10.Left + CheckBox10.Width + 2, CheckBox10.Top + 2)
        e.Graphics.DrawString(GetLocalString("Show kingdom colours"), fTitle, bBrush, CheckBox11.Left + CheckBox11.Width + 2, CheckBox11.Top + 2)
        e.Graphics.DrawString(GetLocalString("Show grade totals"), fTitle, bBrush, CheckBox12.Left + CheckBox12.Width + 2, CheckBox12.Top + 2)
        e.Graphics.DrawString(GetLocalString("Retain chart settings on restart of Vision"), fTitle, bBrush, CheckBox13.Left + CheckBox13.Width + 2, CheckBox13.Top + 2)
        ' The red square spans x from width-11 to width-1 and y from 0 to 10, with a white X
        ' inside, matching PnlPref_MouseUp's test of e.X >= width-10 and e.Y <= 10; a width of 200
        ' puts the box at x 189 to 199.
        Using bRed As New SolidBrush(Color.Red), pWhite As New Pen(System.Drawing.Color.White, 2)
            e.Graphics.FillRectangle(bRed, sender.width - 11, 0, 10, 10)
            e.Graphics.DrawLine(pWhite, sender.width - 10, 1, sender.width - 2, 8)
            e.Graphics.DrawLine(pWhite, sender.width - 10, 8, sender.width - 2, 1)
        End Using
        bBrush.Dispose()
        fTitle.Dispose()
    End Sub

    Private Sub PicData_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicData.Resize
        ' Keeps the panel's right side 16 pixels in from the form's width and its top at PicData's
        ' bottom plus nPnlPrefOffset; the height of 0 means any resize of PicData also closes the
        ' panel.
        PnlPref.SetBounds(Me.Width - PnlPref.Width - 16, sender.Height + sender.top + nPnlPrefOffset, PnlPref.Width, 0)
    End Sub

    ''' <summary>
    ''' PicData.Resize is handled here as well as in PicData_Resize, so both handlers run when
    ''' PicData resizes.
    ''' </summary>
    Private Sub PicBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicAna.Resize, PicData.Resize, PicRem.Resize, PicSymp.Resize
        sender.refresh()
    End Sub
    Public Sub LoadXRefData()
        Dim iLoop As Integer
        Dim nNumXRefs As Integer
        'count xrefs
        ReDim asRepXRefData(0)
        Try
            ' Scans the columns of ClipSymp in row clipindex, from 0 up to the upper bound of the
            ' second dimension.
            nNumXRefs = ClipSymp.GetUpperBound(1)
            For iLoop = 0 To nNumXRefs
                If Not IsNothing(ClipSymp(clipindex, iLoop).strRubric) Then
                    If ClipSymp(clipindex, iLoop).strRubric.Length > 0 Then
                        ' Growing the array to iLoop rather than by one keeps asRepXRefData
                        ' indexed like ClipSymp's columns, while empty columns keep default
                        ' entries; rubrics only at columns 0 and 3 give a length of 4 with entries
                        ' 1 and 2 unset.
                        ReDim Preserve asRepXRefData(iLoop)
                        asRepXRefData(iLoop) = RepReadXRef(ClipSymp(clipindex, iLoop).lOrdRef)
                    End If
                End If
            Next iLoop
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each option handler copies its checkbox into a shared flag, writes it as "True" or "False"
    ''' under a section and key in the settings file, then repaints the four chart boxes.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        boo3D = CheckBox1.Checked
        WriteSettingsFile("Settings", "Charts 3D", boo3D.ToString)
        PicAna.Refresh()
        PicData.Refresh()
        PicRem.Refresh()
        PicSymp.Refresh()
    End Sub

    ''' <summary>
    ''' This option is kept only in bnRubNum; no settings key is written for it.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        bnRubNum = CheckBox2.Checked
        PicAna.Refresh()
        PicData.Refresh()
        PicRem.Refresh()
        PicSymp.Refresh()
    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        bShowBkRep = CheckBox3.Checked
        WriteSettingsFile("Settings", "Show book repert chart", bShowBkRep.ToString)
        PicAna.Refresh()
        PicData.Refresh()
        PicRem.Refresh()
        PicSymp.Refresh()
    End Sub


    Private Sub CheckBox4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        bShowRemCountRep = CheckBox4.Checked
        WriteSettingsFile("Settings", "Show Remedy Count Repert Chart", bShowRemCountRep.ToString)
        PicAna.Refresh()
        PicData.Refresh()
        PicRem.Refresh()
        PicSymp.Refresh()
    End Sub

    Private Sub CheckBox5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged
        bShowRubricGridLines = CheckBox5.Checked
        WriteSettingsFile("Repertorisation", "GridLines", bShowRubricGridLines.ToString)
        PicAna.Refresh()
        PicData.Refresh()
        PicRem.Refresh()
        PicSymp.Refresh()
    End Sub

    Private Sub CheckBox6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged
        bAutoRepert = CheckBox6.Checked
        WriteSettingsFile("Settings", "Automatically re-repertorise", bAutoRepert.ToString)
        PicAna.Refresh()
        PicData.Refresh()
        PicRem.Refresh()
        PicSymp.Refresh()
    End Sub

    Private Sub CheckBox7_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox7.CheckedChanged
        bEqualisation = CheckBox7.Checked
        WriteSettingsFile("Settings", "Repertorisation equalisation", bEqualisation.ToString)
        PicAna.Refresh()
        PicData.Refresh()
        PicRem.Refresh()
        PicSymp.Refresh()
    End Sub


    Private Sub CheckBox9_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox9.CheckedChanged
        ' Here sender is CheckBox9, the only control wired to this handler, and its state is read
        ' late-bound.
        bShowChapRep = CBool(sender.Checked)
        WriteSettingsFile("Settings", "Show chapter repert chart", bShowChapRep.ToString)
        PicAna.Refresh()
        PicData.Refresh()
        PicRem.Refresh()
        PicSymp.Refresh()
    End Sub

    Private Sub MnuCopytoWClip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCopytoWClip.Click
        ' Passes the menu click's event args straight through to CopyToCB.
        CopyToCB(e)
    End Sub

End Class
