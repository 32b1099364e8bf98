' Drives a small search window that finds entries in the main window's hierarchy as the user types
' into five level boxes, Text0 to Text4, each tagged with its level number. In normal mode each
' change is passed to TextFind. In compressed-rubric mode the form reads the explorer panel's
' DrillDown state, part-searches that level's node list, and highlights and scrolls to the match
' itself. A chapter combo, rebuilt on activation from the tree's selected chapter and mirrored by
' the sorted colChapter list, lets the user jump to another chapter, which reselects the tree node
' and reruns the search. Closing only hides the form, and its options, position and size are kept
' in shared globals and the settings file.
Option Strict Off
Option Explicit On
Friend Class FrmStrSrch
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Index (0 to 4) of the level box in use: set from a box's Tag on typing, moved by Enter,
	''' reset to 0 from the combo and set to 4 when the form opens for chapter search.
	''' </summary>
	Dim seltab As Short
	''' <summary>
	''' Key code set by the caller before the form is shown; 121, the F10 key code, makes activation
	''' open on the chapter combo instead of the first box.
	''' </summary>
	Friend nKey As Short
	''' <summary>
	''' RemedyList entries (ID and name) for every child of the current chapter, sorted with
	''' RLSorterAlpha so CboChapter_Leave can binary search it by name.
	''' </summary>
	Private colChapter As New ArrayList
	''' <summary>
	''' When True the next activation skips the combo rebuild and focus handling; the Activated
	''' handler resets it to False in its Finally block, so it holds for one activation only.
	''' </summary>
	Private bReDisplay As Boolean
	
    ''' <summary>
    ''' If nothing is selected yet, picks the item whose text exactly matches what was typed, then
    ''' highlights only what the combo shows beyond the typed characters so the typing is not
    ''' overwritten.
    ''' </summary>
    Private Sub CboChapter_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CboChapter.TextChanged
        Dim sText As String
        sText = CboChapter.Text
        If CboChapter.SelectedIndex = -1 Then CboChapter.SelectedIndex = CboChapter.FindStringExact(sText)
        CboChapter.SelectionStart = Len(sText)
        CboChapter.SelectionLength = Len(CboChapter.Text) - Len(sText)
    End Sub

    Private Sub CboChapter_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles CboChapter.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        ' Enter (key code 10 is also accepted) empties every enabled box, puts the caret in the
        ' first usable box and resets seltab to the first level.
        If KeyCode = System.Windows.Forms.Keys.Enter Or KeyCode = 10 Then
            CmdClear_Click(CmdClear, New EventArgs())
            If Text0.Visible And Text0.Enabled Then
                Text0.Focus()
            ElseIf Text1.Visible And Text1.Enabled Then
                Text1.Focus()
            End If
            seltab = 0
        End If
    End Sub

    Private Sub CboChapter_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CboChapter.Leave
        Dim ndxChapter As Integer
        Dim ClickedNode As System.Windows.Forms.TreeNode
        Dim nChapt As Integer
        Dim sText As String = CboChapter.Text
        ' Typed text is resolved to an item before validating, so an exact typed name counts as a
        ' selection even if it was never picked from the list.
        If CboChapter.SelectedIndex = -1 Then CboChapter.SelectedIndex = CboChapter.FindStringExact(sText)
        'Can you find the chapter ?
        If CboChapter.SelectedIndex = -1 Then
            MsgBox(sText & " not found")
            CboChapter.Focus()
        Else
            Dim rlFind As ClsCompare.RLFinderAlpha = New ClsCompare.RLFinderAlpha
            ' The binary search is valid only because colChapter was sorted with RLSorterAlpha in
            ' the Activated handler; a negative result leaves the tree untouched.
            ndxChapter = colChapter.BinarySearch(sText, rlFind)
            ' Tree navigation is skipped when the chosen entry is already the loaded chapter held
            ' in nLoadedChapter.
            If ndxChapter > -1 AndAlso nLoadedChapter <> CType(colChapter.Item(ndxChapter), RemedyList).ID Then
                ' A remedy node has a ChapterCode above -1, so the selection is first lifted to
                ' its parent chapter before its children are walked.
                With fDRAVIRIO.TreeView1
                    'If you are selecting a chapter you need to find the parent node
                    If CType(.SelectedNode.Tag, RepData).ChapterCode > -1 Then .SelectedNode = .SelectedNode.Parent
                    'Does the chapter have children ?
                    If .SelectedNode.GetNodeCount(False) > 0 Then
                        'Get the first remedy in the chapter
                        ClickedNode = .SelectedNode.FirstNode
                        ' Siblings are walked from the first child, comparing each ChapterCode
                        ' with the chosen ID; the walk also ends at a node whose ChapterCode is
                        ' -1.
                        nChapt = CType(ClickedNode.Tag, RepData).ChapterCode
                        Do Until nChapt = -1
                            'if the remedy is the one you are looking for update the hierarchy and Post game panels
                            If nChapt = CType(colChapter.Item(ndxChapter), RemedyList).ID Then
                                .SelectedNode = ClickedNode
                                ' AfterSelect is called directly with an Expand action so the main
                                ' window updates for the new node; this form is then reactivated
                                ' and the search rerun with Text0 as sender, which sets seltab to
                                ' Text0's tag.
                                fDRAVIRIO.TreeView1_AfterSelect(fDRAVIRIO.TreeView1, New TreeViewEventArgs(ClickedNode, TreeViewAction.Expand))
                                Me.Activate()
                                'Now carry out search
                                Text1_TextChanged(Text0, New EventArgs())
                                Exit Do
                            End If
                            'try again
                            ClickedNode = ClickedNode.NextNode
                            nChapt = CType(ClickedNode.Tag, RepData).ChapterCode
                        Loop
                    End If
                    ' Focus returns to the combo first; the box selection below then moves it on
                    ' when a box is usable.
                    CboChapter.Focus()
                End With
            End If
            If Text0.Visible And Text0.Enabled Then
                Text0.Select()
            ElseIf Text1.Visible And Text1.Enabled Then
                Text1.Select()
            End If
        End If
    End Sub

    Private Sub CmdClear_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CmdClear.Click
        ' Only enabled boxes are cleared, and a box whose text actually changes raises its
        ' TextChanged handler, so clearing reruns the search.
        If Text0.Enabled Then Text0.Text = ""
        If Text1.Enabled Then Text1.Text = ""
        If Text2.Enabled Then Text2.Text = ""
        If Text3.Enabled Then Text3.Text = ""
        If Text4.Enabled Then Text4.Text = ""
        If Text0.Visible And Text0.Enabled Then
            Text0.Select()
        ElseIf Text1.Visible And Text1.Enabled Then
            Text1.Select()
        End If
    End Sub

    Private Sub CmdKey_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CmdKey1.Click, CmdKey0.Click
        ' The button's Tag is its index, added to intFirst as the starting slot; the loop finds
        ' the first slot whose FsText value is empty and searches on the slot before it, e.g.
        ' slots 0 and 1 filled and 2 empty gives TextFind on level 1; if all five have text no
        ' search runs.
        Dim Index As Short = eventSender.tag
        Dim keystroke As Short
        For keystroke = 0 To 4
            If Len(FsText(Me, keystroke)) = 0 Then
                TextFind(keystroke - 1, (intFirst + Index), Index, Me, Me.OptPositional.Checked, Me.CheckBox1.Checked)
                Exit For
            End If
        Next keystroke
        '   Sets searchposition value back to first slot - search by bulk jump
        nSearch = (intFirst) 'first position
    End Sub

	
    Private Sub FrmStrSrch_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Activated
        Try
            ' A minimized window is restored before being brought forward so reactivation from the
            ' main window shows it.
            If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
            Me.BringToFront()
            If bReDisplay = False Then
                Dim sChaptCheck As String
                Dim ChapterNode As System.Windows.Forms.TreeNode
                Dim ClickedNode As System.Windows.Forms.TreeNode
                Dim nChapt As Integer
                Dim sChapt As String
                With fDRAVIRIO.TreeView1
                    sChaptCheck = .SelectedNode.Text
                    ' The combo is rebuilt only when it has no selection or its selection differs
                    ' from the tree's selected node text.
                    If CboChapter.SelectedIndex = -1 Or CboChapter.SelectedIndex <> CboChapter.FindStringExact(sChaptCheck) Then
                        ' repopulate chapter combo
                        CboChapter.Items.Clear()
                        ' The combo items and colChapter are cleared together and then filled with
                        ' the same entries in the same order.
                        colChapter.Clear()

                        ' A ChapterCode above -1 marks a remedy node, so its parent's children
                        ' fill the list; otherwise the selected chapter's own children do.
                        If CType(.SelectedNode.Tag, RepData).ChapterCode > -1 Then
                            'Selected node is a remedy
                            ChapterNode = .SelectedNode.Parent
                            'Does the chapter have children ?
                            If ChapterNode.GetNodeCount(False) > 0 Then
                                'get every remedy in the chapter
                                For Each ClickedNode In ChapterNode.Nodes
                                    nChapt = CType(ClickedNode.Tag, RepData).ChapterCode
                                    sChapt = ClickedNode.Text

                                    'set up a remedylist item capable of being
                                    ' stored in an arraylist
                                    Try
                                        Dim rlTmp As RemedyList
                                        rlTmp.ID = nChapt
                                        rlTmp.sRem = sChapt

                                        colChapter.Add(rlTmp)
                                        CboChapter.Items.Add(sChapt)
                                    Catch ex As Exception
                                        'already in the list so exit
                                    End Try
                                    'Sort the arraylist - case sensitive
                                Next
                            End If
                        Else
                            'Selected node is a chapter
                            If .SelectedNode.GetNodeCount(False) > 0 Then
                                'get every remedy in the chapter
                                For Each ClickedNode In .SelectedNode.Nodes
                                    nChapt = CType(ClickedNode.Tag, RepData).ChapterCode
                                    sChapt = ClickedNode.Text

                                    'set up a remedylist item capable of being
                                    ' stored in an arraylist
                                    Try
                                        Dim rlTmp As RemedyList
                                        rlTmp.ID = nChapt
                                        rlTmp.sRem = sChapt

                                        colChapter.Add(rlTmp)
                                        CboChapter.Items.Add(sChapt)
                                    Catch ex As Exception
                                        'already in the list so exit
                                    End Try
                                    'Sort the arraylist - case sensitive
                                Next
                            End If
                        End If
                        ' Sorting afterwards readies colChapter for the binary search in
                        ' CboChapter_Leave; the combo keeps its own item order.
                        colChapter.Sort(New ClsCompare.RLSorterAlpha())

                        ''-- CBO sorted alphabtically - as set
                        ''   BUT selected index not changed to top - need to trigger change to display properly
                        ''   Change binary search to custom search to handle non-sorted lists
                    End If
                    ' Selects the tree node's name in the combo, or clears the selection (-1) when
                    ' that name is not an item.
                    CboChapter.SelectedIndex = CboChapter.FindStringExact(sChaptCheck)
                End With
                ' With nKey 121 the boxes are cleared and the caret goes to the chapter combo,
                ' with seltab set to 4.
                If nKey = 121 Then   ' F10 - Chapter Search
                    CmdClear_Click(CmdClear, New EventArgs())
                    CboChapter.Focus()
                    seltab = 4
                ElseIf Text0.Visible And Text0.Enabled Then
                    Text0.Select()
                ElseIf Text1.Visible And Text1.Enabled Then
                    Text1.Focus()
                End If
                ' The combo is only shown when the main window's nTabCtlIndex is 1.
                CboChapter.Visible = (nTabCtlIndex = 1)
            End If
        Catch
        Finally
            ' Any error during the rebuild is swallowed, and the flag is cleared whether or not
            ' the rebuild succeeded.
            bReDisplay = False
        End Try
    End Sub

    Private Sub FrmStrSrch_Deactivate(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Deactivate
        'Check this won't fall offdesktop
        CheckLocation()
        ptStrSrchPosn.X = Me.Left
        ptStrSrchPosn.Y = Me.Top
        ptStrSrchSize = Me.Size
    End Sub

    Private Sub FrmStrSrch_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles MyBase.KeyDown
        Dim nResult As Double
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        ElseIf KeyCode = System.Windows.Forms.Keys.F1 Then
            ' F1 opens the help file in the HTML Help viewer, quoting the path so spaces in it
            ' survive.
            nResult = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
            KeyCode = 0
        ElseIf KeyCode = System.Windows.Forms.Keys.F10 Then
            ' F10 clears the boxes and moves to the chapter combo, like opening with nKey 121 but
            ' without changing seltab.
            CmdClear_Click(CmdClear, New EventArgs())
            CboChapter.Focus()
        End If
    End Sub

    Private Sub FrmStrSrch_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        'Self Reference Settings
        Call SetLocalText(Me)

        'Initial Settings for Positional Searching
        OptPositional.Checked = bPosnSearch
        CheckBox1.Checked = bStrSrchNoRem

        Text0.TabIndex = 0

        'scale form from design sizes
        If ptStrSrchSize.Height <> CmdKey0.Top + CmdKey0.Height + 40 Then ptStrSrchSize.Height = CmdKey0.Top + CmdKey0.Height + 40
        ' Both dimensions are forced to values taken from the design, so any saved size is
        ' replaced: height becomes CmdKey0's bottom plus 40 (Top 200 and Height 25 give 265) and
        ' width becomes FraJump's width plus 13.
        If ptStrSrchSize.Width <> FraJump.Width + 13 Then ptStrSrchSize.Width = FraJump.Width + 13

        'scale form
        SetBounds(ptStrSrchPosn.X, ptStrSrchPosn.Y, ptStrSrchSize.Width, ptStrSrchSize.Height)

    End Sub

    ''' <summary>
    ''' Same clamp-and-record as Deactivate, so the stored geometry also follows a loss of focus.
    ''' </summary>
    Private Sub FrmStrSrch_LostFocus(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.LostFocus
        'Check this won't fall offdesktop
        CheckLocation()
        ptStrSrchPosn.X = Me.Left
        ptStrSrchPosn.Y = Me.Top
        ptStrSrchSize = Me.Size
    End Sub

    Private Sub FrmStrSrch_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling and hiding keeps the form instance and its contents for the next showing;
        ' options and geometry are then written to the settings file.
        e.Cancel = True
        sender.visible = False
        bPosnSearch = OptPositional.Checked
        WriteSettingsFile("Settings", "Positional search", bPosnSearch.ToString)
        bStrSrchNoRem = CheckBox1.Checked
        WriteSettingsFile("Settings", "Ignore No Remedies", bStrSrchNoRem.ToString)
        'Check this won't fall offdesktop
        CheckLocation()
        ptStrSrchPosn.X = Me.Left
        ptStrSrchPosn.Y = Me.Top
        ptStrSrchSize = Me.Size
        WriteSettingsFile("Settings", "Structured search.X", ptStrSrchPosn.X.ToString)
        WriteSettingsFile("Settings", "Structured search.Y", ptStrSrchPosn.Y.ToString)
        WriteSettingsFile("Settings", "Structured search.W", ptStrSrchSize.Width.ToString)
        WriteSettingsFile("Settings", "Structured search.H", ptStrSrchSize.Height.ToString)

    End Sub

    Private Sub Text_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Text1.GotFocus, Text0.GotFocus, Text2.GotFocus, Text3.GotFocus, Text4.GotFocus
        'When you change the text box you enter make sure drilldown
        'is set to the correct level.
        If booCompressRubric Then
            ' Each box's Tag is its hierarchy level; the explorer panel is stepped one level at a
            ' time with simulated Right or Left keys until it matches, never past 4 or below 0,
            ' e.g. panel at level 1 and focus entering Text3 gives two Right presses.
            Dim nNode As Short = sender.tag
            Dim DrillData As New DrillDown
            Dim HierArrayList As New ArrayList
            Dim NewNode As Integer

            ' With no DrillDown stored on the panel, a freshly initialised one is used as the
            ' starting level.
            If IsNothing(fDRAVIRIO.PnlExpNode.Tag) Then
                DrillData.Initialize()
            Else
                DrillData = CType(fDRAVIRIO.PnlExpNode.Tag, DrillDown)
            End If
            NewNode = DrillData.nNode
            Do While NewNode < nNode
                NewNode += 1
                fDRAVIRIO.PnlExplorer_KeyDownEvent(fDRAVIRIO.PnlExplorer, New KeyEventArgs(Keys.Right))
                If NewNode >= 4 Then Exit Do
            Loop
            Do While NewNode > nNode
                NewNode -= 1
                fDRAVIRIO.PnlExplorer_KeyDownEvent(fDRAVIRIO.PnlExplorer, New KeyEventArgs(Keys.Left))
                If NewNode <= 0 Then Exit Do
            Loop
        End If
    End Sub


    Private Sub Text1_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Text1.TextChanged, Text0.TextChanged, Text2.TextChanged, Text3.TextChanged, Text4.TextChanged
        '   Name:           Text1_Change () Change event is set off each keypress for any boxes a-f
        '   Inputs:         seltab - current panel tyle being searched
        '   Purpose:        select first item that matches apart search string
        '   Calls:          TextFind(start location,slot location,searchpanelstyle
        'Last amended  08/10/00
        Dim sText As String
        Dim nNode As Short = eventSender.tag
        seltab = nNode

        If booCompressRubric = False Then
            ' In normal mode the search is handed to TextFind at the box's level, starting at slot
            ' 0.
            TextFind(nNode, 0, 1, Me, Me.OptPositional.Checked, Me.CheckBox1.Checked)
        Else
            Dim nFound As Integer
            Dim DrillData As New DrillDown
            Dim HierArrayList As New ArrayList
            sText = ""

            'Clear any highlighting

            UnhighlightAll()

            If IsNothing(fDRAVIRIO.PnlExpNode.Tag) Then
                DrillData.Initialize()
            Else
                DrillData = CType(fDRAVIRIO.PnlExpNode.Tag, DrillDown)
            End If

            'Get hierarchy storage ready for searching 
            HierArrayList = fDRAVIRIO.GetHierNodeArrayList(DrillData)

            'check we have something to do !
            Select Case DrillData.nNode
                ' The text comes from the box matching the panel's current drill level, not from
                ' the sender, so typing in a box at another level searches that level's box.
                Case 0
                    sText = Text0.Text
                Case 1
                    sText = Text1.Text
                Case 2
                    sText = Text2.Text
                Case 3
                    sText = Text3.Text
                Case 4
                    sText = Text4.Text
            End Select

            ' The level's node list is part-searched from index 0; a hit marks its first symptom
            ' (nStart) for highlighting and scrolls the hierarchy to it.
            nFound = fDRAVIRIO.ALPartSearch(HierArrayList, sText, 0)
            If nFound > -1 Then
                recSymptom(CType(HierArrayList.Item(nFound), HierData).nStart).bHighlight = True
                If HierArrayList.Count >= nFound Then
                    fDRAVIRIO.VScrollBar2.Maximum = HierArrayList.Count
                    'Note in  vb6 a touch on the arrow changes the value by the
                    'amount of Large Change, I don't, I set large change to 1
                    If fDRAVIRIO.VScrollBar2.Maximum < fDRAVIRIO.nHierarachcount Then
                        ' LargeChange is 1 when the list is shorter than nHierarachcount,
                        ' otherwise one page of nHierarachcount rows.
                        fDRAVIRIO.VScrollBar2.LargeChange = 1
                    Else
                        fDRAVIRIO.VScrollBar2.LargeChange = fDRAVIRIO.nHierarachcount
                    End If
                    If nFound <= fDRAVIRIO.VScrollBar2.Maximum Then fDRAVIRIO.VScrollBar2.Value = nFound
                    ' The scroll value and top marker are stored per level in the main form's
                    ' arrays.
                    fDRAVIRIO.nHierScroll(DrillData.nNode) = fDRAVIRIO.VScrollBar2.Value
                    fDRAVIRIO.nHScrValue(DrillData.nNode) = DrillData.nTopMkr
                End If
            Else
                Do
                    ' With no match the last character is dropped and the search retried until
                    ' something matches or the text runs out, so the nearest prefix is shown; e.g.
                    ' "heada" with no match tries "head" and highlights that hit.
                    sText = sText.Substring(0, sText.Length - 1)
                    If sText.Length = 0 Then Exit Do
                    nFound = fDRAVIRIO.ALPartSearch(HierArrayList, sText, 0)
                    If nFound > -1 Then
                        ' Here the highlight is set only when nStart lies within recSymptom.
                        If CType(HierArrayList.Item(nFound), HierData).nStart < recSymptom.GetLength(0) Then recSymptom(CType(HierArrayList.Item(nFound), HierData).nStart).bHighlight = True
                        If HierArrayList.Count >= nFound Then
                            fDRAVIRIO.VScrollBar2.Maximum = HierArrayList.Count
                            If fDRAVIRIO.VScrollBar2.Maximum < fDRAVIRIO.nHierarachcount Then
                                fDRAVIRIO.VScrollBar2.LargeChange = 1
                            Else
                                fDRAVIRIO.VScrollBar2.LargeChange = fDRAVIRIO.nHierarachcount
                            End If
                            'Note in  vb6 a touch on the arrow changes the value by the
                            'amount of Large Change, I don't, I set large change to 1
                            If nFound <= fDRAVIRIO.VScrollBar2.Maximum Then fDRAVIRIO.VScrollBar2.Value = nFound
                            fDRAVIRIO.nHierScroll(DrillData.nNode) = fDRAVIRIO.VScrollBar2.Value
                            fDRAVIRIO.nHScrValue(DrillData.nNode) = DrillData.nTopMkr
                        End If
                    End If
                Loop While nFound = -1
            End If
        End If
        ' Each change resets the search position to the first slot.
        nSearch = intFirst 'first position
    End Sub
	
    Private Sub Text1_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles Text1.KeyDown, Text0.KeyDown, Text2.KeyDown, Text3.KeyDown, Text4.KeyDown
        'SWITCH AROUND TEXT BOXES
        '   Name:           Text1_Keypress (Index) Keypress on boxselect=doesn't allow
        '                   return char - changes clearsearchflag - switches boxes on enter key
        '                   press
        '   Inputs:         seltab - current panel style being searched
        '   Outputs:        bkeycheck - key value
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData's high word holds the modifier flags for Shift, Control and Alt, so any modifier
        ' gives a non-zero value and Enter then moves back one box instead of forward.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim nNode As Short = eventSender.tag

        If KeyCode = 10 Or KeyCode = System.Windows.Forms.Keys.Enter Then
            KeyCode = 0
            If Shift = 0 Then
                seltab = nNode
                ' Movement stops at box 4 going forward and at box 0 going back.
                If seltab < 4 Then seltab += 1
            Else
                seltab = nNode
                If seltab > 0 Then seltab -= 1
            End If
            Select Case seltab
                Case 0
                    Text0.Select()
                Case 1
                    Text1.Select()
                Case 2
                    Text2.Select()
                Case 3
                    Text3.Select()
                Case 4
                    Text4.Select()
            End Select
        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Escape raises Closing, which hides the form rather than disposing it.
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The form is moved back inside DeskTopRct: left and top edges are pulled in first, then a
    ''' form overhanging the right or bottom is shifted back by its width or height; e.g. desktop
    ''' right 1024, Left 900 and Width 300 give Left 724. A form larger than the desktop ends up
    ''' aligned to the right or bottom edge.
    ''' </summary>
    Public Sub CheckLocation()
        If Me.Left < DeskTopRct.Left Then
            Me.Left = DeskTopRct.Left
        End If
        If Me.Right > DeskTopRct.Right Then
            Me.Left = DeskTopRct.Right - Me.Width
        End If
        If Me.Top < DeskTopRct.Top Then
            Me.Top = DeskTopRct.Top
        End If
        If Me.Bottom > DeskTopRct.Bottom Then
            Me.Top = DeskTopRct.Bottom - Me.Height
        End If
    End Sub
End Class
