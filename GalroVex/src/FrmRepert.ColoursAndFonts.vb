' Prints the rubric list for a report page, fills gradient bars on a print page, and fills and
' handles a preferences panel of colour and font swatches. DrawRepSymp fits a font to szCaraBlock
' and lays each rubric into a half-width rectangle in arRct. It records in nNewStart where the
' page ran out of room. SettingsClick copies fntCol, fntStd, colCylinder and the display flags
' into the panel. The click handlers write dialog choices back into those shared fields and
' refresh the picture boxes so they repaint with the new settings.
Option Explicit On
Partial Friend Class FrmRepert
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Each rubric with text gets a row index wrap, and its top is nDataTop + nPrtRectHt * (wrap +
	''' heightdiff). For example, with nDataTop 100, nPrtRectHt 20, wrap 2 and heightdiff 1, the top
	''' is 160.
	''' </summary>
	Public Sub DrawRepSymp(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
		Dim J, wrap As Integer
		Dim t As System.Text.StringBuilder
		Dim c1, c2 As System.Drawing.Color
		Dim heightdiff As Integer
		Dim recHot As RectangleF
		Dim p As Drawing2D.LinearGradientBrush = Nothing
		' No style is passed here, so the starting font is regular.
		PrtRepFont = New System.Drawing.Font(fntStd(20).Name, fntStd(20).Size)
		' GrowFont and ShrinkFont are each called with the target height szCaraBlock.Height + 2.
		' After each call, the size is stepped one point back if the font height landed on the far
		' side of that target.
		If nCaraBlock = eMEASURES.FIXED_HEIGHT Or nCaraBlock = eMEASURES.FLASH Then
			GrowFont(PrtRepFont, szCaraBlock.Height + 2)
			If PrtRepFont.Height > szCaraBlock.Height + 2 Then
				PrtRepFont = New System.Drawing.Font(PrtRepFont.Name, PrtRepFont.Size - 1, nStyle)
			End If
			ShrinkFont(PrtRepFont, szCaraBlock.Height + 2)
			If PrtRepFont.Height < szCaraBlock.Height + 2 Then
				PrtRepFont = New System.Drawing.Font(PrtRepFont.Name, PrtRepFont.Size + 1, nStyle)
			End If
		End If
		' The row pitch is taken from the fitted font before the drawing font is made three points
		' smaller, so the text sits inside rows sized for the larger font.
		nPrtRectHt = PrtRepFont.Height
		PrtRepFont = New System.Drawing.Font(PrtRepFont.Name, PrtRepFont.Size - 3, nStyle)
		c1 = System.Drawing.Color.Black
		c2 = System.Drawing.Color.Black
		' Starting at -1 gives the first rubric with text index 0; rubrics with empty text take no
		' row.
		wrap = -1
		t = New System.Text.StringBuilder
		For J = nStart To nEnd
			' Indexes past the second dimension of ClipSymp are skipped, so nEnd may exceed it.
			If J <= ClipSymp.GetUpperBound(1) Then
				If Len(ClipSymp(clipindex, J).strRubric) > 0 Then
					wrap = wrap + 1
					' A row is drawn only if its top still lies within nMHeight.
					If nPrtRectHt * wrap >= -nPrtRectHt And nDataTop + nPrtRectHt * (wrap + heightdiff) <= nMHeight Then
						t = New System.Text.StringBuilder
						' Text is built as optional book, chapter and "(remedy count); ", then the
						' filtered rubric, for example "Book 3 (12); rubric".
						If bShowBkRep Then t.Append(ClipData(clipindex, J).Book & " ") Else t.Append("")
						If bShowChapRep Then t.Append(ClipData(clipindex, J).Chapter & " ")
						If bShowRemCountRep Then t.Append("(" & RemCount(ClipSymp(clipindex, J)) & "); ")
						t.Append(ApplyBoennFilter(ClipSymp(clipindex, J).strRubric))
						If bnRubNum Then
							' Numbers run from nStart + 1, so with nStart 10 the first printed
							' rubric is numbered 11.
							t.Insert(0, (wrap + 1 + nStart) & " ")
						End If
						arRct(J) = New RectangleF(nMLeft, nDataTop + nPrtRectHt * (wrap + heightdiff), CSng(0.5 * nMWidth), nPrtRectHt)
						If bShowRubricGridLines Then
							ev.Graphics.DrawLine(New Pen(Color.Black), nMLeft, arRct(J).Top, CSng(nMLeft + 0.5 * nMWidth), arRct(J).Top)
						End If
						' The height is replaced by the wrapped height measured at half width, so
						' the polarity fill below uses the real text height.
						arRct(J).Height = ev.Graphics.MeasureString(t.ToString, PrtRepFont, CInt(0.5 * nMWidth)).Height
						ev.Graphics.DrawString(t.ToString, PrtRepFont, New SolidBrush(c1), arRct(J))
						' Wrapped text adds its extra lines to heightdiff. A measured height of 45
						' with a font height of 15 gives 45 / 15 - 1 = 2 extra rows, and CInt
						' rounds fractional results.
						If ev.Graphics.MeasureString(t.ToString, PrtRepFont, CInt(0.5 * nMWidth)).Height > PrtRepFont.Height Then
							heightdiff = CInt(heightdiff + (ev.Graphics.MeasureString(t.ToString, PrtRepFont, CInt(0.5 * nMWidth)).Height / PrtRepFont.Height - 1))
						End If
					Else
						' Once even the previous row position overflows, J becomes the start for
						' the next page and the loop stops.
						If nDataTop + nPrtRectHt * (wrap + heightdiff - 1) > nMHeight Then
							nNewStart = J
							Exit For
						End If
					End If
					' The polarity line is drawn one font height below the rubric's top on light
					' blue, and heightdiff then reserves a row for it.
					If bBgHShow Then
						If Not IsNothing(ClipSymp(clipindex, J).oPol) Then
							recHot = New RectangleF(arRct(J).Left, arRct(J).Top + PrtRepFont.Height, arRct(J).Width, arRct(J).Height)
							ev.Graphics.FillRectangle(New SolidBrush(Color.LightBlue), recHot)

							t.Remove(0, t.Length)
							t.Append(GetLocalString("Polarity: ") & CType(ClipSymp(clipindex, J).oPol, Symptom).strRubric)
							ev.Graphics.DrawString(t.ToString, fPol, New SolidBrush(c1), recHot)

							heightdiff = heightdiff + 1
							If bShowRubricGridLines Then
								If J <= aBnRubSelect.GetUpperBound(0) Then
									If aBnRubSelect(J) = True Then
										recHot = New RectangleF(arRct(J).Left, arRct(J).Top + PrtRepFont.Height, arRct(J).Width, arRct(J).Height)
										' Only one gradient brush is kept alive; the old one is
										' disposed before it is replaced, and the last one is
										' disposed after the loop.
										If Not IsNothing(p) Then p.Dispose()
										p = New Drawing2D.LinearGradientBrush(recHot, cForeColorLeft, cForeColorRight, Drawing2D.LinearGradientMode.Vertical)
										ev.Graphics.FillRectangle(p, recHot)
									Else
										' The line runs from x = -1 to 110% of the PicSymp width.
										ev.Graphics.DrawLine(New Pen(c2), -1, arRct(J).Top, CSng(PicSymp.Width * 1.1), arRct(J).Top)
									End If
								Else
									ev.Graphics.DrawLine(New Pen(c2), -1, arRct(J).Top, CSng(PicSymp.Width * 1.1), arRct(J).Top)
								End If
							End If
						End If
					End If
				End If
			End If
		Next J
		If Not IsNothing(p) Then p.Dispose()
	End Sub
	''' <summary>
	''' Fills a 30-unit-wide rectangle at (X, Y) of height nHt with a gradient from colCylinder to
	''' white. The ByRef arguments are only read.
	''' </summary>
	Public Sub RepCylinder(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef nHt As Single, ByRef X As Integer, ByRef Y As Integer)
		Dim rect As RectangleF
		With rect
			.X = X
			.Height = nHt
			.Y = Y
			.Width = 30
		End With
		Dim brush As New Drawing2D.LinearGradientBrush(rect, colCylinder, Color.White, Drawing2D.LinearGradientMode.Horizontal)
		e.Graphics.FillRectangle(brush, rect)
		brush.Dispose()
	End Sub
	''' <summary>
	''' SsBCK0 shows fntCol(5). SsBCK2 to SsBCK6 show grades 1 to 5 as back colours fntCol(6) to
	''' fntCol(10) in the fntStd(20) font. SsBCK7 and SsBCK8 show fntCol(11) and fntCol(12) as fore
	''' colours.
	''' </summary>
	Private Sub SettingsClick()
		SsBCK0.BackColor = fntCol(5)
		SsBCK0.ForeColor = Color.Black
		SsBCK0.Text = GetLocalString("Background")
		SsBCK0.SetBounds(SsFont2.Left, SsFont2.Top, SsFont2.Width, SsFont2.Height)
		With SsBCK2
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
		With SsBck4
			.Font = New Font(fntStd(20).Name, fntStd(20).Size, nStyle)
			.ForeColor = fntStd(20).Colour
			.BackColor = fntCol(8)
			.Text = GetLocalString("Grade 3")
		End With
		With SsBck5
			.Font = New Font(fntStd(20).Name, fntStd(20).Size, nStyle)
			.ForeColor = fntStd(20).Colour
			.BackColor = fntCol(9)
			.Text = GetLocalString("Grade 4")
		End With
		With SsBCK6
			.Font = New Font(fntStd(20).Name, fntStd(20).Size, nStyle)
			.ForeColor = fntStd(20).Colour
			.BackColor = fntCol(10)
			.Text = GetLocalString("Grade 5")
		End With
		SsBCK7.ForeColor = fntCol(11)
		SsBCK7.Text = LocGetStr(ELocGuruStringID.HardCode60_str)
		SsBCK8.ForeColor = fntCol(12)
		SsBCK8.Text = LocGetStr(ELocGuruStringID.HardCode55_str)
		SsBCK9.BackColor = colCylinder
		SsBCK9.Text = GetLocalString("Cylinders")
		SsBck10.Text = GetLocalString("Difference")
		SsBck10.ForeColor = fntCol(14)
		' BoundsSpecified.Location moves the swatches without resizing them. Cylinders sits below
		' Difference when bBgH is set, otherwise directly below SsBCK8.
		SsBck10.Visible = bBgH
		If bBgH Then
			SsBck10.SetBounds(SsBCK8.Left, SsBCK8.Top + SsBCK8.Height, 0, 0, System.Windows.Forms.BoundsSpecified.Location)
			SsBCK9.SetBounds(SsBck10.Left, SsBck10.Top + SsBck10.Height, 0, 0, System.Windows.Forms.BoundsSpecified.Location)
		Else
			SsBCK9.SetBounds(SsBCK8.Left, SsBCK8.Top + SsBCK8.Height, 0, 0, System.Windows.Forms.BoundsSpecified.Location)
		End If
		' The button and its handler are created only once, so repeated calls do not attach
		' duplicate Click handlers.
		If IsNothing(btnReset) Then
			btnReset = New Windows.Forms.Button
			PnlPref.Controls.Add(btnReset)
			AddHandler btnReset.Click, AddressOf btnReset_Click
		End If
		btnReset.BackColor = fntCol(5)
		btnReset.Text = GetLocalString("Reset")
		btnReset.Location = New Point(SsBCK9.Left, SsBCK9.Top + SsBCK9.Height)
		btnReset.Size = SsBCK9.Size
		btnReset.FlatStyle = FlatStyle.Popup
		btnReset.Visible = True

		Button1.SetBounds(SsFont0.Left, SsFont0.Top, SsFont0.Width, SsFont0.Height)
		CheckBox1.Checked = boo3D
		CheckBox2.Checked = bnRubNum
		CheckBox3.Checked = bShowBkRep
		CheckBox9.Checked = bShowChapRep
		CheckBox4.Checked = bShowRemCountRep
		CheckBox5.Checked = bShowRubricGridLines
		CheckBox6.Checked = bAutoRepert
		CheckBox7.Checked = bEqualisation
		CheckBox8.Checked = bCumulative
		CheckBox10.Checked = bNumbered
		CheckBox11.Checked = bShowKingCol
		CheckBox12.Checked = bShowGradeTotal
		CheckBox13.Checked = bApplyChartSettings
		' The panel is 360 units scaled by nDPIy and sits just above the status strip. With nDPIy
		' 1.5 the panel is 540 high and the form at least 624.
		If Me.Height < (360 * nDPIy + 84) Then Me.Height = CInt(360 * nDPIy + 84)
		PnlPref.SetBounds(PnlPref.Left, CInt(StatusStrip1.Top - 360 * nDPIy), PnlPref.Width, CInt(360 * nDPIy))
		PnlPref.Refresh()
	End Sub
	Private Sub btnReset_Click(sender As Object, args As EventArgs)

		' The grade colours and fntCol(11) and fntCol(12) are set to fixed ARGB values. fntCol(5),
		' fntCol(14) and colCylinder are left unchanged.
		fntCol(6) = Color.FromArgb(-5329234)
		fntCol(7) = Color.FromArgb(-16777040)
		fntCol(8) = Color.FromArgb(-65536)
		fntCol(9) = Color.FromArgb(-16726844)
		fntCol(10) = Color.FromArgb(-35019)
		fntCol(11) = Color.FromArgb(-32768)
		fntCol(12) = Color.FromArgb(-16735150)

		SsBCK2.ForeColor = fntStd(20).Colour
		SsBCK3.ForeColor = fntStd(20).Colour
		SsBck4.ForeColor = fntStd(20).Colour
		SsBck5.ForeColor = fntStd(20).Colour
		SsBCK6.ForeColor = fntStd(20).Colour
		SsBCK7.ForeColor = fntCol(11)
		SsBCK8.ForeColor = fntCol(12)

		SsBCK2.BackColor = fntCol(6)
		SsBCK3.BackColor = fntCol(7)
		SsBck4.BackColor = fntCol(8)
		SsBck5.BackColor = fntCol(9)
		SsBCK6.BackColor = fntCol(10)

		PicData.Refresh()
		PicRem.Refresh()
	End Sub
	Private Sub SsFont_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SsFont2.Click, SsFont1.Click, SsFont0.Click
		' The sender's Tag selects the fntStd entry; the sender's members are reached late-bound.
		Dim INDEX As Short = eventSender.tag
		Dim col As Color
		Dim CD As New FontDialog
		' nStyle is a shared field rebuilt as FontStyle flags: Bold 1, Italic 2, Underline 4.
		' Later drawing uses whatever value it holds.
		nStyle = FontStyle.Regular
		If eventSender.Font.Bold Then nStyle = CType(nStyle + 1, FontStyle)
		If eventSender.Font.Italic Then nStyle = CType(nStyle + 2, FontStyle)
		If eventSender.Font.Underline Then nStyle = CType(nStyle + 4, FontStyle)
		col = eventSender.forecolor
		CD.Font = New Font(CStr(eventSender.Font.Name), CSng(eventSender.font.size), nStyle)
		CD.Color = col
		CD.ShowColor = True
		' Equal minimum and maximum limit the size choice to 10.
		CD.MinSize = 10
		CD.MaxSize = 10
		If CD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			nStyle = FontStyle.Regular
			If CD.Font.Bold Then nStyle = CType(nStyle + 1, FontStyle)
			If CD.Font.Italic Then nStyle = CType(nStyle + 2, FontStyle)
			If CD.Font.Underline Then nStyle = CType(nStyle + 4, FontStyle)
			eventSender.font = New Font(CD.Font.Name, CD.Font.Size, nStyle)
			eventSender.ForeColor = CD.Color
		End If
		' The settings are copied back even when the dialog is cancelled, so fntStd always matches
		' the label's current font.
		With eventSender
			fntStd(INDEX).Bold = .font.Bold
			fntStd(INDEX).Italic = .Font.Italic
			fntStd(INDEX).Underline = .Font.Underline
			fntStd(INDEX).Name = .font.name
			fntStd(INDEX).Size = .font.size
		End With
		fntStd(INDEX).Colour = eventSender.forecolor
		SaveChangedFontSettings(INDEX)
		' fPol, used for polarity lines, is rebuilt at 80% of the fntStd(12) size.
		fPol = New Font(fntStd(12).Name, CSng(fntStd(12).Size * 0.8))
		nRemHt = 0
		nRemWid = 0
		PicAna.Refresh()
		PicData.Refresh()
		PicRem.Refresh()
		PicSymp.Refresh()
		CD.Dispose()
	End Sub
	Private Sub SsBck_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
		SsBCK0.Click, SsBCK7.Click, SsBCK6.Click, SsBCK2.Click,
		SsBCK3.Click, SsBck4.Click, SsBck5.Click, SsBCK8.Click,
		SsBCK9.Click, SsBck10.Click
		Dim INDEX As Short = eventSender.tag
		Dim ColorForm As New ColorDialog
		Dim i As Integer
		Dim sMeasure As Single
		' Any exception while preparing the dialog is ignored, and the dialog is still shown.
		Try
			With ColorForm
				.AllowFullOpen = True
				.FullOpen = True
				.CustomColors = nCustomColour
				.Color = eventSender.backColor
			End With
		Catch
		End Try
		If ColorForm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			nCustomColour = ColorForm.CustomColors
			' A Tag of -1 marks the cylinder swatch, whose colour is also written to the settings
			' file as an ARGB integer. Tags 11 and 12 take a fore colour, and every other tag
			' takes a back colour.
			If INDEX = -1 Then
				eventSender.backColor = ColorForm.Color
				colCylinder = eventSender.backcolor
				WriteSettingsFile("Settings", "Charts Bar Colour", colCylinder.ToArgb.ToString)
			ElseIf INDEX = 11 Or INDEX = 12 Then
				eventSender.foreColor = ColorForm.Color
				fntCol(INDEX) = eventSender.ForeColor
			Else
				eventSender.backColor = ColorForm.Color
				fntCol(INDEX) = eventSender.backColor
			End If
		End If
		nRemHt = 0
		nRemWid = 0
		' nRemHt becomes 170 minus the widest repsort label, among entries with Val0 > 0, measured
		' in fFont, capped at 70. A widest label of 80 gives 90, which is capped to 70; a widest
		' label of 120 gives 50. This runs even if the dialog was cancelled.
		For i = 0 To assort.GetUpperBound(0)
			If assort(i).Val0 > 0 Then
				Using g As Graphics = CreateGraphics()
					sMeasure = g.MeasureString(repsort(0, assort(i).Val1), fFont).Width
				End Using
				If sMeasure > nRemHt Then nRemHt = sMeasure
			End If
		Next i
		nRemHt = 170 - nRemHt
		If nRemHt > 70 Then
			nRemHt = 70
		End If
		PicAna.Refresh()
		PicData.Refresh()
		PicRem.Refresh()
		PicSymp.Refresh()
		ColorForm.Dispose()
	End Sub
End Class
