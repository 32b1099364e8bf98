' Draws the scrollable rubric list of the form and opens two summary charts built from the same
' rubric array, l_aRSSymp. PicSymp_Paint renders one row per rubric, offset by the two scrollbars,
' whose handlers only trigger repaints of PicSymp and PicData. ChartCompareRem and
' ChartRemInstance each tally l_aRSSymp into a list of RCRemedy counts, hand it to a new FChart
' and show it centred on the desktop, with the shared FrmProgress window reporting progress. Both
' reuse the form-level OledbCommand1 and OledbDataAdapter1 on OledbConnection1 and dispose them
' when finished. Splitter handlers keep the heights of PicRem and PicAna in step.
Option Compare Text
Option Strict Off
Option Explicit On
Imports OxyPlot
Partial Friend Class FrmRSDisp
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Rows sit on a fixed pitch of nLineHt pixels equal to the font height, so rubric j is drawn
	''' at y = nLineHt * (j - VScrollBar1.Value) and shifted left by HScrollBar1.Value. Rows are
	''' placed by array index, so an entry with an empty rubric leaves a blank row.
	''' </summary>
	Private Sub PicSymp_Paint(ByVal Sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicSymp.Paint
		
		Dim i As Integer
		Dim j, lCr, lRef As Integer
		Dim lCount As Integer
		Dim l_Text As System.Text.StringBuilder
		Dim rf As RectangleF
		Dim gbr As System.Drawing.Drawing2D.LinearGradientBrush = Nothing
		Dim res As Single
		
		Call SetColorFont(12, False, False, False)
		' In block modes 0 and 1 the font is tuned in 1-point steps so its height lands on
		' szRxCaraBlock.Height + 2: grow until at or over, step back one, shrink until at or
		' under, then step up one if short. Each loop stops early when a new Font reports the same
		' size, which keeps it from spinning forever.
		If nRxCaraBlock = 0 Or nRxCaraBlock = 1 Then
			res = fFont.Size
			Do While (fFont.Height < szRxCaraBlock.Height + 2)
				fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
				If res = fFont.Size Then Exit Do
				res = fFont.Size
			Loop 
			
			If fFont.Height > szRxCaraBlock.Height + 2 Then fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
			
			Do While (fFont.Height > szRxCaraBlock.Height + 2)
				fFont = New Font(fFont.Name, fFont.Size - 1, nStyle)
				If res = fFont.Size Then Exit Do
				res = fFont.Size
			Loop 
			
			If fFont.Height < szRxCaraBlock.Height + 2 Then fFont = New Font(fFont.Name, fFont.Size + 1, nStyle)
		End If
		
		' nLineHt is a form-level field, so the pitch worked out here is kept after the paint
		' ends.
		nLineHt = fFont.Height
		
		PicSymp.BackColor = fntCol(5)
		
		i = HScrollBar1.Value
		lCr = VScrollBar1.Value
		bBr = New SolidBrush(Color.Black)
		lCount = 0
		
		Dim i_end As Integer = l_aRSSymp.GetUpperBound(0)
		For j = 0 To i_end
			' lCount counts every non-empty rubric, visible or not, so the number shown with
			' bnRubNum stays the rubric's position in the list whatever the scroll.
			If Len(l_aRSSymp(j).strRubric) > 0 Then
				lCount = lCount + 1
				l_Text = New System.Text.StringBuilder
				
				' Only rows whose top lies between one line above the box and its bottom edge are
				' drawn; with nLineHt 20 and lCr 5, j = 4 (y = -20) is drawn partly clipped while
				' j = 3 (y = -40) is skipped.
				If (nLineHt * (j - lCr) >= - nLineHt) And (nLineHt * (j - lCr) <= PicSymp.Height) Then
					
					If bShowBkRxComp = True Then
						l_Text.Append(l_RSItem(j).Book & "; ")
					End If
					If bShowChapRxComp = True Then
						l_Text.Append(l_RSItem(j).Chapter & "; ")
					End If
					
					l_Text.Append(l_aRSSymp(j).strRubric)
					If bnRubNum = True Then
						' Inserted at the front, so the number comes before the book and chapter
						' prefixes.
						l_Text.Insert(0, CStr(lCount) & " ")
					End If
					
					lRef = l_aRSSymp(j).lCrossRef
					' Under Option Strict Off lRef is tested as a Boolean, so a zero
					' cross-reference count adds no suffix.
					If lRef Then l_Text.Append(" (" & CStr(lRef) & ")")
					
					
					' Selected rows get a vertical gradient band starting 0.05 line above the row
					' top, 0.8 line tall with grid lines and 0.85 without; unselected rows get a
					' rule at 0.92 of the row, just above the next one.
					If bShowRxCompGridLines = True Then
						If j > l_aRSSymp.GetUpperBound(0) Then
							e.Graphics.DrawLine(New Pen(bBr.Color), -1, CSng(nLineHt * (j + 0.92 - lCr)), CSng(PicSymp.Width * 1.1), CSng(nLineHt * (j + 0.92 - lCr)))
						ElseIf aBnRubRSSelect(j) Then ''   Specify what surround rect(block)
							rf = New RectangleF(-1, nLineHt * (j - 0.05 - lCr), PicSymp.Width * 1.1, nLineHt * 0.8)
							gbr = New Drawing2D.LinearGradientBrush(rf, cForeColorLeft, cForeColorRight, Drawing2D.LinearGradientMode.Vertical)
							
							e.Graphics.FillRectangle(gbr, rf)
						Else
							e.Graphics.DrawLine(New Pen(bBr.Color), -1, CSng(nLineHt * (j + 0.92 - lCr)), CSng(PicSymp.Width * 1.1), CSng(nLineHt * (j + 0.92 - lCr)))
						End If
					Else
						If j > l_aRSSymp.GetUpperBound(0) Then
						ElseIf aBnRubRSSelect(j) Then ''   Specify what surround rect(block)
							rf.X = -1
							rf.Y = nLineHt * (j - 0.05 - lCr)
							rf.Width = PicSymp.Width * 1.1
							rf.Height = nLineHt * 0.85
							
							gbr = New Drawing2D.LinearGradientBrush(rf, cForeColorLeft, cForeColorRight, Drawing2D.LinearGradientMode.Vertical)
							
							e.Graphics.FillRectangle(gbr, rf)
						End If
					End If
					
					' Text is drawn after the band or rule so it sits on top of it.
					e.Graphics.DrawString(l_Text.ToString(), fFont, bBr, - i, nLineHt * (j - lCr))
				End If
				
			End If 'Len(l_aRSSymp(j).strRubric) > 0
			
		Next j
		If Not IsNothing(gbr) Then
			gbr.Dispose()
		End If
	End Sub
	
	''' <summary>
	''' The value argument goes unused because PicSymp_Paint reads VScrollBar1.Value itself; PicData
	''' is redrawn in the same step.
	''' </summary>
	Private Sub VscrollBar1_Change(ByVal newScrollValue As Integer)
		
		PicSymp.Refresh()
		PicData.Refresh()
	End Sub
	
	
	Private Sub VscrollBar1_Scroll_Renamed(ByVal newScrollValue As Integer)
		
		PicSymp.Refresh()
		PicData.Refresh()
	End Sub
	
	''' <summary>
	''' Charts, for each remedy abbreviation in RefSort, how many of the rubrics' remedy entries
	''' name it, with the grades summed alongside.
	''' </summary>
	Public Sub ChartCompareRem()
		
		Dim l1 As Integer = 1
		Dim n, i, O_Renamed, Min, lHigh, lMid As Integer
		Dim l_Item As Integer
		Dim un As Integer
		Dim Cht1_rsm As DataTable
		Dim Cht1_dvm As DataView = Nothing
		Dim Cht1_rs As DataTable
		Dim Cht1_dv As DataView = Nothing
		Dim Cht1_rs_akr As DataTable
		Dim Cht1_dv_akr As DataView = Nothing
		Dim drg As Drug
		
		Dim bAccept As Boolean
		Dim bIni As Boolean
		Dim sort(,) As Integer
		Dim rep(,) As String
		Dim MyCht As FChart
		Dim cr As RCRemedy
		Dim lMod As Integer
		Dim sRem As String

		MyCht = New FChart
		On Error GoTo err_
		' Columns follow RefSort: rep row 0 holds the abbreviation and row 1 the last grade seen;
		' sort row 0 the hit count, row 1 the starting column index, row 2 the grade total. An
		' abbreviation met in three rubrics at grades 1, 2 and 3 ends with count 3 and total 6.
		ReDim rep(1, RefSort.Count - 1)
		ReDim sort(2, RefSort.Count - 1)
		For l1 = 0 To RefSort.Count - 1
			rep(0, l1) = CStr(RefSort.Item(l1))
		Next 
		
		For l1 = 0 To rep.GetUpperBound(1)
			sort(1, l1) = l1
		Next 
		
		bIni = True
		If bIni Then
			If IsNothing(fPr) Then
				fPr = New FrmProgress
			End If
			
			fPr.ProgressBar1.Value = 0
			fPr.Refresh()
			' The bar's maximum is the last index of l_aRSSymp, and UpdateProgress is called once
			' per rubric below.
			fPr.ProgressBar1.Maximum = l_aRSSymp.GetUpperBound(0)
			fPr.Show()
			fPr.Text = LocGetStr(ELocGuruStringID.Hardcode65_str)
			fPr.Refresh()
			
		End If
		
		n = l_aRSSymp.GetUpperBound(0)
		OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Remedies", OledbConnection1)
		
		Cht1_rsm = New System.Data.DataTable
		OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
		OledbDataAdapter1.Fill(Cht1_rsm)
		
		Cht1_dvm = New DataView(Cht1_rsm)
		' The sort lets Find look up by Remedy_Number; the key used is iCodeRem Mod 10000, the low
		' four decimal digits, so 1230457 looks up 457.
		Cht1_dvm.Sort = "Remedy_Number"
		For l_Item = 0 To n
			' lCrossRef is the loop bound for this rubric's remedies, fetched one by one through
			' GetRemedies with the rubric's lOrdRef divided by 1,000,000.
			For O_Renamed = 0 To l_aRSSymp(l_Item).lCrossRef - 1
				drg = GetRemedies(l_aRSSymp(l_Item).iNumRem, O_Renamed, CInt(l_aRSSymp(l_Item).lOrdRef \ 1000000), False)
				un = Cht1_dvm.Find(drg.iCodeRem Mod 10000)
				If un > -1 Then
					If NotExcludedAuthor(drg) Then
						i = RefSort.IndexOf(Cht1_dvm.Item(un)("Abbreviation"))
						' When IndexOf fails, a case-insensitive binary search over rep row 0 is
						' tried, which can only succeed if RefSort is in ascending order ignoring
						' case; if i stays -1 the remedy is not counted.
						If i = -1 OrElse String.Compare(rep(0, i), CStr(RefSort.Item(i))) <> 0 Then
							Min = 0
							lHigh = rep.GetUpperBound(1)
							i = -1
							Do While Min <= lHigh
								lMid = (Min + lHigh) \ 2
								Select Case String.Compare(rep(0, lMid), CStr(Cht1_dvm.Item(un)("Abbreviation")), True)
									Case 0
										i = lMid
										Exit Do
									Case Is < 0
										Min = lMid + 1
									Case Is > 0
										lHigh = lMid - 1
								End Select
							Loop 
						End If
						
						If i > -1 Then
							Min = GetGradeValue(drg.iCodeRem)
							rep(1, i) = CStr(Min)
							sort(0, i) += 1
							sort(2, i) += Min
						End If
					End If
				End If
			Next 
			fPr.UpdateProgress()
			fPr.Refresh()
		Next 
		
		' The loop below reaches each name through sort(1, lMod), the column index stored before
		' the tally.
		SortLngArrayShellIndex(sort, 0, 2, -1, 0, rep, 0, 0)
		Min = 0
		For l1 = 0 To sort.GetUpperBound(1)
			If sort(0, l1) Then Min += 1
		Next l1
		
		un = -1
		For l1 = 0 To sort.GetUpperBound(1)
			If sort(0, l1) = 0 Then
				un = l1 - 1
				Exit For
			End If
		Next l1
		
		If un = -1 Then un = l1 - 1
		' The sorted tables stay available in the form-level tmpasSort and tmpRepSort.
		tmpasSort = sort
		
		tmpRepSort = rep
		
		With MyCht
			.clipindex = - 1
			''   Clear data previously defined, if any
			.nChartMax = 0
			.aChData = New List(Of RCRemedy)
			
			' Only remedies with a nonzero count enter the chart; names are compared in upper
			' case, so abbreviations differing only in case are matched to one entry and their
			' counts added.
			For lMod = 0 To sort.GetUpperBound(1)
				If sort(0, lMod) Then
					sRem = rep(0, sort(1, lMod)).ToUpper
					bAccept = False
					
					For un = 0 To .aChData.Count - 1
						If .aChData(un).SRem.ToUpper = sRem Then
							bAccept = True
							Exit For
						End If
					Next
					
					If bAccept Then
						cr = .aChData(un)
						cr.Count = cr.Count + CInt(CStr(sort(0, lMod)))
					Else
						cr = New RCRemedy
						cr.Count = CInt(CStr(sort(0, lMod)))
						cr.SRem = sRem
						.aChData.Add(cr)
					End If
				End If
			Next lMod
			
			' With nothing counted the sub returns here, before the progress window is hidden and
			' the data objects are disposed.
			If .aChData.Count = 0 Then
				Exit Sub '' we do this since there is nothing to show in the chart
			End If
			MoveToEndStr(.aChData, -1)
			.DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Feature2_str) & ": " & LocGetStr(ELocGuruStringID.Hardcode26_str))
			.Plot1.Tag = 11 '  03/12/2014
			.fRSD = Me : ''   09/20/2011              
			Cursor.Current = System.Windows.Forms.Cursors.Default
			
			.nChartCategory = 3
			' The chart is 1000 by 700 when the desktop exceeds that in both directions, otherwise
			' 800 by 560, centred either way; on a 1920 by 1080 desktop it lands at 460, 190.
			If DeskTopRct.Width - 1000 > 0 And DeskTopRct.Height - 700 > 0 Then ''   when we have more space than we usually need, enlarge, otherwise let user resize
				.SetBounds(CInt((DeskTopRct.Width - 1000) / 2), CInt((DeskTopRct.Height - 700) / 2), 1000, 700)
			Else
				.SetBounds(CInt((DeskTopRct.Width - 800) / 2), CInt((DeskTopRct.Height - 560) / 2), 800, 560)
			End If
			.Show()
		End With
		
		fPr.Hide()
		If Not IsNothing(Cht1_dvm) Then
			Cht1_dvm.Dispose()
		End If
		
		If Not IsNothing(Cht1_rsm) Then
			Cht1_rsm.Dispose()
		End If
		If Not IsNothing(Cht1_dv) Then
			Cht1_dv.Dispose()
		End If
		
		If Not IsNothing(Cht1_rs) Then
			Cht1_rs.Dispose()
		End If
		If Not IsNothing(Cht1_dv_akr) Then
			Cht1_dv_akr.Dispose()
		End If
		If Not IsNothing(Cht1_rs_akr) Then
			Cht1_rs_akr.Dispose()
		End If
		If Not IsNothing(OledbDataAdapter1) Then
			OledbDataAdapter1.Dispose()
		End If
		If Not IsNothing(OledbCommand1) Then
			OledbCommand1.Dispose()
		End If
		Exit Sub
' Any runtime error jumps here, shows its number and description and leaves without hiding the
' progress window or running the disposals.
err_: 
		MsgBox(Err.Number & ": " & Err.Description, MsgBoxStyle.OkOnly, "Vision")
		Exit Sub
	End Sub
	
	''' <summary>
	''' Charts how many rubrics fall under each chapter: rubrics are grouped by lOrdRef \ 1000000
	''' (12034567 gives 12) and counted, then each group's numeric key is replaced by its name from
	''' the Chapters table.
	''' </summary>
	Public Sub ChartRemInstance()
		
		Dim l1 As Integer = 1
		Dim lMod As Integer
		Dim i As Integer
		Dim un As Integer
		Dim Cht1_rsm As DataTable
		Dim Cht1_dvm As DataView = Nothing
		Dim Cht1_rs As DataTable
		Dim Cht1_dv As DataView = Nothing
		Dim Cht1_rs_akr As DataTable
		Dim Cht1_dv_akr As DataView = Nothing
		
		Dim bAccept As Boolean
		
		Dim sort(,) As Integer
		Dim rep(,) As String
		Dim MyCht As FChart
		Dim cr As RCRemedy
		
		Dim sRem As String

		MyCht = New FChart
		On Error GoTo err_1
		ReDim rep(1, RefSort.Count - 1)
		ReDim sort(2, RefSort.Count - 1)
		For l1 = 0 To RefSort.Count - 1
			rep(0, l1) = CStr(RefSort.Item(l1))
		Next 
		For l1 = 0 To rep.GetUpperBound(1)
			sort(1, l1) = l1
		Next 
		If IsNothing(fPr) Then
			fPr = New FrmProgress
		End If
		
		fPr.ProgressBar1.Value = 0
		fPr.Refresh()
		fPr.ProgressBar1.Maximum = l_aRSSymp.GetUpperBound(0)
		fPr.Show()
		fPr.Text = LocGetStr(ELocGuruStringID.Hardcode65_str)
		fPr.Refresh()
		
		i = l_aRSSymp.GetUpperBound(0)
		With MyCht
			.clipindex = - 1
			''   Clear data previously defined, if any
			.nChartMax = 0
			.aChData = New List(Of RCRemedy)
			
			For l1 = 0 To l_aRSSymp.GetUpperBound(0)
				
				sRem = (l_aRSSymp(l1).lOrdRef \ 1000000).ToString
				bAccept = False
				For un = 0 To .aChData.Count - 1
					If .aChData.Item(un).SRem = sRem Then
						bAccept = True
						Exit For
					End If
				Next un
				
				If bAccept Then
					cr = .aChData.Item(un)
					cr.Count = cr.Count + 1
					
				Else
					cr = New RCRemedy
					cr.Count = 1
					cr.SRem = sRem
					.aChData.Add(cr)
				End If
			Next 
			
		End With
		' No groups means an empty l_aRSSymp, so the chart is skipped before the database is
		' queried.
		If MyCht.aChData.Count = 0 Then
			Exit Sub
		End If
		
		OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Chapters", OledbConnection1)
		
		Cht1_rsm = New System.Data.DataTable
		OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
		OledbDataAdapter1.Fill(Cht1_rsm)
		
		Cht1_dvm = New DataView(Cht1_rsm)
		' The sort lets Find match the key text; a group with no matching chapter keeps its number
		' as its label.
		Cht1_dvm.Sort = "Chapter Code"
		
		For lMod = 0 To MyCht.aChData.Count - 1
			un = Cht1_dvm.Find(MyCht.aChData(lMod).SRem)
			If un > -1 Then
				MyCht.aChData(lMod).SRem = CStr(Cht1_dvm.Item(un)("Chapter Name"))
			End If
		Next lMod
		
		MoveToEndStr(MyCht.aChData, -1)
		
		With MyCht
			.DrawGraph(.aChData, 1, .aChData.Count - 1, GetLocalString("Chapter distribution"))
			.Plot1.Tag = 200
			.fRSD = Me : ''   09/20/2011
			Cursor.Current = System.Windows.Forms.Cursors.Default
			
			.nChartCategory = 3
			If DeskTopRct.Width - 1000 > 0 And DeskTopRct.Height - 700 > 0 Then ''   when we have more space than we usually need, enlarge, otherwise let user resize
				.SetBounds(CInt((DeskTopRct.Width - 1000) / 2), CInt((DeskTopRct.Height - 700) / 2), 1000, 700)
			Else
				.SetBounds(CInt((DeskTopRct.Width - 800) / 2), CInt((DeskTopRct.Height - 560) / 2), 800, 560)
			End If
			.Show()
			' The NumericUpDown starts at the number of groups when under 40, otherwise at 30; 35
			' groups gives 35 and 45 gives 30.
			If .aChData.Count < 40 Then
				.NumericUpDown1.Value = .aChData.Count
			Else
				.NumericUpDown1.Value = 30
			End If
			With .Plot1
			End With
		End With
		
		fPr.Hide()
		If Not IsNothing(Cht1_dvm) Then
			Cht1_dvm.Dispose()
		End If
		
		If Not IsNothing(Cht1_rsm) Then
			Cht1_rsm.Dispose()
		End If
		If Not IsNothing(Cht1_dv) Then
			Cht1_dv.Dispose()
		End If
		
		If Not IsNothing(Cht1_rs) Then
			Cht1_rs.Dispose()
		End If
		If Not IsNothing(Cht1_dv_akr) Then
			Cht1_dv_akr.Dispose()
		End If
		If Not IsNothing(Cht1_rs_akr) Then
			Cht1_rs_akr.Dispose()
		End If
		If Not IsNothing(OledbDataAdapter1) Then
			OledbDataAdapter1.Dispose()
		End If
		If Not IsNothing(OledbCommand1) Then
			OledbCommand1.Dispose()
		End If
' Normal flow falls through to this label and exits; the handler below shows the error and resumes
' here, so an error also skips the cleanup above.
err_: 
		Exit Sub
err_1: 
		MsgBox(Err.Number & ": " & Err.Description, MsgBoxStyle.OkOnly, "Vision")
		Resume err_
	End Sub
	
	''' <summary>
	''' Dragging the thumb goes to HscrollBar1_Scroll_Renamed with the new position and releasing it
	''' to HscrollBar1_Change; other scroll types get no action here.
	''' </summary>
	Private Sub HscrollBar1_Scroll(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll
		Select Case eventArgs.Type
			Case System.Windows.Forms.ScrollEventType.ThumbTrack
				HscrollBar1_Scroll_Renamed(eventArgs.NewValue)
			Case System.Windows.Forms.ScrollEventType.EndScroll
				HscrollBar1_Change()
		End Select
	End Sub
	
	Private Sub HscrollBar2_Scroll(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar2.Scroll
		Select Case eventArgs.Type
			Case System.Windows.Forms.ScrollEventType.ThumbTrack
				HscrollBar2_Scroll_Renamed(eventArgs.NewValue)
			Case System.Windows.Forms.ScrollEventType.EndScroll
				HscrollBar2_Change(eventArgs.NewValue)
		End Select
	End Sub
	
	Private Sub VscrollBar1_Scroll(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
		Select Case eventArgs.Type
			Case System.Windows.Forms.ScrollEventType.ThumbTrack
				VscrollBar1_Scroll_Renamed(eventArgs.NewValue)
			Case System.Windows.Forms.ScrollEventType.EndScroll
				VscrollBar1_Change(eventArgs.NewValue)
		End Select
	End Sub
	''' <summary>
	''' ValueChanged fires for any change of value, so the panes repaint on every vertical move, and
	''' after a drag possibly twice together with the EndScroll case.
	''' </summary>
	Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
		VscrollBar1_Change(VScrollBar1.Value)
	End Sub
	
	''' <summary>
	''' PicRem and PicAna are kept at equal height: moving Splitter2 copies PicAna's height to
	''' PicRem, moving Splitter3 copies it the other way.
	''' </summary>
	Private Sub Splitter_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter2.SplitterMoved, Splitter3.SplitterMoved
		If sender Is Splitter2 Then
			PicRem.Height = PicAna.Height
		ElseIf sender Is Splitter3 Then 
			PicAna.Height = PicRem.Height
		End If
	End Sub

	''' <summary>
	''' The width the user gives the rubric pane is kept for the next window (FrmRSDisp_Load reads it).
	''' </summary>
	Private Sub Splitter1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
		WriteSettingsFile("Settings", "RSDisplay Pane Width", Panel1.Width.ToString)
	End Sub

	''' <summary>
	''' The same rule runs while dragging, so the two panes stay matched throughout the move.
	''' </summary>
	Private Sub Splitter_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter2.SplitterMoving, Splitter3.SplitterMoving
		If sender Is Splitter2 Then
			PicRem.Height = PicAna.Height
		ElseIf sender Is Splitter3 Then 
			PicAna.Height = PicRem.Height
		End If
	End Sub
End Class
