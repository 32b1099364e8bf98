' Handles the remedy chart form's keyboard navigation, its load-time localisation and sizing,
' resizing, closing and a few menu and toolbar clicks. Load works out the row height nLineHt and
' the remedy cell sizes nRemHt and nRemWid, then the window bounds and scroll ranges. KeyDown
' paging divides by nLineHt and Resize divides by nRemWid, so both depend on Load having set them.
' Every key that scrolls keeps VScrollBar1 between Minimum and Maximum - LargeChange + 1, the
' highest value a user can reach by dragging. Closing stores whether the window was maximised in
' bRemChartMaximised, which Load checks.
#Region "Imports"
Imports PVS.MediaPlayer
#End Region

Partial Friend Class FrmRSDisp
	Inherits System.Windows.Forms.Form

	#Region "Declarations"

#End Region

#Region "Events Handlers"
	Private Sub FrmRSDisp_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim keyCode As Short = eventArgs.KeyCode
		' Dividing KeyData by &H10000 shifts the modifier bits down, giving Shift = 1, Control = 2
		' and Alt = 4, so 2 means Control alone and the branch catches Ctrl+P.
		Dim shift As Short = eventArgs.KeyData \ &H10000
		If shift = 2 Then
			If keyCode = System.Windows.Forms.Keys.P Then
				If gbPrinter Then
					MnuFPrint_Click(MnuFPrint, New System.EventArgs())
				End If
			End If
		ElseIf keyCode = System.Windows.Forms.Keys.F1 Then
			' Quotes go around the help file path so paths with spaces reach hh.exe as one
			' argument.
			Dim Dummy As Double = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus, False)
			keyCode = 0
		ElseIf keyCode = System.Windows.Forms.Keys.Escape Then
			' The first Escape only collapses the preferences panel and moves it to just below
			' PicData; Escape exits the form only when the panel is already closed.
			If PnlPref.Height > 0 Then
				PnlPref.Height = 0
				PnlPref.Top = PicData.Height + PicData.Top
			Else
				MnuFileExit_Click(MnuFileExit, New System.EventArgs())
			End If
		ElseIf keyCode = System.Windows.Forms.Keys.Home Then
			VScrollBar1.Value = 0
		ElseIf keyCode = System.Windows.Forms.Keys.End Then
			' Math.Max keeps the value at or above Minimum when there are fewer rows than
			' LargeChange.
			VScrollBar1.Value = Math.Max(VScrollBar1.Minimum, VScrollBar1.Maximum - VScrollBar1.LargeChange + 1)
		ElseIf keyCode = System.Windows.Forms.Keys.PageUp Then
			' A page is one line less than the visible rows, so one row stays on screen; e.g. a
			' 300-pixel client height with nLineHt 20 gives 15 - 1 = 14.
			Dim h As Short = PicData.ClientRectangle.Height / nLineHt - 1
			If VScrollBar1.Value - h < 0 Then
				h = VScrollBar1.Value
			End If
			VScrollBar1.Value = VScrollBar1.Value - h
		ElseIf keyCode = System.Windows.Forms.Keys.PageDown Then 
			Dim h As Short = PicData.ClientRectangle.Height / nLineHt - 1
			' The step is shortened so the value stops at the highest reachable position instead
			' of overshooting it.
			If VScrollBar1.Value + h > VScrollBar1.Maximum - VScrollBar1.LargeChange + 1 Then
				h = VScrollBar1.Maximum - VScrollBar1.LargeChange + 1 - VScrollBar1.Value
			End If
			VScrollBar1.Value = VScrollBar1.Value + h
		ElseIf keyCode = System.Windows.Forms.Keys.Up Then 
			If VScrollBar1.Value > VScrollBar1.Minimum Then
				VScrollBar1.Value = VScrollBar1.Value - 1
			End If
		ElseIf keyCode = System.Windows.Forms.Keys.Down Then 
			If VScrollBar1.Value < VScrollBar1.Maximum - VScrollBar1.LargeChange + 1 Then
				VScrollBar1.Value = VScrollBar1.Value + 1
			End If
		End If
	End Sub
	
	Private Sub FrmRSDisp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		Select Case e.KeyChar
			' The & and ( keys step one row up and down. Setting Handled keeps the character from
			' being processed further.
			Case "&"c 'I suspected that '+' was trapped by the form above. It is, but the equivalent keycode for + is &.
				If VScrollBar1.Value > VScrollBar1.Minimum Then
					VScrollBar1.Value = VScrollBar1.Value - 1
				End If
				e.Handled = True
			Case "("c
				If VScrollBar1.Value < VScrollBar1.Maximum - VScrollBar1.LargeChange + 1 Then
					VScrollBar1.Value = VScrollBar1.Value + 1
				End If
				e.Handled = True
		End Select
	End Sub
	Private Sub FrmRSDisp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		SetLocalText(Me)
		TsbFamMembers.Enabled = False
		TsbRxInfo.Enabled = False
		TsbMMRx.Enabled = False
		TSLabel.Text = ""
		ToolStripSplitButton1.Text = GetLocalString(ToolStripSplitButton1.Text)
		With CmRemedy
			For Each m As MenuItem In .MenuItems
				m.Text = GetLocalString(m.Text)
			Next
		End With
		With ContextMenu1
			For Each m As MenuItem In .MenuItems
				m.Text = GetLocalString(m.Text)
			Next
		End With
		With ToolBar1
			For Each o As Object In .Items
				' Only ToolStripButton items are relabelled, through late-bound access to Text.
				If o.GetType.ToString.Contains("ToolStripButton") Then
					o.Text = GetLocalString(o.Text)
				End If
			Next
		End With
		ReDim intFam(10, nCntFamilies + nCntGenerals)
		ReDim aBnRemRSSelect(0)
		loading = True
		Me.KeyPreview = True
		' The instruction button is enabled only when the second dimension of l_asRemSort has
		' upper bound 0, so only one remedy column exists.
		TsbRxInst.Enabled = (UBound(l_asRemSort, 2) = 0)
		Dim nLineContrainer As Integer
		Dim n As Integer
		Dim nLines As Integer
		' The remedy cell height is computed only while it is still zero, so a value already set
		' is kept.
		If nRemHt = 0 Then
			SetColorFont(13)
			For n = 0 To UBound(l_asRemSort, 2)
				If l_asRemSort(0, n) > 0 Then
					nLineContrainer = fFont.Height
					If nLineContrainer > nRemHt Then
						nRemHt = nLineContrainer
					End If
				End If
			Next
			' The height is at least four combo heights, then scaled by 25/26; e.g. a Combo2
			' height of 21 gives 84, then about 80.8.
			If nRemHt < 4 * Combo2.Height Then
				nRemHt = 4 * Combo2.Height
			End If
			nRemHt = nRemHt * (25 / 26)
			' For block modes 0 and 1 the height moves toward the block height plus 2. An excess
			' keeps only a quarter: block 60 and height 80 give 60 + 20 × 0.25 = 65.
			If nRxCaraBlock = 0 Or nRxCaraBlock = 1 Then
				If nRemHt > szRxCaraBlock.Height + 2 Then
					nRemHt = szRxCaraBlock.Height + (nRemHt - szRxCaraBlock.Height) * 0.25
				ElseIf nRemHt < szRxCaraBlock.Height + 2 Then
					nRemHt = szRxCaraBlock.Height + 2
				End If
			End If
		End If
		' nFntCorrn is 1.25 times the gap between the heights of font 12 and font 13, taken before
		' nLineHt is raised. nLineHt ends as the tallest of fonts 12, 13 and 14, times 1.25.
		SetColorFont(12)
		nLineHt = fFont.Height
		SetColorFont(13)
		nFntCorrn = (nLineHt - fFont.Height) * 1.25
		If nLineHt < fFont.Height Then
			nLineHt = fFont.Height
		End If
		SetColorFont(14)
		If nLineHt < fFont.Height Then
			nLineHt = fFont.Height
		End If
		nLineHt = nLineHt * 1.25
		SetColorFont(12)
		nLines = -1
		For n = 0 To UBound(l_aRSSymp)
			If Len(l_aRSSymp(n).strRubric) = 0 Then
				nLines = n
				Exit For
			End If
		Next n
		' nLines becomes the index of the first empty rubric plus one, or UBound + 2 when no
		' rubric is empty, then is capped at 15.
		nLines = n + 1
		If nLines = -1 Then
			nLines = 1
		End If
		If nLines > 15 Then
			nLines = 15
		End If
		ReDim Preserve aBnRubRSSelect(UBound(l_aRSSymp))
		ReDim aBnRemRSSelect(RefSort.Count - 1)
		Dim nHelpH As Integer
		If bRemChartMaximised Then
			Me.WindowState = FormWindowState.Maximized
		Else
			' The height allows 2700 plus one row per line plus one, limited to the desktop
			' height. The window is then centred vertically at 80% of the desktop width.
			nHelpH = CInt(2700 + (nLines + 1) * nLineHt)
			If nHelpH > DeskTopRct.Height Then
				nHelpH = DeskTopRct.Height
			End If
			Me.SetBounds(DeskTopRct.Width * 0.1, (DeskTopRct.Height - nHelpH) / 2, DeskTopRct.Width * 0.8, nHelpH)
		End If

		lpReturnstring = Space(128)
		nSize = 128
		Dim nW As Integer
		' The saved pane width defaults to 200. A width not smaller than the form falls back to a
		' quarter of the form width.
		nW = GetDefaultLng("Settings", "RSDisplay Pane Width", CInt("200"))
		If IsNumeric(nW) Then
			If nW < Me.Width Then
				Panel1.Width = nW
			Else
				nW = Me.Width / 4
				Panel1.Width = nW
			End If
		End If

		With Combo2
			.Items.Add(LocGetStr(ELocGuruStringID.Feature8_str))
			.Items.Add(LocGetStr(ELocGuruStringID.Feature9_str))
			.Items.Add(LocGetStr(ELocGuruStringID.Feature10_str))
			nRSDCombo2 = 0
			.SelectedIndex = nRSDCombo2
		End With
		' Adding LargeChange - 1 makes the highest reachable value equal UBound(l_RepRemSort),
		' capped at one million.
		If UBound(l_RepRemSort) > 1000000 Then
			VScrollBar1.Maximum = 1000000 + VScrollBar1.LargeChange - 1
		Else
			VScrollBar1.Maximum = UBound(l_RepRemSort) + VScrollBar1.LargeChange - 1
		End If

		' The default width is 2.2 font heights. In block modes 0 and 1 both branches set it to
		' the block width plus 2, and 40 is the floor.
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
		If nRemWid < 40 Then
			nRemWid = 40
		End If
		Dim nHelp As Integer
		' Each remedy column takes two cell widths beside PicAna, with at least 350 and at most
		' 80% of the screen width; e.g. 5 columns of 40 give 400.
		If (UBound(l_asRemSort, 2) + 1) * nRemWid * 2 < 350 Then
			nHelp = PicAna.Width + 350
		Else
			nHelp = PicAna.Width + (UBound(l_asRemSort, 2) + 1) * nRemWid * 2
		End If
		If nHelp > Screen.PrimaryScreen.Bounds.Width * 0.8 Then
			nHelp = Screen.PrimaryScreen.Bounds.Width * 0.8
		End If
		Me.SetBounds(Screen.PrimaryScreen.Bounds.Width * 0.1, Screen.PrimaryScreen.Bounds.Height * 0.1, nHelp, Screen.PrimaryScreen.Bounds.Height * 0.8)
		MnuFPrint.Enabled = gbPrinter

		PicAna.Select()
		loading = False
	End Sub

	Private Sub FrmRSDisp_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		If Me.WindowState <> FormWindowState.Minimized Then
			If nRemWid > 0 Then
				Dim nHelp As Single = PicData.Width / nRemWid
				If nHelp > Int(nHelp) Then
					nHelp = Int(nHelp) + 1
				End If
				HScrollBar2.Maximum = nRemSCount - PicRem.Width / nRemWid + HScrollBar2.LargeChange
				If (HScrollBar2.Maximum - HScrollBar2.LargeChange + 1) / 2 <> (HScrollBar2.Maximum - HScrollBar2.LargeChange + 1) \ 2 Then
					HScrollBar2.Maximum = ((HScrollBar2.Maximum - HScrollBar2.LargeChange + 1) \ 2 + 1) * 2 + HScrollBar2.LargeChange - 1
				End If
				If HScrollBar2.Maximum - HScrollBar2.LargeChange + 1 < 0 Then
					HScrollBar2.Maximum = 0 + HScrollBar2.LargeChange - 1
				End If
				HScrollBar2.Minimum = 0
			End If
			PicSymp.Refresh()
			PicRem.Refresh()
			PicAna.Refresh()
			PicData.Refresh()
		End If
	End Sub
	
	Private Sub FrmRSDisp_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
		' The maximised state is saved to the settings file under Repertorisation.
		bRemChartMaximised = (Me.WindowState = FormWindowState.Maximized)
		Call WriteSettingsFile("Repertorisation", "Remedy Window State", bRemChartMaximised.ToString)

	End Sub

  Private Sub HscrollBar1_Change()
    PicSymp.Refresh()
    PicAna.Refresh()
  End Sub
  Private Sub HscrollBar1_Scroll_Renamed(ByVal newScrollValue As Integer)
    PicSymp.Refresh()
    PicAna.Refresh()
  End Sub

  Private Sub HscrollBar2_Change(ByVal newScrollValue As Integer)
    PicRem.Refresh()
    PicData.Refresh()
  End Sub
  Private Sub HscrollBar2_Scroll_Renamed(ByVal newScrollValue As Integer)
    PicRem.Refresh()
    PicData.Refresh()
  End Sub
  
  Sub MnuFChart_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFChart.Popup
    MnuFChart_Click(eventSender, eventArgs)
  End Sub
  ''' <summary>
  ''' bFull decides whether the chart button compares remedies or applies the full restriction.
  ''' </summary>
  Sub MnuFChart_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFChart.Click, TsbChart.Click
    If bFull Then
      ChartCompareRem()
    Else
      FullRestriction()
    End If
  End Sub
  Sub MnuFCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFCopyAll.Click, TsbCopy.Click
    DrawToClipboard(True)
  End Sub

  ''' <summary>The toolbar in the theme's gradient, as in FrmRepert.</summary>
  Private Sub ToolBar1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ToolBar1.Paint
    ColourBackground(sender, e)
  End Sub
  
#End Region

End Class
