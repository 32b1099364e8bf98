' Moves book names between paired included and excluded lists, reorders the included lists, and
' commits the options on Apply. Three list pairs (LstBook/LstExclude, ListBox1/ListBox2,
' ListBox3/ListBox4) share the AddOne, AddAll, MoveDown and MoveBottom helpers. Each helper
' receives its pair's dirty flag (RepDirty, MMdirty or MMSDirty) by reference, and any edit
' enables CmdApply. CmdApply_Click copies dirty fonts, colours and list contents into shared
' state, writes them through the settings writers, reloads the affected tree views on fDRAVIRIO,
' then clears arrDirty and disables itself. The order and grade check boxes write their setting
' straight away instead of waiting for Apply.
Option Strict Off
Option Explicit On
Partial Friend Class FrmOptions
    Inherits System.Windows.Forms.Form

    Private Sub ChkRemember_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkRemember.CheckStateChanged
        ' Only the in-memory flag changes; unlike the other check boxes here, nothing is written
        ' to the settings file.
        bRememberRep = (ChkRemember.CheckState = System.Windows.Forms.CheckState.Checked)
    End Sub

    Private Sub ChkShowGrades_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkShowGrades.CheckStateChanged
        bShowGrades = ChkShowGrades.Checked
        WriteSettingsFile("Settings", "Show grades", bShowGrades.ToString())
    End Sub

    Private Sub ChkUseoriginalOrder_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkUseOriginalOrder.CheckStateChanged
        bRepOrder = ChkUseOriginalOrder.Checked
        ' The arguments are section "Use Original Book Order" and key "Repertories", the reverse
        ' of the grouping used for "Settings" keys.
        WriteSettingsFile("Use Original Book Order", "Repertories", bRepOrder.ToString())
        ' Up and down are enabled only while original order is unchecked, so manual reordering of
        ' LstBook is offered only when the book order is not in use.
        CmdUp.Enabled = (ChkUseOriginalOrder.CheckState = System.Windows.Forms.CheckState.Unchecked)
        CmdDn.Enabled = (ChkUseOriginalOrder.CheckState = System.Windows.Forms.CheckState.Unchecked)
    End Sub

    Private Sub ChkMMBrOrder_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkMMBrOrder.CheckStateChanged
        bMMOrder = ChkMMBrOrder.Checked
        WriteSettingsFile("Use Original Book Order", "Materia Medica", bMMOrder.ToString())
        ' Button5 is the move-down button for ListBox1; it and Button6 follow the same rule as
        ' CmdUp/CmdDn above.
        Button6.Enabled = (ChkMMBrOrder.CheckState = System.Windows.Forms.CheckState.Unchecked)
        Button5.Enabled = (ChkMMBrOrder.CheckState = System.Windows.Forms.CheckState.Unchecked)
    End Sub


    Private Sub ChkMMsrchOrder_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkMMSrchOrder.CheckStateChanged
        bMMSrchOrder = ChkMMSrchOrder.Checked
        WriteSettingsFile("Use Original Book Order", "Materia Medica Search", bMMSrchOrder.ToString())
        ' Button11 is the move-down button for ListBox3; it and Button12 are enabled only while
        ' ChkMMSrchOrder is unchecked.
        Button12.Enabled = (ChkMMSrchOrder.CheckState = System.Windows.Forms.CheckState.Unchecked)
        Button11.Enabled = (ChkMMSrchOrder.CheckState = System.Windows.Forms.CheckState.Unchecked)
    End Sub

    Private Sub CmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdAdd.Click
        ' Each add button passes its own list pair and dirty field, so one helper serves all three
        ' tabs.
        AddOne(Me.LstBook, Me.LstExclude, Me.RepDirty)
    End Sub

    Private Sub CmdMMBAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button4.Click
        AddOne(Me.ListBox1, Me.ListBox2, Me.MMdirty)
    End Sub

    Private Sub CmdMMSAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button10.Click
        AddOne(Me.ListBox3, Me.ListBox4, Me.MMSDirty)
    End Sub

    ''' <summary>
    ''' Moves the selected item from lCtl1 into lCtl2. The flag is ByRef so the caller's own dirty
    ''' field is set. If lCtl2 already holds an item with the same text, the method returns without
    ''' moving anything, and the flag and Apply are left alone.
    ''' </summary>
    Sub AddOne(ByRef lCtl1 As System.Windows.Forms.ListBox, ByRef lCtl2 As System.Windows.Forms.ListBox, ByRef bChangeFlag As Boolean)
        Dim nIndex As Short
        Try
            If Not IsNothing(lCtl1.SelectedItem) Then
                With lCtl2
                    ' lCtl2 is enabled even when the item turns out to be a duplicate and the
                    ' method leaves early.
                    .Enabled = True

                    ' FindStringExact matches the whole displayed text without regard to case, so
                    ' "Abc" counts as already present when "ABC" is listed.
                    nIndex = lCtl2.FindStringExact(CStr(lCtl1.SelectedItem))
                    If nIndex > -1 Then Exit Sub
                    .Items.Add(lCtl1.SelectedItem)

                    ' The removed item's index is kept so the selection can stay in place.
                    ' Example: with A,B,C and B selected, B is removed and index 1 now selects C.
                    ' With C selected, index 2 is no longer below the count of 2, so the selection
                    ' wraps to A at index 0.
                    If lCtl1.SelectedIndex <> -1 Then
                        nIndex = lCtl1.SelectedIndex
                        lCtl1.Items.RemoveAt(lCtl1.SelectedIndex)
                        ' The selection is set only when items remain, because an empty list has
                        ' no index to select.
                        If lCtl1.Items.Count > 0 Then
                            If nIndex < lCtl1.Items.Count Then
                                lCtl1.SelectedIndex = nIndex
                            Else
                                lCtl1.SelectedIndex = 0
                            End If
                        End If
                    End If
                    bChangeFlag = True
                    Me.CmdApply.Enabled = True
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CmdAddAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdAddAll.Click
        AddAll(Me.LstBook, Me.LstExclude, Me.RepDirty)
    End Sub

    Private Sub CmdMMBAddAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button2.Click
        AddAll(Me.ListBox1, Me.ListBox2, Me.MMdirty)
    End Sub

    Private Sub CmdMMSAddAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button8.Click
        AddAll(Me.ListBox3, Me.ListBox4, Me.MMSDirty)
    End Sub

    ''' <summary>
    ''' Copies every lCtl1 item not already present in lCtl2 (exact text, ignoring case), then
    ''' empties lCtl1 completely. Source items that were already in lCtl2 are therefore dropped
    ''' rather than kept. The flag and Apply are set even when lCtl1 started empty.
    ''' </summary>
    Sub AddAll(ByRef lCtl1 As System.Windows.Forms.ListBox, ByRef lCtl2 As System.Windows.Forms.ListBox, ByRef bChangeFlag As Boolean)
        Dim nIndex As Short
        Dim nCnt As Short
        Dim bFound As Boolean
        With lCtl2
            .Enabled = True

            'Now pop them in
            For nCnt = 0 To lCtl1.Items.Count - 1
                bFound = False
                ' The lookup runs against lCtl2 as it grows, so two equal entries in lCtl1 yield
                ' only one entry in lCtl2.
                nIndex = lCtl2.FindStringExact(CStr(lCtl1.Items.Item(nCnt)))
                If nIndex = -1 Then .Items.Add(lCtl1.Items.Item(nCnt))
            Next nCnt
            ' Index 0 is removed repeatedly until the count reaches zero.
            While lCtl1.Items.Count > 0
                lCtl1.Items.Remove(lCtl1.Items(0)) 'Get rid of the current contents.

            End While
            bChangeFlag = True
            Me.CmdApply.Enabled = True

        End With

    End Sub

    ''' <summary>
    ''' Commits every pending change in a fixed order. Fonts, colours and panes are applied by their
    ''' arrDirty rows 1, 2 and 3, then list orders by their dirty flags, then wizard colours, expert
    ''' values and keynotes. Only after all of these is arrDirty cleared, so the flags are read
    ''' before they are reset.
    ''' </summary>
    Private Sub CmdApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdApply.Click
        Dim n As Integer
        Dim a As Integer
        Dim i As Integer
        Dim s As String
        Dim sngMaxSize As Single
        Dim bColourChange As Boolean

        nRemWid = 0 'Set them to clear so that they get calculated again
        nRemHt = 0
        sngMaxSize = 0
        ' The scan stops at the first empty aSSFont slot. Each entry's Tag gives the fntStd index
        ' it edits, and arrDirty(1, n) marks that font as changed.
        For i = 0 To aSSFont.GetUpperBound(0)
            If IsNothing(aSSFont(i)) Then
                Exit For
            Else
                n = CInt(aSSFont(i).Tag)

                If arrDirty(1, n) Then
                    With fntStd(n)
                        .Bold = aSSFont(i).Font.Bold
                        .Name = aSSFont(i).Font.Name
                        .Italic = aSSFont(i).Font.Italic
                        .Size = CSng(aSSFont(i).Font.SizeInPoints)
                        .Underline = aSSFont(i).Font.Underline
                        .Colour = aSSFont(i).ForeColor
                    End With
                    SaveChangedFontSettings(n)

                    ' Font 0 needs no reload. Any other font reloads the chapter of TreeView1's
                    ' selected node; if there is no selected node, the exception is caught and
                    ' nothing reloads.
                    Select Case n
                        Case 0 'page
                        Case Else
                            Try
                                fDRAVIRIO.LoadDisplay(CType(fDRAVIRIO.TreeView1.SelectedNode.Tag, RepData).ChapterCode)
                            Catch ex As Exception

                            End Try
                    End Select

                    Try
                        ' Font 15 is applied to all seven tree views. Style flags are combined by
                        ' adding distinct bits once each, so bold plus underline gives 1 + 4 = 5.
                        If n = 15 Then
                            Dim iStyle As System.Drawing.FontStyle
                            If fntStd(15).Bold = True Then iStyle = iStyle + FontStyle.Bold
                            If fntStd(15).Italic = True Then iStyle = iStyle + FontStyle.Italic
                            If fntStd(15).Underline = True Then iStyle = iStyle + FontStyle.Underline
                            fDRAVIRIO.TreeView1.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
                            fDRAVIRIO.TreeView2.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
                            fDRAVIRIO.TreeView3.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
                            fDRAVIRIO.TreeView4.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
                            fDRAVIRIO.TreeView5.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
                            fDRAVIRIO.TreeView6.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
                            fDRAVIRIO.TvwMMSearch.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
                            fDRAVIRIO.TreeView1.ForeColor = fntStd(15).Colour
                            fDRAVIRIO.TreeView2.ForeColor = fntStd(15).Colour
                            fDRAVIRIO.TreeView3.ForeColor = fntStd(15).Colour
                            fDRAVIRIO.TreeView4.ForeColor = fntStd(15).Colour
                            fDRAVIRIO.TreeView5.ForeColor = fntStd(15).Colour
                            fDRAVIRIO.TreeView6.ForeColor = fntStd(15).Colour
                            fDRAVIRIO.TvwMMSearch.ForeColor = fntStd(15).Colour

                            SaveChangedFontSettings(15)
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If
        Next i

        ' This runs after the loop as well, so font 15 also reaches the tree views when no aSSFont
        ' entry carries Tag 15.
        If arrDirty(1, 15) = True Then
            Try
                Dim iStyle As System.Drawing.FontStyle
                If fntStd(15).Bold = True Then iStyle = iStyle + FontStyle.Bold
                If fntStd(15).Italic = True Then iStyle = iStyle + FontStyle.Italic
                If fntStd(15).Underline = True Then iStyle = iStyle + FontStyle.Underline
                fDRAVIRIO.TreeView1.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
                fDRAVIRIO.TreeView2.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
                fDRAVIRIO.TreeView3.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
                fDRAVIRIO.TreeView4.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
                fDRAVIRIO.TreeView5.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
                fDRAVIRIO.TreeView6.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
                fDRAVIRIO.TvwMMSearch.Font = New System.Drawing.Font(fntStd(15).Name, fntStd(15).Size, iStyle)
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

        'Find the biggest
        For n = 0 To 2
            If sngMaxSize < fntStd(n).Size Then sngMaxSize = fntStd(n).Size
        Next

        ' Unlike the font loop, this scan skips empty aSSCol slots and carries on past them. Each
        ' entry's Tag indexes fntCol.
        For i = 0 To aSSCol.GetUpperBound(0)
            If Not IsNothing(aSSCol(i)) Then
                n = CInt(aSSCol(i).Tag)
                'Colours...
                If arrDirty(2, n) Then
                    fntCol(n) = aSSCol(i).ForeColor
                End If
            End If
        Next

        ' Pane 0's colour is always applied. Panes 1 to 3 are applied only when nTabCtlIndex is 2,
        ' 3 or 4 respectively; for example, a dirty pane 2 with nTabCtlIndex 3 sets fntPane(2).
        If arrDirty(3, 0) Then fDRAVIRIO.PicDisplay.BackColor = fntPane(0)
        If arrDirty(3, 1) Then
            If nTabCtlIndex = 2 Then fDRAVIRIO.PicDisplay.BackColor = fntPane(1)
        End If
        If arrDirty(3, 2) Then
            If nTabCtlIndex = 3 Then fDRAVIRIO.PicDisplay.BackColor = fntPane(2)
        End If
        If arrDirty(3, 3) Then
            If nTabCtlIndex = 4 Then fDRAVIRIO.PicDisplay.BackColor = fntPane(3)
        End If
        'Order must have changed - rewrite it.
        If RepDirty Then
            ' Both lists are rebuilt in their displayed order before WriteRepOrder runs. TreeView1
            ' is then emptied inside a BeginUpdate/EndUpdate pair and repopulated by LoadBooks(1,
            ' False).
            asRepBook.Clear()
            For n = 0 To LstBook.Items.Count - 1
                asRepBook.Add(LstBook.Items.Item(n))
            Next n
            asRepExcl.Clear()
            For n = 0 To LstExclude.Items.Count - 1
                asRepExcl.Add(LstExclude.Items.Item(n))
            Next n
            WriteRepOrder()
            fDRAVIRIO.TreeView1.BeginUpdate()
            fDRAVIRIO.TreeView1.Nodes.Clear()
            fDRAVIRIO.TreeView1.EndUpdate()
            fDRAVIRIO.LoadBooks(1, False)

        End If
        If MMdirty Then

            ' This follows the same pattern as the repertory lists, using ListBox1/ListBox2,
            ' WriteMMOrder and tree index 2.
            asMMBook.Clear()
            For n = 0 To ListBox1.Items.Count - 1
                asMMBook.Add(ListBox1.Items.Item(n))
            Next n
            asMMExcl.Clear()
            For n = 0 To ListBox2.Items.Count - 1
                asMMExcl.Add(ListBox2.Items.Item(n))
            Next n

            WriteMMOrder(True)
            fDRAVIRIO.TreeView2.BeginUpdate()
            fDRAVIRIO.TreeView2.Nodes.Clear()
            fDRAVIRIO.TreeView2.EndUpdate()
            fDRAVIRIO.LoadBooks(2, False)

        End If

        If MMSDirty Then
            asMMSrchBook.Clear()
            For n = 0 To ListBox3.Items.Count - 1
                ' Search lists drop repeated entries through IndexOf. No tree is reloaded for them
                ' here.
                If asMMSrchBook.IndexOf(ListBox3.Items.Item(n)) = -1 Then
                    asMMSrchBook.Add(ListBox3.Items.Item(n))
                End If
            Next
            asMMSrchExcl.Clear()
            For n = 0 To ListBox4.Items.Count - 1
                If asMMSrchExcl.IndexOf(ListBox4.Items.Item(n)) = -1 Then
                    asMMSrchExcl.Add(ListBox4.Items.Item(n))
                End If
            Next
            WriteMMSrchOrder()
            WriteMMSrchExcl()

        End If

        ' Up to four wizard colours are handled, stopping at the first empty aSSWiz slot. The
        ' comparison runs before colWiz is overwritten so a change can be detected, and each
        ' colour is written whether or not it changed.
        For i = 0 To 3
            If IsNothing(aSSWiz(i)) Then
                Exit For
            Else
                If Not colWiz(i).ToArgb = aSSWiz(i).ForeColor.ToArgb Then bColourChange = True
                colWiz(i) = aSSWiz(i).ForeColor
                WriteSettingsFile("Wizard Colour", "Wizard " & i, colWiz(i).ToArgb.ToString)
            End If
        Next

        ' All thirteen values are copied into the globals, but this method writes only the six
        ' g_sngExp values to the settings file.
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

        ' The highlight colour is stored as its ARGB integer in text form.
        s = cCBHighLight.ToArgb & ""
        WriteSettingsFile("Settings", "CB Highlight", s)

        ' Keynotes are written only when one of the two radio buttons is checked; otherwise
        ' nKeyNotes and sKeyExt keep their previous values.
        If RadioButton4.Checked Then
            nKeyNotes = 1
            sKeyExt = "key"
            WriteSettingsFile("Settings", "Keynotes", nKeyNotes)
        ElseIf RadioButton5.Checked Then
            nKeyNotes = 2
            sKeyExt = "de.key"
            WriteSettingsFile("Settings", "Keynotes", nKeyNotes)
        End If

        ' The bounds come from the array itself, so every row and column is cleared whatever its
        ' size.
        For n = LBound(arrDirty, 1) To UBound(arrDirty, 1)
            For i = LBound(arrDirty, 2) To UBound(arrDirty, 2)
                arrDirty(n, i) = False
            Next i
        Next n
        ' Apply stays disabled until a helper or another edit enables it again.
        Me.CmdApply.Enabled = False
        SaveListBox()
        LoadAuthEx()
        WriteNoise(Me)

        fDRAVIRIO.PicDisplay.Refresh()
        If fDRAVIRIO.PicWizard.Visible = True Then fDRAVIRIO.PicWizard.Refresh()

        bNoNoiseSearch = ChkNoApplyNoise.Checked
        WriteSettingsFile("Settings", "No noise filter on search", bNoNoiseSearch.ToString())

        RebuildToolbar(GalroVex.fDRAVIRIO.ToolStrip2)
        RebuildTabControl(GalroVex.fDRAVIRIO.TabControl2)

        ' bImageDirty is only read here; it is not reset.
        If bImageDirty = True Then
            MsgBox(GetLocalString("You must restart Vision for the changes to be effected"))
        End If

        ' Whichever of the explorer panel or the display is visible gets repainted so the new
        ' colours and fonts appear.
        If fDRAVIRIO.PnlExplorer.Visible = True Then fDRAVIRIO.PnlExplorer.Refresh() Else fDRAVIRIO.PicDisplay.Refresh()
        SaveDNBMColours()


        fDRAVIRIO.TabControl2.Refresh() 'control stripes refresh
    End Sub

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub CmdDef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDef.Click
        ' Only after confirmation are the six expert weightings set to 1. They take effect only
        ' when Apply later copies them into the globals.
        If MsgBox(LocGetStr(ELocGuruStringID.Hardcode112_str), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            NumUD1.Value = 1
            NumUD2.Value = 1
            NumUD3.Value = 1
            NumUD4.Value = 1
            NumUD5.Value = 1
            NumUD6.Value = 1
        End If
    End Sub

    Private Sub CmdDn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDn.Click
        MoveDown(Me.LstBook, Me.RepDirty)
    End Sub

    Private Sub CmdMMBDn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button5.Click
        MoveDown(Me.ListBox1, Me.MMdirty)
    End Sub

    Private Sub CmdMMSDn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button11.Click
        MoveDown(Me.ListBox3, Me.MMSDirty)
    End Sub

    ''' <summary>
    ''' Swaps the selected item with the one below it. The condition excludes both no selection and
    ''' the last item. Example: with A,B,C and A selected, A is removed and reinserted at 1, giving
    ''' B,A,C with index 1 selected.
    ''' </summary>
    Sub MoveDown(ByRef lCtl1 As System.Windows.Forms.ListBox, ByRef bChangeFlag As Boolean)
        Dim sTmp As String
        Dim nInsertHere As Short
        If lCtl1.SelectedIndex > -1 And lCtl1.SelectedIndex < lCtl1.Items.Count - 1 Then

            'The top item is at index 0, the bottom item is Items.count - 1

            sTmp = lCtl1.Items(lCtl1.SelectedIndex)
            nInsertHere = lCtl1.SelectedIndex
            lCtl1.Items.RemoveAt(lCtl1.SelectedIndex)
            lCtl1.Items.Insert(nInsertHere + 1, sTmp)
            lCtl1.SelectedIndex = nInsertHere + 1                         'set selected (highlight)
            bChangeFlag = True                                  'set flag to indicate change in repertory order
            Me.CmdApply.Enabled = True                          'show apply option
        End If
    End Sub

    Private Sub BtnMMRBottom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnRBottom.Click
        MoveBottom(Me.LstBook, Me.RepDirty)
    End Sub

    Private Sub BtnMMBBottom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnMMBBottom.Click
        MoveBottom(Me.ListBox1, Me.MMdirty)
    End Sub

    Private Sub BtnMMSBottom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnMMSBottom.Click
        MoveBottom(Me.ListBox3, Me.MMSDirty)
    End Sub

    Sub MoveBottom(ByRef lCtl1 As System.Windows.Forms.ListBox, ByRef bChangeFlag As Boolean)
        Dim sTmp As String
        Dim nInsertHere As Short
        ' The last item is already at the bottom, so it is excluded and neither the flag nor Apply
        ' changes.
        If lCtl1.SelectedIndex > -1 And lCtl1.SelectedIndex < lCtl1.Items.Count - 1 Then

            sTmp = lCtl1.Items(lCtl1.SelectedIndex)
            nInsertHere = lCtl1.SelectedIndex
            lCtl1.Items.RemoveAt(lCtl1.SelectedIndex)
            ' Inserting at the reduced count appends the item. Example: with A,B,C and A selected,
            ' removing A leaves B,C, and inserting at 2 gives B,C,A with index 2 selected.
            lCtl1.Items.Insert(lCtl1.Items.Count, sTmp)
            lCtl1.SelectedIndex = lCtl1.Items.Count - 1                         'set selected (highlight)
            bChangeFlag = True                                  'set flag to indicate change in repertory order
            Me.CmdApply.Enabled = True                          'show apply option
        End If
    End Sub

End Class
