' Provides the search form's typing aids and its classification trees. Key-ups in Text1 complete
' the typed word from aChapList and show a list of index entries that start with the last word
' typed. Extractsettings removes markers and phrases from a query and checks the option each one
' names. LoadTreeView fills a tree from the Families, Classifications, Miasm Types or States
' tables through the shared OledbCommand1, OledbDataAdapter1 and OledbConnection1, and the drag
' handlers copy its nodes into TvKingdoms or TvRxSelect, relying on the root tags it sets. Option
' Compare Text makes = and Like string tests case-insensitive, but it does not affect String
' methods such as StartsWith and IndexOf.
Option Compare Text
Option Explicit On

#Region "Imports"

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices.Marshal
Imports System.Text
Imports OxyPlot
Imports OxyPlot.WindowsForms
Imports System.Data.OleDb
Imports C1.C1Zip
Imports PVS.MediaPlayer
Imports GalroVex.modDeclare
Imports GalroVex.modLatin

#End Region

Partial Friend Class FrmSearch
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Acts only on key codes 65 to 122, Backspace and Delete, so arrow and modifier keys leave the
	''' completion state alone. The shared flag changing blocks re-entry while this method rewrites
	''' Text1.Text. The empty Catch swallows every exception.
	''' </summary>
	Private Sub Text1_KeyUp(ByVal eventSender As System.Object, _
                          ByVal eventArgs As System.Windows.Forms.KeyEventArgs) _
                          Handles Text1.KeyUp
        
		Dim space As Integer
		Dim hWidth As Single
		
		Try
			
			If (eventArgs.KeyValue > 64 And eventArgs.KeyValue <= 122) Or eventArgs.KeyValue = System.Windows.Forms.Keys.Back Or eventArgs.KeyValue = System.Windows.Forms.Keys.Delete Then
				If changing Then Exit Sub
				changing = True

				'Auto Word completion code
                If bRepFC And TabStrip.SelectedIndex = 0 And Text1.Text.IndexOf(" ") = -1 Then
                    ' sEntered holds what the user actually typed, apart from the completion shown
                    ' in the box. When the text grew, only the one character after the old prefix
                    ' is appended, because the rest is the selected completion. For example, with
                    ' sEntered "ab" the user types "c" over the selected tail, Text1 becomes
                    ' "abc", and Mid returns "c". On Backspace or Delete the text is not longer,
                    ' so sEntered is reset to the whole text.
                    If Text1.TextLength > Len(sEntered) Then
                        sEntered &= Mid(Text1.Text, Len(sEntered) + 1, 1)
                    Else
                        sEntered = Text1.Text
                    End If

                    space = -1
                    ' Whole words are tried first. BinarySearch returns an index of zero or more
                    ' only for an exact match, and it relies on aChapList being kept sorted.
                    If Not sEntered = "" And Not sEntered.IndexOf(" ") <> -1 Then 'look for whole words first

                        If aChapList.Count > 0 Then '3/2/10 make sure chap list is populated
                            space = aChapList.BinarySearch(sEntered) 'changed to word match

                            ' The typed prefix stays unselected and the rest of the entry is
                            ' selected, so the next keystroke replaces the suggested tail. For an
                            ' exact match the selection length is zero.
                            If space > -1 Then
                                eventSender.Text = aChapList(space)
                                eventSender.SelectionStart = sEntered.Length
                                eventSender.SelectionLength = eventSender.Text.length - sEntered.Length
                            Else 'checking for phrases
                                ' With no exact match, BinSrch is tried, and any result above -1
                                ' is shown and selected the same way.
                                space = BinSrch(aChapList, sEntered)
                                If space > -1 Then
                                    eventSender.Text = aChapList(space)
                                    eventSender.SelectionStart = sEntered.Length
                                    eventSender.SelectionLength = eventSender.Text.length - sEntered.Length
                                End If
                            End If

                        End If  'aChapList.Count > 0

                    ElseIf Len(sEntered) > 0 Then

                        ' Reached when sEntered is not empty but contains a space. An exact match
                        ' is written back with a trailing space, with the caret after it and
                        ' nothing selected.
                        If aChapList.Count > 0 Then '3/2/10 make sure chap list is populated
                            space = aChapList.BinarySearch(sEntered)

                            'if word found the display word with a space so that the user can not erase it
                            If space > -1 Then
                                eventSender.Text = aChapList(space) & " "
                                eventSender.SelectionStart = Len(eventSender.Text)
                                eventSender.SelectionLength = 0
                            End If
                        End If
                    End If

                End If

                Dim asSearchText() As String

                ' Only the last space-separated piece drives the suggestion list. If the text ends
                ' with a space, that piece is empty, so its length is 0 and Panel1 is hidden.
                asSearchText = Text1.Text.Split(" ")

                ' Suggestions start at three characters; for example, "hea" lists each entry of
                ' the chosen index that starts with "hea", compared case-sensitively by
                ' StartsWith.
                If bShowSearchWords AndAlso asSearchText(asSearchText.GetUpperBound(0)).Length > 2 Then

                    With LstWords

                        Dim grh As Graphics

                        grh = Text1.CreateGraphics

                        ' LstWords is rebuilt on each qualifying key-up, and the IndexOf test
                        ' skips duplicates. hWidth ends as the widest matching entry, measured in
                        ' LstWords' font with Text1's Graphics.
                        .Items.Clear()

                        hWidth = 0

                        ' srchIndex selects the source list: 1 uses aAthIndex and 2 uses aMMIndex.
                        ' Any other value leaves LstWords empty and Panel1 unchanged.
                        If srchIndex = 1 Then  'binary indexes
                            For Each s As String In aAthIndex
                                If s.StartsWith(asSearchText(asSearchText.GetUpperBound(0))) Then

                                    If .Items.IndexOf(s) = -1 Then .Items.Add(s)

                                    With grh.MeasureString(s, .Font)
                                        If hWidth < .Width Then hWidth = .Width
                                    End With
                                End If
                            Next

                        ElseIf srchIndex = 2 Then

                            For Each s As String In aMMIndex
                                If s.StartsWith(asSearchText(asSearchText.GetUpperBound(0))) Then

                                    If .Items.IndexOf(s) = -1 Then .Items.Add(s)

                                    With grh.MeasureString(s, .Font)
                                        If hWidth < .Width Then hWidth = .Width
                                    End With
                                End If

                            Next

                        End If


                        ' Panel1 is placed at the end of the typed text, just below it, as wide as
                        ' the widest entry plus 16 and 200 high. For example, Text1 at (10, 40)
                        ' whose text measures 80 by 15, with a widest entry of 120, gives bounds
                        ' (90, 55, 136, 200). With no matches, Panel1 keeps its earlier
                        ' visibility.
                        If .Items.Count > 0 Then

                            With grh.MeasureString(Text1.Text, Text1.Font)

                                Panel1.SetBounds(CInt(Text1.Left + .Width), _
                                                    CInt(Text1.Top + .Height), _
                                                    hWidth + 16, 200)
                            End With

                            Panel1.Visible = True

                        End If

                        ' The Graphics made by CreateGraphics holds a device context for Text1, so
                        ' it is released here.
                        grh.Dispose()

                    End With

                Else

                    ' Panel1 hides when bShowSearchWords is off or the last word has fewer than
                    ' three characters.
                    Panel1.Visible = False

                End If

                ' Released so the next handled key-up is processed again.
                changing = False

                End If

		Catch ex As Exception
			
		End Try
				
	End Sub
	''' <summary>
	''' Moves display and scope choices typed into the query onto the form's option buttons, editing
	''' eventSender's text in place. Tab 0 handles the localized "by book" and "by all" phrases. Tab
	''' 1 handles one marker character or the first run of digits, then the "by remedy" and "by
	''' book" phrases. Empty text returns at once.
	''' </summary>
	Private Sub Extractsettings(ByRef eventSender As TextBox)
		If eventSender.Text.Length = 0 Then Exit Sub
		
		If Me.TabStrip.SelectedIndex = 0 Then
			If ModLocal.GetLocalString("by book").Length > 0 Then 
				' IndexOf on lowered copies gives a case-insensitive test, and VB.Replace with
				' CompareMethod.Text removes every occurrence whatever its case. Only this first
				' phrase also has trailing spaces trimmed.
				If Not eventSender.Text.ToLower.IndexOf(ModLocal.GetLocalString("by book").ToLower) < 0 Then 
					eventSender.Text = VB.Replace(eventSender.Text, ModLocal.GetLocalString("by book"), "", , , VB.CompareMethod.Text).TrimEnd
					Me.RadDispRepBook.Checked = True
				End If
			End If
			
			If ModLocal.GetLocalString("by all").Length > 0 Then 
				If Not eventSender.Text.ToLower.IndexOf(ModLocal.GetLocalString("by all").ToLower) < 0 Then 
					eventSender.Text = VB.Replace(eventSender.Text, ModLocal.GetLocalString("by all"), "", , , VB.CompareMethod.Text)
					Me.RadDispRepAll.Checked = True
				End If
			End If
			
		ElseIf Me.TabStrip.SelectedIndex = 1 Then  'materia medica
			' Only one marker applies, checked in the order #, = then /. Each is replaced by
			' spaces and selects sentence, paragraph or section search; for example, "fear#night"
			' becomes "fear night" with RbSentence checked.
			If eventSender.Text.IndexOf("#") >= 0 Then 
				eventSender.Text = eventSender.Text.Replace("#", " ")
				Me.RbSentence.Checked = True
				
			ElseIf eventSender.Text.IndexOf("=") >= 0 Then 
				eventSender.Text = eventSender.Text.Replace("=", " ")
				Me.RbParagraph.Checked = True
			
			ElseIf eventSender.Text.IndexOf("/") >= 0 Then 
				eventSender.Text = eventSender.Text.Replace("/", " ")
				Me.RbSection.Checked = True
			Else
				' With no marker, the first unbroken run of digits is collected; for example,
				' "fear 12 night 3" gives "12", and the loop stops at the space after it.
				Dim i As Short
				Dim bStartedNum As Boolean = False
				Dim sFound As StringBuilder = New StringBuilder
				For i = 0 To eventSender.Text.Length - 1
					If eventSender.Text.Substring(i, 1) Like "[0-9]" Then
						bStartedNum = True
						sFound.Append(eventSender.Text.Substring(i, 1))
					Else
						If bStartedNum = True Then
							Exit For
						End If 
					End If
				Next i
				
				' When digits were found, the number goes to NumericUpDown1, Option4 is checked,
				' and every occurrence of that digit string becomes a space, so "fear 12 night
				' 120" also loses the "12" inside "120". A value outside NumericUpDown1's Minimum
				' and Maximum raises ArgumentOutOfRangeException, which is not caught here.
				If IsNumeric(sFound.ToString) Then
                    NumericUpDown1.Value = CInt(sFound.ToString)
                    Option4.Checked = True
                    eventSender.Text = eventSender.Text.Replace(sFound.ToString, " ")
                End If
			End If
			
			' These phrases are replaced by a space rather than removed, so the words on either
			' side stay apart; the loop at the end collapses any double spaces left behind.
			If ModLocal.GetLocalString("by remedy").Length > 0 Then 
				If Not eventSender.Text.ToLower.IndexOf(ModLocal.GetLocalString("by remedy").ToLower) < 0 Then 
					eventSender.Text = VB.Replace(eventSender.Text, ModLocal.GetLocalString("by remedy"), " ", , , VB.CompareMethod.Text)
					Me.RbDisplayRemedy.Checked = True
				End If
			End If
			
			If ModLocal.GetLocalString("by book").Length > 0 Then 
				If Not eventSender.Text.ToLower.IndexOf(ModLocal.GetLocalString("by book").ToLower) < 0 Then 
					eventSender.Text = VB.Replace(eventSender.Text, ModLocal.GetLocalString("by book"), " ", , , VB.CompareMethod.Text)
					Me.RbDisplayBook.Checked = True
				End If
			End If
				
			
		End If
		
		' Runs on every tab. Replace works left to right without overlap, so three spaces become
		' two on the first pass and one on the second, hence the loop. Single leading or trailing
		' spaces remain.
		While Not eventSender.Text.IndexOf("  ") < 0
			eventSender.Text = eventSender.Text.Replace("  ", " ")
		End While
	End Sub
	
	''' <summary>
	''' Empties strSearch at each interval. Setting Enabled to True leaves the timer running, so the
	''' string is cleared again on every later tick.
	''' </summary>
	Private Sub Tmrsearch_Tick(ByVal eventSender As System.Object, _
                             ByVal eventArgs As System.EventArgs) _
                             Handles Tmrsearch.Tick
		
		Me.strSearch = ""
		Me.Tmrsearch.Enabled = True
	End Sub
	
	''' <summary>
	''' Rebuilds pTree with one root chosen by nFamKing: 0 for families, 1 for kingdoms with class,
	''' sub class 1 and sub class 2 levels, 2 for miasm types and 3 for states. The roots are tagged
	''' with the strings Fam, King, Miasm and State, which the drag handlers test. Child nodes get
	''' numeric codes as tags, shifted into separate bands.
	''' </summary>
	Public Sub LoadTreeView(ByRef pTree As TreeView, _
                        ByRef nFamKing As Short)
		
		Dim MyDataView As DataView = Nothing
		Dim MyDataView1 As DataView = Nothing
		Dim MyDataView2 As DataView = Nothing
		
		Dim dataTableRem As DataTable = Nothing
		Dim dataTableClass As DataTable = Nothing
		Dim dataTableSub1 As DataTable = Nothing
		
		Try

            With pTree

                .Nodes.Clear()

                If nFamKing = 0 Then 'Families first

                    Dim tnParent As TreeNode

                    tnParent = .Nodes.Add(ModLocal.LocGetStr(ModLocal.ELocGuruStringID.Feature20_str))
                    tnParent.Tag = "Fam"

                    ' Fill opens OledbConnection1 if it is closed and returns it to that state
                    ' afterwards. The displayed order comes from the DataView sort on the
                    ' sFamilyText column.
                    OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Families ORDER BY [" & sFamilyText & "];", OledbConnection1)
                    dataTableRem = New DataTable
                    OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(dataTableRem)

                    ' Rows whose text is NONE or NOT ASSIGNED are hidden; every category below
                    ' uses the same filter form.
                    MyDataView = New DataView(dataTableRem, "[Family Text]<>'NONE' AND [Family Text]<>'NOT ASSIGNED'", _
                                              "[" & sFamilyText & "]", DataViewRowState.CurrentRows)

                    If MyDataView.Count > 0 Then
                        Dim n As Integer
                        Dim s As String

                        For n = 0 To MyDataView.Count - 1
                            ' A null display name produces a node with empty text rather than
                            ' skipping the row.
                            If Not (IsDBNull(MyDataView.Item(n)(sFamilyText))) Then
                                s = CStr(MyDataView.Item(n)(sFamilyText))
                            Else
                                s = ""
                            End If

                            Dim tnChild As TreeNode = tnParent.Nodes.Add(s)

                            ' Family nodes keep the raw Family Code as their tag, with no band
                            ' offset.
                            tnChild.Tag = MyDataView.Item(n)("Family Code")

                        Next


                    End If

                ElseIf nFamKing = 1 Then 'Kingdoms second

                    Dim tnParent As TreeNode
                    tnParent = .Nodes.Add(ModLocal.LocGetStr(ModLocal.ELocGuruStringID.Feature19_str))
                    tnParent.Tag = "King"

                    OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Classifications ORDER BY [" & sClassText & "];", OledbConnection1)
                    dataTableRem = New DataTable
                    OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(dataTableRem)

                    MyDataView = New DataView(dataTableRem, "[Class Text]<>'NONE' AND [Class Text]<>'NOT ASSIGNED'", _
                                              "[" & sClassText & "]", DataViewRowState.CurrentRows)

                    OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM [Sub Class 1] ORDER BY [" & sSubClass1Name & "];", OledbConnection1)
                    dataTableClass = New DataTable
                    OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(dataTableClass)

                    ' This view is sorted by [Class Ref] so that FindRows can return all sub
                    ' classes of one class, and the sub class 2 view is sorted by [Sub-Class 1
                    ' Ref] for the same reason. FindRows searches on the sort key, so changing
                    ' either sort breaks the nesting.
                    MyDataView1 = New DataView(dataTableClass, "[Sub Class 1 Name]<>'NONE' AND [Sub Class 1 Name]<>'NOT ASSIGNED'", _
                                               "[Class Ref]", DataViewRowState.CurrentRows)

                    OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM [Sub Class 2] ORDER BY [" & sSubClass2Name & "];", OledbConnection1)
                    dataTableSub1 = New DataTable
                    OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(dataTableSub1)

                    MyDataView2 = New DataView(dataTableSub1, "[Sub-Class 2 Name]<>'NONE' AND [Sub-Class 2 Name]<>'NOT ASSIGNED'", _
                                               "[Sub-Class 1 Ref]", DataViewRowState.CurrentRows)

                    If MyDataView.Count > 0 Then
                        Dim n As Integer
                        Dim s As String
                        Dim rowsClass() As DataRowView
                        Dim rowSubClass1() As DataRowView
                        Dim rowTemp As DataRowView
                        Dim rowSubTemp As DataRowView

                        For n = 0 To MyDataView.Count - 1
                            If Not (IsDBNull(MyDataView.Item(n)(sClassText))) Then
                                s = CStr(MyDataView.Item(n)(sClassText))
                            Else
                                s = ""
                            End If
                            Dim tnRootChild As TreeNode = tnParent.Nodes.Add(s)

                            ' Class tags are shifted by 5000, sub class 1 by 10000 and sub class 2
                            ' by 20000; for example, class code 12 is tagged 5012 and sub class 1
                            ' ref 12 is tagged 10012. The bands stay apart only while each code is
                            ' smaller than the gap to the next band, for example class codes below
                            ' 5000.
                            tnRootChild.Tag = MyDataView.Item(n)("Class Code") + 5000

                            ' FindRows gets the raw class code, not the shifted tag, because it
                            ' matches against [Class Ref].
                            rowsClass = MyDataView1.FindRows(MyDataView.Item(n)("Class Code"))

                            For Each rowTemp In rowsClass

                                If Not (IsDBNull(rowTemp(sSubClass1Name))) Then
                                    s = CStr(rowTemp(sSubClass1Name))
                                Else
                                    s = ""
                                End If
                                Dim tnSub1Child As TreeNode = tnRootChild.Nodes.Add(s)

                                tnSub1Child.Tag = rowTemp("Sub Class 1 Ref") + 10000

                                ' Again the unshifted ref is passed, because MyDataView2 is keyed
                                ' on [Sub-Class 1 Ref].
                                rowSubClass1 = MyDataView2.FindRows(rowTemp("Sub Class 1 Ref"))

                                For Each rowSubTemp In rowSubClass1

                                    If Not (IsDBNull(rowSubTemp(sSubClass2Name))) Then
                                        s = CStr(rowSubTemp(sSubClass2Name))
                                    Else
                                        s = ""
                                    End If
                                    Dim tnSub2Child As TreeNode = tnSub1Child.Nodes.Add(s)

                                    tnSub2Child.Tag = rowSubTemp("Sub-Class 2 Ref") + 20000

                                Next

                            Next

                        Next

                    End If

                ElseIf nFamKing = 2 Then 'Miasm third

                    Dim tnParent As TreeNode
                    tnParent = .Nodes.Add(ModLocal.LocGetStr(ModLocal.ELocGuruStringID.HardCode33_str))
                    tnParent.Tag = "Miasm"

                    OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM [Miasm Types];", OledbConnection1)
                    dataTableRem = New DataTable
                    OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(dataTableRem)

                    MyDataView = New DataView(dataTableRem, "[Type Text]<>'NONE' AND [Type Text]<>'NOT ASSIGNED'", _
                                              "[" & sMiasmTypeText & "]", DataViewRowState.CurrentRows)

                    If MyDataView.Count > 0 Then
                        Dim s As String
                        Dim n As Integer
                        For n = 0 To MyDataView.Count - 1
                            If Not (IsDBNull(MyDataView.Item(n)(sMiasmTypeText))) Then
                                s = CStr(MyDataView.Item(n)(sMiasmTypeText))
                            Else
                                s = ""
                            End If
                            Dim tnChild As TreeNode = tnParent.Nodes.Add(s)
                            ' Miasm type codes are shifted into the 50000 band.
                            tnChild.Tag = MyDataView.Item(n)("Type Code") + 50000
                        Next

                    End If

                ElseIf nFamKing = 3 Then 'Period fourth

                    Dim tnParent As TreeNode
                    tnParent = .Nodes.Add(ModLocal.LocGetStr(ModLocal.ELocGuruStringID.Feature24_str))
                    tnParent.Tag = "State"

                    OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM States;", OledbConnection1)
                    dataTableRem = New DataTable
                    OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(dataTableRem)

                    MyDataView = New DataView(dataTableRem, "[StateTypeText]<>'NONE' AND [StateTypeText]<>'NOT ASSIGNED'", _
                                              "[" & sStateTypeText & "]", DataViewRowState.CurrentRows)

                    If MyDataView.Count > 0 Then
                        Dim s As String
                        Dim n As Integer
                        For n = 0 To MyDataView.Count - 1
                            If Not (IsDBNull(MyDataView.Item(n)(sStateTypeText))) Then
                                s = CStr(MyDataView.Item(n)(sStateTypeText))
                            Else
                                s = ""
                            End If
                            Dim tnChild As TreeNode = tnParent.Nodes.Add(s)
                            ' State type codes are shifted into the 100000 band.
                            tnChild.Tag = MyDataView.Item(n)("statetype") + 100000

                        Next
                    End If

                End If

                ' A root exists only when nFamKing is 0 to 3. For any other value the tree is
                ' empty, Nodes(0) throws, and the Catch shows the message.
                .SelectedNode = .Nodes(0)
            End With


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Load Treeview")
            Exit Sub
        Finally
            ' Finally also runs after the Exit Sub in the Catch. It disposes the shared
            ' OledbCommand1 and OledbDataAdapter1 fields too, so each load creates fresh ones.
            If Not (IsNothing(MyDataView)) Then MyDataView.Dispose()
            If Not (IsNothing(dataTableRem)) Then dataTableRem.Dispose()
            If Not (IsNothing(MyDataView1)) Then MyDataView1.Dispose()
            If Not (IsNothing(dataTableClass)) Then dataTableClass.Dispose()
            If Not (IsNothing(MyDataView2)) Then MyDataView2.Dispose()
            If Not (IsNothing(dataTableSub1)) Then dataTableSub1.Dispose()
            If Not (IsNothing(OledbDataAdapter1)) Then OledbDataAdapter1.Dispose()
            If Not (IsNothing(OledbCommand1)) Then OledbCommand1.Dispose()
        End Try
        
	End Sub
	
	''' <summary>
	''' Label2 and Text2 are always disabled whatever bBool is, and ChkChapter can be enabled only
	''' when bFull is set.
	''' </summary>
	Public Sub ActivateControl(ByVal bBool As Boolean)
		
		Me.FraDisplay.Enabled = bBool
        Me.FraUse.Enabled = bBool
		Me.FraMMUse.Enabled = bBool
		Me.FraStemm.Enabled = bBool
		Me.FraFilter.Enabled = bBool
		Me.TreRem.Enabled = bBool
		Me.LstSelect.Enabled = bBool
		Me.CmdEdit.Enabled = bBool
		Me.Label1.Enabled = bBool
        Me.Label2.Enabled = False
		Me.Text1.Enabled = bBool
		Me.Text2.Enabled = False
		Me.OptStemming.Enabled = bBool
		Me.OptWhole.Enabled = bBool
        If bFull Then
            Me.ChkChapter.Enabled = bBool
        Else
            Me.ChkChapter.Enabled = False
        End If
        Me.ChkSynonym.Enabled = bBool
        Me.ChkKingdoms.Enabled = bBool
        Me.ChkFamilies.Enabled = bBool
        Me.ChkRem.Enabled = bBool
        Me.Option21.Enabled = bBool
        Me.Option22.Enabled = bBool
    End Sub
	
	Private Sub TxtRemedy_TextChanged(ByVal eventSender As System.Object, _
                                    ByVal eventArgs As System.EventArgs) _
                                    Handles TxtRemedy.TextChanged
		
		Dim index As Integer
		
		' FindFirstNode gives an index into TvRemedy's top-level nodes, or -1. On a hit the tree
		' scrolls so that node is shown first; on -1 the view stays where it was.
		index = modSearch.FindFirstNode(Me.TvRemedy, Me.TxtRemedy.Text)
		If index <> -1 Then 
			modMain.SetTopNode(Me.TvRemedy.Nodes.Item(index))
		End If
		
	End Sub
	
	''' <summary>
	''' Refills LstMMSearch with Materia Medica books, after an unselected localized first entry. A
	''' book is added and selected only when SearchRtbMM accepts its row, its name is not in
	''' asMMSrchExcl, and NulltoBlank of its matmedfileprefix has a length above zero. With no
	''' Materia Medica rows, the list keeps its earlier items. Errors are not caught here and reach
	''' the caller.
	''' </summary>
	Public Sub FillListBox()

		Dim iCounter As Integer
		Dim j As Integer
		Dim k As Integer
		Dim goo As Boolean
		
        OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Books;", OledbConnection1)
        Dim dataTable As System.Data.DataTable = New System.Data.DataTable
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dataTable)

        Dim MyDataView As System.Data.DataView = New DataView(dataTable)

        '6/30/09 changed to = to make not show Manual'
        MyDataView.RowFilter = "[Book Type]='Materia Medica'"

        If MyDataView.Count > 0 Then

            iCounter = 1

            With Me.LstMMSearch
                .Items.Clear()

                .Items.Add(ModLocal.LocGetStr(ModLocal.ELocGuruStringID.Hardcode80_str))

                '8/26/09 read parameters flip  modified to add to select all if bMMOrder from the INI
                If bMMOrder Or asMMBook.Count = 0 Then
                    ' With bMMOrder set or asMMBook empty, books appear in Book Screen Display
                    ' Order. Otherwise they follow the order of asMMSrchBook.
                    MyDataView.Sort = "Book Screen Display Order"
                    k = MyDataView.Count + g_asBook.Count
                    For iCounter = 0 To MyDataView.Count - 1
                        If SearchRtbMM(MyDataView.Item(iCounter)) = True Then
                            goo = CBool(asMMSrchExcl.IndexOf(MyDataView.Item(iCounter)("Book Name")) > -1)
                            If goo = False And Len(NulltoBlank(MyDataView.Item(iCounter)("matmedfileprefix"))) > 0 Then
                                j = .Items.Add(MyDataView.Item(iCounter)("Book Name"))
                                .SetSelected(j, True)
                            End If
                        End If
                    Next iCounter
                Else 'this code runs an indexed search
                    Dim book As DataRowView
                    Dim books() As DataRowView
                    k = MyDataView.Count + g_asBook.Count
                    ' Sorting by Book Name lets FindRows find each entry of asMMSrchBook. A name
                    ' with no row is skipped, and a name that matches several rows adds each of
                    ' them.
                    MyDataView.Sort = "Book Name"
                    For iCounter = 0 To asMMSrchBook.Count - 1

                        books = MyDataView.FindRows(asMMSrchBook(iCounter))
                        If books.GetLength(0) > 0 Then
                            For Each book In books
                                If SearchRtbMM(book) = True Then
                                    goo = CBool(asMMSrchExcl.IndexOf(asMMSrchBook(iCounter)) > -1)

                                    If goo = False And Len(NulltoBlank(book("matmedfileprefix"))) > 0 Then
                                        j = .Items.Add(book("Book Name"))
                                        .SetSelected(j, True)
                                    End If
                                End If
                            Next
                        End If

                    Next iCounter
                End If

			End With

		End If
        
        If Not (IsNothing(dataTable)) Then dataTable.Dispose()
        If Not (IsNothing(MyDataView)) Then MyDataView.Dispose()
        If (Not IsNothing(OledbDataAdapter1)) Then OledbDataAdapter1.Dispose()
        If Not (IsNothing(OledbCommand1)) Then OledbCommand1.Dispose()

	End Sub
	
	
	''' <summary>
	''' Copies the node selected in TreKing into TvKingdoms' top-level list. The loop runs from the
	''' last node down so that RemoveAt does not shift nodes still to be visited. A node with the
	''' same text ends the method before the add. A node with the same tag but other text is removed
	''' and then replaced. Only a numeric tag is copied to the new node.
	''' </summary>
	Private Sub TreKing_DragDrop(ByVal sender As System.Object, _
                               ByVal e As System.Windows.Forms.DragEventArgs) _
                               Handles TreKing.DragDrop
        
		Dim tnChild As TreeNode
		Dim i As Integer
		
        With Me.TvKingdoms
            ' Root nodes tagged Fam or King are not copied.
            If Me.TreKing.SelectedNode.Tag = "Fam" Or Me.TreKing.SelectedNode.Tag = "King" Then Exit Sub

            .Enabled = True
            For i = .GetNodeCount(False) - 1 To 0 Step -1
                If CStr(Me.TvKingdoms.Nodes(i).Text) = CStr(Me.TreKing.SelectedNode.Text) Then Exit Sub
                If Me.TvKingdoms.Nodes(i).Tag = Me.TreKing.SelectedNode.Tag Then
                    .Nodes.RemoveAt(i)
                End If
            Next

            tnChild = .Nodes.Add(CStr(Me.TreKing.SelectedNode.Text))
            If IsNumeric(Me.TreKing.SelectedNode.Tag) Then tnChild.Tag = Me.TreKing.SelectedNode.Tag

        End With

	End Sub
	
	Private Sub TreRem_DragDrop(ByVal sender As System.Object, _
                              ByVal e As System.Windows.Forms.DragEventArgs) _
                              Handles TreRem.DragDrop

        ' LstSelect's node is removed only when LblDrag's parent text matches LstSelect.Text.
        ' Both branches end the drag with DragDropEffects.None.
        If Me.LblDrag.Parent.Text = Me.LstSelect.Text Then
            Me.LstSelect.Nodes.Remove(Me.LstSelect.SelectedNode)
            Me.LblDrag.DoDragDrop(Nothing, DragDropEffects.None)
        Else
            Me.LblDrag.DoDragDrop(Nothing, DragDropEffects.None)
        End If

    End Sub
	
    ''' <summary>
    ''' Does the same copy as TreKing_DragDrop, from TreRx into TvRxSelect, but on DragOver, which
    ''' fires repeatedly while the pointer moves. After the first add, the same-text check ends each
    ''' later call, so the node is added only once.
    ''' </summary>
    Private Sub TreRx_DragOver(ByVal sender As System.Object, _
                          ByVal e As System.Windows.Forms.DragEventArgs) _
                          Handles TreRx.DragOver

        Dim tnChild As TreeNode
        Dim i As Integer

        With Me.TvRxSelect
            If Me.TreRx.SelectedNode.Tag = "Fam" Or Me.TreRx.SelectedNode.Tag = "King" Then Exit Sub

            .Enabled = True
            For i = .GetNodeCount(False) - 1 To 0 Step -1
                If CStr(Me.TvRxSelect.Nodes(i).Text) = CStr(Me.TreRx.SelectedNode.Text) Then Exit Sub
                If Me.TvRxSelect.Nodes(i).Tag = Me.TreRx.SelectedNode.Tag Then
                    .Nodes.RemoveAt(i)
                End If
            Next

            tnChild = .Nodes.Add(CStr(Me.TreRx.SelectedNode.Text))
            If IsNumeric(Me.TreRx.SelectedNode.Tag) Then tnChild.Tag = Me.TreRx.SelectedNode.Tag

        End With
        
    End Sub

End Class
