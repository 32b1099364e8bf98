' Handles the repertorisation form's remedy search, toolbar buttons, preference toggles, quick
' printing and kingdom colour key, plus the comparers that order the remedy list. The remedy list
' lives in assort, an array of ArraySorter rows whose Val1 indexes remedy names in repsort(0, …);
' the PolSort comparers reorder assort, and the search routines map a match's position in assort
' to a HScroll2 value so the chart scrolls to it. Printing paths first snapshot assort into
' tmpasSort and repsort into tmpRepSort, because later listing replaces the on-screen arrays.
' Option Compare Text makes plain string comparisons in this file case-insensitive.
Option Compare Text

Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Friend Class FrmRepert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Renders the whole chart once into the given Graphics at size xx by yy, for example to copy
    ''' it out rather than print page by page. The page range always covers every symptom column and
    ''' every remedy row, so the page counters end with nPMajor = 1 and nPMinor = 1.
    ''' </summary>
    Private Sub CopyChart(ByVal eg As Graphics, ByVal xx As Integer, ByVal yy As Integer)

        Dim a As Integer

        'Copy the existing arrays into the temporary buffer - This is necessary because
        ' further listing throws what is on the screen away.
        ReDim tmpasSort(3, assort.GetUpperBound(0))
        ' Each ArraySorter row becomes one column of tmpasSort: row 0 holds Val0, row 1 Val1, row
        ' 2 Val2 and row 3 Val3, in the current display order.
        For a = 0 To assort.GetUpperBound(0)
            tmpasSort(0, a) = assort(a).Val0
            tmpasSort(1, a) = assort(a).Val1
            tmpasSort(2, a) = assort(a).Val2
            tmpasSort(3, a) = assort(a).Val3
        Next a
        tmpRepSort = repsort
        nPagesPrinted = 0
        nPMajor = 0
        nPMinor = 0

        ' One rectangle slot per symptom column in ClipSymp.
        ReDim arRct(ClipSymp.GetUpperBound(1))

        'Work out what colour the printing is to be instrusted in
        bColour = GetColourSetting(PrintDocument1)
        nStart = 0
        ' nStart..nEnd span all symptom columns and nRemStart..nRemEnd all snapshot remedies, so
        ' DrawRepData gets the full chart in one pass.
        nEnd = ClipSymp.GetUpperBound(1)
        nRemStart = 0
        nRemEnd = tmpasSort.GetUpperBound(1)
        nPagesPrinted += 1
        'And work out page numbering for the quick prints
        If nRemStart = 0 Then
            nPMinor = 1
        Else
            nPMinor += 1
        End If
        If nStart = 0 Then
            nPMajor = 1
        Else
            If nRemStart = 0 Then
                nPMajor += 1
            End If
        End If

        PrtFont = New Font("Arial", 10)

        ' The drawing target is the whole area from (0,0) to (xx,yy).
        DrawRepData(eg, New Rectangle(0, 0, xx, yy), False, 1)

    End Sub

    ''' <summary>
    ''' Opens the synergy dialog for the remedy in strRemedy, modally, and disposes it once it
    ''' closes.
    ''' </summary>
    Private Sub CMnuSynergy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CMnuSynergy.Click
        Dim a = New FrmSynergy
        a.sAbb = strRemedy
        a.ShowDialog()
        a.Dispose()
    End Sub

    ''' <summary>
    ''' Sets fPol to 80 % of the given font size with a floor of 9 points; for example 14 pt gives
    ''' 11.2 pt, while 10 pt would give 8 and so is raised to 9.
    ''' </summary>
    Private Sub ChangePolFont(ByVal ffont As Font)
        If ffont.Size * 0.8 > 9 Then
            fPol = New Font(ffont.Name, ffont.Size * 0.8)
        Else
            fPol = New Font(ffont.Name, 9)
        End If
    End Sub

    ''' <summary>
    ''' Switches the list to the PolSortBgH ordering and puts Combo1 on entry 5.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles ToolBarButton1.Click
        ' The previous Combo1 index is saved only on the first press, so pressing again while
        ' already in this mode does not overwrite it with 5.
        If Not bBgHShow Then nOldC1Index = nRepCombo1
        bBgHShow = True
        Me.Combo1.SelectedIndex = 5
        nRepCombo1 = 5
        Array.Sort(assort, New PolSortBgH())
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Leaves the mode set by ToolBarButton1 and restores the saved Combo1 index.
    ''' </summary>
    Private Sub ToolBar2_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles ToolBarButton2.Click
        bBgHShow = False
        Me.Combo1.SelectedIndex = nOldC1Index
        nRepCombo1 = CShort(nOldC1Index)
        nOldC1Index = 0
        ' Re-sorts with PolSort0 only when nRepCombo2 is 0; otherwise assort keeps the PolSortBgH
        ' order until something else sorts it.
        If nRepCombo2 = 0 Then
            Array.Sort(assort, New PolSort0)
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Raises fF one point at a time until its line height reaches the target height; each new font
    ''' uses nStyle, so the caller's style is replaced.
    ''' </summary>
    Private Sub GrowFont(ByRef fF As Font, ByVal height As Single)
        Dim oldSize As Single
        Dim a As Integer
        oldSize = fF.Size
        While fF.Height < height
            fF = New Font(fF.Name, fF.Size + 1, nStyle)
            ' Stops if the size did not change, so a font that cannot grow cannot loop forever.
            If oldSize = fF.Size Then Exit Sub
            oldSize = fF.Size
            a += 1
            ' Hard stop after 51 steps.
            If a > 50 Then
                Exit Sub
            End If
        End While
    End Sub

    ''' <summary>
    ''' Mirror of GrowFont: lowers fF one point at a time until its height is no more than the
    ''' target, with the same no-change and 51-step stops.
    ''' </summary>
    Private Sub ShrinkFont(ByRef fF As Font, ByVal height As Single)
        Dim oldSize As Single
        Dim a As Integer
        oldSize = fF.Size
        While fF.Height > height
            fF = New Font(fF.Name, fF.Size - 1, nStyle)
            If oldSize = fF.Size Then Exit Sub
            oldSize = fF.Size
            a += 1
            If a > 50 Then
                Exit Sub
            End If
        End While
    End Sub

    ''' <summary>
    ''' Lets the user choose the printer for PrintDocument1; the dialog edits the document's own
    ''' settings, so the result is not read back here.
    ''' </summary>
    Private Sub MnuPrinter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrinter.Click
        Dim a As New PrintDialog
        a.Document = PrintDocument1
        a.ShowNetwork = True
        a.ShowDialog()
    End Sub

    Private Sub ListBox1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyDown
        ' Scrolls so the first item starting with the pressed key's name comes to the top; KeyCode
        ' names are used in lower case, so letter keys give single letters (A gives "a"), while
        ' other keys give their longer names.
        ListBox1.TopIndex = ListBox1.FindString(eventArgs.KeyCode.ToString.ToLower)
    End Sub


    Private Sub Panel4_MouseLeave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Panel4.MouseLeave
        Panel4.Visible = False
    End Sub
    ''' <summary>
    ''' Choosing a name in the search list jumps the chart to that remedy and hides the search
    ''' panel.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        RemedySearchFull(ListBox1.SelectedItem.ToString)
        Panel4.Visible = False
    End Sub
    ''' <summary>
    ''' Finds the first assort position whose repsort name equals sRxName, ignoring case, and
    ''' scrolls HScroll2 to it.
    ''' </summary>
    Private Sub RemedySearchFull(ByVal sRxName As String)
        Dim a As Integer
        For a = 0 To repsort.GetUpperBound(1)
            If StrComp(sRxName, repsort(0, assort(a).Val1), CompareMethod.Text) = 0 Then
                ' Maximum - LargeChange + 1 is the highest value the scroll bar can reach; with
                ' Maximum 100 and LargeChange 10 that is 91, so a match at 95 scrolls to 91.
                If HScroll2.Maximum - HScroll2.LargeChange + 1 >= a Then
                    HScroll2.Value = a
                Else
                    HScroll2.Value = HScroll2.Maximum - HScroll2.LargeChange + 1
                End If
                Exit For
            End If
        Next a
    End Sub
    ''' <summary>
    ''' Prefix search that runs from the timer: it selects the first remedy shown on the chart (Val0
    ''' &gt; 0) whose name starts with sRxName, loads its details into lngPos(0), intRemedy,
    ''' strFamCaption, intSCN2 and the intFam row for clipindex, and scrolls to it. With no match,
    ''' the selection stays cleared, the three remedy buttons stay disabled and the chart scrolls
    ''' back to position 0.
    ''' </summary>
    Private Sub RemedySearchPart(ByVal sRxName As String)
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim intResp As Integer
        c = sRxName.Length
        intResp = 0

        ' Clear every selection flag before the search, so at most one remedy is flagged
        ' afterwards.
        For b = 0 To aBnRemSelect.GetUpperBound(0)
            aBnRemSelect(b) = False
        Next b
        d = 0
        TSLabel.Text = ""
        TsbFamMembers.Enabled = False
        TsbRxInfo.Enabled = False
        TsbMMRx.Enabled = False
        For b = 0 To assort.GetUpperBound(0)
            ' d counts rows with Val0 > 0 up to and including row b; for example, with Val0 values
            ' 5, 3, 0, 2, a match at b = 3 gives d = 3 and a scroll position of 2.
            If assort(b).Val0 > 0 Then
                d += 1
            End If
            ' A name shorter than the search text cannot start with it, so it is skipped before
            ' the prefix test.
            If repsort(0, assort(b).Val1).Length > c - 1 Then
                If repsort(0, assort(b).Val1).ToString.StartsWith(sRxName, StringComparison.CurrentCultureIgnoreCase) AndAlso assort(b).Val0 > 0 Then
                    If HScroll2.Maximum - HScroll2.LargeChange + 1 >= d Then
                        intResp = d - 1
                    Else
                        intResp = HScroll2.Maximum - HScroll2.LargeChange + 1
                    End If
                    Dim SQLString As String
                    Dim dvFam As DataView
                    Dim tbFam As DataTable
                    Dim dvGen As DataView
                    Dim tbGen As DataTable

                    OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Families", OledbConnection1)
                    tbFam = New DataTable
                    OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(tbFam)
                    dvFam = New DataView(tbFam)
                    ' Sorting the views on their code column is what lets dvFam.Find and
                    ' dvGen.Find below look rows up by code.
                    dvFam.Sort = "Family Code"
                    OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Generals", OledbConnection1)
                    tbGen = New DataTable
                    OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(tbGen)
                    dvGen = New DataView(tbGen)
                    dvGen.Sort = "Generals Code"

                    strRemedy = Nothing
                    aBnRemSelect(b) = True
                    strRemedy = repsort(0, assort(b).Val1)

                    ' The column names come from sClassText, sSubClass1Name and sSubClass2Name, so
                    ' the selected classification texts follow those settings. The two inner joins
                    ' drop any remedy that has no matching Sub Class 1 or Sub Class 2 row.
                    SQLString = "SELECT Remedies.*, Remedies.[Sub-Class 2] AS SCN2, Classifications.[" & sClassText & "], [Sub Class 1].[" & sSubClass1Name & "] , Classifications.[" & sClassText & "], [Sub Class 1].[" & sSubClass1Name & "], [Sub Class 2].[" & sSubClass2Name & "] FROM ((Remedies LEFT JOIN Classifications ON Remedies.Classification = Classifications.[Class Code]) INNER JOIN [Sub Class 1] ON Remedies.[Sub-Class 1] = [Sub Class 1].[Sub Class 1 Ref]) INNER JOIN [Sub Class 2] ON Remedies.[Sub-Class 2] = [Sub Class 2].[Sub-Class 2 Ref]"
                    OledbCommand1 = New System.Data.OleDb.OleDbCommand(SQLString, OledbConnection1)

                    Dim f As New DataTable
                    OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(f)
                    dv = New DataView(f)

                    ' Embedded single quotes are doubled so names containing an apostrophe still
                    ' form a valid RowFilter literal.
                    dv.RowFilter = "Abbreviation='" & Replace(strRemedy, "'", "''") & "'"
                    ' Clear the family and general codes for the current clip before filling them,
                    ' so codes from an earlier remedy do not remain.
                    For nF As Integer = 1 To nCntFamilies + nCntGenerals : intFam(clipindex, nF) = 0 : Next
                    If dv.Count > 0 Then
                        With dv
                            lngPos(0).sLongname = NulltoBlank(.Item(0)("Long_Name"))
                            lngPos(0).sCommonname = NulltoBlank(.Item(0)("Common Name"))
                            lngPos(0).sAbb = .Item(0)("Abbreviation")
                            intRemedy = CShort(.Item(0)("Remedy_Number"))
                            ' The caption starts with the Sub Class 2 name, falling back to column
                            ' 2 of the row when that name is null.
                            If Not IsDBNull(.Item(0).Item(sSubClass2Name)) Then
                                strFamCaption = CStr(.Item(0).Item(sSubClass2Name))
                            Else
                                strFamCaption = CStr(.Item(0).Item(2))
                            End If
                            intSCN2 = CShort(.Item(0).Item("SCN2"))
                            Dim x As Integer
                            Dim e As Integer
                            For x = 0 To .Count - 1

                                For e = 1 To nCntGenerals
                                    If Not IsDBNull(.Item(x).Item("General_" & e)) Then
                                        ' Only codes above 1 count; each one adds its general's
                                        ' name to the caption, and its code is stored after the
                                        ' family slots, at index e + nCntFamilies.
                                        If .Item(x).Item("General_" & e) > 1 Then
                                            a = dvGen.Find(.Item(x).Item("General_" & e))
                                            If a > -1 Then
                                                strFamCaption = strFamCaption & ", " & dvGen(a).Item(sGeneralsText)
                                            End If
                                            'Will generals and families be different if the familu code has two digit code
                                            'or do we just use the generals index ?
                                            intFam(clipindex, e + nCntFamilies) = .Item(x).Item("General_" & e)
                                        End If
                                    End If
                                Next e
                                For e = 1 To nCntFamilies
                                    If Not IsDBNull(.Item(x).Item("Family_" & e)) Then
                                        ' Families follow the same rule, stored at slots
                                        ' 1..nCntFamilies.
                                        If .Item(x).Item("Family_" & e) > 1 Then
                                            a = dvFam.Find(.Item(x).Item("Family_" & e))
                                            If a > -1 Then
                                                strFamCaption = strFamCaption & ", " & dvFam(a).Item(sFamilyText)
                                            End If
                                            'Will generals and families be different if the familu code has two digit code
                                            'or do we just use the generals index ?
                                            intFam(clipindex, e) = .Item(x).Item("Family_" & e)
                                        End If
                                    End If
                                Next e

                            Next x
                        End With
                    Else
                        ' No database row for the abbreviation: keep the abbreviation and mark the
                        ' number and sub-class as -1.
                        lngPos(0).sLongname = ""
                        lngPos(0).sCommonname = ""
                        lngPos(0).sAbb = strRemedy
                        intRemedy = -1
                        strFamCaption = ""
                        intSCN2 = -1
                    End If
                    TSLabel.Text = lngPos(0).sLongname & "; " & lngPos(0).sCommonname
                    Dim nSelected As Integer
                    For i As Integer = 0 To aBnRemSelect.GetUpperBound(0)
                        If aBnRemSelect(i) Then nSelected += 1
                    Next i
                    ' Since the flags were cleared at the start, the matched remedy is the only
                    ' one flagged here, so the family, info and materia medica buttons are
                    ' enabled.
                    If nSelected = 1 Then
                        TsbFamMembers.Enabled = True
                        TsbRxInfo.Enabled = True
                        TsbMMRx.Enabled = True
                    Else
                        TsbFamMembers.Enabled = False
                        TsbRxInfo.Enabled = False
                        TsbMMRx.Enabled = False
                    End If
                    If Not IsNothing(dv) Then dv.Dispose()
                    If Not IsNothing(f) Then f.Dispose()
                    If Not IsNothing(dvFam) Then dvFam.Dispose()
                    If Not IsNothing(tbFam) Then tbFam.Dispose()
                    If Not IsNothing(dvGen) Then dvGen.Dispose()
                    If Not IsNothing(tbGen) Then tbGen.Dispose()
                    If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
                    If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

                    ' Only the first match is used.
                    Exit For
                End If
            End If
        Next b
        ' A match at d = 0 cannot happen, since the match itself makes d at least 1, but the clamp
        ' keeps HScroll2.Value non-negative.
        If intResp < 0 Then intResp = 0
        HScroll2.Value = intResp
        PicRem.Refresh()
        PicData.Refresh()
    End Sub

    ''' <summary>
    ''' Toggles the remedy search panel and brings it above the chart; focus moves to HScroll2.
    ''' </summary>
    Private Sub MnuFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFind.Click
        HScroll2.Select()
        Panel4.Visible = Not Panel4.Visible
        Panel4.BringToFront()
    End Sub

    ''' <summary>
    ''' Quick print: after a printer dialog, prints only the top remedies (9 in portrait, 19 in
    ''' landscape, fewer if the page is narrow) through PrintDocument1. Trial installs see the limit
    ''' dialog instead, and any exception is shown in a message box.
    ''' </summary>
    Private Sub MnuQPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuQPrint.Click
        Try
            If bIstrial = True Then
                frmTrialLimit.ShowDialog()
                Exit Sub
            End If
            nPreWid = 0
            Dim nRemPPrint As Integer
            Dim a As Integer
            nRemPPrint = 9
            Dim prset As New PrinterSettings
            Dim prd As New PrintDialog
            ' The dialog starts in the orientation chosen in the Orientation menu, but the user
            ' may change it, so the count below follows the returned settings.
            prset.DefaultPageSettings.Landscape = MnuOrientL.Checked
            prd.PrinterSettings = prset
            If prd.ShowDialog() = DialogResult.Cancel Then Exit Sub
            prset = prd.PrinterSettings()
            If prset.DefaultPageSettings.Landscape Then
                nRemPPrint = 19
            Else
                nRemPPrint = 9
            End If
            PrtFont = New Font(fntStd(12).Name, fntStd(12).Size)
            ' Column width per remedy is 2.2 line heights of the print font; for chart layouts 0
            ' and 1 it is always set to the character block width plus 2.
            nPreWid = PrtFont.Height * 2.2
            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                If nPreWid > szCaraBlock.Width + 2 Then
                    nPreWid = szCaraBlock.Width + 2
                ElseIf nPreWid < szCaraBlock.Width + 2 Then
                    nPreWid = szCaraBlock.Width + 2
                End If
            End If
            ' The margins are worked out only once, while nMWidth is still 0, and are then reused
            ' by later prints. Left and top are half the printer margins; the width also subtracts
            ' the full left margin.
            If nMWidth = 0 Then
                If prset.DefaultPageSettings.Landscape Then
                    nMLeft = prset.DefaultPageSettings.Margins.Left / 2
                    nMTop = prset.DefaultPageSettings.Margins.Top / 2
                    nMWidth = prset.DefaultPageSettings.Bounds.Width - nMLeft - prset.DefaultPageSettings.Margins.Left
                    nMHeight = prset.DefaultPageSettings.Bounds.Height - nMTop
                Else
                    nMLeft = prset.DefaultPageSettings.Margins.Left / 2
                    nMTop = prset.DefaultPageSettings.Margins.Top / 2
                    nMWidth = prset.DefaultPageSettings.Bounds.Width - nMLeft - prset.DefaultPageSettings.Margins.Left
                    nMHeight = prset.DefaultPageSettings.Bounds.Height - nMTop
                End If
            End If
            ' Integer division gives how many remedy columns fit in half the printable width; for
            ' example nMWidth 1000 and nPreWid 40 give 500 \ 40 = 12, so a limit of 9 stays at 9.
            a = nMWidth \ 2 \ nPreWid
            If nRemPPrint > a Then nRemPPrint = a
            'Copy the existing arrays into the temporary buffer - This is necessary because
            ' further listing throws what is on the screen away.
            If assort.GetUpperBound(0) > 10 Then
                a = Math.Min(nRemPPrint, assort.GetUpperBound(0))
            Else
                a = assort.GetUpperBound(0)
            End If
            ReDim tmpasSort(3, a)
            ' The loop end is evaluated once, before a is reused as the counter, so it still runs
            ' to the size chosen above.
            For a = 0 To a
                tmpasSort(0, a) = assort(a).Val0
                tmpasSort(1, a) = assort(a).Val1
                tmpasSort(2, a) = assort(a).Val2
                tmpasSort(3, a) = assort(a).Val3
            Next a
            tmpRepSort = repsort
            PrintDocument1.PrinterSettings = prset
            Me.PrintDocument1.Print()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Toggles the preferences panel. Closing it saves each colour from index 5 up in fntCol under
    ''' its caption in the Colour section; opening it first loads the current settings through
    ''' SettingsClick.
    ''' </summary>
    Private Sub ToolStripSplitButton1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToolStripSplitButton1.Click
        If PnlPref.Visible Then
            PnlPref.Visible = False
            Dim a As Short
            Dim tmpstr As String
            tmpstr = ""
            For a = 5 To fntCol.GetUpperBound(0)
                If a = 5 Then
                    tmpstr = "Rep Grade 0"
                ElseIf a = 6 Then
                    tmpstr = "Rep Grade 1"
                ElseIf a = 7 Then
                    tmpstr = "Rep Grade 2"
                ElseIf a = 8 Then
                    tmpstr = "Rep Grade 3"
                ElseIf a = 9 Then
                    tmpstr = "Rep Grade 4"
                ElseIf a = 10 Then
                    tmpstr = "Rep Grade 5"
                ElseIf a = 11 Then
                    tmpstr = "Total Count"
                ElseIf a = 12 Then
                    tmpstr = "Grade Total"
                ElseIf a = 13 Then
                    tmpstr = "Values"
                ElseIf a = 14 Then
                    tmpstr = "Difference"

                End If
                lpReturnstring = Space(128)
                nSize = 128
                WriteSettingsFile(tmpstr, "Colour", fntCol(a).ToArgb.ToString)
            Next a
        Else
            SettingsClick()
            PnlPref.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Each of these check boxes stores its option in the Repertorisation settings section and
    ''' repaints the panels it affects.
    ''' </summary>
    Private Sub CheckBox11_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CheckBox11.CheckedChanged
        bShowKingCol = CheckBox11.Checked
        WriteSettingsFile("Repertorisation", "Show kingdom colours", bShowKingCol.ToString)
        PicRem.Refresh()
    End Sub

    Private Sub CheckBox12_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CheckBox12.CheckedChanged
        bShowGradeTotal = CheckBox12.Checked
        WriteSettingsFile("Repertorisation", "Show grade totals", bShowGradeTotal.ToString)
        PicRem.Refresh()
        PicAna.Refresh()
    End Sub

    Private Sub CheckBox13_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CheckBox13.CheckedChanged
        bApplyChartSettings = CheckBox13.Checked
        WriteSettingsFile("Repertorisation", "Apply chart settings", bApplyChartSettings.ToString)
        PicRem.Refresh()
        PicAna.Refresh()
    End Sub

    ''' <summary>
    ''' Draws the kingdom colour key: seven bands 20 pixels tall, spaced 22 pixels apart, each
    ''' filled with the chart colour whose name colChartColour gives for that kingdom and labelled
    ''' with its localised name.
    ''' </summary>
    Private Sub PnlKingdomKey_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PnlKingdomKey.Paint
        Dim myBrush As New SolidBrush(Color.White)
        Dim genBrush As New SolidBrush(Color.Gray)
        Dim myPen As New Pen(Color.Black, 2)
        Dim gnRect As RectangleF
        Dim fF As New Font("Tahoma", 10)

        genBrush.Color = Color.FromName(colChartColour("Minerals"))


        gnRect = New Rectangle(0, 0, PnlKingdomKey.Width, 20)
        eventArgs.Graphics.FillRectangle(genBrush, gnRect)
        eventArgs.Graphics.DrawString(UpperLower(GetLocalString("Minerals")), fF, myBrush, gnRect)
        genBrush.Color = Color.FromName(colChartColour("Plants"))
        gnRect = New Rectangle(0, 22, PnlKingdomKey.Width, 20)
        eventArgs.Graphics.FillRectangle(genBrush, gnRect)
        eventArgs.Graphics.DrawString(UpperLower(GetLocalString("Plants")), fF, myBrush, gnRect)
        genBrush.Color = Color.FromName(colChartColour("Animals"))
        gnRect = New Rectangle(0, 44, PnlKingdomKey.Width, 20)
        eventArgs.Graphics.FillRectangle(genBrush, gnRect)
        eventArgs.Graphics.DrawString(UpperLower(GetLocalString("Animals")), fF, myBrush, gnRect)
        genBrush.Color = Color.FromName(colChartColour("Bacteria"))
        gnRect = New Rectangle(0, 66, PnlKingdomKey.Width, 20)
        eventArgs.Graphics.FillRectangle(genBrush, gnRect)
        eventArgs.Graphics.DrawString(UpperLower(GetLocalString("Bacteria")), fF, myBrush, gnRect)
        genBrush.Color = Color.FromName(colChartColour("Viruses"))
        gnRect = New Rectangle(0, 88, PnlKingdomKey.Width, 20)
        eventArgs.Graphics.FillRectangle(genBrush, gnRect)
        eventArgs.Graphics.DrawString(UpperLower(GetLocalString("Viruses")), fF, myBrush, gnRect)
        genBrush.Color = Color.FromName(colChartColour("Fungi"))
        gnRect = New Rectangle(0, 110, PnlKingdomKey.Width, 20)
        eventArgs.Graphics.FillRectangle(genBrush, gnRect)
        eventArgs.Graphics.DrawString(UpperLower(GetLocalString("Fungi")), fF, myBrush, gnRect)
        genBrush.Color = Color.FromName(colChartColour("Other Energies"))
        gnRect = New Rectangle(0, 132, PnlKingdomKey.Width, 20)
        eventArgs.Graphics.FillRectangle(genBrush, gnRect)
        ' This label is drawn in black, unlike the white labels of the bands above.
        eventArgs.Graphics.DrawString(UpperLower(GetLocalString("Other Energies")), fF, Brushes.Black, gnRect)
        ' The last band ends at 132 + 20 = 152, so the border is 150 pixels tall.
        eventArgs.Graphics.DrawRectangle(myPen, New Rectangle(0, 0, PnlKingdomKey.Width - 1, gnRect.Bottom - 2))
        myBrush.Dispose()
        genBrush.Dispose()
        myPen.Dispose()
        fF.Dispose()
    End Sub

    ''' <summary>
    ''' Paints the tool bar with a vertical gradient from cBackColorLeft at the top to
    ''' cBackColorRight at the bottom.
    ''' </summary>
    Private Sub ToolStrip_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles ToolBar1.Paint
        Dim rctStrip As Rectangle
        Dim rctBru As Drawing2D.LinearGradientBrush
        rctStrip = New Rectangle(Point.Empty, ToolBar1.Size)
        rctBru = New Drawing2D.LinearGradientBrush(rctStrip, cBackColorLeft, cBackColorRight, Drawing2D.LinearGradientMode.Vertical)
        eventArgs.Graphics.FillRectangle(rctBru, rctStrip)
        rctBru.Dispose()
    End Sub

    ''' <summary>
    ''' When the form is shown or hidden, ToolBarButton1 and ToolBarButton2 are enabled only if a
    ''' symptom in the current clip has a remedy object, and the rule-out button only if an item in
    ''' that clip is marked for rule-out.
    ''' </summary>
    Private Sub FrmRepert_VisibleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.VisibleChanged
        Dim i As Integer
        Dim j As Integer
        Dim bVis As Boolean
        bVis = False
        For i = 0 To ClipSymp.GetUpperBound(1)
            If Not IsNothing(ClipSymp(clipindex, i).oRem) Then
                bVis = True
                Exit For
            End If
        Next i

        ToolBarButton1.Enabled = bVis
        ToolBarButton2.Enabled = bVis

        TsbRuleOut.Enabled = False
        ' ClipData is walked with ClipSymp's column bound, so both arrays are read over the same
        ' range.
        For j = 0 To ClipSymp.GetUpperBound(1)
            If ClipData(clipindex, j).RuleOut Then
                TsbRuleOut.Enabled = True
                Exit For
            End If
        Next j
    End Sub

    ''' <summary>
    ''' Runs the prefix search with the text in sRxSearch, then clears it and stops the timer, so
    ''' each start of the timer gives one search.
    ''' </summary>
    Private Sub TmrRemSearch_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TmrRemSearch.Tick
        RemedySearchPart(sRxSearch)
        sRxSearch = ""
        TmrRemSearch.Stop()
    End Sub

    Private Sub TsbRestore_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TsbRestore.Click
        LoadBlend()
    End Sub

    Private Sub TsbSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TsbSave.Click
        SaveBlend()
        TsbRestore.Enabled = True
    End Sub

    ''' <summary>
    ''' Wraps the remedy name label at word boundaries when the text is wider than the label.
    ''' </summary>
    Private Sub TSLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TSLabel.TextChanged
        If TSLabel.Text.Length > 0 Then
            Dim a As String
            Dim measured As Size
            Dim tmp() As String
            Dim b As String

            'get the width that the text occupies
            a = TSLabel.Text
            measured = TextRenderer.MeasureText(a, TSLabel.Font)

            If TSLabel.Width < measured.Width Then
                'the text needs to be split
                tmp = a.Split(" "c)
                a = ""
                For Each b In tmp

                    'has the next word caused the text to exceed the label width
                    If TextRenderer.MeasureText(a + b, TSLabel.Font).Width < TSLabel.Width Then
                        'add the next word to the label
                        a = a + " " + b
                    Else
                        'add a carriage return and the next word

                        If a.Length > 0 Then
                            a = a + vbCrLf + b
                        Else
                            a += b
                        End If
                    End If

                Next
            End If

            ' Setting Text again raises this handler with the wrapped text.
            TSLabel.Text = a
        End If
    End Sub

#Region "Structures"
    ''' <summary>
    ''' One remedy row in the chart list: Val0 and Val2 are the keys the comparers sort on, Val1 is
    ''' the remedy's column in repsort, and sAbb is the tie-breaker.
    ''' </summary>
    Public Structure ArraySorter
        Public Val0 As Integer
        Public Val1 As Integer
        Public Val2 As Integer
        Public Val3 As Integer
        Public sAbb As String
        Public bContra As Boolean
    End Structure

    Private Structure PageArray
        Dim nRubStart As Integer
        Dim nRubEnd As Integer
    End Structure

    Private Structure UndoItem
        Dim SyRub As Symptom
        Dim CiRub As ClipItem
        Dim nLoc As Integer
    End Structure
#End Region
End Class

#Region "Classes"

''' <summary>
''' Orders rows by Val0 descending, then Val2 descending, then sAbb ascending.
''' </summary>
Friend Class PolSort0
    Implements System.Collections.IComparer
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim xx As FrmRepert.ArraySorter = DirectCast(x, FrmRepert.ArraySorter)
        Dim yy As FrmRepert.ArraySorter = DirectCast(y, FrmRepert.ArraySorter)
        ' A non-zero CompareTo result converts to True, so this branch is taken whenever the two
        ' Val0 values differ.
        If yy.Val0.CompareTo(xx.Val0) Then
            Return (yy.Val0 - xx.Val0)
        ElseIf yy.Val2.CompareTo(xx.Val2) Then
            Return (yy.Val2 - xx.Val2)
        Else
            Return (String.Compare(xx.sAbb, yy.sAbb))
        End If
    End Function
End Class

''' <summary>
''' Orders rows by Val2 descending, then Val0 descending, then sAbb ascending.
''' </summary>
Friend Class PolSort1
    Implements System.Collections.IComparer
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim xx As FrmRepert.ArraySorter = DirectCast(x, FrmRepert.ArraySorter)
        Dim yy As FrmRepert.ArraySorter = DirectCast(y, FrmRepert.ArraySorter)
        If yy.Val2.CompareTo(xx.Val2) Then
            Return (yy.Val2 - xx.Val2)
        ElseIf yy.Val0.CompareTo(xx.Val0) Then
            Return (yy.Val0 - xx.Val0)
        Else
            Return (String.Compare(xx.sAbb, yy.sAbb))
        End If
    End Function
End Class

''' <summary>
''' Orders rows by sAbb alone, ascending.
''' </summary>
Friend Class PolSort2
    Implements System.Collections.IComparer
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim xx As FrmRepert.ArraySorter = DirectCast(x, FrmRepert.ArraySorter)
        Dim yy As FrmRepert.ArraySorter = DirectCast(y, FrmRepert.ArraySorter)
        Return (String.Compare(xx.sAbb, yy.sAbb))
    End Function
End Class

''' <summary>
''' Orders rows by Val0 descending, then sAbb ascending.
''' </summary>
Friend Class PolSort3
    Implements System.Collections.IComparer
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim xx As FrmRepert.ArraySorter = DirectCast(x, FrmRepert.ArraySorter)
        Dim yy As FrmRepert.ArraySorter = DirectCast(y, FrmRepert.ArraySorter)
        If yy.Val0.CompareTo(xx.Val0) Then
            Return (yy.Val0 - xx.Val0)
        Else
            Return (String.Compare(xx.sAbb, yy.sAbb))
        End If
    End Function
End Class
#End Region
