' Handles the repertorisation form's preference controls, toolbar buttons, mouse-wheel scrolling
' and a hover popup that shows details for a remedy link or a rubric translation. The popup path
' runs in stages. TmrPopup_Tick finds what lies under mseX/mseY and packs "rubric|extra text" into
' PicRemPopup.Tag. It then sizes PnlRPUTitle and shows the popup. PnlRPUTitle_Paint and
' PicRemPopup_Paint read that Tag back, and nPopupValue picks the mode: 1 draws remedy sources or
' the author, and -1 draws a translation. Mouse movement over the pictures stops the timer and
' hides the popup, and UndoAction pops OUndo entries to restore rubrics before repertorising
' again.
Option Compare Text
Imports PVS.MediaPlayer.Controls.Audio
Imports System.IO
Imports GalroVex.modDeclare
Imports PVS.MediaPlayer.Audio
Imports System.Data.OleDb
Imports OxyPlot
Imports OxyPlot.Series
Imports OxyPlot.WindowsForms

Partial Friend Class FrmRepert
    Inherits System.Windows.Forms.Form
#Region "Declarations"

#End Region
#Region "Preferences"
    ''' <summary>
    ''' Portrait and landscape act as a pair of exclusive checks: the clicked item is checked
    ''' through late binding on sender and the other is cleared.
    ''' </summary>
    Private Sub MnuOrientP_Click(sender As Object, e As EventArgs) Handles MnuOrientP.Click
        sender.checked = True
        MnuOrientL.Checked = False
    End Sub
    Private Sub MnuOrientL_Click(sender As Object, e As EventArgs) Handles MnuOrientL.Click
        sender.checked = True
        MnuOrientP.Checked = False
    End Sub
    ''' <summary>
    ''' Keeps the cumulative-filter flag in bCumulative and saves it under the "Settings" section,
    ''' so it takes effect now and on later runs.
    ''' </summary>
    Private Sub CheckBox8_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox8.CheckedChanged
        bCumulative = CheckBox8.Checked
        WriteSettingsFile("Settings", "Cumulative filters", bCumulative.ToString)
    End Sub
    ''' <summary>
    ''' Saves the numbering choice under "Repertorisation" and redraws PicRem at once so the remedy
    ''' picture shows or drops the numbers.
    ''' </summary>
    Private Sub CheckBox10_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox10.CheckedChanged
        bNumbered = CheckBox10.Checked
        WriteSettingsFile("Repertorisation", "Show Numbered remedies", bNumbered.ToString)
        PicRem.Refresh()
    End Sub
    ''' <summary>
    ''' Collapses the preferences panel to zero height and sets its top to the bottom edge of
    ''' PicData, so it takes no space in the layout.
    ''' </summary>
    Public Sub HidePrefs()
        'Hide prefs
        PnlPref.Height = 0
        PnlPref.Top = PicData.Height + PicData.Top
    End Sub
    ''' <summary>
    ''' FrmAppearance is modal, so everything after ShowDialog runs once the dialog closes. nRemHt
    ''' and nRemWid are zeroed before the three pictures redraw and ResizeRepForm runs, so they
    ''' start from zero and not from sizes set under the old appearance.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim f As New FrmAppearance
        f.bRX = False
        f.ShowDialog()
        nRemHt = 0
        nRemWid = 0
        PicData.Refresh()
        PicSymp.Refresh()
        PicRem.Refresh()
        ResizeRepForm(Me)
    End Sub

    ''' <summary>
    ''' Hides the kingdom key panel and stops its own timer, so it fires only once per start.
    ''' </summary>
    Private Sub TmrKingdomKey_Tick(sender As System.Object, e As System.EventArgs) Handles TmrKingdomKey.Tick
        PnlKingdomKey.Visible = False
        TmrKingdomKey.Stop()
    End Sub
#End Region
#Region "Scroll Wheel functions"
    ''' <summary>
    ''' Shared by the form, PicSymp and PicData. One wheel notch is a Delta of 120, and the sign is
    ''' flipped so that rolling up lowers the scroll value: Delta 240 gives i = -2. The Double
    ''' result is rounded into the Integer, so a Delta of 60 gives 0. The sum is clamped to the
    ''' bar's Minimum..Maximum.
    ''' </summary>
    Private Sub PicSymp_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel, PicSymp.MouseWheel, PicData.MouseWheel
        Dim i As Integer

        i = -e.Delta / 120
        If VScroll1.Value + i > VScroll1.Maximum Then
            VScroll1.Value = VScroll1.Maximum
        ElseIf VScroll1.Value + i < VScroll1.Minimum Then
            VScroll1.Value = VScroll1.Minimum
        Else
            VScroll1.Value += i
        End If
    End Sub
#End Region
#Region "Repert Popup"

    Private Sub PicRemPopup_LostFocus(sender As Object, e As EventArgs) Handles PicRemPopup.LostFocus
        PicRemPopup.Visible = False
    End Sub
    ''' <summary>
    ''' Focus moves to HScroll2 first, then Panel4 toggles and is raised above the other controls.
    ''' </summary>
    Private Sub TsbFindRx_Click(sender As Object, e As EventArgs) Handles TsbFindRx.Click
        HScroll2.Select()
        Panel4.Visible = Not Panel4.Visible
        Panel4.BringToFront()
    End Sub
    Private Sub TsbCopy_Click(sender As Object, e As EventArgs) Handles TsbCopy.Click
        CopyToCB(e)
    End Sub
    Private Sub TsbPrint_Click(sender As Object, e As EventArgs) Handles TsbPrint.Click
        MnuFPrint_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Flips the rule-out flag and mirrors it on the button. Repertorise(False) then recomputes so
    ''' the results follow the new setting at once.
    ''' </summary>
    Private Sub TsbRuleOut_Click(sender As Object, e As EventArgs) Handles TsbRuleOut.Click
        bRuleOut = Not bRuleOut
        TsbRuleOut.Checked = bRuleOut
        Repertorise(False)
    End Sub
    ''' <summary>
    ''' RxInfo runs only after strRemedy has been set.
    ''' </summary>
    Private Sub TsbRxInfo_Click(sender As Object, e As EventArgs) Handles TsbRxInfo.Click
        If Not IsNothing(strRemedy) Then
            RxInfo()
        End If
    End Sub
    Private Sub TsbMMRx_Click(sender As Object, e As EventArgs) Handles TsbMMRx.Click
        If Not IsNothing(strRemedy) Then
            SetMatMedRemedy(strRemedy)
            MatMedLink()
            ' The form is minimised so fDRAVIRIO can come forward.
            WindowState = FormWindowState.Minimized
            fDRAVIRIO.Select()
        End If
    End Sub
    Private Sub TsbFamMembers_Click(sender As Object, e As EventArgs) Handles TsbFamMembers.Click
        OpenFamliyInfo(strRemedy)
    End Sub
    ''' <summary>
    ''' Draws the popup body in one of two modes. When nPopupValue is 1 it reads the link at nRemSel
    ''' in arrRLink and draws the link text, the second Tag part and then either each publication
    ''' for the drug (bVersion2) or the author found by author code. When it is -1 it draws the
    ''' rubric and sEnglish. The outer Catch is empty, so any drawing error just leaves the popup
    ''' partly drawn.
    ''' </summary>
    Private Sub PicRemPopup_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles PicRemPopup.Paint
        Dim n As Integer
        Dim s As String = ""
        Dim d As Drug
        Dim rpRemPopup As Rectangle
        Dim sh As SizeF
        Dim rfRemPopup As RectangleF
        Dim ptOff As PointF
        Dim fntRemPopup(3) As Font
        Try
            ' The rectangle is one pixel smaller than the control so the 1-pixel outline stays
            ' inside the client area.
            rpRemPopup = New Rectangle(0, 0, sender.Width - 1, sender.Height - 1)
            Using pOutline As New Pen(Color.DarkSlateGray, 1)
                e.Graphics.DrawRectangle(pOutline, rpRemPopup)
            End Using
            ' DataView.Find searches the sort key, so this sort makes the later dvAuth.Find(n)
            ' look up by author number.
            dvAuth.Sort = "Author Number"

            If nPopupValue = 1 Then
                If Not IsNothing(arrRLink) Then
                    n = CType(arrRLink.Item(nRemSel), [Hyper]).AuthorCode
                    s = CType(arrRLink.Item(nRemSel), [Hyper]).hypertext
                    Try
                        ' dRem is read in its own Try, and on failure a new Drug is used so the
                        ' source loop reads default fields.
                        d = CType(arrRLink.Item(nRemSel), [Hyper]).dRem
                    Catch ex As Exception
                        d = New Drug
                    End Try
                End If
                SetColorFont(19, False, False, False)
                ' The four fonts share the name and size of fntStd(19): underline for the heading,
                ' bold for authors, italic for titles and regular for magazine and year.
                fntRemPopup(0) = New Font(fntStd(19).Name, fntStd(19).Size, FontStyle.Underline)
                fntRemPopup(1) = New Font(fntStd(19).Name, fntStd(19).Size, FontStyle.Bold)
                fntRemPopup(2) = New Font(fntStd(19).Name, fntStd(19).Size, FontStyle.Italic)
                fntRemPopup(3) = New Font(fntStd(19).Name, fntStd(19).Size, FontStyle.Regular)
                With rpRemPopup
                    .X = 0
                    ' The frame stops at the left edge of VscRemPopup so it does not run under the
                    ' scroll bar.
                    .Width = PicRemPopup.Width - VscRemPopup.Width
                    .Y = 0
                    .Height = PicRemPopup.Height
                End With
                Using pFrame As New Pen(Color.DarkSlateGray, 2)
                    e.Graphics.DrawRectangle(pFrame, rpRemPopup)
                End Using
                rpRemPopup.Height = fFont.Height
                sh = e.Graphics.MeasureString(sender.tag, fFont)
                rfRemPopup.X = 0
                ' Text scrolls by whole font lines below the title. For example, a scroll value of
                ' 3, font height 16 and title height 18 give Y = -48 + 18 + 4 = -26, so the first
                ' lines are pushed up out of view.
                rfRemPopup.Y = (-VscRemPopup.Value * fFont.Height) + PnlRPUTitle.Height + 4
                rfRemPopup.Width = sender.Width - 5
                ' The 50 is only a starting height. After each string, the Y from GetPrintLimit is
                ' added to the next start, and a zero height becomes 10 before drawing.
                rfRemPopup.Height = 50
                If s.Length > 0 Then
                    ptOff = GetPrintLimit(s, fFont, rfRemPopup, e.Graphics)
                End If
                If rfRemPopup.Height = 0 Then rfRemPopup.Height = 10
                e.Graphics.DrawString(s, fFont, bBr, rfRemPopup)
                If s.Length > 0 Then rfRemPopup.Y += (ptOff.Y + fFont.Height)
                ' The Tag holds "rubric|long name", and the second part is drawn only when the
                ' split yields more than one piece.
                If CStr(sender.tag).Split("|").GetLength(0) > 1 Then
                    s = CStr(sender.tag).Split("|")(1)
                    If s.Length > 0 Then
                        ptOff = GetPrintLimit(s, fFont, rfRemPopup, e.Graphics)
                    End If
                    If rfRemPopup.Height = 0 Then rfRemPopup.Height = 10
                    e.Graphics.DrawString(s, fFont, bBr, rfRemPopup)
                    If s.Length > 0 Then rfRemPopup.Y += (ptOff.Y + fFont.Height)
                End If
                If IsNothing(dvAuth) Then Exit Sub
                If IsNothing(dvPub) Then Exit Sub
                ' bVersion2 chooses between listing every source publication of the drug and
                ' looking up a single author by the link's author code.
                If bVersion2 Then
                    If d.iLibCt > 0 Then
                        s = GetLocalString("Source")
                        If s.Length > 0 Then
                            ptOff = GetPrintLimit(s, fntRemPopup(0), rfRemPopup, e.Graphics)
                        End If
                        If rfRemPopup.Height = 0 Then rfRemPopup.Height = 10
                        e.Graphics.DrawString(s, fntRemPopup(0), bBr, rfRemPopup)
                        If s.Length > 0 Then rfRemPopup.Y += (ptOff.Y + fFont.Height)
                        Dim intSource As Integer
                        ' The scroll range allows five lines per source plus two: an iLibCt of 3
                        ' gives a Maximum of 17. It is never negative.
                        Dim nMax As Integer = d.iLibCt * 5 + 2
                        If nMax < 0 Then nMax = 0
                        VscRemPopup.Maximum = nMax
                        For n = 0 To d.iLibCt - 1
                            ' Each source index iLibNum + n is mapped through GetPublication for
                            ' nLoadedChapter and looked up in dvPub. A key that is not found (-1)
                            ' draws nothing for that source.
                            intSource = GetPublication(d.iLibNum + n, nLoadedChapter)
                            Dim r As Integer = dvPub.Find(intSource)
                            If r > -1 Then
                                ' The author is drawn in bold at X 0, with the Author ID in
                                ' parentheses when it is present. The title is italic at X 10 and
                                ' the magazine and year are regular at X 15, and these offsets
                                ' show the nesting.
                                s = NulltoBlank(dvPub.Item(r).Item("Author"))
                                If Not IsDBNull(dvPub.Item(r).Item("Author ID")) Then
                                    s &= " (" & dvPub.Item(r).Item("Author ID") & ")"
                                End If
                                If s.Length > 0 Then
                                    ptOff = GetPrintLimit(s, fntRemPopup(1), rfRemPopup, e.Graphics)
                                End If
                                rfRemPopup.X = 0
                                ' The height grows by each string's measured Y, so the layout
                                ' rectangle gets taller as the list goes on.
                                rfRemPopup.Height += ptOff.Y
                                If rfRemPopup.Height = 0 Then rfRemPopup.Height = 10
                                e.Graphics.DrawString(s, fntRemPopup(1), bBr, rfRemPopup)
                                If s.Length > 0 Then rfRemPopup.Y += (ptOff.Y + fntRemPopup(1).Height)
                                s = NulltoBlank(dvPub.Item(r).Item("Title"))
                                If s.Length > 0 Then
                                    ptOff = GetPrintLimit(s, fntRemPopup(2), rfRemPopup, e.Graphics)
                                End If
                                rfRemPopup.X = 10
                                rfRemPopup.Height += ptOff.Y
                                If rfRemPopup.Height = 0 Then rfRemPopup.Height = 10
                                e.Graphics.DrawString(s, fntRemPopup(2), bBr, rfRemPopup)
                                If s.Length > 0 Then rfRemPopup.Y += (ptOff.Y + fntRemPopup(2).Height)
                                s = NulltoBlank(dvPub.Item(r).Item("Magazine"))
                                If s.Length > 0 Then
                                    ptOff = GetPrintLimit(s, fntRemPopup(3), rfRemPopup, e.Graphics)
                                End If
                                rfRemPopup.X = 15
                                rfRemPopup.Height += ptOff.Y
                                If rfRemPopup.Height = 0 Then rfRemPopup.Height = 10
                                e.Graphics.DrawString(s, fntRemPopup(3), bBr, rfRemPopup)
                                If s.Length > 0 Then rfRemPopup.Y += (ptOff.Y + fntRemPopup(3).Height)
                                s = NulltoBlank(dvPub.Item(r).Item("Year"))
                                If s.Length > 0 Then
                                    ptOff = GetPrintLimit(s, fntRemPopup(3), rfRemPopup, e.Graphics)
                                End If
                                rfRemPopup.X = 15
                                rfRemPopup.Height += ptOff.Y
                                If rfRemPopup.Height = 0 Then rfRemPopup.Height = 10
                                e.Graphics.DrawString(s, fntRemPopup(3), bBr, rfRemPopup)
                                If s.Length > 0 Then rfRemPopup.Y += (ptOff.Y + fntRemPopup(3).Height)
                                ' Drawing stops once the next Y passes the bottom of the popup,
                                ' and later sources are reached by scrolling.
                                If rfRemPopup.Y > sender.height Then
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                Else
                    ' n is the AuthorCode taken from the link, and it is found through the
                    ' author-number sort set above.
                    Dim r As Integer = dvAuth.Find(n)
                    If r > -1 Then
                        s = LocGetStr(ELocGuruStringID.HardCode36_str)
                        If s.Length > 0 Then
                            ptOff = GetPrintLimit(s, fntRemPopup(0), rfRemPopup, e.Graphics)
                        End If
                        If rfRemPopup.Height = 0 Then rfRemPopup.Height = 10
                        e.Graphics.DrawString(s, fntRemPopup(0), bBr, rfRemPopup)
                        If s.Length > 0 Then rfRemPopup.Y += ptOff.Y
                        If Not IsDBNull(dvAuth.Item(r).Item("Author Name")) Then
                            rfRemPopup.X = 0
                            ' RectangleF.Top equals Y, so this moves one heading line plus 2
                            ' pixels down and resets the width and height for the author name.
                            rfRemPopup.Y = rfRemPopup.Top + fntRemPopup(0).Height + 2
                            rfRemPopup.Width = sender.Width - 5
                            rfRemPopup.Height = 50
                            s = dvAuth.Item(r).Item("Author Name")
                            If s.Length > 0 Then
                                ptOff = GetPrintLimit(s, fntRemPopup(1), rfRemPopup, e.Graphics)
                            End If
                            rfRemPopup.Height += ptOff.Y
                            If rfRemPopup.Height = 0 Then rfRemPopup.Height = 10
                            e.Graphics.DrawString(s, fntRemPopup(1), bBr, rfRemPopup)
                            If s.Length > 0 Then rfRemPopup.Y += ptOff.Y
                        End If
                    End If
                End If
                ' The four fonts are created on every paint, so they are disposed here, and a
                ' failed Dispose is ignored.
                Try
                    For n = 0 To 3
                        fntRemPopup(n).Dispose()
                    Next
                Catch ex As Exception

                End Try
            ElseIf nPopupValue = -1 Then
                Dim sf As New StringFormat With {
                    .Alignment = StringAlignment.Near
                }

                ' Translation mode starts just below the title panel and uses the full width, with
                ' no room kept for the scroll bar.
                With rfRemPopup
                    .X = 0
                    .Width = PicRemPopup.Width
                    .Y = PnlRPUTitle.Height
                    .Height = PicRemPopup.Height
                End With
                SetColorFont(19, False, False, False)
                ' The first Tag part is the rubric. Two blank font lines follow, and then the
                ' translation that TmrPopup_Tick stored in sEnglish.
                s = sender.tag.split("|")(0)
                If s.Length > 0 Then
                    ptOff = GetPrintLimit(s, fFont, rfRemPopup, e.Graphics)
                End If
                If rfRemPopup.Height = 0 Then rfRemPopup.Height = fFont.Height
                e.Graphics.DrawString(s, fFont, bBr, rfRemPopup)
                If s.Length > 0 Then rfRemPopup.Y += ptOff.Y
                rfRemPopup.Y += fFont.Height * 2
                s = sEnglish
                If s.Length > 0 Then
                    ptOff = GetPrintLimit(s, fFont, rfRemPopup, e.Graphics)
                End If
                If rfRemPopup.Height = 0 Then rfRemPopup.Height = fFont.Height
                e.Graphics.DrawString(s, fFont, bBr, rfRemPopup)
                If s.Length > 0 Then rfRemPopup.Y += ptOff.Y
            End If
        Catch ex As Exception

        End Try

    End Sub
    Private Sub TsbUndo_Click(sender As Object, e As EventArgs) Handles TsbUndo.Click
        UndoAction()
    End Sub
    ''' <summary>
    ''' OUndo works as a stack, so only its last entry is undone. A negative nLoc means a rubric is
    ''' put back at index -nLoc: the non-empty symptoms and clip items of row clipindex are gathered
    ''' into lists and the saved pair is inserted. For example, -2 inserts at position 2 and shifts
    ''' later items up. The lists are then written back from slot 0. Otherwise ReplaceRubric swaps
    ''' the rubric at nLoc.
    ''' </summary>
    Private Sub UndoAction()
        If OUndo.Count > 0 Then
            If OUndo.Item(OUndo.Count - 1).nLoc < 0 Then
                Dim ls As New List(Of Symptom)
                Dim lCi As New List(Of ClipItem)
                ' ClipData is indexed with ClipSymp's bound, so both arrays need the same second
                ' dimension.
                For i As Integer = 0 To ClipSymp.GetUpperBound(1)
                    If ClipSymp(clipindex, i).strRubric <> vbNullString Then
                        ls.Add(ClipSymp(clipindex, i))
                    End If
                    If ClipData(clipindex, i).Book <> vbNullString Then
                        lCi.Add(ClipData(clipindex, i))
                    End If
                Next
                ls.Insert(-OUndo.Item(OUndo.Count - 1).nLoc, OUndo.Item(OUndo.Count - 1).SyRub)
                lCi.Insert(-OUndo.Item(OUndo.Count - 1).nLoc, OUndo.Item(OUndo.Count - 1).CiRub)
                For i As Integer = 0 To ls.Count - 1
                    ClipSymp(clipindex, i) = ls.Item(i)
                Next
                For i As Integer = 0 To lCi.Count - 1
                    ClipData(clipindex, i) = lCi.Item(i)
                Next
            Else
                ReplaceRubric(OUndo.Item(OUndo.Count - 1).nLoc, OUndo.Item(OUndo.Count - 1).SyRub, OUndo.Item(OUndo.Count - 1).CiRub)
            End If
            ' Results are recomputed before the entry is removed, and the Undo button stays
            ' enabled only while entries remain.
            Repertorise(False)
            OUndo.RemoveAt(OUndo.Count - 1)
            TsbUndo.Enabled = OUndo.Count > 0
        End If
    End Sub
    ''' <summary>
    ''' The paint reads VscRemPopup.Value, so the popup is redrawn both on scroll events and on
    ''' value changes.
    ''' </summary>
    Private Sub VscRemPopup_Scroll1(sender As Object, e As ScrollEventArgs) Handles VscRemPopup.Scroll
        PicRemPopup.Refresh()
    End Sub
    Private Sub VscRemPopup_ValueChanged(sender As Object, e As EventArgs) Handles VscRemPopup.ValueChanged
        PicRemPopup.Refresh()
    End Sub

    Private Sub PicRemPopup_Leave(sender As Object, e As EventArgs) Handles PicRemPopup.Leave
        sender.visible = False
    End Sub

    ''' <summary>
    ''' Draws the title border and text. Mode 1 shows the rubric (the first Tag part). Mode -1 shows
    ''' a bold localised "Translation", and that bold font is disposed after each paint.
    ''' </summary>
    Private Sub PnlRPUTitle_Paint(sender As Object, e As PaintEventArgs) Handles PnlRPUTitle.Paint
        Dim rH As RectangleF
        Dim rpTitle As Rectangle
        With rpTitle
            .X = 0
            .Width = sender.Width - 2
            .Y = 0
            .Height = sender.Height - 2
        End With
        Using pTitle As New Pen(Color.DarkSlateGray, 2)
            e.Graphics.DrawRectangle(pTitle, rpTitle)
        End Using
        With rH
            .X = 0
            .Width = sender.Width - 2
            .Y = 0
            .Height = sender.Height - 2
        End With
        If nPopupValue = 1 Then
            e.Graphics.DrawString(PicRemPopup.Tag.Split("|")(0), fFont, bBr, rH)
        ElseIf nPopupValue = -1 Then
            Using fBold As New Font(fFont.Name, fFont.Size, FontStyle.Bold)
                e.Graphics.DrawString(GetLocalString("Translation"), fBold, bBr, rH)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The timer is stopped first, so each start gives one popup, and the body scroll resets to the
    ''' top. In mode 1 the first link under mseX/mseY sets nRemSel, which the paint uses later. If
    ''' one link's body throws, its Catch skips it and the loop tries the next link.
    ''' </summary>
    Private Sub TmrPopup_Tick(sender As Object, e As EventArgs) Handles TmrPopup.Tick
        Dim n As Integer
        Dim h As [Hyper] = Nothing
        Dim popTop As Single, popLeft As Single
        Try
            TmrPopup.Stop()
            VscRemPopup.Value = 0
            If nPopupValue = 1 Then
                For n = 0 To arrRLink.Count - 1
                    h = arrRLink.Item(n)
                    If h.IsHit(mseX, mseY) Then
                        nRemSel = n

                        Try
                            PicRemPopup.Tag = ClipSymp(clipindex, h.nMkr).strRubric
                            Using gTitle As Graphics = PnlRPUTitle.CreateGraphics
                                ' The title height is the rubric measured when wrapped to half of
                                ' PicSymp's width, plus 2, and never less than a font line.
                                PnlRPUTitle.Height = gTitle.MeasureString(PicRemPopup.Tag, fFont, CInt(PicSymp.Width / 2)).Height + 2
                            End Using
                            If PnlRPUTitle.Height < fFont.Height Then PnlRPUTitle.Height = fFont.Height + 2
                            ' OleDb binds "?" placeholders by position, so the parameter name does
                            ' not matter. Appending "" turns a Nothing hypertext into an empty
                            ' string.
                            OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Remedies WHERE Abbreviation=?;", OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("@Abbreviation", h.hypertext & "")
                            Dim dtSearch As New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtSearch)
                            Dim dvSearch As New DataView(dtSearch)
                            If dvSearch.Count > 0 Then
                                PicRemPopup.Tag &= "|" & dvSearch.Item(0).Item("Long_name")
                            End If
                            dvSearch.Dispose()
                            dtSearch.Dispose()
                            ' Keeps the popup inside PicSymp. With nDPIy 1, a height of 600 and
                            ' mseY 500, 650 overflows, so the top becomes 450.
                            If mseY + 150 * nDPIy > PicSymp.Height Then
                                popTop = PicSymp.Height - 150 * nDPIy
                            Else
                                popTop = mseY
                            End If
                            popLeft = 0
                            PicRemPopup.SetBounds(popLeft, popTop, PicSymp.Width, 150 * nDPIy)
                            PicRemPopup.Visible = True
                            Exit For
                        Catch ex As Exception

                        End Try
                    End If
                Next

            ElseIf nPopupValue = -1 Then
                ' In mode -1, lOrdRef is split into a quotient and a remainder by 1000000. For
                ' example, 12000345 gives the file suffix "00012" and the value 345 passed to
                ' GetEnglish. The popup appears only when the file exists and the translation is
                ' not empty.
                If nMseOver > -1 Then
                    If File.Exists(sAppPath & "Data\sye" & Format(ClipSymp(clipindex, nMseOver).lOrdRef \ 1000000, "00000") & ".bin") Then
                        PicRemPopup.Tag = ClipSymp(clipindex, nMseOver).strRubric
                        PnlRPUTitle.Height = fFont.Height + 2
                        sEnglish = GetEnglish(ClipSymp(clipindex, nMseOver).lOrdRef Mod 1000000, ClipSymp(clipindex, nMseOver).lOrdRef \ 1000000, True)
                        PicRemPopup.Tag &= "|" & sEnglish
                        If mseY + 100 * nDPIy > PicSymp.Height Then
                            popTop = PicSymp.Height - 100 * nDPIy
                        Else
                            popTop = mseY
                        End If
                        popLeft = 0
                        PicRemPopup.BringToFront()
                        PicRemPopup.SetBounds(popLeft, popTop, PicSymp.Width, 100 * nDPIy)
                        PicRemPopup.Visible = (sEnglish.Length > 0)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "Ana Picbox"
    ''' <summary>
    ''' Shared by PicAna, PicData and PicRem. Any movement cancels a pending popup and hides the
    ''' visible one. The first hotspot in aHS that contains the pointer chooses a tooltip from nMkr
    ''' 1 to 3, and an unknown marker or no hit clears it. The tooltip is always set on PicData,
    ''' whichever control raised the event.
    ''' </summary>
    Private Sub PicAna_MouseMove(sender As Object, e As MouseEventArgs) Handles PicAna.MouseMove, PicData.MouseMove, PicRem.MouseMove
        Dim n As Integer
        Try
            TmrPopup.Stop()
            PicRemPopup.Visible = False
            If IsNothing(aHS) Then Exit Sub
            If aHS.GetLength(0) = 0 Then Exit Sub
            For n = 0 To aHS.GetUpperBound(0)
                If aHS(n).IsHit(e.X, e.Y) Then
                    Select Case aHS(n).nMkr
                        Case 1
                            ToolTip1.SetToolTip(PicData, GetLocalString("This appears to contradict the use of this remedy"))
                        Case 2
                            ToolTip1.SetToolTip(PicData, GetLocalString("This opposes a characteristic feature of this remedy and will usually mean the remedy should not be considered"))
                        Case 3
                            ToolTip1.SetToolTip(PicData, GetLocalString("This is a lesser contraindication for the use of this remedy"))
                        Case Else
                            ToolTip1.SetToolTip(PicData, "")
                    End Select
                    Exit Sub
                End If
            Next
            ToolTip1.SetToolTip(PicData, "")
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
