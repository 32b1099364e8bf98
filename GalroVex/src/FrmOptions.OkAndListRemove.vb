' Applies the options dialog's staged edits when OK is pressed, and provides the list-box moves
' that stage some of those edits. The move handlers (Remove, RemoveAll, MoveUp, MoveTop) shift
' items between paired list boxes, set that pair's dirty flag (RepDirty, MMdirty or MMSDirty) and
' enable CmdApply. CmdOK_Click later reads those flags and the arrDirty grid to choose which
' settings to copy into shared globals, write through WriteSettingsFile and push onto fDRAVIRIO's
' trees and panes, then clears arrDirty and closes the form. CmdRestore_Click reloads defaults
' from an INI file, and CmdSelectLanguage_Click reloads localized text and closes the main
' window's MDI parent when the language changes. Option Compare Text makes the string comparisons
' here, including the Select Case matches on control names, case-insensitive.
Option Compare Text

Partial Friend Class FrmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Commits changes in a fixed order: fonts, the tree font, colours, panes, the three book
    ''' orderings, wizard colours, expert values, the keynote choice, and then the remaining tabs.
    ''' In arrDirty the first index picks a category (1 fonts, 2 colours, 3 panes) and the second is
    ''' the display code taken from a control's Tag.
    ''' </summary>
    Private Sub CmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
        Dim bChanged As Boolean
        Dim nDCode As Short, sExpander As String
        Dim i As Short
        Dim j As Short
        Dim Pt As Single

        modDeclare.nRemWid = 0
        modDeclare.nRemHt = 0

        'fonts
        For i = 0 To aSSFont.GetUpperBound(0)
            ' The scan stops at the first empty slot in aSSFont, so any font controls stored after
            ' a gap are not examined.
            If IsNothing(aSSFont(i)) Then
                Exit For
            End If
            ' Tag holds the display code as text, and CShort throws if a Tag is not numeric.
            nDCode = CShort(aSSFont(i).Tag)
            If arrDirty(1, nDCode) = True Then
                ' if the font has changed then save it
                With fntStd(nDCode)
                    .Bold = aSSFont(i).Font.Bold
                    .Name = aSSFont(i).Font.Name
                    .Italic = aSSFont(i).Font.Italic
                    .Size = aSSFont(i).Font.SizeInPoints
                    .Underline = aSSFont(i).Font.Underline
                    .Colour = aSSFont(i).ForeColor
                End With
                ' The extra parentheses turn nDCode into an expression, so the callee gets a copy
                ' and cannot change the loop's nDCode even if its parameter is ByRef.
                SaveChangedFontSettings((nDCode))

                ' if not the display font, then force the appropriate record to reload
                If nDCode = 0 Then

                Else
                    Dim rD As modDeclare.RepData

                    ' Reloads only when TreeView1 has a selected node, whose Tag is a RepData.
                    ' Without a selected node there is no record to reload.
                    If Not IsNothing(fDRAVIRIO.TreeView1.SelectedNode) Then
                        ' The Tag is converted to RepData, so nodes selected in TreeView1 are
                        ' expected to carry a RepData whose ChapterCode picks the chapter to
                        ' redisplay.
                        rD = fDRAVIRIO.TreeView1.SelectedNode.Tag
                        fDRAVIRIO.LoadDisplay((rD.ChapterCode))
                    End If
                End If

                If nDCode = 15 Then
                    ' The style is built by adding flag values that match System.Drawing.FontStyle
                    ' (Bold 1, Italic 2, Underline 4). For example, bold with underline gives 1 +
                    ' 4 = 5, which is Bold Or Underline.
                    Dim lFontColour As System.Drawing.FontStyle
                    Try
                        If fntStd(15).Bold = True Then
                            lFontColour = lFontColour + 1
                        End If
                        If fntStd(15).Italic = True Then
                            lFontColour = lFontColour + 2
                        End If
                        If fntStd(15).Underline = True Then
                            lFontColour = lFontColour + 4
                        End If
                        ' Each tree receives its own Font object, and all seven controls share the
                        ' same name, size and style.
                        fDRAVIRIO.TreeView1.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)
                        fDRAVIRIO.TreeView2.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)
                        fDRAVIRIO.TreeView3.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)
                        fDRAVIRIO.TreeView4.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)
                        fDRAVIRIO.TreeView5.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)
                        fDRAVIRIO.TreeView6.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)
                        fDRAVIRIO.TvwMMSearch.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)

                        fDRAVIRIO.TreeView1.ForeColor = fntStd(15).Colour
                        fDRAVIRIO.TreeView2.ForeColor = fntStd(15).Colour
                        fDRAVIRIO.TreeView3.ForeColor = fntStd(15).Colour
                        fDRAVIRIO.TreeView4.ForeColor = fntStd(15).Colour
                        fDRAVIRIO.TreeView5.ForeColor = fntStd(15).Colour
                        fDRAVIRIO.TreeView6.ForeColor = fntStd(15).Colour
                        fDRAVIRIO.TvwMMSearch.ForeColor = fntStd(15).Colour
                    Catch ex As Exception

                    End Try
                End If

            End If
        Next i

        ' This runs after the loop whenever arrDirty(1, 15) is set, so code 15 is applied and
        ' saved even when no aSSFont control carries tag 15. SaveChangedFontSettings(15) is inside
        ' the Try, so it is skipped if building a Font throws.
        If arrDirty(1, 15) = True Then
            Dim lFontColour As System.Drawing.FontStyle
            Try
                If fntStd(15).Bold = True Then
                    lFontColour = lFontColour + 1
                End If
                If fntStd(15).Italic = True Then
                    lFontColour = lFontColour + 2
                End If
                If fntStd(15).Underline = True Then
                    lFontColour = lFontColour + 4
                End If
                fDRAVIRIO.TreeView1.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)
                fDRAVIRIO.TreeView2.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)
                fDRAVIRIO.TreeView3.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)
                fDRAVIRIO.TreeView4.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)
                fDRAVIRIO.TreeView5.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)

                fDRAVIRIO.TreeView6.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)
                fDRAVIRIO.TvwMMSearch.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, lFontColour)

                fDRAVIRIO.TreeView1.ForeColor = fntStd(15).Colour
                fDRAVIRIO.TreeView2.ForeColor = fntStd(15).Colour
                fDRAVIRIO.TreeView3.ForeColor = fntStd(15).Colour
                fDRAVIRIO.TreeView4.ForeColor = fntStd(15).Colour
                fDRAVIRIO.TreeView5.ForeColor = fntStd(15).Colour
                fDRAVIRIO.TreeView6.ForeColor = fntStd(15).Colour
                fDRAVIRIO.TvwMMSearch.ForeColor = fntStd(15).Colour

                SaveChangedFontSettings(15)
            Catch ex As Exception

            End Try
        End If

        'find the tallest font everywhere so can achieve scroll
        For i = 0 To 2
            ' Pt starts at 0 and ends as the largest size among fntStd(0) to fntStd(2). For
            ' example, sizes 10, 12 and 9 give 12.
            If Pt < fntStd(i).Size Then
                Pt = fntStd(i).Size
            End If
        Next

        ' Unlike the font loop, this loop skips empty slots and keeps going.
        For i = 0 To aSSCol.GetUpperBound(0)
            If Not IsNothing(aSSCol(i)) Then
                nDCode = CShort(aSSCol(i).Tag)
                If arrDirty(2, nDCode) = True Then
                    fntCol((nDCode)) = aSSCol(i).ForeColor
                End If
            End If
        Next

        ' Each pane colour is applied only when its tab is current: fntPane(k) pairs with
        ' nTabCtlIndex k + 1. A dirty colour for a tab that isn't shown is not applied here.
        If arrDirty(3, 0) = True Then
            If nTabCtlIndex = 1 Then fDRAVIRIO.PicDisplay.BackColor = fntPane(0)
        End If
        If arrDirty(3, 1) = True Then
            If nTabCtlIndex = 2 Then fDRAVIRIO.PicDisplay.BackColor = fntPane(1)
        End If
        If arrDirty(3, 2) = True Then
            If nTabCtlIndex = 3 Then fDRAVIRIO.PicDisplay.BackColor = fntPane(2)
        End If
        If arrDirty(3, 3) = True Then
            If nTabCtlIndex = 4 Then fDRAVIRIO.PicDisplay.BackColor = fntPane(3)
        End If

        ' The book list is rebuilt in the on-screen order of LstBook, and the excluded list from
        ' LstExclude. The order is then written, TreeView1 is emptied and tree 1 is reloaded.
        ' BeginUpdate and EndUpdate around Clear hold back repainting.
        If RepDirty = True Then
            asRepBook.Clear()
            For i = 0 To LstBook.Items.Count - 1
                asRepBook.Add(LstBook.Items(i))
            Next
            asRepExcl.Clear()
            For i = 0 To LstExclude.Items.Count - 1
                asRepExcl.Add(LstExclude.Items(i))
            Next
            WriteRepOrder()
            fDRAVIRIO.TreeView1.BeginUpdate()
            fDRAVIRIO.TreeView1.Nodes.Clear()
            fDRAVIRIO.TreeView1.EndUpdate()
            fDRAVIRIO.LoadBooks(1, False)
        End If

        ' Mirrors the block above for ListBox1 and ListBox2, which feed TreeView2 and tree 2 of
        ' LoadBooks.
        If MMdirty = True Then
            asMMBook.Clear()
            For i = 0 To ListBox1.Items.Count - 1
                asMMBook.Add(ListBox1.Items(i))
            Next
            asMMExcl.Clear()
            For i = 0 To ListBox2.Items.Count - 1
                asMMExcl.Add(ListBox2.Items(i))
            Next
            WriteMMOrder(True)
            fDRAVIRIO.TreeView2.BeginUpdate()
            fDRAVIRIO.TreeView2.Nodes.Clear()
            fDRAVIRIO.TreeView2.EndUpdate()
            fDRAVIRIO.LoadBooks(2, False)
        End If

        ' Unlike the two blocks above, the search lists drop duplicates through IndexOf, so
        ' ListBox3 holding A, B, A gives A, B. No tree is reloaded for this pair.
        If MMSDirty = True Then
            asMMSrchBook.Clear()
            For i = 0 To ListBox3.Items.Count - 1
                If asMMSrchBook.IndexOf(ListBox3.Items(i)) = -1 Then asMMSrchBook.Add(ListBox3.Items(i))
            Next
            asMMSrchExcl.Clear()
            For i = 0 To ListBox4.Items.Count - 1
                If asMMSrchExcl.IndexOf(ListBox4.Items(i)) = -1 Then asMMSrchExcl.Add(ListBox4.Items(i))
            Next

            WriteMMSrchOrder()
            WriteMMSrchExcl()
        End If

        'wizard colours
        For i = 0 To 3
            ' The loop stops at the first empty wizard slot. Every colour that is present is
            ' copied and written, whether or not it differed.
            If IsNothing(aSSWiz(i)) Then Exit For
            If colWiz((i)).ToArgb <> aSSWiz(i).ForeColor.ToArgb Then bChanged = True
            colWiz((i)) = aSSWiz(i).ForeColor
            WriteSettingsFile("Wizard Colour", "Wizard " & i, colWiz((i)).ToArgb.ToString)
        Next

        ' NumericUpDown values are Decimal and CSng narrows them to Single. Both sets of globals
        ' are updated, but only the g_sngExp values are written to the settings file below.
        g_sngExpWt = CSng(NumUD1.Value)
        g_sngExpSRP = CSng(NumUD2.Value)
        g_sngExpSmall = CSng(NumUD3.Value)
        g_sngExpSig = CSng(NumUD4.Value)
        g_sngExpCaus = CSng(NumUD5.Value)
        g_sngExpElim = CSng(NumUD6.Value)

        g_sngFactorWt = CSng(NumEUD1.Value)
        g_sngFactorSRP = CSng(NumEUD2.Value)
        g_sngFactorSRP2 = CSng(NumEUD3.Value)
        g_sngFactorSmall = CSng(NumEUD31.Value)
        g_sngFactorSig = CSng(NumEUD4.Value)
        g_sngFactorCaus = CSng(NumEUD5.Value)
        g_sngFactorElim = CSng(NumEUD6.Value)
        WriteSettingsFile("Expert", "Weighting", g_sngExpWt.ToString)
        WriteSettingsFile("Expert", "SRP", g_sngExpSRP.ToString)
        WriteSettingsFile("Expert", "Small Remedies", g_sngExpSmall.ToString)
        WriteSettingsFile("Expert", "Significance", g_sngExpSig.ToString)
        WriteSettingsFile("Expert", "Causative", g_sngExpCaus.ToString)
        WriteSettingsFile("Expert", "Eliminative", g_sngExpElim.ToString)

        ' ToArgb returns an Integer, which is implicitly converted to text for sExpander.
        sExpander = cCBHighLight.ToArgb()
        WriteSettingsFile("Settings", "CB Highlight", sExpander)

        ' Choice 1 pairs with the extension "key" and choice 2 with "de.key". If neither button is
        ' checked, nKeyNotes and sKeyExt keep their current values and nothing is written.
        If RadioButton4.Checked = True Then
            nKeyNotes = 1
            sKeyExt = "key"
            WriteSettingsFile("Settings", "Keynotes", nKeyNotes)
        ElseIf RadioButton5.Checked = True Then
            nKeyNotes = 2
            sKeyExt = "de.key"
            WriteSettingsFile("Settings", "Keynotes", nKeyNotes)
        End If

        ' Every cell is cleared across the array's real bounds so the next pass starts with no
        ' pending changes. RepDirty, MMdirty and MMSDirty are not reset here.
        For i = LBound(arrDirty, 1) To UBound(arrDirty, 1)
            For j = LBound(arrDirty, 2) To UBound(arrDirty, 2)
                arrDirty(i, j) = False
            Next
        Next

        ' These calls run on every OK, whatever the dirty flags say.
        SaveListBox()
        LoadAuthEx()
        WriteNoise(Me)
        bNoNoiseSearch = ChkNoApplyNoise.Checked
        WriteSettingsFile("Settings", "No noise filter on search", bNoNoiseSearch.ToString)

        ' The refresh happens only while CmdApply is enabled, and it goes to whichever of the
        ' explorer panel and the display is visible.
        If CmdApply.Enabled = True Then
            If fDRAVIRIO.PnlExplorer.Visible = True Then
                fDRAVIRIO.PnlExplorer.Refresh()
            Else
                fDRAVIRIO.PicDisplay.Refresh()
            End If
        End If

        ' and wizard
        If fDRAVIRIO.PicWizard.Visible = True Then
            fDRAVIRIO.PicWizard.Refresh()
        End If
        RebuildToolbar(fDRAVIRIO.ToolStrip2)
        RebuildTabControl(fDRAVIRIO.TabControl2)

        ' An image change only prompts for a restart and is not applied here.
        If bImageDirty = True Then MsgBox(GetLocalString("You must restart Vision for the changes to be effected"))

        SaveDNBMColours()
        fDRAVIRIO.TabControl2.Refresh()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The name match is case-insensitive under Option Compare Text. Any other sender leaves sOrder
    ''' as it is, but the list is still refilled.
    ''' </summary>
    Private Sub CmdOrd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If eventSender.name = "cmdOrd0" Then
            sOrder = "Author Number"
        ElseIf eventSender.name = "cmdOrd2" Then
            sOrder = "Author Name"
        End If
        FillListBox()
    End Sub

    Private Sub CmdRemAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRemAll.Click
        ' Moves every excluded item back into the book list.
        RemoveAll(LstExclude, LstBook, RepDirty)
    End Sub

    Private Sub CmdMMBRemAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RemoveAll(ListBox2, ListBox1, MMdirty)
    End Sub

    Private Sub CmdMMSRemAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        RemoveAll(ListBox4, ListBox3, MMSDirty)
    End Sub

    ''' <summary>
    ''' Walks backwards so that RemoveAt never shifts an index still to be visited. As a result the
    ''' items arrive reversed: X, Y, Z in lCtl2 are appended to lCtl1 as Z, Y, X. bChangeFlag is
    ''' ByRef so the caller's own dirty field is set.
    ''' </summary>
    Public Sub RemoveAll(ByRef lCtl2 As System.Windows.Forms.ListBox, ByRef lCtl1 As System.Windows.Forms.ListBox, ByRef bChangeFlag As Boolean)
        Dim i As Short

        For i = lCtl2.Items.Count - 1 To 0 Step -1
            lCtl1.Items.Add(lCtl2.Items(i))
            lCtl2.Items.RemoveAt(i)
        Next i
        bChangeFlag = True
        CmdApply.Enabled = True
    End Sub

    Private Sub CmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRem.Click
        ' Remove sets the flag only when something was selected, but the handler sets RepDirty
        ' anyway, so OK rewrites the order even if nothing moved.
        Remove(LstExclude, LstBook, RepDirty)
        RepDirty = True
    End Sub

    Private Sub CmdMMBRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Remove(ListBox2, ListBox1, MMdirty)
        MMdirty = True
    End Sub

    Private Sub CmdMMSRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Remove(ListBox4, ListBox3, MMSDirty)
        MMSDirty = True
    End Sub

    ''' <summary>
    ''' Appends the selected item to the end of lCtl1 and removes it from lCtl2. Only the item at
    ''' SelectedIndex moves, even if more than one is selected. With no selection, nothing changes.
    ''' </summary>
    Public Sub Remove(ByRef lCtl2 As System.Windows.Forms.ListBox, ByRef lCtl1 As System.Windows.Forms.ListBox, ByRef bChangeFlag As Boolean)

        If lCtl2.SelectedIndex <> -1 Then
            If lCtl2.SelectedIndex() <> -1 Then
                lCtl1.Items.Add(lCtl2.SelectedItem)
            End If

            lCtl2.Items.RemoveAt(lCtl2.SelectedIndex)
            bChangeFlag = True
            CmdApply.Enabled = True
        End If
    End Sub

    Private Sub CmdRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRestore.Click
        ' Each line of the defaults file is parsed: a line that starts with "[" sets the current
        ' section, and a line that contains "=" is written as a key and value under it.
        lpFileName = sAppPath & "DRAVIRIODefault.INI"
        ' The settings database is read before the INI file, so the defaults ("key=value" under
        ' "[section]") go into it first.
        Dim sSection As String = ""
        For Each sLine As String In IO.File.ReadAllLines(lpFileName)
            ' "[Colours]" becomes "Colours". Key lines that come before any header are written
            ' under an empty section name.
            If sLine.StartsWith("[") Then sSection = sLine.Trim("["c, "]"c)
            ' The limit of 2 splits at the first "=" only, so "a=b=c" gives the key "a" and the
            ' value "b=c".
            If sLine.Contains("=") Then WriteSettingsFile(sSection, sLine.Split({"="c}, 2)(0), sLine.Split({"="c}, 2)(1))
        Next
        LoadIniFileSettings()
        ' lpFileName is pointed at DRAVIRIODefault.INI only while LoadIniFileSettings reads the
        ' defaults, then set back to DRAVIRIO.INI so later WriteSettingsFile calls go to the user's
        ' file. Swapping these two lines would send later writes to the defaults file.
        lpFileName = sAppPath & "DRAVIRIO.INI"
        fDRAVIRIO.Refresh()
        ' The buttons are repainted with the reloaded colour globals so the dialog shows the
        ' restored values.
        Button13.BackColor = cBackColorLeft
        Button14.BackColor = cBackColorRight
        Button15.BackColor = cForeColorLeft
        Button16.BackColor = cForeColorRight
        BtnHighLight.BackColor = cCBHighLight
        PnlWindow.Refresh()
    End Sub

    Private Sub CmdSelectLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSelectLanguage.Click

        Dim FrmL As New FrmLanguage

        FrmL.ShowDialog(Me)    ' DO NOT change this to .show as language must be set before forms are loaded
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        ' The user INI is made the target before the language value is read back.
        lpFileName = sAppPath & "DRAVIRIO.INI"
        ' The language is read back from DRAVIRIO.ini after the modal dialog has closed. A value below
        ' 1 is clamped to 1.
        If nLangNum = GetDefaultLng("Settings", "Language", 1) Then
            ' do nothing
        Else
            ' The value is read again because the comparison above discarded what it read.
            nLangNum = GetDefaultLng("Settings", "Language", 1)    ' do after setting language
            If nLangNum < 1 Then nLangNum = 1
            LoadInternationalStr()
            SetLocalText(fDRAVIRIO)
            SetColours(Me)
            booRestart = True
            ' booRestart is set before the main window's MDI parent is closed.
            fDRAVIRIO.MdiParent.Close()
        End If
        ' sRelExt is set on every call, even when the language did not change: language 2 gives
        ' "de.rel" and any other gives "rel".
        If nLangNum = 2 Then
            sRelExt = "de.rel"
        Else
            sRelExt = "rel"
        End If
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Arrow
    End Sub

    Private Sub CmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        MoveUp(LstBook, RepDirty)
    End Sub

    Private Sub CmdMMBUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        MoveUp(ListBox1, MMdirty)
    End Sub

    Private Sub CmdMMSUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        MoveUp(ListBox3, MMSDirty)
    End Sub

    ''' <summary>
    ''' Does nothing when the selection is the first item (0) or missing (-1). Example: the item at
    ''' 3 is removed, reinserted at 2, and the selection follows it. CStr stores the item back as
    ''' its text.
    ''' </summary>
    Public Sub MoveUp(ByRef lCtl1 As System.Windows.Forms.ListBox, ByRef bChangeFlag As Boolean)
        Dim sData As String
        Dim iSelectIndex As Short

        If lCtl1.SelectedIndex > 0 Then
            sData = CStr(lCtl1.Items(lCtl1.SelectedIndex))
            iSelectIndex = CShort(lCtl1.SelectedIndex)
            lCtl1.Items.RemoveAt(lCtl1.SelectedIndex)
            lCtl1.Items.Insert(iSelectIndex - 1, sData)
            lCtl1.SelectedIndex = iSelectIndex - 1
            bChangeFlag = True
            CmdApply.Enabled = True
        End If
    End Sub

    Private Sub BtnRTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRTop.Click
        MoveTop(LstBook, RepDirty)
    End Sub

    Private Sub BtnMMBTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMMBTop.Click
        MoveTop(ListBox1, MMdirty)
    End Sub

    Private Sub BtnMMSTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMMSTop.Click
        MoveTop(ListBox3, MMSDirty)
    End Sub

    ''' <summary>
    ''' Uses the same guard as MoveUp. The selected item goes to index 0 and the items above it
    ''' shift down by one, so D in A, B, C, D gives D, A, B, C.
    ''' </summary>
    Public Sub MoveTop(ByRef lCtl1 As System.Windows.Forms.ListBox, ByRef bChangeFlag As Boolean)
        Dim sData As String
        Dim iSelectIndex As Short

        If lCtl1.SelectedIndex > 0 Then
            sData = CStr(lCtl1.Items(lCtl1.SelectedIndex))
            iSelectIndex = CShort(lCtl1.SelectedIndex)
            lCtl1.Items.RemoveAt(lCtl1.SelectedIndex)
            lCtl1.Items.Insert(0, sData)
            lCtl1.SelectedIndex = 0
            bChangeFlag = True
            CmdApply.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both buttons and tells them apart by control name. Each selected
    ''' ListViewItem moves to the index FindLVI returns in the other list, or to 0 when that is -1
    ''' or the list is empty.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click, Command10.Click

        Dim Pos As Short
        Dim Index As Short
        Dim lvi As ListViewItem


        Select Case eventSender.name
            Case "Command10"
                For Each lvi In List1.SelectedItems
                    If List2.Items.Count > 0 Then
                        Pos = 0
                        Pos = FindLVI(List2, lvi)
                        If Pos = -1 Then
                            Pos = 0
                        End If
                        Index = Pos
                    Else
                        Index = 0
                    End If
                    List1.Items.Remove(lvi)
                    List2.Items.Insert(Index, lvi)
                Next


            Case "Command11"
                ' After each move the GoTo restarts the For Each on a fresh SelectedItems, because
                ' removing an item changes that collection. Exit While is reached only when no
                ' selected item remains.
                While True
                    For Each lvi In List2.SelectedItems
                        If List1.Items.Count > 0 Then
                            Pos = 0
                            Pos = FindLVI(List1, lvi)
                            If Pos = -1 Then
                                Pos = 0
                            End If
                            Index = Pos
                        Else
                            Index = 0
                        End If
                        List2.Items.Remove(lvi)
                        List1.Items.Insert(Index, lvi)
                        GoTo Again
                    Next
                    Exit While
Again:
                End While

        End Select
        ' Apply is enabled even if no item was selected.
        CmdApply.Enabled = True

    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command21.Click, Command20.Click
        Dim nDuplicate As Integer

        Select Case eventSender.name
            Case "Command20"
                ' FindStringExact is case-insensitive, so "The" is not added when "the" is already
                ' listed. The text box is cleared either way.
                nDuplicate = LstNoise.FindStringExact(Text1.Text)
                If nDuplicate = -1 Then
                    LstNoise.Items.Add(Text1.Text)
                End If
                Text1.Text = ""

            Case "Command21" ' Delete
                ' A delete needs both a selection and a Yes in the confirmation box.
                If LstNoise.SelectedIndex > -1 Then
                    If MsgBox("Are you sure you want to delete '" & LstNoise.GetItemText(LstNoise.SelectedItem) & "' from the list of noise words?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        LstNoise.Items.RemoveAt(LstNoise.SelectedIndex)
                    End If
                End If
        End Select

    End Sub

    Private Sub FrmOptions_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim hWndHelp As Double

        ' The = comparison binds tighter than And, so this reads as Control And (KeyCode = Tab).
        ' Ctrl+Tab wraps from the last tab back to the first.
        If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.Tab Then
            ' move to next tab
            If TbsOptions.SelectedIndex = TbsOptions.TabCount - 1 Then
                TbsOptions.SelectedIndex = 0
            Else
                TbsOptions.SelectedIndex = TbsOptions.SelectedIndex + 1
            End If
        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.F1 Then
            ' The help file path is wrapped in quote characters (Chr(34)) so a path with spaces
            ' reaches hh.exe as one argument. Shell returns the started process's ID.
            hWndHelp = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
        End If

    End Sub
End Class
