' Keeps each clip's repertorisation chart settings and drives the chart form's scrolling, menu
' commands, mouse hits and painting. LoadBlend reads four settings keyed by clipindex, fills the
' combos and the per-clip filter arrays with loading set, then calls Redraw. SaveBlend writes the
' same keys back, using the "#Tag:value;" text that LoadBlend parses. The two paint handlers draw
' nothing while loading is True. Print preview and the family dialog both first copy assort into
' tmpasSort and repsort into tmpRepSort.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic
Partial Friend Class FrmRepert
	Inherits System.Windows.Forms.Form
	
    'Form Variables


	Private Sub LoadBlend()
		Dim sCode As String
		Dim s As String
		Dim i As Integer
		
		
		' While loading is True, PicAna_Paint and PicData_Paint skip drawing, so changing combo
		' indexes here does not repaint a half-loaded chart; it is cleared just before Redraw.
		loading = True
		
		'get the saved values for the combo boxes
		sCode = "Blend RCA " & clipindex.ToString
		' Keys carry the clip number, e.g. clip 2 reads "Blend RCA 2", and a missing key gives
		' index 0.
		nRepCombo1 = GetDefaultLng("Settings", sCode, 0)
		Combo1.SelectedIndex = nRepCombo1
		
		sCode = "Blend RCO " & clipindex.ToString
		nRepCombo2 = GetDefaultLng("Settings", sCode, 0)
		Combo2.SelectedIndex = nRepCombo2
		
		' This value is either a bare combo index or "<index>#<entries>", where the entries are
		' "Tag:value;" pieces written by SaveBlend case 2.
		sCode = "Blend RCF " & clipindex.ToString
		s = Space(255)
		s = GetStringValue("Settings", sCode, "0")
		If InStr(s, "#") = 0 Then
			nRepCombo3 = CShort(s)
		Else
			nRepCombo3 = CShort(s.Split("#")(0))
			
			' For "3#Cl:K1/Abc;Fr:x;" the combo index is 3 and the pieces are "Cl:K1/Abc", "Fr:x"
			' and a trailing empty string, which the length test skips.
			Dim sFormatCode() As String = s.Split("#")(1).Split(";")
			
			Dim sSplit() As String
			Dim tmpASClass As New List(Of ClassArray)
			Dim tmpASFreq As New List(Of String)
			Dim tmpASMiasm As New List(Of String)
			Dim tmpASFamily As New List(Of String)
			Dim tmpASGeneral As New List(Of String)
			Dim tmpASState As New List(Of String)
			Dim tmppd As New List(Of PerData)
			For i = 0 To sFormatCode.GetUpperBound(0)
				If sFormatCode(i).Length > 0 Then
					' Only sSplit(1) is used, so any text after a second colon in a value is
					' dropped.
					sSplit = sFormatCode(i).Split(":")
					
					' Under Option Compare Text these string cases match regardless of letter
					' case.
					Select Case sSplit(0)
						Case "Cl"
							' Class entries hold key and text separated by "/", in the order
							' SaveBlend writes them.
							Dim ssplT() As String = sSplit(1).Split("/")
							tmpASClass.Add(New ClassArray(ssplT(0), ssplT(1)))
						Case "Fr"
							tmpASFreq.Add(sSplit(1))
						Case "Mi"
							tmpASMiasm.Add(sSplit(1))
						Case "Fa"
							tmpASFamily.Add(sSplit(1))
						Case "Ge"
							tmpASGeneral.Add(sSplit(1))
						Case "St"
							tmpASState.Add(sSplit(1))
						Case "PT"
							Dim ssplT() As String = sSplit(1).Split("/")
							' PT parts are Str, X, Y and nFamilyCode, matching SaveBlend; CInt
							' throws if the numeric parts are not numbers.
							tmppd.Add(New PerData(ssplT(0), CInt(ssplT(1)), CInt(ssplT(2)), CInt(ssplT(3))))
					End Select
					
				End If
			Next 
			If tmpASClass.Count > 0 Then
                ' ReDim Preserve can only grow the last dimension, so only the per-clip width is
                ' widened. Class entries fill slots 0 to Count-1, which is why the bound needs to
                ' be Count-1.
                If tmpASClass.Count - 1 > asClass.GetUpperBound(1) Then ReDim Preserve asClass(asClass.GetUpperBound(0), tmpASClass.Count - 1)
			End If
			' Slots past the loaded count keep whatever they held before.
			For i = 0 To tmpASClass.Count - 1
				asClass(clipindex, i) = tmpASClass(i)
			Next 
			
			' The string lists are stored from slot 1, so the bound must reach Count; three Fr
			' entries go to slots 1 to 3 and slot 0 is left alone.
			If asFreq.GetUpperBound(1) < tmpASFreq.Count Then ReDim Preserve asFreq(asFreq.GetUpperBound(0), tmpASFreq.Count)
			For i = 0 To tmpASFreq.Count - 1
				asFreq(clipindex, i + 1) = tmpASFreq(i)
			Next 
			If asMiasm.GetUpperBound(1) < tmpASMiasm.Count Then ReDim Preserve asMiasm(asMiasm.GetUpperBound(0), tmpASMiasm.Count)
			For i = 0 To tmpASMiasm.Count - 1
				asMiasm(clipindex, i + 1) = tmpASMiasm(i)
			Next 
			If asFamily.GetUpperBound(1) < tmpASFamily.Count Then ReDim Preserve asFamily(asFamily.GetUpperBound(0), tmpASFamily.Count)
			For i = 0 To tmpASFamily.Count - 1
				asFamily(clipindex, i + 1) = tmpASFamily(i)
			Next 
			
			If asGeneral.GetUpperBound(1) < tmpASGeneral.Count Then ReDim Preserve asGeneral(asGeneral.GetUpperBound(0), tmpASGeneral.Count)
			For i = 0 To tmpASGeneral.Count - 1
				asGeneral(clipindex, i + 1) = tmpASGeneral(i)
			Next 
			If asState.GetUpperBound(1) < tmpASState.Count Then ReDim Preserve asState(asState.GetUpperBound(0), tmpASState.Count)
			For i = 0 To tmpASState.Count - 1
				asState(clipindex, i + 1) = tmpASState(i)
			Next 
            ' Only the first PT entry is used.
            If tmppd.Count > 0 Then
                If Not IsNothing(tmppd(0)) Then asPer(clipindex) = tmppd(0)
            End If
			
		End If
		
		' The third combo is set only after its filter lists are in place.
		Combo3.SelectedIndex = nRepCombo3
		
		sCode = "Blend RCP " & clipindex.ToString
		nRepCombo4 = GetDefaultLng("Settings", sCode, 0)
		Combo4.SelectedIndex = nRepCombo4
		
		loading = False
		
		' Redraw runs after loading is cleared, so the paint handlers draw again.
		Redraw()
	End Sub
	
	''' <summary>
	''' Writes four settings for the current clip, one per loop pass. Only pass 2 appends filter
	''' text. With every list empty that text stays "#", giving e.g. "2#", which LoadBlend reads as
	''' index 2 with no entries.
	''' </summary>
	Private Sub SaveBlend()
		
		Dim idx As Integer
		Dim sCode As String
		Dim sPara As String
		Dim sPara2 As String
		Dim i As Integer
		
		For idx = 0 To 3
			sCode = ""
			sPara = ""
			sPara2 = "#"
			Select Case idx
				Case 0
					sCode = "Blend RCA " & clipindex.ToString
					' With Option Strict Off the integer index is stored as its decimal text.
					sPara = Combo1.SelectedIndex
				Case 1
					sCode = "Blend RCO " & clipindex.ToString
					sPara = Combo2.SelectedIndex
				Case 2
					sCode = "Blend RCF " & clipindex.ToString
					sPara = Combo3.SelectedIndex
					' Null or empty slots are skipped in each list, so only filled entries are
					' written.
					For i = 0 To asClass.GetUpperBound(1)
						If Not IsNothing(asClass(clipindex, i)) Then
                            If Not IsNothing(asClass(clipindex, i)) Then _
                            sPara2 = sPara2 & "Cl:" & asClass(clipindex, i).key & "/" & asClass(clipindex, i).text & ";"
						End If
					Next 
					For i = 0 To asFreq.GetUpperBound(1)
						If Not IsNothing(asFreq(clipindex, i)) Then
							If asFreq(clipindex, i).Length > 0 Then _
							sPara2 = sPara2 & "Fr:" & asFreq(clipindex, i) & ";"
						End If
					Next 
					For i = 0 To asMiasm.GetUpperBound(1)
						If Not IsNothing(asMiasm(clipindex, i)) Then
							If asMiasm(clipindex, i).Length > 0 Then _
							sPara2 = sPara2 & "Mi:" & asMiasm(clipindex, i) & ";"
						End If
					Next 
					
					For i = 0 To asFamily.GetUpperBound(1)
						If Not IsNothing(asFamily(clipindex, i)) Then
							If asFamily(clipindex, i).Length > 0 Then _
							sPara2 = sPara2 & "Fa:" & asFamily(clipindex, i) & ";"
						End If
					Next 
					For i = 0 To asGeneral.GetUpperBound(1)
						If Not IsNothing(asGeneral(clipindex, i)) Then
							If asGeneral(clipindex, i).Length > 0 Then _
							sPara2 = sPara2 & "Ge:" & asGeneral(clipindex, i) & ";"
						End If
					Next 
					
					For i = 0 To asState.GetUpperBound(1)
						If Not IsNothing(asState(clipindex, i)) Then
							If asState(clipindex, i).Length > 0 Then _
							sPara2 = sPara2 & "St:" & asState(clipindex, i) & ";"
						End If
					Next 
					
                    ' The PT piece is written only when asPer for this clip has a Str.
                    If Not IsNothing(asPer(clipindex).Str) Then sPara2 &= "PT:" & asPer(clipindex).Str & "/" & asPer(clipindex).X & "/" & asPer(clipindex).Y & "/" & asPer(clipindex).nFamilyCode & ";"
					sPara = sPara & sPara2
				Case 3
					sCode = "Blend RCP " & clipindex.ToString
					sPara = Combo4.SelectedIndex
			End Select
			' Each pass writes exactly one key: RCA, RCO, RCF, then RCP.
			WriteSettingsFile("Settings", sCode, sPara)
		Next 
	End Sub
	
	Public Sub Redraw()
		Repertorise(False)
	End Sub
	
    Private Sub FrmRepert_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If Not Me.WindowState = FormWindowState.Minimized Then
            ' Guards the divisions by nRemWid.
            If nRemWid > 0 Then
                Dim nRemsPerView As Single = PicData.Width / nRemWid
                If nRemsPerView > VB.Int(nRemsPerView) Then
                    nRemsPerView = VB.Int(nRemsPerView) + 1
                End If
                ' The highest value the scroll bar can reach is Maximum - LargeChange + 1, so this
                ' makes that reach equal to remedies minus visible columns. With 20 remedies, a
                ' width of 300, nRemWid 30 and LargeChange 5, the result is 14, giving a reach of
                ' 10.
                HScroll2.Maximum = nRemCount - PicRem.Width / nRemWid + HScroll2.LargeChange - 1
                ' An odd reach is rounded up to the next even number. A reach of 11 gives 11/2 =
                ' 5.5, which differs from Round's 6, so the reach becomes (5+1)*2 = 12.
                If System.Math.Round((HScroll2.Maximum - (HScroll2.LargeChange - 1)) / 2) <> ((HScroll2.Maximum - (HScroll2.LargeChange - 1)) / 2) Then
                    HScroll2.Maximum = (((HScroll2.Maximum - (HScroll2.LargeChange - 1)) \ 2) + 1) * 2 + HScroll2.LargeChange - 1
                End If
                ' When all remedies fit, the reach would be negative, so it is clamped to 0.
                If (HScroll2.Maximum - (HScroll2.LargeChange - 1)) < 0 Then
                    HScroll2.Maximum = 0 + HScroll2.LargeChange - 1
                End If
                HScroll2.Minimum = 0
            End If
            PicSymp.Refresh()
            PicRem.Refresh()
            PicAna.Refresh()
            PicData.Refresh()
        End If
        ' The panel offset includes the toolbar height only when bBgH is set.
        If bBgH Then
            nPnlPrefOffset = ToolBar1.Height
        Else
            nPnlPrefOffset = 0
        End If
    End Sub

    ''' <summary>
    ''' Cancelling the close and hiding the form keeps its state for reuse, while the pane widths
    ''' and maximised state are saved.
    ''' </summary>
    Private Sub FrmRepert_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        e.Cancel = True
        Me.Visible = False
        lpString = CStr(Panel1.Width)
        WriteSettingsFile("Settings", "Rep window pane width", lpString)
        lpString = CStr(Me.Width)
        WriteSettingsFile("Settings", "Rep pane width", lpString)
        bRepChartMaximised = (Me.WindowState = FormWindowState.Maximized)
        WriteSettingsFile("Repertorisation", "Window State", CStr(bRepChartMaximised))
    End Sub

    ''' <summary>
    ''' The collection key is "R" plus the clip number, e.g. "R2".
    ''' </summary>
    Private Sub FrmRepert_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        'for the fRepertChart Tag removes itself from the collection
        cRepertForm.Remove("R" & CStr(clipindex))
    End Sub

    ''' <summary>
    ''' Both boxes are drawn offset by HScroll2.Value, so both must repaint when it changes.
    ''' </summary>
    Private Sub HScroll2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HScroll2.ValueChanged
        PicRem.Refresh()
        PicData.Refresh()
        Combo1.Focus()
    End Sub

    ''' <summary>
    ''' Opening the menu acts the same as clicking it.
    ''' </summary>
    Sub MnuFExit_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFExit.Popup
        MnuFExit_Click(eventSender, eventArgs)
    End Sub

    Sub MnuFExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFExit.Click
        Me.Close()
    End Sub

    Sub MnuFindRem_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        MnuFindRem_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' The sender's text is compared with each displayed column's remedy name, and the first match
    ''' is scrolled to the left edge. The value is clamped to the reach: with Maximum 14 and
    ''' LargeChange 5, a match at column 12 sets the value to 10.
    ''' </summary>
    Sub MnuFindRem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim idx As Integer
        For idx = 0 To repsort.GetUpperBound(1)
            If StrComp(eventSender.Text, repsort(0, assort(idx).Val1)) = 0 Then
                If HScroll2.Maximum - HScroll2.LargeChange + 1 >= idx Then
                    HScroll2.Value = idx
                Else
                    HScroll2.Value = HScroll2.Maximum - HScroll2.LargeChange + 1
                End If
                Exit For
            End If
        Next
    End Sub

    Sub MnuFPrint_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFPrint.Popup
        MnuFPrint_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' nPreWid is reset and the sort arrays are copied so the print pages draw from a fixed copy.
    ''' Orientation comes from the landscape menu check, and any exception is swallowed.
    ''' </summary>
    Sub MnuFPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFPrint.Click
        Try
            nPreWid = 0
            ' Each column of tmpasSort holds one assort entry, with rows 0 to 3 holding Val0 to
            ' Val3.
            ReDim tmpasSort(3, assort.GetUpperBound(0))
            Dim idx As Integer
            For idx = 0 To UBound(assort, 1)
                tmpasSort(0, idx) = assort(idx).Val0
                tmpasSort(1, idx) = assort(idx).Val1
                tmpasSort(2, idx) = assort(idx).Val2
                tmpasSort(3, idx) = assort(idx).Val3
            Next
            tmpRepSort = repsort
            PrintDocument1.DefaultPageSettings.Landscape = MnuOrientL.Checked
            Dim ppvw As CoolPrintPreviewDialog = New CoolPrintPreviewDialog
            ppvw.Document = PrintDocument1
            ppvw.ShowDialog()
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Flips the 3D option, saves it, and repaints the chart.
    ''' </summary>
    Sub Menuitem2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem2.Click
        MenuItem2.Checked = Not (MenuItem2.Checked)
        boo3D = MenuItem2.Checked
        WriteSettingsFile("Settings", "Charts 3D", CStr(boo3D))
        PicData.Refresh()
    End Sub

    ''' <summary>
    ''' The dialog is seeded inside Try, so a seeding failure still lets it open. The chosen colour
    ''' is saved as its ARGB integer.
    ''' </summary>
    Sub Menuitem1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem1.Click
        Dim MyDialog As New ColorDialog
        Try
            MyDialog.AllowFullOpen = True
            MyDialog.FullOpen = True
            MyDialog.CustomColors = nCustomColour
            MyDialog.Color = colCylinder
        Catch
        End Try
        If MyDialog.ShowDialog() = DialogResult.OK Then
            nCustomColour = MyDialog.CustomColors
            colCylinder = MyDialog.Color
            WriteSettingsFile("Settings", "Charts Bar Colour", CStr(colCylinder.ToArgb))
        End If
        PicData.Refresh()
        MyDialog.Dispose()


    End Sub

    Private Sub MenuItem5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmMnuFamily.Click
        FamInfo()
    End Sub
	
	Private Sub FamInfo()
		
		''Single MedLine RC
		ReDim tmpasSort(3, assort.GetUpperBound(0))
		Dim idx As Integer
		For idx = 0 To assort.GetUpperBound(0)
			tmpasSort(0, idx) = assort(idx).Val0
			tmpasSort(1, idx) = assort(idx).Val1
			tmpasSort(2, idx) = assort(idx).Val2
			tmpasSort(3, idx) = assort(idx).Val3
		Next
		tmpRepSort = repsort
		' intRemedy of -1 marks a user remedy, which has no family data.
		If intRemedy = -1 Then
			'User remedy no family
			MessageBox.Show(GetLocalString("User remedy - no information"), GetLocalString("Vision"), MessageBoxButtons.OK, MessageBoxIcon.Information)
		Else
			Dim FFI As New FrmFamily
			With FFI
				.fPrevRepert = Me
				.intRemedy = intRemedy
				.nRemCount = nRemCount
				.clipindex = clipindex
				.Text = strFamCaption
				' The dialog is 250 by 150 scaled by the DPI factors, placed at PULeft and PUTop.
				.SetBounds(PULeft, PUTop, 250 * nDPIx, 150 * nDPIy)
				.ShowDialog(Me)
				' When a family item was chosen, every chart and clip form is minimised, which
				' brings the main window forward.
				If .bSelected Then
					For Each fRepertChart As FrmRepert In cRepertForm
						fRepertChart.WindowState = System.Windows.Forms.FormWindowState.Minimized
					Next
					For Each fManageClip As FrmClip In cClipForm
						fManageClip.WindowState = System.Windows.Forms.FormWindowState.Minimized
					Next
				End If
			End With
			FFI.Dispose()
		End If

	End Sub
	
    ''' <summary>
    ''' The remedy is set before the link call, then this form is minimised.
    ''' </summary>
    Sub Menuitem6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmMnuMatMed.Click
        SetMatMedRemedy(strRemedy)
        MatMedLink()
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
    End Sub
	
    Sub Menuitem4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmMnuRemedyInfo.Click
        RxInfo()
    End Sub

    ''' <summary>
    ''' The books are loaded into TreeView3 only when it is empty. Setting SelectedNode to a node
    ''' that is already selected raises no selection event, so in that case the item-click handler
    ''' is called directly. Tab index 2 is selected and nTabCtlIndex is set to 3.
    ''' </summary>
    Private Sub RxInfo()
        If Not IsNothing(strRemedy) Then
            Dim tv As TreeView = fDravirio.TreeView3
            If tv.GetNodeCount(False) = 0 Then
                fDravirio.LoadBooks(3, False)
            End If
            Dim tn As TreeNode = TVFindvalue(fDravirio.TreeView3, strRemedy, "Abbrev")
            If Not IsNothing(tn) AndAlso tv.SelectedNode IsNot tn Then
                tv.SelectedNode = tn
            ElseIf Not IsNothing(tn) Then
                fDravirio.Treeview3_ItemClick(fDravirio.TreeView3, New TreeViewEventArgs(fDravirio.TreeView3.SelectedNode))
            End If
            tv = Nothing
            fDravirio.TabControl2.SelectTab(2)
            nTabCtlIndex = 3
            fDravirio.Select()
        End If
    End Sub
	
    Sub Menuitem3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem3.Click
		Dim im As FrmImage
		Dim idx As Integer
		Dim sPicPath As String
		
		im = New FrmImage
		' Picks the first highlighted symptom row.
		For idx = 0 To ClipSymp.GetUpperBound(1)
            If ClipSymp(clipindex, idx).bHighlight Then
                picrowindex = idx
                Exit For
			End If
		Next 
		' Nothing opens when picrowindex is past the last row.
		If picrowindex > ClipSymp.GetUpperBound(1) Then im.Dispose() : Exit Sub
        ' The media base name is "Media\r" plus the seven-digit order reference, e.g. 42 gives
        ' "Media\r0000042".
        sPicPath = sAppPath & "Media\r" & Format(ClipSymp(clipindex, picrowindex).lOrdRef, "0000000")
		' These are cleared before the lookup, and the dialog opens only if at least one is filled
		' afterwards.
		sMovie = ""
		sPicture = ""
		sSound = ""
		MediaFileExists(sPicPath, sMovie, sPicture, sSound)
        If sPicture.Length > 0 Or sSound.Length > 0 Or sMovie.Length > 0 Then
            im.Text = ClipSymp(clipindex, picrowindex).strRubric
            im.ShowDialog()
            im.Close()
        End If
        im.Dispose()
		
	End Sub
	
	
	Private Sub MnuFindMM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuFindMM.Click
		'Used in a single MedLine RC
        FindMM()
	End Sub
	
    ''' <summary>
    ''' Searches with the first selected rubric as "Chapter, rubric". Any "(see" part is cut off:
    ''' InStr is 1-based, so for "Head, pain (see X)" it returns 12 and Substring(0, 11) keeps
    ''' "Head, pain ". On success the form minimises; otherwise it takes focus back.
    ''' </summary>
    Private Sub FindMM()
		Dim idx As Integer
		Dim strSearch As String
		
		strSearch = ""
		For idx = 0 To ClipSymp.GetUpperBound(1)
			If aBnRubSelect(idx) Then
                strSearch = ClipData(clipindex, idx).Chapter & ", " & _
                ClipSymp(clipindex, idx).strRubric
				If InStr(1, strSearch, "(see") Then
					strSearch = strSearch.Substring(0, InStr(1, strSearch, "(see") - 1)
				End If
				If fDravirio.MMRepRemedySearch(strSearch, Nothing, fDravirio.Panel1.Left, 0) Then
					Me.WindowState = FormWindowState.Minimized
					fDravirio.Select()
				Else
					Me.Select()
				End If
				Exit For
			End If
		Next 
	End Sub
	
    Private Sub PicAna_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PicAna.Paint
        ' Drawing is skipped while LoadBlend is changing the combos.
        If Not loading Then DrawAna(clipindex, eventArgs, repsort, Me)
    End Sub

    Private Sub PicData_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicData.MouseDown
        Dim x As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        Dim sRub As String = ""
        Dim sRem(0) As String
        sRem(0) = ""
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim aszct As Short
            For aszct = 0 To ClipSymp.GetUpperBound(1)
                ' Row n covers Y from (n+0.15)*nLineHt, exclusive, to (n+1.15)*nLineHt, inclusive.
                ' With nLineHt 20, row 0 is Y from just above 3 up to 23.
                If Y <= (nLineHt * (aszct + 1.15)) And Y > (nLineHt * (aszct + 0.15)) Then
                    picrowindex = aszct
                    sRub = ClipSymp(clipindex, aszct).strRubric
                    Exit For
                End If
            Next aszct
            'remedy selected
            For aszct = 0 To assort.GetUpperBound(0)
                ' Column hits are shifted by the scroll value. With nRemWid 30 and Value 2, x = 45
                ' falls in position 3, since 30 < 45 <= 60.
                If CDbl(x) <= (nRemWid * (aszct + 1 - HScroll2.Value)) And CDbl(x) > (nRemWid * (aszct - HScroll2.Value)) Then
                    sRem(0) = repsort(0, assort(aszct).Val1)
                    Exit For
                End If
            Next aszct
            If InStr(1, sRub, "(see") Then
                sRub = Mid(sRub, 1, InStr(1, sRub, "(see") - 1)
            End If
            ' The popup position is given in screen terms by adding the form and picture box
            ' offsets to the click point.
            If fDravirio.MMRepRemedySearch(sRub, sRem, x + Me.Left + PicData.Left, Y + Me.Top + PicData.Top) Then
                fDravirio.Select()
            Else
                Me.Select()
            End If
        ElseIf eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ' The 3D check is synced to boo3D before the context menu opens at the click point.
            MenuItem2.Checked = boo3D
            CMChart.Show(eventSender, New System.Drawing.Point(x, Y))
        End If

	End Sub
    Private Sub PicData_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PicData.Paint
        ' Drawing is skipped while loading, as in PicAna_Paint.
        If Not loading Then DrawData(clipindex, eventArgs, assort, repsort, Me)
    End Sub
End Class
