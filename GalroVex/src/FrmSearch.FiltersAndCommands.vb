' Event handlers for the search form that keep its filter checkboxes, selection trees and shared
' search flags in step, and that start searches. The checkbox handlers copy options into shared
' flags. Within each group only one box can be checked, and each change fills or clears a
' selection tree, either through LoadTreeView or, for remedies, from a query on the Remedies
' table. When Find is chosen, the command handler reads those trees and flags, runs the search
' routine for the selected TabStrip page, and passes the display to fDRAVIRIO. Setting one
' checkbox's state raises another box's handler, so the handlers nest, and the order of their
' statements decides the final layout.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports System.IO
Partial Friend Class FrmSearch
    Inherits System.Windows.Forms.Form

    Private Sub ChkAutoCombine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkAutoCombine.CheckedChanged
        ' The sender is read late-bound, which Option Strict Off permits, so this handler works
        ' for any control that has a Checked property.
        bAutoCombine = sender.checked
    End Sub

    Private Sub ChkChapter_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkChapter.CheckedChanged
        bRepFC = ChkChapter.Checked
    End Sub

    ''' <summary>
    ''' Families and Kingdoms exclude each other. Unchecking the other box raises its handler inside
    ''' this one, and that handler runs LoadTreeView with its own mode argument before this
    ''' handler's call.
    ''' </summary>
    Private Sub ChkFamilies_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkFamilies.CheckedChanged
        If ChkFamilies.CheckState = System.Windows.Forms.CheckState.Checked Then
            ChkKingdoms.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        ' A CheckState value of 1 is Checked. LstSelect stays usable while either box is checked,
        ' and it is emptied and disabled once neither is.
        If ChkKingdoms.CheckState = 1 Or ChkFamilies.CheckState = 1 Then
            LstSelect.Enabled = True
            ' Because this call comes after any nested Kingdoms handler has finished, mode 0 is
            ' the last load made when Families is checked.
            LoadTreeView(TreRem, 0)
        Else
            LstSelect.Enabled = False
            LstSelect.Nodes.Clear()
        End If
    End Sub

    Private Sub ChkKingdoms_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkKingdoms.CheckedChanged
        If ChkKingdoms.CheckState = System.Windows.Forms.CheckState.Checked Then
            ChkFamilies.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If ChkKingdoms.CheckState = 1 Or ChkFamilies.CheckState = 1 Then
            LstSelect.Enabled = True
            ' Mode 1 here matches mode 0 in the Families handler, so the argument to the shared
            ' loader shows which box asked for the load.
            LoadTreeView(TreRem, 1)
        Else
            LstSelect.Enabled = False
            LstSelect.Nodes.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Checking Families, Kingdom or Remedy for the MM page unchecks the other two. The kingdom
    ''' frame is shown and the remedy frame hidden while any of the three is checked.
    ''' </summary>
    Private Sub ChkMMFamilies_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkMMFamilies.CheckedChanged
        If ChkMMFamilies.CheckState = System.Windows.Forms.CheckState.Checked Then
            ChkMMKing.CheckState = System.Windows.Forms.CheckState.Unchecked
            ChkMMRemedy.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If ChkMMFamilies.CheckState = 1 Or ChkMMKing.CheckState = 1 Or ChkMMRemedy.CheckState = 1 Then
            FraKingdom.Visible = True : FraRemedy.Visible = False
            ' The tree is cleared before reloading so that nodes from an earlier selection never
            ' stay beside the new ones.
            TvKingdoms.Nodes.Clear()
            LoadTreeView(TreKing, 0)
        Else
            FraKingdom.Visible = False : FraRemedy.Visible = False
            TvKingdoms.Nodes.Clear()
        End If
    End Sub
    Private Sub ChkmmKing_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkMMKing.CheckedChanged
        If ChkMMKing.CheckState = System.Windows.Forms.CheckState.Checked Then
            ChkMMFamilies.CheckState = System.Windows.Forms.CheckState.Unchecked
            ChkMMRemedy.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If ChkMMFamilies.CheckState = 1 Or ChkMMKing.CheckState = 1 Or ChkMMRemedy.CheckState = 1 Then
            FraKingdom.Visible = True : FraRemedy.Visible = False
            TvKingdoms.Nodes.Clear()
            ' Mode 1 is the kingdom view and mode 0, in the Families handler, is the family view.
            ' Both fill the same TreKing tree.
            LoadTreeView(TreKing, 1)
        Else
            FraKingdom.Visible = False : FraRemedy.Visible = False
            TvKingdoms.Nodes.Clear()
        End If
    End Sub
    ''' <summary>
    ''' This handler loads every row of the Remedies table into TvRemedy, one node per abbreviation,
    ''' with the remedy number stored in the node's Tag.
    ''' </summary>
    Private Sub ChkMMRemedy_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkMMRemedy.CheckedChanged
        Dim nArray(,) As String = Nothing
        Dim oDataSet As DataTable = Nothing
        Dim oDataView As DataView = Nothing
        Dim iRemIndex As Integer
        If ChkMMRemedy.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' Unchecking Kingdom and Families raises their handlers first. Those handlers show
            ' FraKingdom and hide FraRemedy, because Remedy already counts as checked. The frame
            ' lines below then run last and leave FraRemedy visible.
            ChkMMKing.CheckState = System.Windows.Forms.CheckState.Unchecked
            ChkMMFamilies.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If ChkMMFamilies.CheckState = 1 Or ChkMMKing.CheckState = 1 Or ChkMMRemedy.CheckState = 1 Then
            FraKingdom.Visible = False : FraRemedy.Visible = True
            If ChkMMRemedy.CheckState = System.Windows.Forms.CheckState.Checked Then
                OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Remedies;", OledbConnection1)
                oDataSet = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(oDataSet)
                oDataView = New DataView(oDataSet)
                ' Sorting the view by Abbreviation means rows are copied out in abbreviation
                ' order. Row 0 of nArray holds the abbreviation and row 1 holds Remedy_Number.
                oDataView.Sort = "Abbreviation"
                If oDataView.Count > 0 Then
                    ' The second dimension is sized to the row count. For example, 250 remedies
                    ' give nArray(1, 249).
                    ReDim Preserve nArray(1, oDataView.Count - 1)
                    For iRemIndex = 0 To oDataView.Count - 1
                        nArray(0, iRemIndex) = oDataView(iRemIndex)("Abbreviation")
                        nArray(1, iRemIndex) = oDataView(iRemIndex)("Remedy_Number")
                    Next iRemIndex
                End If
                TvRemedy.Nodes.Clear()
                SortStrArrayShell(nArray, 1, 0, 0)
                Dim nodex As System.Windows.Forms.TreeNode
                Dim i As Integer
                For i = 0 To nArray.GetUpperBound(1)
                    ' Rows with an empty abbreviation are skipped, so they never become blank
                    ' nodes in the tree.
                    If Len(nArray(0, i)) > 0 Then
                        nodex = TvRemedy.Nodes.Add(nArray(0, i))
                        nodex.Tag = nArray(1, i)
                    End If
                Next
            End If
        Else
            FraKingdom.Visible = False : FraRemedy.Visible = False
            TvKingdoms.Nodes.Clear()
        End If
        ' The view, table, adapter and command are disposed on every path. The IsNothing checks
        ' handle the branch where no query ran.
        nArray = Nothing
        If Not IsNothing(oDataView) Then oDataView.Dispose()
        If Not IsNothing(oDataSet) Then oDataSet.Dispose()
        If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
        If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
    End Sub
    ''' <summary>
    ''' The four Rx filters are mutually exclusive. The selection tree is emptied before anything
    ''' else, so a change never keeps stale picks from another filter.
    ''' </summary>
    Private Sub ChkRxFamilies_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkRxFamilies.CheckedChanged
        TvRxSelect.Nodes.Clear()
        If ChkRxFamilies.CheckState = CheckState.Checked Then
            ChkRxKingdoms.CheckState = CheckState.Unchecked
            ChkRxState.CheckState = CheckState.Unchecked
            ChkRxMiasm.CheckState = CheckState.Unchecked
        End If
        If ChkRxKingdoms.CheckState = 1 Or ChkRxFamilies.CheckState = 1 Or ChkRxState.CheckState = 1 Or ChkRxMiasm.CheckState = 1 Then
            TvRxSelect.Enabled = True
            ' Each Rx filter passes its own mode to LoadTreeView: Families 0, Kingdoms 1, Miasm 2,
            ' State 3.
            LoadTreeView(TreRx, 0)
        Else
            TvRxSelect.Enabled = False
            TvRxSelect.Nodes.Clear()
        End If
    End Sub
    Private Sub ChkRxKingdoms_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkRxKingdoms.CheckedChanged
        TvRxSelect.Nodes.Clear()
        If ChkRxKingdoms.CheckState = System.Windows.Forms.CheckState.Checked Then
            ChkRxFamilies.CheckState = System.Windows.Forms.CheckState.Unchecked
            ChkRxState.CheckState = System.Windows.Forms.CheckState.Unchecked
            ChkRxMiasm.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If ChkRxKingdoms.CheckState = 1 Or ChkRxFamilies.CheckState = 1 Or ChkRxState.CheckState = 1 Or ChkRxMiasm.CheckState = 1 Then
            TvRxSelect.Enabled = True
            LoadTreeView(TreRx, 1)
        Else
            TvRxSelect.Enabled = False
            TvRxSelect.Nodes.Clear()
        End If
    End Sub
    Private Sub ChkRxMiasm_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkRxMiasm.CheckedChanged
        TvRxSelect.Nodes.Clear()
        If ChkRxMiasm.CheckState = System.Windows.Forms.CheckState.Checked Then
            ChkRxKingdoms.CheckState = System.Windows.Forms.CheckState.Unchecked
            ChkRxState.CheckState = System.Windows.Forms.CheckState.Unchecked
            ChkRxFamilies.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If ChkRxKingdoms.CheckState = 1 Or ChkRxFamilies.CheckState = 1 Or ChkRxState.CheckState = 1 Or ChkRxMiasm.CheckState = 1 Then
            TvRxSelect.Enabled = True
            LoadTreeView(TreRx, 2)
        Else
            TvRxSelect.Enabled = False
            TvRxSelect.Nodes.Clear()
        End If
    End Sub

    Private Sub ChkRxState_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkRxState.CheckedChanged
        TvRxSelect.Nodes.Clear()
        If ChkRxState.CheckState = System.Windows.Forms.CheckState.Checked Then
            ChkRxKingdoms.CheckState = System.Windows.Forms.CheckState.Unchecked
            ChkRxFamilies.CheckState = System.Windows.Forms.CheckState.Unchecked
            ChkRxMiasm.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If ChkRxKingdoms.CheckState = 1 Or ChkRxFamilies.CheckState = 1 Or ChkRxState.CheckState = 1 Or ChkRxMiasm.CheckState = 1 Then
            TvRxSelect.Enabled = True
            LoadTreeView(TreRx, 3)
        Else
            TvRxSelect.Enabled = False
            TvRxSelect.Nodes.Clear()
        End If
    End Sub

    Private Sub ChkMMStemming_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkMMStemming.CheckedChanged
        bRepStemMM = ChkMMStemming.Checked
    End Sub

    Private Sub ChkSymMM_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkSymMM.CheckedChanged
        bSynMM = ChkSymMM.Checked
    End Sub

    Private Sub ChkSynonym_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkSynonym.CheckedChanged
        bSyn = ChkSynonym.Checked
    End Sub

    Private Sub CmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdEdit.Click
        Dim nTaskResult As Double
        Panel1.Visible = False
        ' XRef.exe is started only when it exists in the application folder. With the Wait
        ' argument set to True, Shell blocks until it closes, so LoadSynonyms reads whatever the
        ' external tool saved.
        If File.Exists(sAppPath & "XRef.exe") Then
            nTaskResult = Shell(sAppPath & "XRef.exe", AppWinStyle.NormalFocus, True)
            LoadSynonyms()
        End If
    End Sub

    ''' <summary>
    ''' Four buttons share this handler, and each button's Tag picks the action: 0 cancels, 1
    ''' resets, 2 finds, 3 opens help. The Tag is converted to Short through late binding.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click, Command11.Click, Command12.Click, Command13.Click
        Dim Index As Short = eventSender.tag
        Dim parts(,) As String
        Dim Liney, nCharSelect As Short
        Dim bStat As Boolean
        Dim SrchSelLabel As New System.Text.StringBuilder
        Try
            Panel1.Visible = False
            Dim mmParts() As String
            If Index = 0 Then 'cancel
                ' bCancel is raised, and then about 400 ms of TickCount pass before the form
                ' hides. This gives a running search time to notice the flag.
                Dim now As Integer = Environment.TickCount
                bCancel = True 'try to stop any searching
                Do While Environment.TickCount - now < 400
                Loop
                Me.Hide()
                ' Activated sets srchIndex to the TabStrip page plus one, so this selects the
                ' main-window tab with the same index as the search page. For example, search page
                ' 2 gives TabControl2 index 2.
                fDRAVIRIO.TabControl2.SelectedIndex = srchIndex - 1
            ElseIf Index = 1 Then 'reset
                ' Reset clears the text and all six filter checkboxes. Their handlers run as each
                ' box changes, and the trees are then emptied explicitly.
                Text1.Text = ""
                ChkRxKingdoms.CheckState = CheckState.Unchecked 'reset all checked boxes
                ChkRxFamilies.CheckState = CheckState.Unchecked
                ChkKingdoms.CheckState = CheckState.Unchecked
                ChkFamilies.CheckState = CheckState.Unchecked
                ChkRxState.CheckState = CheckState.Unchecked
                ChkRxMiasm.CheckState = CheckState.Unchecked
                TvRxSelect.Nodes.Clear() 'empty treeviews
                TvSelThemes.Nodes.Clear()
                LstSelect.Nodes.Clear()
                TreRx.Nodes.Clear()
                TreRem.Nodes.Clear()
                If Text1.Enabled Then Text1.Focus()
            ElseIf Index = 2 Then 'find
                ' When bFull is off, only the first word is kept. For example, "head pain" becomes
                ' "head" before it is trimmed.
                If Not bFull And Text1.Text.IndexOf(" ") > -1 Then
                    Text1.Text = Text1.Text.Substring(0, Text1.Text.IndexOf(" ")).Trim()
                    Text1.Refresh()
                End If
                Text1.Text = Text1.Text.Trim()
                Text1.Refresh()
                Extractsettings(Text1)
                bCancel = False
                If TabStrip.SelectedIndex = 0 Then 'rep class
                    If OptKeywords.Checked Then    ' Keysword search
                        bRepStem = True
                        ' Both index sets, Index\ and Index32\, are set up and counted before the
                        ' word count is checked, so the estimate covers both.
                        AthSetIndexFilePath(sAppPath & "Index\")
                        nFileCount = AthGetIndexFiles(sAppPath & "RepIdx.csv")
                        AthSetIndexFilePath32(sAppPath & "Index32\")
                        nFileCount2 = AthGetIndexFiles32(sAppPath & "RepIdx32.csv")
                        Dim lWordCount As Long = CheckForRepSearchWordCount(1000000)
                        ' Above one million words, a Yes/No/Cancel prompt appears. Yes runs this
                        ' search without stemming, No keeps stemming on, and Cancel leaves without
                        ' searching. Exit Sub inside Using still disposes the message form.
                        If lWordCount > 1000000 Then
                            Using msgForm As New FrmMessage
                            With msgForm
                                .CheckBox1.Visible = False
                                .Button1.SetBounds(40, 112, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                                .Button2.SetBounds(120, 112, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                                .Button3.SetBounds(200, 112, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                                .Button3.Visible = True 'Yes,No,Cancel
                                .Text = "Vision"
                                .Label1.Text = GetLocalString("This search may take a long time to run especially on slower computers.") & vbCrLf &
                                GetLocalString("Disabling automatic word stemming may give a considerable speed improvement.") & vbCrLf &
                                GetLocalString("Do you wish to disable automatic stemming for this search?")
                                Select Case .ShowDialog()
                                    Case Windows.Forms.DialogResult.Yes
                                        bRepStem = False
                                    Case Windows.Forms.DialogResult.Cancel
                                        Exit Sub
                                End Select
                            End With
                            End Using
                        End If

                        ' WordExtract must run before SplitTextforOr, which builds the query
                        ' string passed to SearchRep. The entered text and synonym setting are
                        ' stored in gsKeywords and bSyn only after the search.
                        WordExtract(Text1.Text)
                        Dim st As String = SplitTextforOr()
                        SearchRep(st, bStat)
                        gsKeywords = Text1.Text
                        bSyn = ChkSynonym.Checked
                    ElseIf OptThemes.Checked Then  ' Themes
                        SearchTheme(False, bStat)
                    ElseIf OptConnections.Checked Then  ' Connections
                        SearchConnections(Text1.Text, Text2.Text, False, bStat)
                    End If
                    fDRAVIRIO.BuildDisplay((nTabCtlIndex))
                ElseIf TabStrip.SelectedIndex = 1 Then 'MM class
                    Dim wordCount As Integer
                    ' The combinations warning appears only when MM stemming is on and the user
                    ' has not turned it off. Its checkbox is shown, and only a No answer stops the
                    ' search.
                    If bRepStemMM And Not bDoNotShowAgain Then
                        wordCount = CheckForSearchWordCount
                        If wordCount > 20 Then
                            Using msgForm As New FrmMessage
                            With msgForm
                                .CheckBox1.Visible = True
                                .Button1.SetBounds(72, 112, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                                .Button2.SetBounds(168, 112, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                                .Button3.Visible = False
                                .Text = "Vision"
                                .Label1.Text = GetLocalString("With stemming on, you will be searching") & " " & wordCount & " " & GetLocalString("combinations of words.") & vbCrLf &
                                GetLocalString("Do you wish to continue?")
                                If .ShowDialog() = Windows.Forms.DialogResult.No Then Exit Sub
                            End With
                            End Using
                        End If
                    End If
                    ' The primary MM index is loaded into aMMIndex the first time an MM search
                    ' runs. bLoadMMIndex then prevents a reload on later searches.
                    If Not bLoadMMIndex Then
                        LoadPrimaryMMInd(aMMIndex)
                        bLoadMMIndex = True
                    End If

                    ' mmParts takes the text of the top-level nodes from the tree that matches the
                    ' checked MM filter. When no filter applies or the tree is empty, it is a
                    ' single empty string, so the array always has at least one element.
                    If ChkMMRemedy.Checked And TvRemSel.GetNodeCount(False) > 0 Then
                        ReDim mmParts(TvRemSel.GetNodeCount(False) - 1)
                        For Liney = 0 To TvRemSel.GetNodeCount(False) - 1
                            mmParts(Liney) = TvRemSel.Nodes(Liney).Text
                        Next Liney
                    ElseIf ChkMMKing.Checked And TvKingdoms.GetNodeCount(False) > 0 Then
                        ReDim mmParts(TvKingdoms.GetNodeCount(False) - 1)
                        For Liney = 0 To TvKingdoms.GetNodeCount(False) - 1
                            mmParts(Liney) = TvKingdoms.Nodes(Liney).Text
                        Next Liney
                    ElseIf ChkMMFamilies.Checked And TvKingdoms.GetNodeCount(False) > 0 Then
                        ReDim mmParts(TvKingdoms.GetNodeCount(False) - 1)
                        For Liney = 0 To TvKingdoms.GetNodeCount(False) - 1
                            mmParts(Liney) = TvKingdoms.Nodes(Liney).Text
                        Next Liney
                    Else
                        ReDim mmParts(0)
                        mmParts(0) = ""
                    End If
                    sMMSearchString = SplitTextforOr()
                    If bLog Then LogData("MM Search")

                    ' The search method number comes from the first checked option, tested in
                    ' order: Option4 gives 4, sentence 3, paragraph 2, section 1, expression 5,
                    ' and anything else 0.
                    If fSrch.Option4.Checked Then
                        nMMSrchMethod = 4
                    ElseIf fSrch.RbSentence.Checked Then
                        nMMSrchMethod = 3
                    ElseIf fSrch.RbParagraph.Checked Then
                        nMMSrchMethod = 2
                    ElseIf fSrch.RbSection.Checked Then
                        nMMSrchMethod = 1
                    ElseIf fSrch.RbExpression.Checked Then
                        nMMSrchMethod = 5

                        ' If an expression contains non-indexed words, the user can fall back to
                        ' method 4. The up-down control is set to the word count, so "red hot dry"
                        ' gives 3, and the unindexed words are then stripped from the query.
                        If Not ScanForIndexedWords() Then 'if non-indexed words found in entered expression
                            If MsgBox(GetLocalString("The expression you entered contains non-indexed words and cannot be processed as an expression") & vbCrLf & GetLocalString("Do you wish to continue the search using a closest match?"), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                                nMMSrchMethod = 4
                                NumericUpDown1.Value = CDec(sMMSearchString.Split(" ").GetUpperBound(0) + 1)
                                sMMSearchString = StripNonIndexedWords()
                            Else
                                Exit Sub
                            End If
                        End If
                    Else
                        nMMSrchMethod = 0
                    End If

                    GC.Collect()
                    If bLog Then LogData("MM Search " & nMMSrchMethod)

                    ' BuildDisplay(5) runs before SearchMM here. On the representation page it
                    ' runs after the search.
                    fDRAVIRIO.BuildDisplay(5)
                    SearchMM(sMMSearchString, bStat, ChkMMFamilies.Checked, ChkMMKing.Checked, ChkMMRemedy.Checked, mmParts, 1, nMMSrchMethod, NumericUpDown1.Value, OptMMSelect0.Checked, "", True)
                    If bLog Then LogData("MM Search ended")
                    Cursor.Current = System.Windows.Forms.Cursors.Arrow

                ElseIf TabStrip.SelectedIndex = 2 Then  'Rx class
                    If TvRxSelect.Nodes.Count > 0 Then
                        ' parts is a two-row array with the node text in row 0 and the node Tag in
                        ' row 1. nCharSelect starts at -1 and rises with Liney, so both point to
                        ' the same column.
                        ReDim parts(1, 0)
                        nCharSelect = -1
                        ReDim Preserve parts(1, TvRxSelect.Nodes.Count - 1)
                        For Liney = 0 To TvRxSelect.Nodes.Count - 1
                            nCharSelect += 1
                            parts(0, nCharSelect) = TvRxSelect.Nodes(Liney).Text 'name of node
                            parts(1, nCharSelect) = TvRxSelect.Nodes(Liney).Tag  'number of node
                            ' The label joins node names with ", ". For example, nodes A and B
                            ' give "A, B". The label is shown only when SearchRx sets bStat.
                            If SrchSelLabel.Length > 0 Then
                                SrchSelLabel.Append(", ")
                            End If
                            SrchSelLabel.Append(parts(0, nCharSelect))
                        Next Liney

                        ' SearchRx is called only when the Rx tree has nodes. With an empty tree
                        ' bStat stays False, and the message is shown instead.
                        SearchRx(parts, bStat)
                        If bStat Then fDRAVIRIO.SRepLabel.Text = SrchSelLabel.ToString
                    End If
                    fDRAVIRIO.BuildDisplay(5)

                ElseIf TabStrip.SelectedIndex = 3 Then  'Dictionary
                    SearchDict(Text1.Text, Text2.Text, CBool(ChkDictSynonyms.CheckState), bStat)
                    fDRAVIRIO.BuildDisplay(5)
                End If

                ' bStat is set by the search routine. A True value hides this form and brings up
                ' the main form, and a False value shows the localized message and keeps this form
                ' open.
                If bStat Then 'if search was ok (a match was found)
                    Me.Hide()
                    fDRAVIRIO.Show()
                Else
                    MessageBox.Show(LocGetStr(ELocGuruStringID.Hardcode94_str))
                End If
            ElseIf Index = 3 Then  ' Help
                Dim nTaskResult As Double
                ' The help file opens in hh.exe. The Wait argument is False, so the form is not
                ' blocked.
                nTaskResult = Shell("hh.exe """ & sAppHelpFile & """", AppWinStyle.MaximizedFocus, False)
            End If
            parts = Nothing

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub Command_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Command10.MouseMove, Command11.MouseMove, Command12.MouseMove, Command13.MouseMove
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
    End Sub

    Private Sub FrmSearch_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim now As Double
        Dim index As Integer
        ' Key code 13 is Enter. Without Ctrl, it opens the selected entry of the index list when
        ' that list is showing. Otherwise it calls the command handler with Command12 as the
        ' sender, so the action comes from that button's Tag. Nothing happens while Panel1 is
        ' visible.
        If KeyCode = 13 And Not eventArgs.Control Then
            If LstIndex.Visible Then
                LstIndex_DoubleClick(LstIndex, New System.EventArgs())
            ElseIf Not Panel1.Visible Then
                Command1_Click(Command12, New System.EventArgs())
            End If
        ElseIf KeyCode = 112 Then
            now = Shell("hh.exe """ & sAppHelpFile & """", AppWinStyle.MaximizedFocus, False)
            KeyCode = 0
        ElseIf Chr(KeyCode) Like "[a-zA-Z0-9]" Then
            If TvThemes.Visible Then 'if in theme searching
                ' Each key adds a character to strSearch. Option Compare Text makes Like ignore
                ' case, so the prefix "HE" selects the first theme starting with "he". Tmrsearch
                ' is enabled after every key.
                strSearch = strSearch & Chr(KeyCode)
                KeyCode = 0
                index = -1
                For i As Integer = 0 To TvThemes.Nodes.Count - 1
                    If TvThemes.Nodes(i).Text Like strSearch & "*" Then index = i : Exit For
                Next
                ' index stays -1 when nothing matches, and the range check then leaves the current
                ' selection unchanged.
                If index >= 0 And index <= TvThemes.GetNodeCount(False) - 1 Then
                    TvThemes.SelectedNode = TvThemes.Nodes(index)
                End If
                Tmrsearch.Enabled = True
            Else
                If LstIndex.Visible Then
                    sLstSrch = sLstSrch & Chr(KeyCode)
                    If TabStrip.SelectedIndex = 0 Then
                        ' On the representation and MM pages, an exact match is tried first and a
                        ' partial match only when it returns -1. A found position scrolls the list
                        ' by setting VScrollBar1.Value.
                        nIndex = FindlstIndex(sLstSrch)
                        If nIndex = -1 Then
                            nIndex = FindPartiallstIndex(sLstSrch)
                        End If
                    ElseIf TabStrip.SelectedIndex = 1 Then
                        nIndex = FindlstMMIndex(sLstSrch)
                        If nIndex = -1 Then
                            nIndex = FindPartiallstMMIndex(sLstSrch)
                        End If
                    End If
                    If nIndex > -1 Then VScrollBar1.Value = nIndex : LstIndex.Refresh()
                    Timer1.Start()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each activation clears bCancel, so a cancel from an earlier visit cannot stop the next
    ''' search.
    ''' </summary>
    Private Sub FrmSearch_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        Try
            bCancel = False
            Select Case TabStrip.SelectedIndex
                Case 0
                    With Text1
                        .Multiline = False
                        .Height = 64
                        .ScrollBars = ScrollBars.Vertical
                    End With
                    Text2.Visible = False
                    Label2.Visible = False

                Case 1
                    With Text1
                        .Multiline = False
                        .Height = 64
                        .ScrollBars = ScrollBars.Vertical
                    End With
                    Text2.Visible = False
                    Label2.Visible = False

                ' On the Rx page the text box is shown but disabled, because that search uses only
                ' the tree picks. This is why the focus call further down skips this page.
                Case 2
                    With Text1
                        .Multiline = False
                        .Height = 24
                        .ScrollBars = ScrollBars.None
                        .Visible = True
                        .Enabled = False
                    End With
                    Text2.Visible = False
                    Label2.Visible = False

                Case 3
                    With Text1
                        .Multiline = False
                        .Height = 24
                        .ScrollBars = ScrollBars.None
                        .Visible = True
                    End With
                    Text2.Visible = False
                    Label2.Visible = False

            End Select

            ' srchIndex is one-based. For example, the representation page (index 0) gives 1, and
            ' only that value shows the drag-and-drop label on the main form.
            srchIndex = TabStrip.SelectedIndex + 1
            fDRAVIRIO.LblRepDragDrop.Visible = (srchIndex = 1)
            fDRAVIRIO.TabControl2.SelectedIndex = 4
            ' The form is centred on the primary screen. For example, a 1920-pixel-wide screen and
            ' an 800-pixel-wide form give X = 560. The zero width and height are ignored, because
            ' only X and Y are specified.
            Me.SetBounds((Screen.PrimaryScreen.Bounds.Width - Me.Width) \ 2, (Screen.PrimaryScreen.Bounds.Height - Me.Height) \ 2, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)

            With Text1
                If .Enabled Then
                    .Focus()
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End If
            End With

            ' The checkboxes are restored from the shared flags. Their change handlers write the
            ' same values back, so the flags and boxes stay equal.
            ChkAutoCombine.Checked = bAutoCombine
            ChkSynonym.Checked = bSyn

            If TabStrip.SelectedIndex <> 2 Then Text1.Focus()


        Catch ex As Exception
        End Try

    End Sub
End Class
