' Builds the remedy-by-symptom grade table behind the repertorisation display, ranks the remedies,
' sizes the remedy columns and the horizontal scroll bar, and runs the preferences panel whose
' fonts and colours feed that display. RsOrganize fills l_RepRemSort (row 0 holds remedy names,
' row i+1 holds grades for symptom i) and l_asRemSort (row 0 symptom count, row 1 source column,
' row 2 score), then sorts them together. The font and colour click handlers store their choices
' in fntStd and fntCol, zero nRemHt and nRemWid, and refresh the four pictures, so the next
' RsOrganize call measures the column sizes again. SettingsClick copies the stored fonts and
' colours onto the panel buttons each time the panel is shown.
Option Strict Off
Option Explicit On
Partial Friend Class FrmRSDisp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads l_aRSSymp, l_aRSRem, l_aRSRemList and l_RSItem, plus the mode fields nRSDCombo1
    ''' (scoring) and nRSDCombo2 (ordering); any exception is swallowed, leaving the arrays and
    ''' sizes as far as they got.
    ''' </summary>
    Sub RsOrganize()
        Dim ctr As Drug
        Dim y, z, nIndex As Integer
        Dim i, j, ln, ix As Integer
        Dim bOKToSave, bShowProgress As Boolean
        Dim nSymHt As Integer
        Dim nWidth As Short
        Dim nPercent As Single
        Dim sRem As String = ""
        Dim nCount As Integer
        Try
            ' Columns follow l_aRSRemList, and l_RepRemSort has one row more than there are
            ' symptoms because row 0 holds the names; ReDim without Preserve clears counts and
            ' scores from an earlier run.
            ReDim l_RepRemSort(UBound(l_aRSSymp) + 1, UBound(l_aRSRemList))
            ReDim l_asRemSort(2, UBound(l_aRSRemList))

            ' Remedy is sorted with RLSorter so that the BinarySearch calls with RLFinder can look
            ' remedies up by number; a negative result means not found, and that column's name
            ' stays empty.
            Remedy.Sort(New ClsCompare.RLSorter)
            Dim oFinder As New ClsCompare.RLFinder
            'first time thru, do the remedy list
            For i = 0 To UBound(l_aRSRemList)
                y = Remedy.BinarySearch(l_aRSRemList(i).iRemNo, oFinder)
                If y > -1 Then
                    l_RepRemSort(0, i) = CType(Remedy(y), RemedyList).sRem
                End If
            Next i
            bShowProgress = True
            ' Progress is updated every nPercent symptoms: with 100 or fewer symptoms nPercent is
            ' held at 1 and every symptom updates, while with 300 it is 3 and every third one
            ' does.
            nPercent = (UBound(l_aRSSymp) + 1) / 100
            If nPercent < 1 Then nPercent = 1
            If bShowProgress Then
                If IsNothing(fPr) Then fPr = New FrmProgress
                fPr.ProgressBar1.Value = 0
                fPr.Refresh()
                fPr.LblCompleted.Text = ""
                fPr.ProgressBar1.Maximum = 100
                fPr.UpdateProgress()
                fPr.Text = LocGetStr(ELocGuruStringID.Hardcode65_str)
                fPr.Refresh()
            End If
            For i = 0 To l_aRSSymp.GetUpperBound(0)
                nCount = 0
                For j = 0 To l_aRSRem.GetUpperBound(0)
                    ' A code of zero or less marks an empty cell. The remedy number is the code
                    ' Mod 10000, so 20417 matches list entry 417, while the whole code goes to
                    ' GetGradeValue.
                    If l_aRSRem(j, i).iCodeRem > 0 Then
                        bOKToSave = False
                        ctr = l_aRSRem(j, i)
                        For ix = 0 To l_aRSRemList.GetUpperBound(0)
                            If l_aRSRemList(ix).iRemNo = ctr.iCodeRem Mod 10000 Then
                                ' Entries rejected by NotExcludedAuthor add nothing to the grade,
                                ' the count or the score.
                                If NotExcludedAuthor(ctr) Then
                                    y = Remedy.BinarySearch(ctr.iCodeRem Mod 10000, oFinder)
                                    If y > -1 Then
                                        sRem = CType(Remedy(y), RemedyList).sRem
                                        'store a grade = to this index
                                        nIndex = 0
                                        ' Case-insensitive binary search of row 0 for the name,
                                        ' halving the range nIndex to nSymHt on each compare; it
                                        ' can only find the name when row 0 is in ascending
                                        ' case-insensitive order, and z stays -1 when the name is
                                        ' not met.
                                        nSymHt = l_RepRemSort.GetUpperBound(1)
                                        z = -1
                                        Do While nIndex <= nSymHt
                                            ln = (nIndex + nSymHt) \ 2
                                            Select Case String.Compare(l_RepRemSort(0, ln), sRem, True)
                                                Case 0
                                                    z = ln
                                                    Exit Do
                                                Case -1
                                                    nIndex = ln + 1
                                                Case 1
                                                    nSymHt = ln - 1
                                            End Select
                                        Loop
                                        If z > -1 Then
                                            ' A later match for the same remedy and symptom
                                            ' overwrites this grade, while the count and score
                                            ' below add up every match.
                                            l_RepRemSort(i + 1, z) = GetGradeValue(ctr.iCodeRem)
                                            '== add 1 for no of syms using this remedy
                                            l_asRemSort(0, z) = l_asRemSort(0, z) + 1
                                            ' Modes 0, 2 and 4 add the plain grade, mode 1
                                            ' multiplies it by the symptom weight, and mode 3 also
                                            ' multiplies by g_sngFactorWt and g_sngExpWt; grade 3
                                            ' with weight 2 adds 3 in mode 0 and 6 in mode 1.
                                            Select Case nRSDCombo1
                                                Case 0
                                                    l_asRemSort(2, z) = l_asRemSort(2, z) + GetGradeValue(ctr.iCodeRem)
                                                Case 1
                                                    l_asRemSort(2, z) = l_asRemSort(2, z) + GetGradeValue(ctr.iCodeRem) * l_RSItem(i).Weight
                                                Case 2
                                                    l_asRemSort(2, z) = l_asRemSort(2, z) + GetGradeValue(ctr.iCodeRem)
                                                Case 3
                                                    l_asRemSort(2, z) = l_asRemSort(2, z) + GetGradeValue(ctr.iCodeRem) * l_RSItem(i).Weight * g_sngFactorWt * g_sngExpWt
                                                Case 4
                                                    l_asRemSort(2, z) = l_asRemSort(2, z) + GetGradeValue(ctr.iCodeRem)
                                            End Select
                                            nCount = nCount + 1
                                            ' Once this symptom's matches exceed the remedy list's
                                            ' upper bound, Exit For leaves only the ix scan for
                                            ' the current entry.
                                            If nCount > UBound(l_aRSRemList) Then Exit For
                                        End If
                                    End If
                                End If
                            End If
                        Next ix
                    End If
                Next j
                If bShowProgress Then
                    If i Mod nPercent = 0 Then
                        fPr.UpdateProgress()
                        fPr.Refresh()
                    End If
                End If
            Next i
            If bShowProgress Then fPr.Hide()

            '==== now sort to get the vote of remedies in order
            For i = 0 To UBound(l_RepRemSort, 2)
                ' Row 1 starts as each column's own index, so after the sort reorders the columns
                ' it tells where each one came from; the width loop below reads names through it.
                l_asRemSort(1, i) = i
                ' Mode 2 multiplies the summed grades by the number of symptoms: grades 3 and 2
                ' from two symptoms give 5 × 2 = 10.
                If nRSDCombo1 = 2 Then l_asRemSort(2, i) = l_asRemSort(2, i) * l_asRemSort(0, i)
            Next i
            ' Mode 0 passes the count row first and the score row second, and mode 1 passes them
            ' the other way round; mode 2 calls MoveToEnd on the count row, and any other value
            ' keeps the order as built.
            If nRSDCombo2 = 0 Then
                SortLngArrayShellIndex(l_asRemSort, 0, 2, -1, 0, l_RepRemSort, 0, 0)
            ElseIf nRSDCombo2 = 1 Then
                SortLngArrayShellIndex(l_asRemSort, 2, 0, -1, 0, l_RepRemSort, 0, 0)
            ElseIf nRSDCombo2 = 2 Then
                MoveToEnd(l_asRemSort, 0, 1, -1, 0, l_RepRemSort, 0, 0)
            End If
            Dim TmpFont As New Font(fntStd(13).Name, fntStd(13).Size)
            ' A zero height means it must be measured again, as the widest name among remedies
            ' that matched at least one symptom, drawn in fntStd(13).
            If nRemHt = 0 Then
                For i = 0 To UBound(l_asRemSort, 2)
                    If l_asRemSort(0, i) > 0 Then
                        Using gMeasure As System.Drawing.Graphics = Me.CreateGraphics
                            nWidth = gMeasure.MeasureString(l_RepRemSort(0, l_asRemSort(1, i)), TmpFont).Width
                        End Using
                        If nWidth > nRemHt Then nRemHt = nWidth
                    End If
                Next i
                ' The height is at least four combo-box heights and is then grown by 4 percent,
                ' because dividing by 0.9615… is the same as multiplying by 1.04.
                If nRemHt < 4 * Combo2.Height + 0 * nLineHt Then nRemHt = 4 * Combo2.Height + 0 * nLineHt
                nRemHt = nRemHt / 0.9615384615384615
                ' In block modes 0 and 1, only a quarter of any excess over the szRxCaraBlock
                ' height is kept, so a block 100 high and a measured 180 give 120; anything below
                ' block height plus 2 is raised to it.
                If nRxCaraBlock = 0 Or nRxCaraBlock = 1 Then
                    If nRemHt > szRxCaraBlock.Height + 2 Then
                        nRemHt = szRxCaraBlock.Height + (nRemHt - szRxCaraBlock.Height) * 0.25
                    ElseIf nRemHt < szRxCaraBlock.Height + 2 Then
                        nRemHt = szRxCaraBlock.Height + 2
                    End If
                End If
            End If
            ' The width starts at 2.2 times the fFont height. In block modes 0 and 1 both branches
            ' set it to the block width plus 2, and in every mode it ends at least 40.
            If nRemWid = 0 Then
                nRemWid = fFont.Height * 2.2
                If nRxCaraBlock = 0 Or nRxCaraBlock = 1 Then
                    If nRemWid > szRxCaraBlock.Width + 2 Then
                        nRemWid = szRxCaraBlock.Width + 2
                    ElseIf nRemWid < szRxCaraBlock.Width + 2 Then
                        nRemWid = szRxCaraBlock.Width + 2
                    End If
                End If
            End If
            If nRemWid < 40 Then nRemWid = 40

            TmpFont.Dispose()
            ' A form in normal state that sits off the desktop horizontally is moved back to the
            ' left edge of fDRAVIRIO.Panel1.
            If Me.WindowState = System.Windows.Forms.FormWindowState.Normal And (Me.Left < 0 Or Me.Left > DeskTopRct.Width) Then Me.Left = fDRAVIRIO.Panel1.Left

            nRemSCount = l_asRemSort.GetUpperBound(1)
            ' The highest reachable Value is Maximum - LargeChange + 1. For example, upper bound
            ' 49, PicRem 400 wide and width 40 give 10 visible. With LargeChange 10, Maximum is 49
            ' and the top Value is 40.
            Me.HScrollBar2.Maximum = CInt(nRemSCount - PicRem.Width / nRemWid + HScrollBar2.LargeChange)
            ' When every column fits, the highest reachable value would be negative, so Maximum is
            ' set to make it 0: upper bound 5, 10 visible and LargeChange 10 give Maximum 5 and
            ' top -4, which becomes Maximum 9 and top 0.
            If HScrollBar2.Maximum - HScrollBar2.LargeChange + 1 < 0 Then
                HScrollBar2.Maximum = 0 + HScrollBar2.LargeChange - 1
            End If
            HScrollBar2.Minimum = 0
            HScrollBar2.SmallChange = 1

        Catch ex As Exception

        Finally
            ' The progress form is hidden here as well, so an exception part way through does not
            ' leave it on screen.
            If Not IsNothing(fPr) Then fPr.Hide()


        End Try

    End Sub

    ''' <summary>
    ''' The late-bound calls on sender rely on Option Strict Off. When PicData resizes, the
    ''' preferences panel moves just below it, 16 pixels in from the form's right edge, with zero
    ''' height until SettingsClick gives it its real height.
    ''' </summary>
    Private Sub Picture_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicAna.Resize, PicSymp.Resize, PicRem.Resize, PicData.Resize
        If sender Is PicData Then
            PnlPref.SetBounds(Me.Width - PnlPref.Width - 16, sender.Height + sender.top, PnlPref.Width, 0)
        End If
        sender.refresh()
    End Sub

    ''' <summary>Preferences: shows the preferences panel laid out by SettingsClick, or hides it.</summary>
    Private Sub ToolStripSplitButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitButton1.Click
        ' Because SettingsClick runs on every show, the buttons reflect the current fntStd and
        ' fntCol values; hiding the panel changes no settings.
        PnlPref.Visible = Not PnlPref.Visible
        If PnlPref.Visible Then SettingsClick()
    End Sub

    ''' <summary>
    ''' Font slots 12, 13 and 14 style the rubrics, scores and remedy-names buttons, and slot 20
    ''' styles the grades-font button and the five grade buttons coloured from fntCol 6 to 10.
    ''' Styles are built by adding FontStyle flags, which are distinct bits, so the sum equals their
    ''' Or.
    ''' </summary>
    Private Sub SettingsClick()
        Dim ctr As System.Windows.Forms.Button
        ctr = SSFont0
        With fntStd(12)
            nStyle = FontStyle.Regular
            If .Bold Then nStyle = nStyle + FontStyle.Bold
            If .Italic Then nStyle = nStyle + FontStyle.Italic
            If .Underline Then nStyle = nStyle + FontStyle.Underline
            ctr.Font = New Font(fntStd(12).Name, fntStd(12).Size, nStyle)
        End With
        ctr = Nothing

        SSFont0.ForeColor = fntStd(12).Colour
        SSFont0.Text = GetLocalString("Rubrics")

        ctr = SSFont1
        With fntStd(13)
            nStyle = FontStyle.Regular
            If .Bold Then nStyle = nStyle + FontStyle.Bold
            If .Italic Then nStyle = nStyle + FontStyle.Italic
            If .Underline Then nStyle = nStyle + FontStyle.Underline
            ctr.Font = New Font(fntStd(13).Name, fntStd(13).Size, nStyle)
        End With
        ctr = Nothing

        SSFont1.ForeColor = fntStd(13).Colour
        SSFont1.Text = GetLocalString("Scores")

        ctr = SSFont2
        With fntStd(14)
            nStyle = FontStyle.Regular
            If .Bold Then nStyle = nStyle + FontStyle.Bold
            If .Italic Then nStyle = nStyle + FontStyle.Italic
            If .Underline Then nStyle = nStyle + FontStyle.Underline
            ctr.Font = New Font(fntStd(14).Name, fntStd(14).Size, nStyle)
        End With
        ctr = Nothing

        SSFont2.ForeColor = fntStd(14).Colour
        SSFont2.Text = GetLocalString("Remedy names")

        SsBCK0.BackColor = fntCol(5)
        SsBCK0.ForeColor = System.Drawing.Color.Black ' vbBlack
        SsBCK0.Text = GetLocalString("Background")

        ctr = SsBCK1

        With fntStd(20)
            nStyle = FontStyle.Regular
            If .Bold Then nStyle = nStyle + FontStyle.Bold
            If .Italic Then nStyle = nStyle + FontStyle.Italic
            If .Underline Then nStyle = nStyle + FontStyle.Underline
            ctr.Font = New Font(fntStd(20).Name, fntStd(20).Size, nStyle)
            ctr.ForeColor = fntStd(20).Colour
            ctr.Text = GetLocalString("Grades font")
        End With
        ctr = Nothing

        With SsBCK2
            ' These buttons reuse the nStyle just built from fntStd(20), so they share the
            ' grades-font button's bold, italic and underline.
            .Font = New Font(fntStd(20).Name, fntStd(20).Size, nStyle)
            .ForeColor = fntStd(20).Colour
            .BackColor = fntCol(6)
            .Text = GetLocalString("Grade 1")
        End With

        With SsBCK3
            .Font = New Font(fntStd(20).Name, fntStd(20).Size, nStyle)
            .ForeColor = fntStd(20).Colour
            .BackColor = fntCol(7)
            .Text = GetLocalString("Grade 2")
        End With

        ctr = SSBck4
        With ctr
            .Font = New Font(fntStd(20).Name, fntStd(20).Size, nStyle)
            .ForeColor = fntStd(20).Colour
            .BackColor = fntCol(8)
            .Text = GetLocalString("Grade 3")

        End With
        ctr = Nothing

        ctr = SSBck5
        With ctr
            .Font = New Font(fntStd(20).Name, fntStd(20).Size, nStyle)
            .ForeColor = fntStd(20).Colour
            .BackColor = fntCol(9)
            .Text = GetLocalString("Grade 4")
        End With
        ctr = Nothing

        ctr = SsBCK6
        With ctr
            .Font = New Font(fntStd(20).Name, fntStd(20).Size, nStyle)
            .ForeColor = fntStd(20).Colour
            .BackColor = fntCol(10)
            .Text = GetLocalString("Grade 5")
        End With
        ctr = Nothing

        SsBCK7.ForeColor = fntCol(11)
        SsBCK7.Text = LocGetStr(ELocGuruStringID.HardCode60_str)

        SsBCK8.ForeColor = fntCol(12)
        SsBCK8.Text = LocGetStr(ELocGuruStringID.HardCode55_str)

        CheckBox1.Checked = bShowRxCompGridLines
        CheckBox2.Checked = bShowBkRxComp
        CheckBox3.Checked = bShowChapRxComp
        ' The panel is 234 DPI-scaled units tall, and its bottom edge sits on the top of the
        ' status strip.
        PnlPref.SetBounds(PnlPref.Left, CInt(StatusStrip1.Top - 234! * nDPIy), PnlPref.Width, CInt(234! * nDPIy))
        PnlPref.Refresh()
    End Sub


    ''' <summary>
    ''' The button's Tag gives the fntStd slot it edits. The dialog starts from the button's current
    ''' font and colour, and with MinSize and MaxSize both 10 it limits the size to 10.
    ''' </summary>
    Private Sub SSFont_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSFont1.Click, SSFont0.Click, SSFont2.Click
        Dim nIndex As Short = eventSender.tag
        Dim nCol As System.Drawing.Color
        Dim FontDialogue As New System.Windows.Forms.FontDialog
        nStyle = FontStyle.Regular
        If eventSender.Font.Bold Then nStyle = nStyle + FontStyle.Bold
        If eventSender.Font.Italic Then nStyle = nStyle + FontStyle.Italic
        If eventSender.Font.Underline Then nStyle = nStyle + FontStyle.Underline

        nCol = eventSender.forecolor
        FontDialogue.Font = New Font(CStr(eventSender.Font.Name), CSng(eventSender.font.size), nStyle)
        FontDialogue.Color = nCol
        FontDialogue.ShowColor = True
        FontDialogue.MinSize = 10
        FontDialogue.MaxSize = 10
        If FontDialogue.ShowDialog() = Windows.Forms.DialogResult.OK Then

            nStyle = FontStyle.Regular
            If FontDialogue.Font.Bold Then nStyle = nStyle + FontStyle.Bold
            If FontDialogue.Font.Italic Then nStyle = nStyle + FontStyle.Italic
            If FontDialogue.Font.Underline Then nStyle = nStyle + FontStyle.Underline

            eventSender.font = New Font(FontDialogue.Font.Name, FontDialogue.Font.Size, nStyle)
            eventSender.ForeColor = FontDialogue.Color

        End If
        ' This copy runs whether or not the dialog was accepted, so a cancel saves the button's
        ' unchanged font back through SaveChangedFontSettings.
        With eventSender
            fntStd(nIndex).Bold = .font.Bold
            fntStd(nIndex).Italic = .Font.Italic
            fntStd(nIndex).Underline = .Font.Underline
            fntStd(nIndex).Name = .font.name
            fntStd(nIndex).Size = .font.size
        End With
        fntStd(nIndex).Colour = eventSender.forecolor

        Call SaveChangedFontSettings(nIndex)
        ' Zeroing the cached sizes makes the next RsOrganize call measure the remedy column height
        ' and width again with the new fonts.
        nRemHt = 0
        nRemWid = 0
        PicAna.Refresh()
        PicData.Refresh()
        PicRem.Refresh()
        PicSymp.Refresh()
        FontDialogue.Dispose()

    End Sub

    ''' <summary>
    ''' Tag -1 marks the chart bar colour button: its choice sets the back colour and colCylinder,
    ''' and is written to the settings file as an ARGB integer string. Any other tag stores the
    ''' choice as the button's fore colour in fntCol(nIndex), which this method does not write to
    ''' the file.
    ''' </summary>
    Private Sub SSBck_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SsBCK8.Click, SSBck5.Click, SSBck4.Click, SsBCK3.Click, SsBCK2.Click, SsBCK7.Click, SsBCK6.Click, SsBCK0.Click
        Dim nIndex As Short = eventSender.tag
        Dim ColourDialogue As New System.Windows.Forms.ColorDialog
        ' If seeding the dialog fails, the error is ignored and the dialog still opens.
        Try
            ColourDialogue.AllowFullOpen = True
            ColourDialogue.FullOpen = True
            ColourDialogue.Color = eventSender.ForeColor
        Catch
        End Try

        If ColourDialogue.ShowDialog = Windows.Forms.DialogResult.OK Then
            If nIndex = -1 Then
                eventSender.backColor = ColourDialogue.Color
                colCylinder = eventSender.backcolor
                WriteSettingsFile("Settings", "Charts Bar Colour", colCylinder.ToArgb.ToString)
            Else
                eventSender.foreColor = ColourDialogue.Color
                fntCol(nIndex) = eventSender.forecolor
            End If
        End If
        ' The sizes are cleared and all four pictures are redrawn even when the dialog was
        ' cancelled.
        nRemHt = 0
        nRemWid = 0
        PicAna.Refresh()
        PicData.Refresh()
        PicRem.Refresh()
        PicSymp.Refresh()
        ColourDialogue.Dispose()
    End Sub

End Class
