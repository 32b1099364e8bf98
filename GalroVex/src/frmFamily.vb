' Shows, for the remedy whose Remedy_Number is intRemedy, its classification and sub-class names
' painted at the top, plus a clickable label for its sub-class 2 group and for each family and
' general it belongs to. Load reads the Generals, Families and Remedies tables into sorted views,
' fills strfam with the names and lays out one label per slot. Clicking a label swaps the label
' panel for LstFamily, filled with the other remedies in that group, and Rescale then sizes and
' places the form. Double-clicking an entry, or using a popup menu item, jumps to that remedy in
' fDRAVIRIO's TreeView3 or scrolls the calling repertory window, fPrevRepert, to it.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Text

Friend Class FrmFamily
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' clipindex is the first index into intFam in Display, intRemedy filters the remedy row in
	''' Load, and nRemCount feeds the scroll position in MnuPURep_Click.
	''' </summary>
	Friend clipindex, intRemedy, nRemCount As Short
	''' <summary>
	''' Cast to FrmRSDisp when bRSDisp is True, otherwise to FrmRepert; Rescale also reads and
	''' writes its PULeft and PUTop late-bound.
	''' </summary>
	Friend fPrevRepert As Object
	Friend bRSDisp, bSelected As Boolean
	''' <summary>
	''' strClass and strSC1 are painted by Picture1_Paint; strSC2 becomes Label1's text and the
	''' caption of the sub-class 2 list.
	''' </summary>
	Dim strClass As String
	Dim strSC1 As String
	Dim strSC2 As String
    ''' <summary>
    ''' Families fill slots 1, 2 and so on, and generals fill slots from 7 upward; label Ln shows
    ''' strfam(n), and slot 0 is not filled.
    ''' </summary>
    Private strfam() As String
    ''' <summary>
    ''' Keyed "L0" to "Ln"; L0 is Label1, and the others are built in Load with their slot number in
    ''' Tag.
    ''' </summary>
    Private cLabel As New Collection
    ''' <summary>
    ''' Used both to measure label widths and to paint the header text, so the sizes match what is
    ''' drawn.
    ''' </summary>
    Private fFont As New Font("Arial", 10)

    Private Sub FrmFamily_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

        'Fix displayed text if the labels are being relocated on loading!
        Dim y As Integer
        y = Label1.Top
        ' Keeps 64 pixels below Label1, and pulls the form back onto the primary screen if its
        ' left or top lies beyond it.
        If Me.Height < y + 64 Then Me.Height = y + 64
        If Me.Left > Screen.PrimaryScreen.Bounds.Width Then Me.Left = Screen.PrimaryScreen.Bounds.Width - Me.Width
        If Me.Top > Screen.PrimaryScreen.Bounds.Height Then Me.Top = Screen.PrimaryScreen.Bounds.Height - Me.Height
    End Sub

    Private Sub FrmFamily_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then Me.Close()
        ' The help file path is wrapped in Chr(34) quotes so that a path with spaces reaches
        ' hh.exe as one argument.
        If KeyCode = System.Windows.Forms.Keys.F1 Then Dim lngRet As Double = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
    End Sub

	Private Sub FrmFamily_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim strSQL As String
		Dim nIndex As Integer
		Dim index, nCntFam As Integer
		Dim PtrFam As Integer
		Dim myView, tView, fView As DataView
		Dim FamTable, myTable, tTable As DataTable
        Dim lblab As Label

		' Gives one slot per possible family and general; every slot from 1 to UBound gets a label
		' below.
		ReDim strfam(nCntFamilies + nCntGenerals)

		'Fill a sorted view of the generals file
		OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Generals;", OledbConnection1)
		myTable = New DataTable
		OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
		OledbDataAdapter1.Fill(myTable)
		myView = New DataView(myTable)
		' DataView.Find searches on the sort key, so this sort is what lets the generals lookup
		' below work by Generals Code.
		myView.Sort = "[Generals Code]"

		OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Families;", OledbConnection1)
		tTable = New DataTable
		OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
		OledbDataAdapter1.Fill(tTable)
		tView = New DataView(tTable)
		' Same reason: the families lookup calls tView.Find on Family Code.
		tView.Sort = "[Family Code]"

		SetLocalText(Me)

		' Label1 is registered as L0 so that every label can be reached through the same key
		' scheme.
		cLabel.Add(Label1, "L0")

		'Setup the display labels!
		For index = 1 To UBound(strfam)
			lblab = New Label
			lblab.Visible = True
			lblab.Name = "L" & index
			lblab.Parent = Picture1
			lblab.Tag = index
			lblab.Cursor = System.Windows.Forms.Cursors.Hand
			lblab.ForeColor = System.Drawing.Color.Blue
			With lblab
				.Font = New Font(.Font, FontStyle.Underline)
				.BringToFront()
			End With
			AddHandler lblab.Click, AddressOf Label1_Click
			cLabel.Add(lblab, "L" & index)
		Next index

		LstFamily.Visible = False

		'Just keep in case we change the entire system later
		'I have included the Family and Generals name fields. I left
		'all the Class and Sub-Class fields, however I do not believe
		'that they are necessary
		strSQL = "SELECT Remedies.*, Remedies.[Sub-Class 2] AS SCN2, Classifications.[" & sClassText & "], [Sub Class 1].[" & sSubClass1Name & "], [Sub Class 2].[" & sSubClass2Name & "]"
		strSQL = strSQL & " FROM [Sub Class 2] RIGHT JOIN ([Sub Class 1] RIGHT JOIN (Classifications RIGHT JOIN Remedies ON Classifications.[Class Code] = Remedies.Classification) ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) ON [Sub Class 2].[Sub-Class 2 Ref] = Remedies.[Sub-Class 2]"


		'Now fill a sorted view of the remedies file
		OledbCommand1 = New OleDb.OleDbCommand(strSQL, OledbConnection1)
		FamTable = New DataTable
		OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
		OledbDataAdapter1.Fill(FamTable)
		Dim FamView As New DataView(FamTable)
		' With no matching row, strfam stays empty and every label except a non-empty Label1 is
		' hidden.
		FamView.RowFilter = "Remedy_Number=" & intRemedy
		fView = FamView

		If fView.Count > 0 Then
			strClass = NulltoBlank(fView.Item(0).Item(sClassText))
			strSC1 = NulltoBlank(fView.Item(0).Item(sSubClass1Name))
			strSC2 = NulltoBlank(fView.Item(0).Item(sSubClass2Name))

			ReDim Preserve strfam(nCntFamilies + nCntGenerals)

			'Write the remedy abbreviation
			nCntFam = 0
			' Only Family_n columns whose value is above zero take a slot, and names are packed
			' together: if Family_1 is 0 and Family_2 is 15, strfam(1) gets the name of family 15.
			For index = 1 To nCntFamilies
				If Val(NulltoBlank(fView.Item(0).Item("Family_" & index))) > 0 Then
					nCntFam = nCntFam + 1
					' Find the appropriate item in the table
					PtrFam = tView.Find(fView.Item(0).Item("Family_" & index))
					' An unknown code still advances nCntFam, so its slot stays blank and its
					' label is hidden.
					If PtrFam > -1 Then strfam(nCntFam) = NulltoBlank(tView.Item(PtrFam).Item(sFamilyText))
				End If
			Next index
			' The count restarts for generals, whose names go from slot 7: if General_3 is the
			' first non-zero general, it lands in strfam(7).
			nCntFam = 0
			For index = 1 To nCntGenerals
				If Val(NulltoBlank(fView.Item(0).Item("General_" & index))) > 0 Then
					nCntFam = nCntFam + 1
					' Find the appropriate item in the table
					PtrFam = myView.Find(fView.Item(0).Item("General_" & index))
					If PtrFam > -1 Then strfam(6 + nCntFam) = NulltoBlank(myView.Item(PtrFam).Item(sGeneralsText))
				End If
			Next index

		End If
		' The tables, views, adapter and command are released once the names have been copied into
		' the fields.
		If Not IsNothing(FamTable) Then FamTable.Dispose()
		If Not IsNothing(fView) Then fView.Dispose()
		If Not IsNothing(myTable) Then myTable.Dispose()
		If Not IsNothing(myView) Then myView.Dispose()
		If Not IsNothing(tTable) Then tTable.Dispose()
		If Not IsNothing(tView) Then tView.Dispose()
		If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
		If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

		' nIndex is the top of the next visible label; each visible label moves it down by 16
		' pixels.
		nIndex = Label1.Top
		Label1.Text = strSC2
		Label1.Visible = Len(strSC2) > 0
		Dim gLab As Graphics = Me.CreateGraphics
		' The width is measured text plus 32 pixels of padding; the labels below are sized the
		' same way.
		Label1.Width = gLab.MeasureString(Label1.Text, fFont).Width + 32

		If (Label1.Visible = True) Then nIndex = nIndex + 16

		' Starts at 1 because L0 is Label1, already placed; hidden labels take no row, so the
		' visible ones stack without gaps. For example, with Label1 visible at top 40 and two
		' families, L1 sits at 56, L2 at 72, and nIndex ends at 88.
		For index = 1 To cLabel.Count - 1

            cLabel("L" & index).Text = strfam(index)
            cLabel("L" & index).Visible = Len(strfam(index)) > 0

            If cLabel("L" & index).Visible Then
                cLabel("L" & index).SetBounds(Label1.Left + 2, nIndex, gLab.MeasureString(cLabel("L" & index).Text, fFont).Width + 32, Label1.Height)
                nIndex = nIndex + 16
            End If
        Next index
        gLab.Dispose()

        'Expand the list to cover the buttons
		If Me.Height < nIndex + 64 Then Me.Height = nIndex + 64

		'Load the multicolumn list returned from the database
		LstFamily.BringToFront()

	End Sub

	Private Sub FrmFamily_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		' The list is kept 100 pixels narrower than the form, while Picture1 covers the whole
		' client area.
		LstFamily.SetBounds(0, 0, Me.Width - 100, Me.ClientRectangle.Height)
		Picture1.SetBounds(0, 0, Me.Width, Me.ClientRectangle.Height)
	End Sub

	Private Sub LstFamily_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstFamily.DoubleClick
		Dim nKey As Short

		If LstFamily.SelectedIndex < 0 Then Exit Sub
		bSelected = True

		' Hides L0 through the last label so that only the list remains.
		For nKey = 0 To cLabel.Count - 1
			cLabel("L" & nKey).visible = False
        Next nKey

        Dim n2 As TreeView = fDRAVIRIO.TreeView3
        Dim tnSection As Windows.Forms.TreeNode

        ' The tree is filled only when it has no root nodes, so a tree that is already loaded is
        ' reused.
        If n2.GetNodeCount(False) = 0 Then
            fDRAVIRIO.LoadBooks(3, False)
        End If
        ' Looks up the node whose "Abbrev" value matches the selected abbreviation.
        tnSection = TVFindvalue(fDRAVIRIO.TreeView3, LstFamily.Items(LstFamily.SelectedIndex), "Abbrev")

        ' Assigning a different node selects it; when the node is already selected, or none was
        ' found, the ItemClick handler is called directly, because setting SelectedNode to the
        ' node it already holds does not reselect it.
        If Not IsNothing(tnSection) AndAlso n2.SelectedNode IsNot tnSection Then
            n2.SelectedNode = tnSection
        ElseIf Not IsNothing(n2.SelectedNode) Then
            'Force refresh of image
            fDRAVIRIO.Treeview3_ItemClick(fDRAVIRIO.TreeView3, New System.Windows.Forms.TreeViewEventArgs(fDRAVIRIO.TreeView3.SelectedNode))
        End If
        ' This form closes before the main form takes focus and switches TabControl2 to its third
        ' tab, recording 3 in nTabCtlIndex.
        Me.Close()

        fDRAVIRIO.Select()
        n2 = Nothing

		fDRAVIRIO.TabControl2.SelectTab(2)
		nTabCtlIndex = 3

	End Sub

	Private Sub LstFamily_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LstFamily.MouseUp
		Dim f As New Font(LstFamily.Font.Name, LstFamily.Font.Size)
		Dim ht As Short = f.Height
		f.Dispose()
		Dim wid As Short

		'On a right mouse button, popup the menu on the current list
		'width for that point in the list.

		wid = LstFamily.ColumnWidth
		If eventArgs.Button = 2 Then ContextMenu1.Show(Me, New System.Drawing.Point((eventArgs.X \ wid) * wid, (eventArgs.Y \ ht + 1.2) * ht))
	End Sub

	Public Sub MnuPURem_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPURem.Popup
		' Opening the menu item runs the same action as clicking it.
		MnuPURem_Click(eventSender, eventArgs)
	End Sub

    Public Sub MnuPURem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPURem.Click

		'Load up the required entry
        Dim n2 As TreeView = fDRAVIRIO.TreeView3
		Dim tnSection As Windows.Forms.TreeNode

		' Follows the same path as LstFamily_DoubleClick, except that the labels are not hidden
		' and bSelected is not set.
		If LstFamily.SelectedIndex < 0 Then Exit Sub
		If n2.GetNodeCount(False) = 0 Then fDRAVIRIO.LoadBooks(3, False)
		tnSection = TVFindvalue(fDRAVIRIO.TreeView3, LstFamily.Items(LstFamily.SelectedIndex), "Abbrev")

		If Not IsNothing(tnSection) AndAlso n2.SelectedNode IsNot tnSection Then
			n2.SelectedNode = tnSection
		ElseIf Not IsNothing(n2.SelectedNode) Then
			'Force refresh of image
			fDRAVIRIO.Treeview3_ItemClick(fDRAVIRIO.TreeView3, New System.Windows.Forms.TreeViewEventArgs(fDRAVIRIO.TreeView3.SelectedNode))
		End If
		Me.Close()

		fDRAVIRIO.Select()

		n2 = Nothing
		fDRAVIRIO.TabControl2.SelectTab(2)
		nTabCtlIndex = 3
	End Sub

	Public Sub MnuPURep_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPURep.Popup
		MnuPURep_Click(eventSender, eventArgs)
	End Sub

	Public Sub MnuPURep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPURep.Click
		Dim nIndex As Short
		Dim nRCnt As Short
		Dim RemPos As Integer
        Dim bscroll1 As HScrollBar

		If LstFamily.SelectedIndex < 0 Then Exit Sub
		' nRCnt is how many remedy columns fit in the repertory's PicData; FrmRSDisp supplies its
		' own nRemWid, while FrmRepert uses the shared nRemWid.
		If bRSDisp Then
			nRCnt = CType(fPrevRepert, FrmRSDisp).PicData.Width \ CType(fPrevRepert, FrmRSDisp).nRemWid
			bscroll1 = CType(fPrevRepert, FrmRSDisp).HScrollBar2
		Else
			nRCnt = CType(fPrevRepert, FrmRepert).PicData.Width \ nRemWid
			bscroll1 = CType(fPrevRepert, FrmRepert).HScroll2
		End If

		' Row 1 of tmpasSort indexes into tmpRepSort, whose row 0 holds abbreviations; the first
		' position that matches the selection and has a positive count in row 0 is used.
		For nIndex = 0 To UBound(tmpasSort, 2)
			If (String.Compare(tmpRepSort(0, tmpasSort(1, nIndex)), LstFamily.Items(LstFamily.SelectedIndex), True) = 0) And (tmpasSort(0, nIndex) > 0) Then
				' Maps the position onto the scroll range, for example Maximum 100, LargeChange
				' 10, nRemCount 50, nRCnt 10 and nIndex 20 give 20 * 91 \ 40 = 45; equal counts
				' take Minimum, so no division by zero occurs.
				If nRemCount <> nRCnt Then RemPos = nIndex * (bscroll1.Maximum - bscroll1.LargeChange + 1) \ (nRemCount - nRCnt) Else RemPos = bscroll1.Minimum
				' The result is clamped into the scroll bar's range before it is assigned.
				If RemPos > bscroll1.Maximum Then RemPos = bscroll1.Maximum
				Do While RemPos < bscroll1.Minimum
					RemPos = RemPos + 1
				Loop
				bscroll1.Value = RemPos
				fPrevRepert.Activate()
				Me.Close()
				Exit For
			End If
		Next nIndex
	End Sub

    Private Sub Label1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label1.Click

		Dim ListIndex As Short
		Dim strRemed As String
		Dim nSClass2 As Integer
		Dim nCnt As Short
		Dim SQLView As DataView
		Dim SQLTable As DataTable

        SQLTable = Nothing
        SQLView = Nothing

        ' The created labels carry their slot number in Tag; a Tag of 0 takes the sub-class 2
        ' branch, and any other value goes to Display.
        ListIndex = CShort(eventSender.Tag)

        If ListIndex = 0 Then
            Picture1.Visible = False
            LstFamily.Visible = True
            If bRSDisp Then
                nSClass2 = CType(fPrevRepert, FrmRSDisp).intSCN2
                strRemed = CType(fPrevRepert, FrmRSDisp).strRemedy
            Else
                nSClass2 = CType(fPrevRepert, FrmRepert).intSCN2
                strRemed = CType(fPrevRepert, FrmRepert).strRemedy
            End If
            ' The list is filled only for a sub-class 2 value above 1; otherwise it stays empty
            ' but still gets the caption.
            If nSClass2 > 1 Then
                OledbCommand1 = New OleDb.OleDbCommand("SELECT Remedies.Abbreviation, Remedies.[Sub-Class 2], Remedies.Family_1, Remedies.Family_2 From Remedies;", OledbConnection1)
                SQLTable = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(SQLTable)
                SQLView = New DataView(SQLTable)
                ' All remedies are read, then filtered in memory by sub-class 2 and sorted by
                ' abbreviation.
                SQLView.RowFilter = "[Sub-Class 2] = " & nSClass2
                SQLView.Sort = "Abbreviation"
                If bRSDisp Then
                    strRemed = CType(fPrevRepert, FrmRSDisp).strRemedy
                Else
                    strRemed = CType(fPrevRepert, FrmRepert).strRemedy
                End If

                If SQLView.Count > 0 Then
                    With SQLView
                        For nCnt = 0 To .Count - 1
                            'Exclude the original remedy
                            If String.Compare(.Item(nCnt).Item("Abbreviation"), strRemed, True) <> 0 Then
                                LstFamily.Items.Add(CStr(.Item(nCnt).Item("Abbreviation")))
                            End If
                        Next nCnt
                    End With
                End If

            End If
            Me.Text = strSC2
        Else
            Display(ListIndex)
        End If

        ' Sizes and places the form to fit whatever the list now holds.
        Rescale()

        If Not IsNothing(SQLTable) Then SQLTable.Dispose()
        If Not IsNothing(SQLView) Then SQLView.Dispose()
        If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
        If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

    End Sub

	Private Sub Picture1_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
		'Makes sure the drawing brush is all one colour!
		Dim nLeft, nH As Integer
		Dim temp As String
		' bBr is a shared brush, so its colour is set here on each paint.
		With bBr
			.Color = System.Drawing.Color.Black
		End With

		nLeft = Label1.Left

		temp = strClass
        ' strSC1 is drawn one text line of fFont below strClass, both at Label1's left edge.
        nH = eventArgs.Graphics.MeasureString(temp, fFont).Height
        eventArgs.Graphics.DrawString(temp, fFont, bBr, nLeft, 6)
		temp = strSC1
		eventArgs.Graphics.DrawString(temp, fFont, bBr, nLeft, 6 + nH)


	End Sub

    Sub Rescale()
        Dim nCnt As Short
        Dim LabWid As Single
        Dim g As Graphics
        Dim nCols As Short

        g = Me.CreateGraphics
        nCnt = LstFamily.Items.Count
        ' Uses half the integer square root of the item count as the number of columns, with at
        ' least 1: 30 items give 5 \ 2 = 2 columns, and 9 items give 1.
        nCols = VB.Int(Math.Sqrt(nCnt))
        nCols = nCols \ 2
        If nCols = 0 Then nCols = 1
        LabWid = fFont.Height

        ' Each column is allowed 80 pixels, with at least 150 in total, and the list is widened to
        ' fit the caption plus 50.
        LstFamily.Width = nCols * 80
        If LstFamily.Width < 150 Then LstFamily.Width = 150
        LstFamily.ColumnWidth = LstFamily.ClientSize.Width / nCols
        'readjust the size of the form for necessary family
        If LstFamily.Width < (g.MeasureString(Me.Text, fFont).Width + 50) Then LstFamily.Width = g.MeasureString(Me.Text, fFont).Width + 50
        g.Dispose()
        ' When the list is capped at screen width, the column width is recomputed as if 80-pixel
        ' columns filled that width.
        If LstFamily.Width > Screen.PrimaryScreen.Bounds.Width Then
            LstFamily.Width = Screen.PrimaryScreen.Bounds.Width
            LstFamily.ColumnWidth = LstFamily.ClientSize.Width / (LstFamily.Width / 80)
        End If

        ' One row per item per column, plus one, times the font height, plus 28: 30 items in 2
        ' columns with a 16-pixel font give 16 * 16 + 28 = 284.
        LstFamily.Height = (VB.Int(nCnt / nCols) + 1) * LabWid + 28
        If LstFamily.Height > DeskTopRct.Height Then LstFamily.Height = DeskTopRct.Height

        Try
            ' Adjusts the repertory's stored popup position so the form fits on the primary
            ' screen, writing the adjusted values back to it.
            If fPrevRepert.PULeft + LstFamily.Width > Screen.PrimaryScreen.Bounds.Width Then
                fPrevRepert.PULeft = Screen.PrimaryScreen.Bounds.Width - LstFamily.Width
            End If
            If fPrevRepert.PULeft < 0 Then
                fPrevRepert.PULeft = 0
            End If
            If fPrevRepert.PUTop + LstFamily.Height > Screen.PrimaryScreen.Bounds.Height Then
                fPrevRepert.PUTop = Screen.PrimaryScreen.Bounds.Height - LstFamily.Height
            End If
            If fPrevRepert.PUTop < 0 Then
                fPrevRepert.PUTop = 0
            End If

            Me.SetBounds(fPrevRepert.PULeft, fPrevRepert.PUTop, LstFamily.Width + 10, LstFamily.Height + 28)

        Catch
            ' If PULeft or PUTop cannot be read, only the size is applied and the position is left
            ' unchanged.
            Me.SetBounds(0, 0, LstFamily.Width + 10, LstFamily.Height + 28, BoundsSpecified.Size)

        End Try

    End Sub

    Public Sub Display(ByRef Index As Short)
        Dim SQLView As DataView
        Dim SQLTable As DataTable
        Dim nCnt As Short
        Dim strRemed As String
        Dim sd As StringBuilder

        sd = New StringBuilder
        SQLTable = Nothing
        SQLView = Nothing

        If bRSDisp Then
            strRemed = CType(fPrevRepert, FrmRSDisp).strRemedy
        Else
            strRemed = CType(fPrevRepert, FrmRepert).strRemedy
        End If

        Picture1.Visible = False

        ' The Collection is 1-based, so 1 to Count hides every label, Label1 included.
        For nCnt = 1 To cLabel.Count
            cLabel(nCnt).visible = False
        Next nCnt
        LstFamily.Visible = True

        ' intFam(clipindex, Index) is the code being matched; below 1, no query runs and the list
        ' stays empty, but the caption is still set.
        If intFam(clipindex, Index) < 1 Then GoTo Skipfam
        'An index above nCntFamilies identifies a general
        If Index <= nCntFamilies Then
            ' Selects every Family_n column so that the filter can test each one.
            sd.Append("SELECT Abbreviation, [Sub-Class 2]")
            For nCnt = 1 To nCntFamilies
                sd.Append(", Family_" & nCnt)
            Next nCnt
            sd.Append(" From Remedies")

            OledbCommand1 = New OleDb.OleDbCommand(sd.ToString(), OledbConnection1)
            SQLTable = New DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(SQLTable)

            SQLView = New DataView(SQLTable)

            ' Construct the Filter
            sd = New StringBuilder
            For nCnt = 1 To nCntFamilies
                If nCnt > 1 Then sd.Append(" OR ")
                ' This gives a filter such as "(Family_1) = 12 OR (Family_2) = 12", so a remedy
                ' matches when any of its family columns holds the code.
                sd.Append("(Family_" & nCnt & ") = " & intFam(clipindex, Index))
            Next nCnt
            SQLView.RowFilter = sd.ToString
            SQLView.Sort = "Abbreviation"

        Else

            sd.Append("SELECT Abbreviation, [Sub-Class 2]")
            For nCnt = 1 To nCntGenerals
                sd.Append(", General_" & nCnt)
            Next nCnt
            sd.Append(" From Remedies")

            OledbCommand1 = New OleDb.OleDbCommand(sd.ToString(), OledbConnection1)
            SQLTable = New DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(SQLTable)
            SQLView = New DataView(SQLTable)

            ' Construct the Filter
            sd = New StringBuilder
            For nCnt = 1 To nCntGenerals
                If nCnt > 1 Then sd.Append(" OR ")
                ' Same pattern over the General_n columns.
                sd.Append("(General_" & nCnt & ") = " & intFam(clipindex, Index))
            Next nCnt
            SQLView.RowFilter = sd.ToString
            SQLView.Sort = "Abbreviation"

        End If

        If SQLView.Count > 0 Then
            With SQLView
                For nCnt = 0 To .Count - 1
                    'Exclude the original remedy
                    If String.Compare(.Item(nCnt).Item("Abbreviation"), strRemed, True) <> 0 Then
                        LstFamily.Items.Add(NulltoBlank(.Item(nCnt).Item("Abbreviation")))
                    End If
                Next nCnt
            End With
        End If
Skipfam:

        ' The caption is the name shown on the clicked label, even when nothing was listed.
        Me.Text = strfam(Index)

        Rescale()

        If Not IsNothing(SQLTable) Then SQLTable.Dispose()
        If Not IsNothing(SQLView) Then SQLView.Dispose()
        If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
        If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

    End Sub

End Class
