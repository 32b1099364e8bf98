' Builds the next chart of a drill-down for the bar at index nPoint: a fresh FChart receives its
' own aChData, a longer comma-separated sDDSearch path and a new Plot1.Tag, then is shown. This
' chart's Plot1.Tag and clipindex pick the branch. Each branch queries by the path parts, or
' filters a loaded table, and uses the view sorted by Remedy_Number to test which remedies from
' the search tree, recSymptom, alRem or the clip arrays belong to the chosen group. The child's
' tag selects its own next step, and the last levels hand the remedy to MatMedLink.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Public Class FChart
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' nPoint indexes this chart's aChData, and every branch below reads aChData(nPoint).SRem, so
    ''' it must be a valid index. With nPoint = -1 only the tab check and the creation of the child
    ''' form run: nothing is queried, filled or shown, and the child form is dropped. All real work
    ''' happens inside one large If, split first by clipindex and then by this chart's own
    ''' Plot1.Tag, so each call runs exactly one branch.
    ''' </summary>
    Private Sub DrillDown(ByVal nPoint As Integer)
        ' Holds the DataView over whatever the current branch queried. Because each branch sorts
        ' it by Remedy_Number, Find on it doubles as a membership test: a remedy number that
        ' returns -1 is not in the chosen class, sub-class, family or state.
        Dim rstSymptom As DataView
        ' Loop index reused for several jobs: SrchSymp entries in the search-tree walk, recSymptom
        ' rows in the FillData loops, and remedy slots from Firstrem to Lastrem in the clip loops.
        Dim nCheckRemedyCount As Integer
        ' Reused for the top-level nodes of the search tree and, in the clip loops, as the index
        ' of the matching bar in aChData. That second use relies on Exit For leaving it at the
        ' match.
        Dim nCounter As Integer
        ' Holds the chapter read in the tab check, but the search-tree walk reuses it as the
        ' remedy index within a rubric. After the tab check it carries no chapter.
        Dim nChapter As Integer
        Dim a As Integer
        Dim i As Integer
        ' Holds either a search line narrowed to Short, a recSymptom row index passed to FillData,
        ' or the column index into tmpasSort in the rubric match loops, depending on the branch.
        Dim nLine As Integer
        ' Result of DataView.Find: the row position within the sorted and filtered view, or -1
        ' when the remedy number is absent.
        Dim nStart As Integer
        Dim nStop As Integer
        ' Paired one-element arrays, sized by the ReDim below. strFld(0) names the column whose
        ' value labels a bar, and strSearch(0) is passed with it to FillData or FieldisValid.
        Dim strSearch() As String
        Dim strFld() As String
        Dim dtb As DataTable
        Dim remRecord As Drug
        ' The uppercased label of the remedy being counted. Each loop resets it to an empty string
        ' before reading the view, so a skipped remedy never carries the previous label.
        Dim strOne As String
        Dim recRepCurr As RepData
        ' Gathers the Drug records that pass the search-tree walk in the clip branch's tags 2 and
        ' 3. A remedy is added once for every rubric and index that reaches it, so repeats are
        ' expected before FillDataSrchFromArrayList turns the list into bars.
        Dim remedyHighlight As ArrayList = New ArrayList
        ' Starts at 0. Only the tab 5 path with srchIndex 1 raises it, and the clip-branch
        ' search-tree walks compare it with zero to choose between highlighted and plain rubrics.
        Dim nRubricCount As Integer
        Dim sFamilyInfo As String
        Dim sFamilyFilter As String
        Dim strSearch2 As String
        ' The last tmpasSort column compared in the rubric match loops. It is computed only for
        ' tags of 100 and above and otherwise keeps its default of 0.
        Dim nChartRubricStart As Integer
        ' The child chart. Every branch writes its data, mode, title and tag into this form, while
        ' this chart's own aChData is only read.
        Dim frmDrillDownChart As FChart
        Dim remData As RCRemedy
        ' One flag with three successive meanings inside each remedy loop: the remedy's author is
        ' excluded, the remedy is among this chart's leading entries, and a bar with the same
        ' label already exists. Each meaning resets it to False before its own test.
        Dim bFoundRub As Boolean

        ' Any exception from the queries, the casts, the Split indexes or the tree access ends the
        ' drill-down here and is shown by the Catch. In that case ShowGraph for the child is not
        ' reached, and the Finally still restores the cursor.
        Try
            ' A new form with a new empty list, so bar counts start from zero and are never mixed
            ' with the list this chart is showing.
            frmDrillDownChart = New FChart
            frmDrillDownChart.aChData = New List(Of RCRemedy)
            ' Decides where the current chapter code comes from. Tabs 2 to 4, and any value not
            ' listed, leave nChapter and nRubricCount at 0.
            Select Case nTabCtlIndex
                Case 1
                    ' Reads the RepData stored in the Tag of the node selected in
                    ' fDRAVIRIO.TreeView1. With no selected node the Tag access throws and the
                    ' Catch reports it.
                    recRepCurr = CType(fDRAVIRIO.TreeView1.SelectedNode.Tag, RepData)
                    nChapter = recRepCurr.ChapterCode
                Case 2
                Case 3
                Case 4
                Case 5
                    ' Only srchIndex 1 reads the selected node of the search results tree. Any
                    ' other value sets chapter 0 and leaves nRubricCount at 0, which later makes
                    ' the walk keep only rubrics without highlight.
                    If srchIndex = 1 Then
                        recRepCurr = CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData)
                        nChapter = recRepCurr.ChapterCode
                        nStop = SrchSymp.GetUpperBound(0)
                        For a = 0 To nStop
                            ' lOrdRef carries the chapter in its millions, so 12003456 \ 1000000 =
                            ' 12 counts that entry for chapter 12 when it is highlighted. A count
                            ' above zero later limits the search-tree walk to highlighted rubrics
                            ' only.
                            If SrchSymp(a).lOrdRef \ 1000000 = nChapter And SrchSymp(a).bHighlight = True Then
                                nRubricCount += 1
                            End If
                        Next
                    Else
                        nChapter = 0
                    End If
            End Select

            ' Only a real bar index leads to a drill-down; -1 skips everything below.
            If nPoint <> -1 Then
                ' Option Strict Off lets the Object-typed Tag be compared with numbers here. The
                ' test is true for tags of 100 and above, that is the 101 to 107 and 1001 to 1005
                ' levels. Those levels need to know how many leading tmpasSort columns count, and
                ' the scan stops at the first column whose row 0 value is 0.
                If Plot1.Tag >= 100 Or Plot1.Tag >= 1000 Then
                    nChartRubricStart = -1
                    nStop = tmpasSort.GetUpperBound(1)
                    For a = 0 To nStop
                        ' Example: row 0 holding 7, 5, 3, 0, 0 stops at column 3 and gives
                        ' nChartRubricStart = 2, so columns 0 to 2 are compared later.
                        If tmpasSort(0, a) = 0 Then
                            nChartRubricStart = a - 1
                            Exit For
                        End If
                    Next
                    ' When row 0 has no zero, every column counts. A zero in column 0 gives -1, so
                    ' every later For nLine = 0 To -1 loop runs zero times, nothing matches, and
                    ' the child chart gets no bars.
                    If nChartRubricStart = -1 Then nChartRubricStart = tmpasSort.GetUpperBound(1)
                End If
                ' Both arrays are resized to a single element on each call. Every branch writes
                ' index 0 only, and the Finally releases strFld.
                ReDim strFld(0)
                ReDim strSearch(0)
                ' A clip index of 0 or more selects the branch that reads the two-dimensional
                ' ClipSymp, ClipData and ClipRem rows for that clip. Otherwise the Else branch
                ' reads the one-dimensional lClipSymp, alClipData and lClipRem, or the shared
                ' remedy lists.
                If clipindex >= 0 Then
                    With frmDrillDownChart
                        Me.Cursor = Cursors.WaitCursor
                        ' The path grows by one part per level. A parent path "A" and clicked
                        ' label "B" give "A,B", and an empty parent path gives just "B". Later
                        ' levels split on commas, so each part lands in its own query parameter; a
                        ' label containing a comma would add an extra part.
                        If sDDSearch.Length > 0 Then
                            .sDDSearch = sDDSearch + "," + aChData(nPoint).SRem
                        Else
                            .sDDSearch = aChData(nPoint).SRem
                        End If
                        ' Children inherit the clip index, so a chain that starts on the clip
                        ' branch stays on it at every level, and a chain that starts off it stays
                        ' off it.
                        .clipindex = clipindex 'clip form is using this form
                        ' Every branch adds to nChartMax, but the place of the increment differs.
                        ' Some count only remedies found in the view, some count all remedies that
                        ' pass the author test, and the FillData loops count highlighted rubrics.
                        .nChartMax = 0
                        ' Defaults to 0. Most branches overwrite it: 2 for the first level below a
                        ' class, 0 for the second level and 3 for remedy and family charts.
                        .nMode = 0
                        ' Tag 0: the clicked bar is a class. The query returns each remedy row
                        ' whose class text equals the path, joined to both sub-class tables, and
                        ' the bars count the remedies of alRem grouped by their Sub-Class 1 name.
                        If Plot1.Tag = 0 Then
                            nChartCategory = 1
                            ' Only the column name comes from sClassText and is pasted into the
                            ' SQL text; the class value goes in through the ? parameter. OleDb
                            ' binds parameters by position, not by name, so the AddWithValue calls
                            ' must follow the ? marks from left to right.
                            OledbCommand1 = New OleDbCommand("SELECT * FROM ([Sub Class 1] INNER JOIN (Remedies INNER JOIN Classifications ON Remedies.Classification = Classifications.[Class Code]) ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) INNER JOIN [Sub Class 2] ON ([Sub Class 2].[Sub-Class 2 Ref] = Remedies.[Sub-Class 2]) WHERE [" & sClassText & "]=?", OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            ' Fill opens OledbConnection1 if it is closed and closes it again
                            ' afterwards; an already open connection is left open. The DataTable
                            ' receives every column of the join.
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            ' Required before Find: DataView.Find searches the Sort column and
                            ' throws when no sort is set. Sorting by Remedy_Number lets the view
                            ' answer "is this remedy in the chosen group" by number.
                            rstSymptom.Sort = "Remedy_Number"
                            strFld(0) = sSubClass1Name
                            strSearch(0) = "Sub-Class 1"
                            'Need to send arraylist of all remedies:
                            FillDataSrchFromArrayList(.aChData, alRem, rstSymptom, strFld, strSearch, False)
                            ' The mode is set before MoveToEndStr and DrawGraph run, so both see
                            ' mode 2 on the child.
                            .nMode = 2
                            MoveToEndStr(.aChData, -1)
                            ' DrawGraph receives the child list, the index range 1 to Count - 1,
                            ' and a title made of the localized "Kingdom" text and the path.
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, GetLocalString("Kingdom") + ": " + .sDDSearch)
                            ' The child's tag decides its own next step: a later drill-down from
                            ' it takes the Tag 1 branch, which expects a two-part path.
                            .Plot1.Tag = 1
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 1 Then
                            ' Tag 1: the path now holds "class,subclass1". The query keeps
                            ' remedies of that class whose Sub-Class 1 name matches, and the bars
                            ' are grouped by Sub-Class 2 name.
                            nChartCategory = 2
                            OledbCommand1 = New OleDbCommand("SELECT * FROM (([Sub Class 1] INNER JOIN Remedies ON [Sub Class 1].[Sub Class 1 " &
                                "Ref] = Remedies.[Sub-Class 1]) INNER JOIN [Sub Class 2] ON Remedies.[Sub-Class " &
                                "2] = [Sub Class 2].[Sub-Class 2 Ref]) INNER JOIN Classifications ON Remedies.Cl" &
                                "assification = Classifications.[Class Code] WHERE (([" + sClassText + "]=?) AND ([" + sSubClass1Name + "]=?))", OledbConnection1)
                            ' Split(",")(0) fills the first ? and Split(",")(1) the second. A path
                            ' with only one part makes index 1 throw, and the Catch reports it.
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))

                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)

                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            strFld(0) = sSubClass2Name
                            strSearch(0) = "Sub-Class 2"
                            'Need to send arraylist of all remedies:
                            FillDataSrchFromArrayList(.aChData, alRem, rstSymptom, strFld, strSearch, False)
                            ' Mode 0 for the second level. The child's tag 2 leads to the remedy
                            ' level next.
                            .nMode = 0
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode160_str) + ": " & .sDDSearch)
                            .Plot1.Tag = 2
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 2 Then
                            ' Tag 2: a three-part path reaches remedy level. The query joins
                            ' Families six times, once for each of the columns Family_1 to
                            ' Family_6 of Remedies, aliasing the names as Family1 to Family6, and
                            ' adds the class and both sub-class names. The WHERE clause keeps
                            ' remedies matching all three path parts.
                            sFamilyInfo = "SELECT Remedies.*, Remedies.[Sub-Class 2] As SCN2, Families.[Fami" &
                                "ly Code] As Fam1, Families.[" + sFamilyText + "] As Family1, Families_1.[Family " &
                                "Code] As Fam2, Families_1.[" + sFamilyText + "] As Family2, Families_2.[Fa" &
                                "mily Code] As Fam3, Families_2.[" + sFamilyText + "] As Family3, Famili" &
                                "es_3.[Family Code] As Fam4, Families_3.[" + sFamilyText + "] As Fami" &
                                "ly4, Families_4.[Family Code] As Fam5, Families_4.[" + sFamilyText + "] As Fami" &
                                "ly5, Families_5.[Family Code] As Fam6, Families_5.[" + sFamilyText + "] As Fami" &
                                "ly6, Classifications.[" + sClassText + "], [Sub Class 1].[" + sSubClass1Name + "], [Sub Class " &
                                "2].[" + sSubClass2Name + "] FROM [Sub Class " &
                                "2] RIGHT JOIN ([Sub Class 1] RIGHT JOIN (Classifications RIGHT JOIN ((((((Fami" &
                                "lies RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1) LE" &
                                "FT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Code]) LE" &
                                "FT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family Code]) LE" &
                                "FT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Family Code]) LE" &
                                "FT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[Family Code]) LE" &
                                "FT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5.[Family Code]) ON" &
                                " Classifications.[Class Code] = Remedies.Classification) ON [Sub Class 1].[Sub Clas" &
                                "s 1 Ref] = Remedies.[Sub-Class 1]) ON [Sub Class 2].[Sub-Class 2 Ref] = Remedies." &
                                "[Sub-Class 2] WHERE [" + sClassText + "]=? AND [" + sSubClass1Name + "]=? AND [" + sSubClass2Name + "]=?"

                            ' At remedy level, bars are labelled by Abbreviation, and the empty
                            ' strSearch(0) goes with it.
                            strFld(0) = "Abbreviation"
                            strSearch(0) = ""
                            nChartCategory = 3

                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            ' Three parts, three positional parameters, in the same order as the
                            ' class, Sub-Class 1 and Sub-Class 2 conditions in the WHERE clause.
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(2))
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"

                            ' The progress form is shared through fPr and created only on first
                            ' use. Its bar is reset to 0 and its maximum set to the number of
                            ' top-level nodes of the search results tree before the walk starts.
                            If IsNothing(fPr) Then
                                fPr = New FrmProgress
                            End If
                            fPr.ProgressBar1.Value = 0
                            fPr.Refresh()
                            fPr.ProgressBar1.Maximum = fDRAVIRIO.TreeView5.GetNodeCount(False)
                            fPr.Text = GetLocalString("Loading search results")
                            fPr.Show()
                            fPr.Refresh()

                            ' Walks every child of every top-level node in the search results
                            ' tree. GetNodeCount(False) counts only direct children, so deeper
                            ' nodes are not visited.
                            For nCounter = 0 To fDRAVIRIO.TreeView5.GetNodeCount(False) - 1
                                For a = 0 To fDRAVIRIO.TreeView5.Nodes.Item(nCounter).GetNodeCount(False) - 1
                                    fPr.UpdateProgress()
                                    recRepCurr = CType(fDRAVIRIO.TreeView5.Nodes(nCounter).Nodes(a).Tag, RepData)
                                    ' Children whose RepData.ChapterCode is -1 or less carry no
                                    ' chapter and are skipped without loading anything.
                                    If recRepCurr.ChapterCode > -1 Then
                                        recRepCurr = CType(fDRAVIRIO.TreeView5.Nodes(nCounter).Nodes(a).Tag, RepData)
                                        ' nLoadedChapter is shared state set just before the
                                        ' refill, and SrchSymp is read right after the call for
                                        ' the chapter just loaded. The refill must therefore come
                                        ' before the loop over SrchSymp below.
                                        nLoadedChapter = recRepCurr.ChapterCode

                                        'Fill array with boolean expressions
                                        If fSrch.OptThemes.Checked = True Or fSrch.OptConnections.Checked = True Then
                                            ' When the themes or connections option of the search
                                            ' form is checked, the stored array SrchSympStore is
                                            ' passed as well; otherwise the one-argument form is
                                            ' used.
                                            RefillSrchSympArray(nLoadedChapter, SrchSympStore) 'Fill array with boolean expressions
                                        Else
                                            RefillSrchSympArray(nLoadedChapter)
                                        End If
                                        nStop = SrchSymp.GetUpperBound(0)
                                        For nCheckRemedyCount = 0 To nStop
                                            ' Keeps entries whose highlight flag equals
                                            ' (nRubricCount > 0). With 3 highlighted rubrics
                                            ' counted in the tab check, only highlighted entries
                                            ' pass; with 0, only entries without highlight pass.
                                            If SrchSymp(nCheckRemedyCount).bHighlight = (nRubricCount > 0) Then 'Chech only bold thingys
                                                ' isrch is narrowed to Short, and -1 marks an entry
                                                ' without a search line, which is skipped.
                                                nLine = CType(SrchSymp(nCheckRemedyCount).isrch, Short)
                                                'Build list of remedies from the searches:
                                                If nLine <> -1 Then
                                                    ' Runs over the remedies cross-referenced by the
                                                    ' rubric, 0 to lCrossRef - 1. An lCrossRef of 0 runs
                                                    ' no pass at all.
                                                    For nChapter = 0 To SrchSymp(nCheckRemedyCount).lCrossRef - 1
                                                        ' The chapter is taken again from lOrdRef for each
                                                        ' entry, for example 7000123 \ 1000000 = 7, so
                                                        ' entries of any chapter are read from their own
                                                        ' chapter.
                                                        remRecord = GetRemedies(SrchSymp(nCheckRemedyCount).iNumRem, nChapter, CType(SrchSymp(nCheckRemedyCount).lOrdRef \ 1000000, Integer), False)
                                                        ' Codes of 20000 and above are folded into the 10000
                                                        ' range: 34567 \ 10000 = 3, which is above 1, so the
                                                        ' code becomes 10000 + 4567 = 14567. Codes below
                                                        ' 20000 keep their value.
                                                        If remRecord.iCodeRem \ 10000 > 1 Then remRecord.iCodeRem = 10000 + remRecord.iCodeRem Mod 10000
                                                        If NotExcludedAuthor(remRecord) Then
                                                            ' Only the last four digits are looked up, so 14567
                                                            ' and 4567 both find Remedy_Number 4567. A result of
                                                            ' -1 means the remedy is outside the chosen
                                                            ' sub-classes.
                                                            nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                                            If nStart > -1 Then
                                                                ' The Drug is kept with its folded code; the same
                                                                ' remedy reached from another rubric is added again.
                                                                remedyHighlight.Add(remRecord)
                                                            End If
                                                        End If
                                                    Next nChapter
                                                End If
                                            End If
                                        Next nCheckRemedyCount
                                    End If
                                Next a
                            Next nCounter
                            ' The progress form is hidden, not disposed, so the next walk reuses
                            ' it through fPr.
                            fPr.Hide()
                            ' The collected remedies and the view become the child's bars,
                            ' labelled by Abbreviation.
                            FillDataSrchFromArrayList(.aChData, remedyHighlight, rstSymptom, strFld, strSearch, False)
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, GetLocalString("Remedies") + ": " + .sDDSearch)
                            ' Tag 10 on the child makes a further drill-down from it pass the
                            ' chosen remedy to MatMedLink.
                            .Plot1.Tag = 10
                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 3 Then
                            ' Tag 3: the clicked bar is a family. The family query has no WHERE
                            ' clause, so the whole Remedies table with six family names per row is
                            ' loaded and then narrowed in memory.
                            nChartCategory = 4

                            sFamilyInfo = "SELECT Remedies.*, Families.[Family Code] As Fam1, Families.[" + sFamilyText + "] As " &
                                "Family1, Families_1.[Family Code] As Fam2, Families_1.[" + sFamilyText + "] As " &
                                "Family2, Families_2.[Family Code] As Fam3, Families_2.[" + sFamilyText + "] As " &
                                "Family3, Families_3.[Family Code] As Fam4, Families_3.[" + sFamilyText + "] As " &
                                "Family4, Families_4.[Family Code] As Fam5, Families_4.[" + sFamilyText + "] As " &
                                "Family5, Families_5.[Family Code] As Fam6, Families_5.[" + sFamilyText + "] As " &
                                "Family6 FROM" &
                                " (((((Families RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1" &
                                ") LEFT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Cod" &
                                "e]) LEFT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family " &
                                "Code]) LEFT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Fami" &
                                "ly Code]) LEFT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[F" &
                                "amily Code]) LEFT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5" &
                                ".[Family Code]"
                            ' A row passes when any of its six family names equals the whole
                            ' sDDSearch path. For example, a path "X" keeps a remedy whose Family4
                            ' is "X" even when Family1 is something else. DataTable.CaseSensitive
                            ' defaults to False, so the comparison ignores case.
                            sFamilyFilter = "Family1='" & .sDDSearch & "' OR Family2='" & .sDDSearch & "' OR Family" &
                                "3='" & .sDDSearch & "' OR Family4='" & .sDDSearch & "' OR Family5='" & .sDDSearch &
                                "' OR Family6= '" & .sDDSearch & "'"
                            strFld(0) = "Abbreviation"
                            strSearch(0) = ""

                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            ' The filter is set before the sort. Find then searches only the
                            ' filtered rows, so a remedy of another family returns -1.
                            rstSymptom.RowFilter = sFamilyFilter
                            rstSymptom.Sort = "Remedy_Number"

                            If IsNothing(fPr) Then
                                fPr = New FrmProgress
                            End If
                            fPr.ProgressBar1.Value = 0
                            fPr.Refresh()
                            fPr.ProgressBar1.Maximum = fDRAVIRIO.TreeView5.GetNodeCount(False)
                            fPr.Text = GetLocalString("Loading search results")
                            fPr.Show()
                            fPr.Refresh()

                            ' The same walk of the search results tree as in Tag 2, with the same
                            ' highlight rule, plus the extra remedy list added below.
                            For nCounter = 0 To fDRAVIRIO.TreeView5.GetNodeCount(False) - 1
                                For a = 0 To fDRAVIRIO.TreeView5.Nodes.Item(nCounter).GetNodeCount(False) - 1
                                    fPr.UpdateProgress()
                                    recRepCurr = CType(fDRAVIRIO.TreeView5.Nodes(nCounter).Nodes(a).Tag, RepData)
                                    If recRepCurr.ChapterCode > -1 Then
                                        recRepCurr = CType(fDRAVIRIO.TreeView5.Nodes(nCounter).Nodes(a).Tag, RepData)
                                        nLoadedChapter = recRepCurr.ChapterCode
                                        'Fill array with boolean expressions
                                        If fSrch.OptThemes.Checked = True Or fSrch.OptConnections.Checked = True Then
                                            RefillSrchSympArray(nLoadedChapter, SrchSympStore) 'Fill array with boolean expressions
                                        Else
                                            RefillSrchSympArray(nLoadedChapter)
                                        End If
                                        nStop = SrchSymp.GetUpperBound(0)
                                        For nCheckRemedyCount = 0 To nStop
                                            If SrchSymp(nCheckRemedyCount).bHighlight = (nRubricCount > 0) Then 'Chech only bold thingys
                                                nLine = CType(SrchSymp(nCheckRemedyCount).isrch, Short)
                                                'Build list of remedies from the searches:
                                                If nLine <> -1 Then
                                                    For nChapter = 0 To SrchSymp(nCheckRemedyCount).lCrossRef - 1
                                                        remRecord = GetRemedies(SrchSymp(nCheckRemedyCount).iNumRem, nChapter, CType(SrchSymp(nCheckRemedyCount).lOrdRef \ 1000000, Integer), False)
                                                        If remRecord.iCodeRem \ 10000 > 1 Then remRecord.iCodeRem = 10000 + remRecord.iCodeRem Mod 10000
                                                        If NotExcludedAuthor(remRecord) Then
                                                            nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                                            If nStart > -1 Then
                                                                remedyHighlight.Add(remRecord)
                                                            End If
                                                        End If
                                                    Next nChapter
                                                    'Add any remedies from the clinical section of the rubric:
                                                    If Not IsNothing(SrchSymp(nCheckRemedyCount).uRem) Then
                                                        For nChapter = 0 To SrchSymp(nCheckRemedyCount).uRem.Count - 1
                                                            remRecord = SrchSymp(nCheckRemedyCount).uRem.Item(nChapter)
                                                            If remRecord.iCodeRem \ 10000 > 1 Then remRecord.iCodeRem = 10000 + remRecord.iCodeRem Mod 10000
                                                            If NotExcludedAuthor(remRecord) Then
                                                                nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                                                If nStart > -1 Then
                                                                    remedyHighlight.Add(remRecord)
                                                                End If
                                                            End If
                                                        Next nChapter
                                                    End If

                                                End If
                                            End If
                                        Next nCheckRemedyCount
                                    End If
                                Next a
                            Next nCounter
                            fPr.Hide()

                            FillDataSrchFromArrayList(.aChData, remedyHighlight, rstSymptom, strFld, strSearch, False)
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, GetLocalString("Remedies") + ": " + .sDDSearch)
                            ' Both the Tag 2 and Tag 3 chains end at tag 10 and so lead to
                            ' MatMedLink next.
                            .Plot1.Tag = 10
                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 4 Then
                            ' Tag 4 works like Tag 0 but draws its remedies from recSymptom
                            ' instead of alRem. Each highlighted row is passed to FillData by its
                            ' index, and nChartMax ends as the number of highlighted rows. The
                            ' mode is set first, before the query.
                            .nMode = 2
                            nChartCategory = 1
                            sFamilyInfo = "SELECT * FROM [Sub Class 2] INNER JOIN ([Sub Class 1] INNER JOIN (Rem" &
                                "edies INNER JOIN Classifications ON Remedies.Classification = Classifications" &
                                ".[Class Code]) ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) ON " &
                                "[Sub Class 2].[Sub-Class 2 Ref] = Remedies.[Sub-Class 2] Where [" + sClassText + "]" &
                                " = ?"
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            ' Bars are grouped by the Sub-Class 1 name; "Sub-Class 1" goes to
                            ' FillData with it.
                            strFld(0) = sSubClass1Name
                            strSearch(0) = "Sub-Class 1"
                            ' Either value of booCompressRubric runs the same per-row loop here.
                            If booCompressRubric = True Then
                                For nCheckRemedyCount = 0 To recSymptom.GetUpperBound(0)
                                    If recSymptom(nCheckRemedyCount).bHighlight = True Then 'Chech only bold thingys
                                        ' The row index is narrowed to Short. CType throws an
                                        ' OverflowException for an index of 32768 or more, and the
                                        ' Catch reports it.
                                        nLine = CType(nCheckRemedyCount, Short)
                                        'Need to send arraylist of all remedies:
                                        FillData(.aChData, nLine, rstSymptom, strFld, strSearch)
                                        .nChartMax = .nChartMax + 1
                                    End If
                                Next nCheckRemedyCount
                            Else
                                For nCheckRemedyCount = 0 To recSymptom.GetUpperBound(0)
                                    If recSymptom(nCheckRemedyCount).bHighlight = True Then 'Chech only bold thingys
                                        nLine = CType(nCheckRemedyCount, Short)
                                        'Need to send arraylist of all remedies:
                                        FillData(.aChData, nLine, rstSymptom, strFld, strSearch)
                                        .nChartMax = .nChartMax + 1
                                    End If
                                Next nCheckRemedyCount
                            End If
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, GetLocalString("Kingdom") + ": " & .sDDSearch)
                            ' The child's tag 5 expects a two-part path on the next drill-down.
                            .Plot1.Tag = 5
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 5 Then
                            ' Tag 5: the path is "class,subclass1", and the query selects the
                            ' class text column ahead of all joined columns. recSymptom rows are
                            ' grouped by their Sub-Class 2 name.
                            nChartCategory = 2
                            sFamilyInfo = "SELECT [" + sClassText + "], * FROM Classifications INNER JOIN (([Sub Class 1] INNER" &
                                " JOIN Remedies ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) INNE" &
                                "R JOIN [Sub Class 2] ON Remedies.[Sub-Class 2] = [Sub Class 2].[Sub-Class 2 Ref" &
                                "]) ON Remedies.Classification = Classifications.[Class Code] Where [" + sClassText + "]=? AND [" + sSubClass1Name + "]=?"

                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            ' The two path parts fill the two ? marks in order: class first, then
                            ' Sub-Class 1.
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            strFld(0) = sSubClass2Name
                            strSearch(0) = "Sub-Class 2"
                            If booCompressRubric = True Then
                                For nCheckRemedyCount = 0 To recSymptom.GetUpperBound(0)
                                    If recSymptom(nCheckRemedyCount).bHighlight = True Then 'Chech only bold thingys
                                        nLine = CType(nCheckRemedyCount, Short)
                                        'Need to send arraylist of all remedies:
                                        FillData(.aChData, nLine, rstSymptom, strFld, strSearch)
                                        .nChartMax = .nChartMax + 1
                                    End If
                                Next nCheckRemedyCount
                            Else
                                For nCheckRemedyCount = 0 To recSymptom.GetUpperBound(0)
                                    If recSymptom(nCheckRemedyCount).bHighlight = True Then 'Chech only bold thingys
                                        nLine = CType(nCheckRemedyCount, Short)
                                        'Need to send arraylist of all remedies:
                                        FillData(.aChData, nLine, rstSymptom, strFld, strSearch)
                                        .nChartMax = .nChartMax + 1
                                    End If
                                Next nCheckRemedyCount
                            End If
                            MoveToEndStr(.aChData, -1)
                            ' The title is the bare path, for example "A,B", with no localized
                            ' prefix.
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, .sDDSearch)
                            ' Tag 6 on the child leads to the remedy level next.
                            .Plot1.Tag = 6
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 6 Then
                            ' Tag 6: the three-part path selects remedies through the same six-way
                            ' family join as Tag 2, but the bars come from the highlighted
                            ' recSymptom rows, not from a walk of the search tree.
                            nChartCategory = 3
                            sFamilyInfo = "SELECT Remedies.*, Remedies.[Sub-Class 2] As SCN2, Families.[Fami" &
                                "ly Code] As Fam1, Families.[" + sFamilyText + "] As Family1, Families_1.[Family " &
                                "Code] As Fam2, Families_1.[" + sFamilyText + "] As Family2, Families_2.[Fa" &
                                "mily Code] As Fam3, Families_2.[" + sFamilyText + "] As Family3, Famili" &
                                "es_3.[Family Code] As Fam4, Families_3.[" + sFamilyText + "] As Fami" &
                                "ly4, Families_4.[Family Code] As Fam5, Families_4.[" + sFamilyText + "] As Fami" &
                                "ly5, Families_5.[Family Code] As Fam6, Families_5.[" + sFamilyText + "] As Fami" &
                                "ly6, Classifications.[" + sClassText + "], [Sub Class 1].[" + sSubClass1Name + "], [Sub Class " &
                                "2].[" + sSubClass2Name + "] FROM [Sub Class " &
                                "2] RIGHT JOIN ([Sub Class 1] RIGHT JOIN (Classifications RIGHT JOIN ((((((Fami" &
                                "lies RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1) LE" &
                                "FT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Code]) LE" &
                                "FT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family Code]) LE" &
                                "FT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Family Code]) LE" &
                                "FT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[Family Code]) LE" &
                                "FT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5.[Family Code]) ON" &
                                " Classifications.[Class Code] = Remedies.Classification) ON [Sub Class 1].[Sub Clas" &
                                "s 1 Ref] = Remedies.[Sub-Class 1]) ON [Sub Class 2].[Sub-Class 2 Ref] = Remedies." &
                                "[Sub-Class 2] Where [" + sClassText + "]=? AND [" + sSubClass1Name + "]=? AND [" + sSubClass2Name + "]=?"

                            strFld(0) = "Abbreviation"
                            strSearch(0) = ""

                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            ' Class, Sub-Class 1 and Sub-Class 2 parts, bound in the order of the
                            ' WHERE conditions.
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(2))
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"

                            If booCompressRubric = True Then
                                For nCheckRemedyCount = 0 To recSymptom.GetUpperBound(0)
                                    If recSymptom(nCheckRemedyCount).bHighlight = True Then 'Chech only bold thingys
                                        nLine = CType(nCheckRemedyCount, Short)
                                        'Need to send arraylist of all remedies:
                                        FillData(.aChData, nLine, rstSymptom, strFld, strSearch)
                                        .nChartMax = .nChartMax + 1
                                    End If
                                Next nCheckRemedyCount
                            Else
                                For nCheckRemedyCount = 0 To recSymptom.GetUpperBound(0)
                                    If recSymptom(nCheckRemedyCount).bHighlight = True Then 'Chech only bold thingys
                                        nLine = CType(nCheckRemedyCount, Short)
                                        'Need to send arraylist of all remedies:
                                        FillData(.aChData, nLine, rstSymptom, strFld, strSearch)
                                        .nChartMax = .nChartMax + 1
                                    End If
                                Next nCheckRemedyCount
                            End If
                            ' Mode 3 marks a remedy-level chart.
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, GetLocalString("Remedies") + ": " + .sDDSearch)
                            ' Tags 4 to 7 end at 9, which the next drill-down treats like 10 and
                            ' passes to MatMedLink.
                            .Plot1.Tag = 9
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 7 Then
                            ' Tag 7: a family bar on the recSymptom path. The whole table is
                            ' loaded and then filtered in memory by the six family names, as in
                            ' Tag 3.
                            nChartCategory = 4
                            sFamilyInfo = "SELECT Remedies.*, Families.[Family Code] As Fam1, Families.[" + sFamilyText + "] As " &
                                "Family1, Families_1.[Family Code] As Fam2, Families_1.[" + sFamilyText + "] As " &
                                "Family2, Families_2.[Family Code] As Fam3, Families_2.[" + sFamilyText + "] As " &
                                "Family3, Families_3.[Family Code] As Fam4, Families_3.[" + sFamilyText + "] As " &
                                "Family4, Families_4.[Family Code] As Fam5, Families_4.[" + sFamilyText + "] As " &
                                "Family5, Families_5.[Family Code] As Fam6, Families_5.[" + sFamilyText + "] As " &
                                "Family6 FROM" &
                                " (((((Families RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1" &
                                ") LEFT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Cod" &
                                "e]) LEFT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family " &
                                "Code]) LEFT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Fami" &
                                "ly Code]) LEFT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[F" &
                                "amily Code]) LEFT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5" &
                                ".[Family Code]"
                            sFamilyFilter = "Family1='" & .sDDSearch & "' OR Family2='" & .sDDSearch & "' OR Family" &
                                "3='" & .sDDSearch & "' OR Family4='" & .sDDSearch & "' OR Family5='" & .sDDSearch &
                                "' OR Family6= '" & .sDDSearch & "'"
                            strFld(0) = "Abbreviation"
                            strSearch(0) = ""

                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            ' Only rows of the chosen family stay visible to the sort and to the
                            ' lookups made by FillData.
                            rstSymptom.RowFilter = sFamilyFilter
                            rstSymptom.Sort = "Remedy_Number"
                            If booCompressRubric = True Then
                                For nCheckRemedyCount = 0 To recSymptom.GetUpperBound(0)
                                    If recSymptom(nCheckRemedyCount).bHighlight = True Then 'Chech only bold thingys
                                        nLine = CType(nCheckRemedyCount, Short)
                                        'Need to send arraylist of all remedies:
                                        FillData(.aChData, nLine, rstSymptom, strFld, strSearch)
                                        .nChartMax = .nChartMax + 1
                                    End If
                                Next nCheckRemedyCount
                            Else
                                For nCheckRemedyCount = 0 To recSymptom.GetUpperBound(0)
                                    If recSymptom(nCheckRemedyCount).bHighlight = True Then 'Chech only bold thingys
                                        nLine = CType(nCheckRemedyCount, Short)
                                        'Need to send arraylist of all remedies:
                                        FillData(.aChData, nLine, rstSymptom, strFld, strSearch)
                                        .nChartMax = .nChartMax + 1
                                    End If
                                Next nCheckRemedyCount
                            End If
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, GetLocalString("Remedies") + ": " + .sDDSearch)
                            ' Tag 9 on the child means the next drill-down opens the remedy
                            ' through MatMedLink.
                            .Plot1.Tag = 9

                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 101 Then
                            ' Tag 101 counts the clip's own remedies directly instead of calling
                            ' FillData. Each rubric slot of row clipindex that has remedies
                            ' contributes its Drug records from Firstrem to Lastrem in ClipRem.
                            ' Each record must pass the author test, be found in the view, and
                            ' match one of this chart's leading entries.
                            nChartCategory = 1

                            ' The query also requires the Sub Class 1 row to belong to the class,
                            ' through its Class Ref column, besides linking both tables to the
                            ' remedy.
                            sFamilyInfo = "SELECT * FROM ([Sub Class 1] INNER JOIN Remedies ON [Sub Class 1].[S" &
                                "ub Class 1 Ref] = Remedies.[Sub-Class 1]) INNER JOIN [Classifications] ON ([Clas" &
                                "sifications].[Class Code] = Remedies.[Classification]) AND ([Sub Class 1].[Clas" &
                                "s Ref] = [Classifications].[Class Code]) Where [" + sClassText + "] = ?"

                            strFld(0) = sSubClass1Name
                            ' Here strSearch(0) is "Classification", which FieldisValid receives
                            ' together with each candidate row.
                            strSearch(0) = "Classification"

                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            nRubricCount = -1
                            ' ClipSymp is two-dimensional: the first index is the clip and the
                            ' second the rubric slot. GetUpperBound(1) therefore gives the last
                            ' slot, and only row clipindex is read.
                            For a = 0 To ClipSymp.GetUpperBound(1)
                                ' Slots with lCrossRef of 0 or less hold no remedies and are
                                ' skipped.
                                If ClipSymp(clipindex, a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = ClipData(clipindex, a).Firstrem To ClipData(clipindex, a).Lastrem
                                        strOne = ""
                                        remRecord = ClipRem(nCheckRemedyCount)
                                        bFoundRub = False

                                        ' Author test: Not binds to the comparison before And is
                                        ' applied, so this reads as "iCodeSrc is not -1 and
                                        ' bShowAuthors is set". Only then can a source listed in
                                        ' asAuthEx mark the remedy as excluded.
                                        If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                            bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                        End If

                                        If Not bFoundRub Then
                                            ' The folded code's last four digits are looked up, as
                                            ' in the search-tree walk, so 14567 finds
                                            ' Remedy_Number 4567.
                                            nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                            If nStart > -1 Then
                                                bFoundRub = False
                                                ' tmpasSort row 1 holds column indexes into
                                                ' tmpRepSort, and row 0 of tmpRepSort is compared
                                                ' with the remedy's Abbreviation, ignoring case.
                                                ' Example: nChartRubricStart 2 and tmpasSort(1, 0 to
                                                ' 2) = 4, 9, 1 checks tmpRepSort(0,4), (0,9) and
                                                ' (0,1).
                                                For nLine = 0 To nChartRubricStart
                                                    If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), rstSymptom(nStart)("Abbreviation"), True) = 0 Then
                                                        bFoundRub = True
                                                        Exit For
                                                    End If
                                                Next
                                                If bFoundRub Then
                                                    bFoundRub = False
                                                    ' Each label column is read in turn. DBNull values
                                                    ' are skipped; other values are uppercased and
                                                    ' counted only when FieldisValid accepts the row.
                                                    For i = 0 To strFld.GetUpperBound(0)
                                                        If Not IsDBNull(rstSymptom(nStart).Item(strFld(i))) Then
                                                            strOne = CStr(rstSymptom(nStart).Item(strFld(i))).ToUpper
                                                            If FieldisValid(strSearch(i), rstSymptom(nStart)) Then
                                                                bFoundRub = False
                                                                ' Linear search for an existing bar with the same
                                                                ' label, ignoring case. On a match, Exit For leaves
                                                                ' nCounter at its index, which the increment below
                                                                ' uses.
                                                                For nCounter = 0 To .aChData.Count - 1
                                                                    If String.Compare(.aChData(nCounter).SRem, strOne, True) = 0 Then
                                                                        bFoundRub = True
                                                                        Exit For
                                                                    End If
                                                                Next 'nCounter
                                                                If bFoundRub Then
                                                                    ' A label met three times gives one bar with Count
                                                                    ' 3; each new label starts at 1.
                                                                    .aChData.Item(nCounter).Count += 1
                                                                Else
                                                                    remData = New RCRemedy
                                                                    remData.Count = 1
                                                                    remData.SRem = strOne
                                                                    .aChData.Add(remData)
                                                                End If
                                                            End If
                                                        End If
                                                    Next i
                                                End If
                                            End If
                                            ' Here nChartMax counts every remedy that passed the
                                            ' author test, whether or not it was found in the view
                                            ' or in the leading entries.
                                            .nChartMax += 1
                                        End If
                                    Next 'nCheckRemedyCount
                                End If
                            Next
                            MoveToEndStr(.aChData, -1)
                            .nMode = 2
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode160_str) + ": " + .sDDSearch)
                            ' Tag 102 on the child expects "class,subclass1" on the next
                            ' drill-down.
                            .Plot1.Tag = 102
                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 102 Then
                            ' Tag 102: the two-part path keeps remedies of the class and Sub-Class
                            ' 1. They are counted by their Sub-Class 2 name without a FieldisValid
                            ' check.
                            nChartCategory = 2
                            sFamilyInfo = "SELECT * FROM [Sub Class 2] INNER JOIN ([Sub Class 1] INNER JOIN (Rem" &
                                "edies INNER JOIN Classifications ON Remedies.Classification = Classifications" &
                                ".[Class Code]) ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) ON " &
                                "[Sub Class 2].[Sub-Class 2 Ref] = Remedies.[Sub-Class 2] Where [" + sClassText + "]=? AND [" + sSubClass1Name + "]=?"

                            strFld(0) = sSubClass2Name

                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            strSearch(0) = "Sub-Class 2"
                            nRubricCount = -1
                            For a = 0 To ClipSymp.GetUpperBound(1)
                                If ClipSymp(clipindex, a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = ClipData(clipindex, a).Firstrem To ClipData(clipindex, a).Lastrem
                                        strOne = ""
                                        remRecord = ClipRem(nCheckRemedyCount)
                                        bFoundRub = False
                                        If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                            bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                        End If

                                        If Not bFoundRub Then
                                            nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                            If nStart > -1 Then
                                                bFoundRub = False
                                                For nLine = 0 To nChartRubricStart
                                                    If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), rstSymptom(nStart)("Abbreviation"), True) = 0 Then
                                                        bFoundRub = True
                                                        Exit For
                                                    End If
                                                Next nLine
                                                If bFoundRub Then
                                                    ' i is not assigned in this branch, so it stays at
                                                    ' its default of 0 and strFld(i) reads strFld(0),
                                                    ' the Sub-Class 2 name column. A DBNull value leaves
                                                    ' the remedy uncounted.
                                                    If Not IsDBNull(rstSymptom(nStart).Item(strFld(i))) Then
                                                        strOne = CStr(rstSymptom(nStart).Item(strFld(i))).ToUpper
                                                        bFoundRub = False
                                                        For nCounter = 0 To .aChData.Count - 1
                                                            If String.Compare(.aChData(nCounter).SRem, strOne, True) = 0 Then
                                                                bFoundRub = True
                                                                Exit For
                                                            End If
                                                        Next 'nCounter
                                                        If bFoundRub Then
                                                            .aChData.Item(nCounter).Count += 1
                                                        Else
                                                            remData = New RCRemedy
                                                            remData.Count = 1
                                                            ' The new bar's label goes through UpperLower, while
                                                            ' matching ignores case, so later remedies with the
                                                            ' same name still find this bar.
                                                            remData.SRem = UpperLower(strOne)
                                                            .aChData.Add(remData)
                                                        End If

                                                    End If
                                                End If
                                                ' In this branch nChartMax counts only remedies
                                                ' found in the view.
                                                .nChartMax += 1
                                            End If
                                        End If
                                    Next 'nCheckRemedyCount
                                End If
                            Next

                            .nMode = 0
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode160_str) + ": " + .sDDSearch)
                            ' Tag 103 next expects a three-part path.
                            .Plot1.Tag = 103
                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 103 Then
                            ' Tag 103: the three-part path narrows remedies to one Sub-Class 2,
                            ' and bars are labelled by Abbreviation. Each remedy of the clip
                            ' therefore becomes its own bar, counted once per slot it appears in.
                            nChartCategory = 3
                            sFamilyInfo = "SELECT [" + sClassText + "], * FROM Classifications INNER JOIN (([Sub Class 1] INNER" &
                                " JOIN Remedies ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) INNE" &
                                "R JOIN [Sub Class 2] ON Remedies.[Sub-Class 2] = [Sub Class 2].[Sub-Class 2 Ref" &
                                "]) ON Remedies.Classification = Classifications.[Class Code] Where [" + sClassText + "]=? AND [" + sSubClass1Name + "]=? AND [" + sSubClass2Name + "]=?"

                            strFld(0) = "Abbreviation"
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(2))
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            strSearch(0) = ""
                            nRubricCount = -1

                            For a = 0 To ClipSymp.GetUpperBound(1)
                                If ClipSymp(clipindex, a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = ClipData(clipindex, a).Firstrem To ClipData(clipindex, a).Lastrem
                                        strOne = ""
                                        remRecord = ClipRem(nCheckRemedyCount)
                                        bFoundRub = False
                                        If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                            bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                        End If

                                        If Not bFoundRub Then
                                            nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                            If nStart > -1 Then
                                                bFoundRub = False
                                                For nLine = 0 To nChartRubricStart
                                                    If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), rstSymptom(nStart)("Abbreviation"), True) = 0 Then
                                                        bFoundRub = True
                                                        Exit For
                                                    End If
                                                Next nLine
                                                If bFoundRub Then
                                                    ' strFld(i) is strFld(0), "Abbreviation", with i
                                                    ' still 0, and the value is read without a DBNull
                                                    ' check.
                                                    strOne = CStr(rstSymptom(nStart).Item(strFld(i))).ToUpper
                                                    bFoundRub = False
                                                    For nCounter = 0 To .aChData.Count - 1
                                                        If String.Compare(.aChData(nCounter).SRem, strOne, True) = 0 Then
                                                            bFoundRub = True
                                                            Exit For
                                                        End If
                                                    Next 'nCounter
                                                    If bFoundRub Then
                                                        .aChData.Item(nCounter).Count += 1
                                                    Else
                                                        remData = New RCRemedy
                                                        remData.Count = 1
                                                        remData.SRem = UpperLower(strOne)
                                                        .aChData.Add(remData)
                                                    End If
                                                End If
                                                .nChartMax += 1
                                            End If
                                        End If
                                    Next 'nCheckRemedyCount
                                End If
                            Next

                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode160_str) + ": " + .sDDSearch)
                            ' The remedy-level child gets tag 10, so a further drill-down leads to
                            ' MatMedLink.
                            .Plot1.Tag = 10
                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 104 Then
                            ' Tag 104: a family bar on the clip path. The whole table is loaded
                            ' and filtered by the six family names, and each remedy of the clip
                            ' inside that family is counted by Abbreviation.
                            nChartCategory = 4
                            sFamilyInfo = "SELECT Remedies.*, Families.[Family Code] As Fam1, Families.[" + sFamilyText + "] As " &
                                "Family1, Families_1.[Family Code] As Fam2, Families_1.[" + sFamilyText + "] As " &
                                "Family2, Families_2.[Family Code] As Fam3, Families_2.[" + sFamilyText + "] As " &
                                "Family3, Families_3.[Family Code] As Fam4, Families_3.[" + sFamilyText + "] As " &
                                "Family4, Families_4.[Family Code] As Fam5, Families_4.[" + sFamilyText + "] As " &
                                "Family5, Families_5.[Family Code] As Fam6, Families_5.[" + sFamilyText + "] As " &
                                "Family6 FROM" &
                                " (((((Families RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1" &
                                ") LEFT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Cod" &
                                "e]) LEFT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family " &
                                "Code]) LEFT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Fami" &
                                "ly Code]) LEFT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[F" &
                                "amily Code]) LEFT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5" &
                                ".[Family Code]"
                            sFamilyFilter = "Family1='" & .sDDSearch & "' OR Family2='" & .sDDSearch & "' OR Family" &
                                "3='" & .sDDSearch & "' OR Family4='" & .sDDSearch & "' OR Family5='" & .sDDSearch &
                                "' OR Family6= '" & .sDDSearch & "'"
                            strFld(0) = "Abbreviation"

                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.RowFilter = sFamilyFilter
                            rstSymptom.Sort = "Remedy_Number"
                            strSearch(0) = ""
                            nRubricCount = -1

                            For a = 0 To ClipSymp.GetUpperBound(1)
                                If ClipSymp(clipindex, a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = ClipData(clipindex, a).Firstrem To ClipData(clipindex, a).Lastrem
                                        strOne = ""
                                        remRecord = ClipRem(nCheckRemedyCount)
                                        bFoundRub = False
                                        If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                            bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                        End If

                                        If Not bFoundRub Then
                                            nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                            If nStart > -1 Then
                                                ' The Abbreviation is read and uppercased before the
                                                ' leading-entry check, so the same value is both
                                                ' compared and used as the label.
                                                strOne = CStr(rstSymptom(nStart).Item("Abbreviation")).ToUpper
                                                bFoundRub = False
                                                For nLine = 0 To nChartRubricStart
                                                    If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), strOne, True) = 0 Then
                                                        bFoundRub = True
                                                        Exit For
                                                    End If
                                                Next nLine
                                                If bFoundRub Then
                                                    bFoundRub = False
                                                    For nCounter = 0 To .aChData.Count - 1
                                                        If String.Compare(.aChData(nCounter).SRem, strOne, True) = 0 Then
                                                            bFoundRub = True
                                                            Exit For
                                                        End If
                                                    Next 'nCounter
                                                    If bFoundRub Then
                                                        .aChData.Item(nCounter).Count += 1
                                                    Else
                                                        remData = New RCRemedy
                                                        remData.Count = 1
                                                        remData.SRem = strOne
                                                        .aChData.Add(remData)
                                                    End If
                                                End If
                                                ' Counts only remedies found in the family view.
                                                .nChartMax += 1
                                            End If
                                        End If
                                    Next 'nCheckRemedyCount

                                End If
                            Next
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode160_str) + ": " + .sDDSearch)
                            .Plot1.Tag = 10
                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 8 Or Plot1.Tag = 1001 Or Plot1.Tag = 9 Or Plot1.Tag = 10 Then
                            nChartCategory = 4
                            ' lngPosMM is reset to 0, and entry 0 of lngPos receives the clicked
                            ' abbreviation, code 0, the long and common names and Y = 0 before
                            ' MatMedLink runs.
                            lngPosMM = 0
                            lngPos(0).nCodeNo = 0
                            lngPos(0).sAbb = aChData(nPoint).SRem
                            'Link to Lac MM
                            OledbCommand1 = New OleDbCommand("SELECT Long_Name, Abbrevia" &
                                "tion, [Common Name] From Remedies WHERE Abbreviation=?", OledbConnection1)
                            ' The abbreviation is bound as a parameter. Long_Name is the first
                            ' selected column, which is why Item(0) reads it below.
                            OledbCommand1.Parameters.AddWithValue("?", lngPos(0).sAbb)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)

                            'Used as code search
                            rstSymptom = New DataView(dtb)
                            ' When no remedy matches, both names are set to empty strings and
                            ' MatMedLink still runs with the abbreviation alone.
                            If rstSymptom.Count > 0 Then
                                lngPos(0).sLongname = CStr(rstSymptom(0).Item(0))
                                ' NulltoBlank receives the raw Common Name value, so a DBNull in
                                ' that column does not reach a string cast.
                                lngPos(0).sCommonname = NulltoBlank(rstSymptom(0).Item("Common Name"))
                            Else
                                lngPos(0).sLongname = ""
                                lngPos(0).sCommonname = ""
                            End If
                            lngPos(0).Y = 0

                            sRemed = aChData(nPoint).SRem 'Just to keep hold of it as this gets called later
                            Call MatMedLink()
                            ' The loop runs from 1 to Count, matching the 1-based indexing of
                            ' cChartForm, and minimizes every chart form in it.
                            For a = 1 To cChartForm.Count
                                CType(cChartForm(a), FChart).WindowState = FormWindowState.Minimized
                            Next a

                            ' On the clip path the repertory forms in cRepertForm are minimized as
                            ' well.
                            For a = 1 To cRepertForm.Count
                                CType(cRepertForm(a), FrmRepert).WindowState = FormWindowState.Minimized
                            Next a

                        ElseIf Plot1.Tag = 105 Then

                            ' Tag 105: the bars are remedies of a state. The query loads every
                            ' remedy with a non-null StateType above -1, joined to its state text
                            ' and description. RowFilter keeps the rows whose State equals the
                            ' path, and the view's Sort replaces the ORDER BY of the SQL.
                            nChartCategory = 0
                            sFamilyInfo = "SELECT Remedies.*, States.[" + sStateTypeText + "] As State, States" &
                                ".[" + sDescription + "] As Descn FROM States RIGHT JOIN Remedies ON States.[StateType] = Remedies.StateType Where not isnull(" &
                                "Remedies.StateType) and  Remedies.StateType>-1 order by States.[StateTypeTe" &
                                "xt];"
                            sFamilyFilter = "State='" & .sDDSearch & "'"

                            strFld(0) = "Abbreviation"

                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.RowFilter = sFamilyFilter
                            rstSymptom.Sort = "Remedy_Number"
                            strSearch(0) = ""

                            Dim nAss As Integer
                            ' The clip's repertory form is looked up in cRepertForm by the key "R"
                            ' followed by the clip index, for example "R2" for clipindex 2. Its
                            ' assort array supplies the bar values below.
                            Dim frm As FrmRepert = cRepertForm("R" + CStr(clipindex))
                            nRubricCount = -1

                            For a = 0 To ClipSymp.GetUpperBound(1)
                                If ClipSymp(clipindex, a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = ClipData(clipindex, a).Firstrem To ClipData(clipindex, a).Lastrem
                                        strOne = ""
                                        remRecord = ClipRem(nCheckRemedyCount)
                                        bFoundRub = False
                                        If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                            bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                        End If

                                        If Not bFoundRub Then
                                            nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                            If nStart > -1 Then
                                                strOne = CStr(rstSymptom(nStart).Item("Abbreviation")).ToUpper
                                                bFoundRub = False
                                                For nLine = 0 To nChartRubricStart
                                                    If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), strOne, True) = 0 Then
                                                        bFoundRub = True
                                                        Exit For
                                                    End If
                                                Next nLine
                                                If bFoundRub Then
                                                    ' The loop treats -1 from GetASSortIndex as "not in
                                                    ' frm.assort".
                                                    nAss = GetASSortIndex(frm.assort, strOne)
                                                    bFoundRub = False
                                                    For nCounter = 0 To .aChData.Count - 1
                                                        If String.Compare(.aChData(nCounter).SRem, strOne, True) = 0 Then
                                                            bFoundRub = True
                                                            Exit For
                                                        End If
                                                    Next 'nCounter
                                                    ' Only a new label creates a bar, and a remedy met
                                                    ' again neither adds a bar nor raises a count. Each
                                                    ' bar therefore stands for one remedy.
                                                    If Not bFoundRub Then
                                                        remData = New RCRemedy
                                                        remData.Count = 1
                                                        remData.SRem = strOne
                                                        ' When the remedy is in frm.assort, the bar takes
                                                        ' its Val2 instead of 1; for example, a Val2 of 14
                                                        ' gives Count 14.
                                                        If nAss > -1 Then remData.Count = frm.assort(nAss).Val2
                                                        .aChData.Add(remData)
                                                    End If
                                                End If
                                                .nChartMax += 1
                                            End If
                                        End If
                                    Next 'nCheckRemedyCount
                                End If
                            Next
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode160_str) + ": " + .sDDSearch)
                            ' State and family charts on this path end at tag 107, which handles
                            ' the next drill-down through MatMedLink.
                            .Plot1.Tag = 107

                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 106 Then

                            ' Tag 106: the family variant of Tag 105. It uses the same six-name
                            ' family filter as Tags 3 and 104 and the same frm.assort Val2 values.
                            nChartCategory = 0
                            sFamilyInfo = "SELECT Remedies.*, Families.[Family Code] As Fam1, Families.[" + sFamilyText + "] As " &
                                "Family1, Families_1.[Family Code] As Fam2, Families_1.[" + sFamilyText + "] As " &
                                "Family2, Families_2.[Family Code] As Fam3, Families_2.[" + sFamilyText + "] As " &
                                "Family3, Families_3.[Family Code] As Fam4, Families_3.[" + sFamilyText + "] As " &
                                "Family4, Families_4.[Family Code] As Fam5, Families_4.[" + sFamilyText + "] As " &
                                "Family5, Families_5.[Family Code] As Fam6, Families_5.[" + sFamilyText + "] As " &
                                "Family6 FROM" &
                                " (((((Families RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1" &
                                ") LEFT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Cod" &
                                "e]) LEFT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family " &
                                "Code]) LEFT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Fami" &
                                "ly Code]) LEFT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[F" &
                                "amily Code]) LEFT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5" &
                                ".[Family Code]"
                            sFamilyFilter = "Family1='" & .sDDSearch & "' OR Family2='" & .sDDSearch & "' OR Family" &
                                "3='" & .sDDSearch & "' OR Family4='" & .sDDSearch & "' OR Family5='" & .sDDSearch &
                                "' OR Family6= '" & .sDDSearch & "'"
                            strFld(0) = "Abbreviation"

                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.RowFilter = sFamilyFilter
                            rstSymptom.Sort = "Remedy_Number"
                            strSearch(0) = ""

                            ' Same clip repertory form, same "R" plus clip index key as in Tag
                            ' 105.
                            Dim frm As FrmRepert = cRepertForm("R" + CStr(clipindex))
                            nRubricCount = -1
                            Dim nAss As Integer

                            For a = 0 To ClipSymp.GetUpperBound(1)
                                If ClipSymp(clipindex, a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = ClipData(clipindex, a).Firstrem To ClipData(clipindex, a).Lastrem
                                        strOne = ""
                                        remRecord = ClipRem(nCheckRemedyCount)
                                        bFoundRub = False
                                        If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                            bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                        End If

                                        If Not bFoundRub Then
                                            nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                            If nStart > -1 Then
                                                strOne = CStr(rstSymptom(nStart).Item("Abbreviation")).ToUpper
                                                bFoundRub = False
                                                For nLine = 0 To nChartRubricStart
                                                    If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), strOne, True) = 0 Then
                                                        bFoundRub = True
                                                        Exit For
                                                    End If
                                                Next nLine
                                                If bFoundRub Then
                                                    nAss = GetASSortIndex(frm.assort, strOne)
                                                    bFoundRub = False
                                                    For nCounter = 0 To .aChData.Count - 1
                                                        If String.Compare(.aChData(nCounter).SRem, strOne, True) = 0 Then
                                                            bFoundRub = True
                                                            Exit For
                                                        End If
                                                    Next 'nCounter
                                                    If Not bFoundRub Then
                                                        remData = New RCRemedy
                                                        remData.Count = 1
                                                        remData.SRem = strOne
                                                        If nAss > -1 Then remData.Count = frm.assort(nAss).Val2
                                                        .aChData.Add(remData)
                                                    End If
                                                End If
                                                .nChartMax += 1
                                            End If
                                        End If
                                    Next 'nCheckRemedyCount
                                End If
                            Next
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            ' The title adds the localized "Visionary" text between the prefix and
                            ' the path.
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode160_str) + " " + GetLocalString("Visionary") + ": " + .sDDSearch)
                            .Plot1.Tag = 107

                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 107 Then
                            ' Tag 107 opens the clicked remedy through MatMedLink like tag 10, but
                            ' instead of minimizing the repertory forms it minimizes fRSD and
                            ' closes fRSD.MyOwner when they exist.
                            nChartCategory = 4
                            lngPosMM = 0
                            lngPos(0).nCodeNo = 0
                            lngPos(0).sAbb = aChData(nPoint).SRem
                            'Link to Lac MM
                            OledbCommand1 = New OleDbCommand("SELECT Long_Name, Abbrevia" &
                                "tion, [Common Name] FROM Remedies WHERE Abbreviation=?", OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", lngPos(0).sAbb)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)

                            'Used as code search
                            rstSymptom = New DataView(dtb)

                            If rstSymptom.Count > 0 Then
                                lngPos(0).sLongname = CStr(rstSymptom(0).Item(0))
                                lngPos(0).sCommonname = NulltoBlank(rstSymptom(0).Item("Common Name"))
                            Else
                                lngPos(0).sLongname = ""
                                lngPos(0).sCommonname = ""
                            End If
                            lngPos(0).Y = 0

                            sRemed = aChData(nPoint).SRem 'Just to keep hold of it as this gets called later

                            Call MatMedLink()
                            For a = 1 To cChartForm.Count
                                CType(cChartForm(a), FChart).WindowState = FormWindowState.Minimized
                            Next a
                            If Not IsNothing(fRSD) Then
                                fRSD.WindowState = FormWindowState.Minimized
                                If Not IsNothing(fRSD.MyOwner) Then fRSD.MyOwner.Close()
                            End If
                            ' The cursor is reset here, and the Finally resets it again on every
                            ' path.
                            Me.Cursor = Cursors.Default

                        End If
                    End With
                Else

                    ' Off the clip path: the same tag ladder, with remedies drawn from alRem,
                    ' recSymptom or the one-dimensional lClip arrays.
                    With frmDrillDownChart
                        Me.Cursor = Cursors.WaitCursor
                        If sDDSearch.Length > 0 Then
                            .sDDSearch = sDDSearch + "," + aChData(nPoint).SRem
                        Else
                            .sDDSearch = aChData(nPoint).SRem
                        End If
                        .clipindex = clipindex 'clip form is using this form
                        .nChartMax = 0

                        ' Chains without a clip index: 0→1→2→10, 3→10, 4→5→6→9, 7→9,
                        ' 101→102→103→10, 104→10, 1002→1003→1004→10, 1005→10. Levels 9, 10, 11
                        ' and 1001 open the materia medica.
                        If Plot1.Tag = 0 Then
                            nChartCategory = 1
                            ' Unlike the clip path's Tag 0 query, this join also requires the Sub
                            ' Class 2 row to belong to the Sub Class 1 row through Sub-Class 1
                            ' Ref.
                            sFamilyInfo = "SELECT * FROM ([Sub Class 1] INNER JOIN (Remedies INNER JOIN Classifications ON Remedies.Classification = Classifications.[Class Code]) ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) INNER JOIN [Sub Class 2] ON ([Sub Class 2].[Sub-Class 2 Ref] = Remedies.[Sub-Class 2]) AND ([Sub Class 1].[Sub Class 1 Ref] = [Sub Class 2].[Sub-Class 1 Ref]) Where [" + sClassText + "]=?"
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            strFld(0) = sSubClass1Name
                            strSearch(0) = "Sub-Class 1"
                            'Need to send arraylist of all remedies:
                            FillDataSrchFromArrayList(.aChData, alRem, rstSymptom, strFld, strSearch, False)
                            .nMode = 2

                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, GetLocalString("Kingdom") + ": " + .sDDSearch)
                            .Plot1.Tag = 1
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 1 Then
                            nChartCategory = 2
                            ' The join again ties Sub Class 2 to its Sub Class 1 row. The two path
                            ' parts fill the class and Sub-Class 1 conditions in order.
                            sFamilyInfo = "SELECT * FROM Classifications INNER JOIN (([Sub Class 1] INNER JOIN" &
                                " Remedies ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) INNER JOI" &
                                "N [Sub Class 2] ON ([Sub Class 2].[Sub-Class 2 Ref] = Remedies.[Sub-Class 2]) A" &
                                "ND ([Sub Class 1].[Sub Class 1 Ref] = [Sub Class 2].[Sub-Class 1 Ref])) O" &
                                "N Remedies.Classification = Classifications.[Class Code] Where [" + sClassText + "]=? AND [" + sSubClass1Name + "]=?"
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            strFld(0) = sSubClass2Name
                            strSearch(0) = "Sub-Class 2"
                            'Need to send arraylist of all remedies:
                            FillDataSrchFromArrayList(.aChData, alRem, rstSymptom, strFld, strSearch, False)
                            .nMode = 0
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode160_str) + ": " + .sDDSearch)
                            .Plot1.Tag = 2
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 2 Then
                            ' Tag 2 off the clip path counts the remedies of alRem directly, with
                            ' no walk of the search results tree and no progress form.
                            nChartCategory = 3
                            sFamilyInfo = "SELECT Remedies.*, Remedies.[Sub-Class 2] As SCN2, Families.[Fami" &
                                "ly Code] As Fam1, Families.[" + sFamilyText + "] As Family1, Families_1.[Family " &
                                "Code] As Fam2, Families_1.[" + sFamilyText + "] As Family2, Families_2.[Fa" &
                                "mily Code] As Fam3, Families_2.[" + sFamilyText + "] As Family3, Famili" &
                                "es_3.[Family Code] As Fam4, Families_3.[" + sFamilyText + "] As Fami" &
                                "ly4, Families_4.[Family Code] As Fam5, Families_4.[" + sFamilyText + "] As Fami" &
                                "ly5, Families_5.[Family Code] As Fam6, Families_5.[" + sFamilyText + "] As Fami" &
                                "ly6, Classifications.[" + sClassText + "], [Sub Class 1].[" + sSubClass1Name + "], [Sub Class " &
                                "2].[" + sSubClass2Name + "] FROM [Sub Class " &
                                "2] RIGHT JOIN ([Sub Class 1] RIGHT JOIN (Classifications RIGHT JOIN ((((((Fami" &
                                "lies RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1) LE" &
                                "FT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Code]) LE" &
                                "FT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family Code]) LE" &
                                "FT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Family Code]) LE" &
                                "FT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[Family Code]) LE" &
                                "FT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5.[Family Code]) ON" &
                                " Classifications.[Class Code] = Remedies.Classification) ON [Sub Class 1].[Sub Clas" &
                                "s 1 Ref] = Remedies.[Sub-Class 1]) ON [Sub Class 2].[Sub-Class 2 Ref] = Remedies." &
                                "[Sub-Class 2] Where [" + sClassText + "]=? AND [" + sSubClass1Name + "]=? AND [" + sSubClass2Name + "]=?"
                            strFld(0) = "Abbreviation"
                            strSearch(0) = ""
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(2))
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            FillDataSrchFromArrayList(.aChData, alRem, rstSymptom, strFld, strSearch, False)
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            ' The title is a fixed localized text with no path appended.
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode151_str))
                            .Plot1.Tag = 10
                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 3 Then
                            ' Tag 3 off the clip path: the family filter is applied to the whole
                            ' table, and the bars come from alRem.
                            nChartCategory = 4
                            sFamilyInfo = "SELECT Remedies.*, Families.[Family Code] As Fam1, Families.[" + sFamilyText + "] As " &
                                "Family1, Families_1.[Family Code] As Fam2, Families_1.[" + sFamilyText + "] As " &
                                "Family2, Families_2.[Family Code] As Fam3, Families_2.[" + sFamilyText + "] As " &
                                "Family3, Families_3.[Family Code] As Fam4, Families_3.[" + sFamilyText + "] As " &
                                "Family4, Families_4.[Family Code] As Fam5, Families_4.[" + sFamilyText + "] As " &
                                "Family5, Families_5.[Family Code] As Fam6, Families_5.[" + sFamilyText + "] As " &
                                "Family6 FROM" &
                                " (((((Families RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1" &
                                ") LEFT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Cod" &
                                "e]) LEFT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family " &
                                "Code]) LEFT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Fami" &
                                "ly Code]) LEFT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[F" &
                                "amily Code]) LEFT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5" &
                                ".[Family Code]"
                            sFamilyFilter = "Family1='" & .sDDSearch & "' OR Family2='" & .sDDSearch & "' OR Family" &
                                "3='" & .sDDSearch & "' OR Family4='" & .sDDSearch & "' OR Family5='" & .sDDSearch &
                                "' OR Family6= '" & .sDDSearch & "'"
                            strFld(0) = "Abbreviation"
                            strSearch(0) = ""
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.RowFilter = sFamilyFilter
                            rstSymptom.Sort = "Remedy_Number"

                            FillDataSrchFromArrayList(.aChData, alRem, rstSymptom, strFld, strSearch, False)
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode151_str))
                            .Plot1.Tag = 10
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 4 Then
                            ' Tag 4 off the clip path has no booCompressRubric test. Each
                            ' highlighted recSymptom row goes to FillData once, and nChartMax
                            ' counts those rows.
                            .nMode = 2
                            nChartCategory = 1
                            sFamilyInfo = "SELECT * FROM [Sub Class 2] INNER JOIN ([Sub Class 1] INNER JOIN (Rem" &
                                "edies INNER JOIN Classifications ON Remedies.Classification = Classifications.[C" &
                                "lass Code]) ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) ON [Sub" &
                                " Class 2].[Sub-Class 2 Ref] = Remedies.[Sub-Class 2] Where [" + sClassText + "] = ?"
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            strFld(0) = sSubClass1Name
                            strSearch(0) = "Sub-Class 1"
                            For nCheckRemedyCount = 0 To recSymptom.GetUpperBound(0)
                                If recSymptom(nCheckRemedyCount).bHighlight = True Then 'Chech only bold thingys
                                    nLine = CType(nCheckRemedyCount, Short)
                                    'Need to send arraylist of all remedies:
                                    FillData(.aChData, nLine, rstSymptom, strFld, strSearch)
                                    .nChartMax = .nChartMax + 1
                                End If
                            Next nCheckRemedyCount
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, GetLocalString("Kingdom") + ": " + .sDDSearch)
                            .Plot1.Tag = 5
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 5 Then
                            ' Tag 5 off the clip path: strSearch(0) is set before the query and
                            ' not changed afterwards, so FillData receives "Sub-Class 1" alongside
                            ' the Sub-Class 2 name column.
                            nChartCategory = 2
                            strSearch(0) = "Sub-Class 1"
                            sFamilyInfo = "SELECT * FROM Classifications INNER JOIN (([Sub Class 1] INNER JOIN " &
                                "Remedies ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) INNER JOI" &
                                "N [Sub Class 2] ON Remedies.[Sub-Class 2] = [Sub Class 2].[Sub-Class 2 Ref]) ON" &
                                " Remedies.Classification = Classifications.[Class Code] Where [" + sClassText + "]=? AND [" + sSubClass1Name + "]=?"
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            strFld(0) = sSubClass2Name
                            For nCheckRemedyCount = 0 To recSymptom.GetUpperBound(0)
                                If recSymptom(nCheckRemedyCount).bHighlight = True Then 'Chech only bold thingys
                                    nLine = CType(nCheckRemedyCount, Short)
                                    'Need to send arraylist of all remedies:
                                    FillData(.aChData, nLine, rstSymptom, strFld, strSearch)
                                    .nChartMax = .nChartMax + 1
                                End If
                            Next nCheckRemedyCount
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, .sDDSearch)
                            .Plot1.Tag = 6
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 6 Then
                            ' Tag 6 off the clip path: the six-way family join narrowed by all
                            ' three path parts, with the bars taken from highlighted recSymptom
                            ' rows.
                            nChartCategory = 3
                            sFamilyInfo = "SELECT Remedies.*, Remedies.[Sub-Class 2] As SCN2, Families.[Fami" &
                                "ly Code] As Fam1, Families.[" + sFamilyText + "] As Family1, Families_1.[Family " &
                                "Code] As Fam2, Families_1.[" + sFamilyText + "] As Family2, Families_2.[Fa" &
                                "mily Code] As Fam3, Families_2.[" + sFamilyText + "] As Family3, Famili" &
                                "es_3.[Family Code] As Fam4, Families_3.[" + sFamilyText + "] As Fami" &
                                "ly4, Families_4.[Family Code] As Fam5, Families_4.[" + sFamilyText + "] As Fami" &
                                "ly5, Families_5.[Family Code] As Fam6, Families_5.[" + sFamilyText + "] As Fami" &
                                "ly6, Classifications.[" + sClassText + "], [Sub Class 1].[" + sSubClass1Name + "], [Sub Class " &
                                "2].[" + sSubClass2Name + "] FROM [Sub Class " &
                                "2] RIGHT JOIN ([Sub Class 1] RIGHT JOIN (Classifications RIGHT JOIN ((((((Fami" &
                                "lies RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1) LE" &
                                "FT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Code]) LE" &
                                "FT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family Code]) LE" &
                                "FT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Family Code]) LE" &
                                "FT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[Family Code]) LE" &
                                "FT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5.[Family Code]) ON" &
                                " Classifications.[Class Code] = Remedies.Classification) ON [Sub Class 1].[Sub Clas" &
                                "s 1 Ref] = Remedies.[Sub-Class 1]) ON [Sub Class 2].[Sub-Class 2 Ref] = Remedies." &
                                "[Sub-Class 2] Where [" + sClassText + "]=? AND [" + sSubClass1Name + "]=? AND [" + sSubClass2Name + "]=?"
                            strFld(0) = "Abbreviation"
                            strSearch(0) = ""
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(2))
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            For nCheckRemedyCount = 0 To recSymptom.GetUpperBound(0)
                                If recSymptom(nCheckRemedyCount).bHighlight = True Then 'Chech only bold thingys
                                    nLine = CType(nCheckRemedyCount, Short)
                                    'Need to send arraylist of all remedies:
                                    FillData(.aChData, nLine, rstSymptom, strFld, strSearch)
                                    .nChartMax = .nChartMax + 1
                                End If
                            Next nCheckRemedyCount
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, GetLocalString("Remedies") + ": " + .sDDSearch)
                            .Plot1.Tag = 9
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 7 Then
                            ' Tag 7 off the clip path: the family filter over the whole table,
                            ' with the bars taken from highlighted recSymptom rows.
                            nChartCategory = 4
                            sFamilyInfo = "SELECT Remedies.*, Families.[Family Code] As Fam1, Families.[" + sFamilyText + "] As " &
                                "Family1, Families_1.[Family Code] As Fam2, Families_1.[" + sFamilyText + "] As " &
                                "Family2, Families_2.[Family Code] As Fam3, Families_2.[" + sFamilyText + "] As " &
                                "Family3, Families_3.[Family Code] As Fam4, Families_3.[" + sFamilyText + "] As " &
                                "Family4, Families_4.[Family Code] As Fam5, Families_4.[" + sFamilyText + "] As " &
                                "Family5, Families_5.[Family Code] As Fam6, Families_5.[" + sFamilyText + "] As " &
                                "Family6 FROM" &
                                " (((((Families RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1" &
                                ") LEFT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Cod" &
                                "e]) LEFT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family " &
                                "Code]) LEFT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Fami" &
                                "ly Code]) LEFT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[F" &
                                "amily Code]) LEFT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5" &
                                ".[Family Code]"
                            sFamilyFilter = "Family1='" & .sDDSearch & "' OR Family2='" & .sDDSearch & "' OR Family" &
                                "3='" & .sDDSearch & "' OR Family4='" & .sDDSearch & "' OR Family5='" & .sDDSearch &
                                "' OR Family6= '" & .sDDSearch & "'"
                            strFld(0) = "Abbreviation"
                            strSearch(0) = ""
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.RowFilter = sFamilyFilter
                            rstSymptom.Sort = "Remedy_Number"
                            For nCheckRemedyCount = 0 To recSymptom.GetUpperBound(0)
                                If recSymptom(nCheckRemedyCount).bHighlight = True Then 'Chech only bold thingys
                                    nLine = CType(nCheckRemedyCount, Short)
                                    'Need to send arraylist of all remedies:
                                    FillData(.aChData, nLine, rstSymptom, strFld, strSearch)
                                    .nChartMax = .nChartMax + 1
                                End If
                            Next nCheckRemedyCount
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, GetLocalString("Remedies") + ": " + .sDDSearch)
                            .Plot1.Tag = 9
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 101 Then
                            ' Tag 101 off the clip path: lClipSymp is one-dimensional, and
                            ' alClipData and lClipRem are read with the same indexes, so slot a's
                            ' remedies lie from alClipData(a).Firstrem to Lastrem in lClipRem.
                            nChartCategory = 1
                            sFamilyInfo = "SELECT * FROM ([Sub Class 1] INNER JOIN Remedies ON [Sub Class 1].[S" &
                                "ub Class 1 Ref] = Remedies.[Sub-Class 1]) INNER JOIN [Classifications] ON ([Clas" &
                                "sifications].[Class Code] = Remedies.[Classification]) AND ([Sub Class 1].[Clas" &
                                "s Ref] = [Classifications].[Class Code]) Where [" + sClassText + "] = ?"
                            strFld(0) = sSubClass1Name
                            strSearch(0) = "Sub-Class 1"
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            nRubricCount = -1

                            For a = 0 To lClipSymp.GetUpperBound(0)
                                If lClipSymp(a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = alClipData(a).Firstrem To alClipData(a).Lastrem
                                        strOne = ""
                                        remRecord = lClipRem(nCheckRemedyCount)
                                        ' Remedies with iCodeRem -1 are passed over before the
                                        ' author test, and they are not counted in nChartMax.
                                        If Not remRecord.iCodeRem = -1 Then
                                            bFoundRub = False
                                            If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                                bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                            End If

                                            If Not bFoundRub Then
                                                nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                                If nStart > -1 Then
                                                    bFoundRub = False
                                                    For nLine = 0 To nChartRubricStart
                                                        If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), rstSymptom(nStart)("Abbreviation"), True) = 0 Then
                                                            bFoundRub = True
                                                            Exit For
                                                        End If
                                                    Next nLine
                                                    If bFoundRub Then
                                                        bFoundRub = False
                                                        ' UBound(strFld) equals strFld.GetUpperBound(0),
                                                        ' which is 0 after the ReDim, so this loop makes a
                                                        ' single pass.
                                                        For i = 0 To UBound(strFld)
                                                            If Not IsDBNull(rstSymptom(nStart).Item(strFld(i))) Then
                                                                strOne = CStr(rstSymptom(nStart).Item(strFld(i))).ToUpper
                                                                If FieldisValid(strSearch(i), rstSymptom(nStart)) Then
                                                                    bFoundRub = False
                                                                    For nCounter = 0 To .aChData.Count - 1
                                                                        If String.Compare(.aChData(nCounter).SRem, strOne, True) = 0 Then
                                                                            bFoundRub = True
                                                                            Exit For
                                                                        End If
                                                                    Next 'nCounter
                                                                    If bFoundRub Then
                                                                        .aChData.Item(nCounter).Count += 1
                                                                    Else
                                                                        remData = New RCRemedy
                                                                        remData.Count = 1
                                                                        ' The new bar's label goes through UpperLower, and
                                                                        ' matching stays case-insensitive.
                                                                        remData.SRem = UpperLower(strOne)
                                                                        .aChData.Add(remData)
                                                                    End If
                                                                End If
                                                            End If
                                                        Next i
                                                    End If
                                                End If
                                            End If
                                            ' Counts every remedy with a code other than -1,
                                            ' including those excluded by author or not found in
                                            ' the view.
                                            .nChartMax += 1
                                        End If
                                    Next 'nCheckRemedyCount
                                End If
                            Next
                            .nMode = 2
                            MoveToEndStr(.aChData, -1)
                            ' Both parts of the title are localized texts; the path is not shown.
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode160_str) + ": " + LocGetStr(ELocGuruStringID.Hardcode162_str))
                            .Plot1.Tag = 102
                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 102 Then
                            nChartCategory = 2
                            sFamilyInfo = "SELECT * FROM [Sub Class 2] INNER JOIN ([Sub Class 1] INNER JOIN (Rem" &
                                "edies INNER JOIN Classifications ON Remedies.Classification = Classifications" &
                                ".[Class Code]) ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) ON " &
                                "[Sub Class 2].[Sub-Class 2 Ref] = Remedies.[Sub-Class 2] Where [" + sClassText + "]=? AND [" + sSubClass1Name + "]=?"
                            strFld(0) = sSubClass2Name
                            strSearch(0) = "Sub-Class 2"
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            nRubricCount = -1
                            ' UBound(lClipSymp) gives the same last index as GetUpperBound(0).
                            For a = 0 To UBound(lClipSymp)
                                If lClipSymp(a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = alClipData(a).Firstrem To alClipData(a).Lastrem
                                        strOne = ""
                                        remRecord = lClipRem(nCheckRemedyCount)
                                        If Not remRecord.iCodeRem = -1 Then
                                            bFoundRub = False
                                            If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                                bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                            End If

                                            If Not bFoundRub Then
                                                nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                                If nStart > -1 Then
                                                    bFoundRub = False
                                                    For nLine = 0 To nChartRubricStart
                                                        If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), rstSymptom(nStart)("Abbreviation"), True) = 0 Then
                                                            bFoundRub = True
                                                            Exit For
                                                        End If
                                                    Next
                                                    If bFoundRub Then
                                                        ' i has not been assigned in this branch and stays
                                                        ' 0, so strFld(i) is strFld(0), the Sub-Class 2 name
                                                        ' column.
                                                        If Not IsDBNull(rstSymptom(nStart).Item(strFld(i))) Then
                                                            strOne = CStr(rstSymptom(nStart).Item(strFld(i))).ToUpper
                                                            bFoundRub = False
                                                            For nCounter = 0 To .aChData.Count - 1
                                                                If String.Compare(.aChData(nCounter).SRem, strOne, True) = 0 Then
                                                                    bFoundRub = True
                                                                    Exit For
                                                                End If
                                                            Next 'nCounter
                                                            If bFoundRub Then
                                                                .aChData.Item(nCounter).Count += 1
                                                            Else
                                                                remData = New RCRemedy
                                                                remData.Count = 1
                                                                remData.SRem = UpperLower(strOne)
                                                                .aChData.Add(remData)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' Placed outside every test, so nChartMax counts every
                                        ' slot from Firstrem to Lastrem, including codes of -1 and
                                        ' excluded authors.
                                        .nChartMax += 1
                                    Next 'nCheckRemedyCount
                                End If
                            Next

                            .nMode = 0
                            MoveToEndStr(.aChData, -1)
                            ' The title ends with fixed English text instead of the path.
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode160_str) + ": Detailed Sub Kingdoms")
                            .Plot1.Tag = 103
                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 103 Then
                            ' Tag 103 off the clip path: a three-part path to one Sub-Class 2,
                            ' with each clip remedy counted by Abbreviation.
                            nChartCategory = 3

                            sFamilyInfo = "SELECT [" + sClassText + "], * FROM Classifications INNER JOIN (([Sub Class 1] INNER" &
                                " JOIN Remedies ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) INNE" &
                                "R JOIN [Sub Class 2] ON Remedies.[Sub-Class 2] = [Sub Class 2].[Sub-Class 2 Ref" &
                                "]) ON Remedies.Classification = Classifications.[Class Code] Where [" + sClassText + "]=? AND [" + sSubClass1Name + "]=? AND [" + sSubClass2Name + "]=?"
                            strFld(0) = "Abbreviation"
                            strSearch(0) = ""
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(2))
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            nRubricCount = -1

                            For a = 0 To lClipSymp.GetUpperBound(0)
                                If lClipSymp(a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = alClipData(a).Firstrem To alClipData(a).Lastrem
                                        strOne = ""
                                        remRecord = lClipRem(nCheckRemedyCount)
                                        If Not remRecord.iCodeRem = -1 Then
                                            bFoundRub = False
                                            If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                                bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                            End If
                                            If Not bFoundRub Then
                                                nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                                If nStart > -1 Then
                                                    bFoundRub = False
                                                    For nLine = 0 To nChartRubricStart
                                                        If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), rstSymptom(nStart)("Abbreviation"), True) = 0 Then
                                                            bFoundRub = True
                                                            Exit For
                                                        End If
                                                    Next nLine
                                                    If bFoundRub Then
                                                        ' strFld(i) is strFld(0), "Abbreviation", since i
                                                        ' keeps its default of 0 in this branch.
                                                        strOne = CStr(rstSymptom(nStart).Item(strFld(i))).ToUpper
                                                        bFoundRub = False
                                                        For nCounter = 0 To .aChData.Count - 1
                                                            If String.Compare(.aChData(nCounter).SRem, strOne, True) = 0 Then
                                                                bFoundRub = True
                                                                Exit For
                                                            End If
                                                        Next 'nCounter
                                                        If bFoundRub Then
                                                            .aChData.Item(nCounter).Count += 1
                                                        Else
                                                            remData = New RCRemedy
                                                            remData.Count = 1
                                                            remData.SRem = UpperLower(strOne)
                                                            .aChData.Add(remData)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' Counts every slot, whatever the remedy's code or author.
                                        .nChartMax += 1
                                    Next 'nCheckRemedyCount
                                End If
                            Next
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode151_str))
                            .Plot1.Tag = 10
                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 104 Then
                            ' Tag 104 off the clip path: a family bar counted from the lClip
                            ' arrays without a -1 code check. A -1 code's Mod 10000 lookup simply
                            ' returns no row.
                            nChartCategory = 4

                            sFamilyInfo = "SELECT Remedies.*, Families.[Family Code] As Fam1, Families.[" + sFamilyText + "] As " &
                                "Family1, Families_1.[Family Code] As Fam2, Families_1.[" + sFamilyText + "] As " &
                                "Family2, Families_2.[Family Code] As Fam3, Families_2.[" + sFamilyText + "] As " &
                                "Family3, Families_3.[Family Code] As Fam4, Families_3.[" + sFamilyText + "] As " &
                                "Family4, Families_4.[Family Code] As Fam5, Families_4.[" + sFamilyText + "] As " &
                                "Family5, Families_5.[Family Code] As Fam6, Families_5.[" + sFamilyText + "] As " &
                                "Family6 FROM" &
                                " (((((Families RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1" &
                                ") LEFT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Cod" &
                                "e]) LEFT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family " &
                                "Code]) LEFT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Fami" &
                                "ly Code]) LEFT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[F" &
                                "amily Code]) LEFT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5" &
                                ".[Family Code]"
                            sFamilyFilter = "Family1='" & .sDDSearch & "' OR Family2='" & .sDDSearch & "' OR Family" &
                                "3='" & .sDDSearch & "' OR Family4='" & .sDDSearch & "' OR Family5='" & .sDDSearch &
                                "' OR Family6= '" & .sDDSearch & "'"
                            strFld(0) = "Abbreviation"
                            strSearch(0) = ""
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.RowFilter = sFamilyFilter
                            rstSymptom.Sort = "Remedy_Number"
                            nRubricCount = -1

                            For a = 0 To lClipSymp.GetUpperBound(0)
                                If lClipSymp(a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = alClipData(a).Firstrem To alClipData(a).Lastrem
                                        strOne = ""
                                        remRecord = lClipRem(nCheckRemedyCount)
                                        bFoundRub = False
                                        If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                            bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                        End If
                                        If Not bFoundRub Then
                                            nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                            If nStart > -1 Then
                                                ' UCase gives the same uppercased label that ToUpper
                                                ' gives in the other branches.
                                                strOne = UCase(CStr(rstSymptom(nStart).Item("Abbreviation")))
                                                bFoundRub = False
                                                For nLine = 0 To nChartRubricStart
                                                    If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), strOne, True) = 0 Then
                                                        bFoundRub = True
                                                        Exit For
                                                    End If
                                                Next 'nLine
                                                If bFoundRub Then
                                                    bFoundRub = False
                                                    For nCounter = 0 To .aChData.Count - 1
                                                        If String.Compare(.aChData(nCounter).SRem, strOne, True) = 0 Then
                                                            bFoundRub = True
                                                            Exit For
                                                        End If
                                                    Next 'nCounter
                                                    If bFoundRub Then
                                                        .aChData.Item(nCounter).Count += 1
                                                    Else
                                                        remData = New RCRemedy
                                                        remData.Count = 1
                                                        remData.SRem = UpperLower(strOne)
                                                        .aChData.Add(remData)
                                                    End If
                                                End If
                                                ' Counts only remedies found in the family view.
                                                .nChartMax += 1
                                            End If
                                        End If
                                    Next 'nCheckRemedyCount
                                End If
                            Next
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.Hardcode151_str))
                            .Plot1.Tag = 10
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 1002 Then
                            ' Tag 1002 starts the search-result chain. It counts like Tag 101 off
                            ' the clip path, but its title carries the search text typed into
                            ' fSrch.Text1.
                            nChartCategory = 1
                            sFamilyInfo = "SELECT * FROM ([Sub Class 1] INNER JOIN Remedies ON [Sub Class 1].[S" &
                                "ub Class 1 Ref] = Remedies.[Sub-Class 1]) INNER JOIN [Classifications] ON ([Clas" &
                                "sifications].[Class Code] = Remedies.[Classification]) AND ([Sub Class 1].[Clas" &
                                "s Ref] = [Classifications].[Class Code]) Where [" + sClassText + "] = ?"
                            strFld(0) = sSubClass1Name
                            strSearch(0) = "Sub-Class 1"
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            nRubricCount = -1

                            For a = 0 To UBound(lClipSymp)
                                If lClipSymp(a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = alClipData(a).Firstrem To alClipData(a).Lastrem
                                        strOne = ""
                                        remRecord = lClipRem(nCheckRemedyCount)
                                        If Not remRecord.iCodeRem = -1 Then
                                            bFoundRub = False
                                            If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                                bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                            End If

                                            If Not bFoundRub Then
                                                nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                                If nStart > -1 Then
                                                    bFoundRub = False
                                                    For nLine = 0 To nChartRubricStart
                                                        If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), rstSymptom(nStart)("Abbreviation"), True) = 0 Then
                                                            bFoundRub = True
                                                            Exit For
                                                        End If
                                                    Next nLine
                                                    If bFoundRub Then
                                                        bFoundRub = False
                                                        For i = 0 To UBound(strFld)
                                                            If Not IsDBNull(rstSymptom(nStart).Item(strFld(i))) Then
                                                                strOne = CStr(rstSymptom(nStart).Item(strFld(i))).ToUpper
                                                                If FieldisValid(strSearch(i), rstSymptom(nStart)) Then
                                                                    bFoundRub = False
                                                                    For nCounter = 0 To .aChData.Count - 1
                                                                        If String.Compare(.aChData(nCounter).SRem, strOne, True) = 0 Then
                                                                            bFoundRub = True
                                                                            Exit For
                                                                        End If
                                                                    Next 'nCounter
                                                                    If bFoundRub Then
                                                                        .aChData.Item(nCounter).Count += 1
                                                                    Else
                                                                        remData = New RCRemedy
                                                                        remData.Count = 1
                                                                        remData.SRem = UpperLower(strOne)
                                                                        .aChData.Add(remData)
                                                                    End If
                                                                End If
                                                            End If
                                                        Next i
                                                    End If
                                                End If
                                            End If
                                            ' Counts every remedy whose code is not -1, as in Tag
                                            ' 101.
                                            .nChartMax += 1
                                        End If
                                    Next 'nCheckRemedyCount
                                End If
                            Next

                            .nMode = 2
                            MoveToEndStr(.aChData, -1)
                            ' Each line break of the search text becomes " or ", so several search
                            ' lines read as one phrase in the title.
                            strSearch2 = fSrch.Text1.Text.Replace(vbCrLf, " or ")
                            ' Example: "fear", a line break, "anxiety" and a final line break
                            ' become "fear or anxiety or ". The last " or " starts at Length - 4,
                            ' so it is cut to "fear or anxiety". Text without a final line break
                            ' is left as it is.
                            If strSearch2.LastIndexOf(" or ") > -1 And strSearch2.LastIndexOf(" or ") > -1 And strSearch2.LastIndexOf(" or ") = strSearch2.Length - 4 Then
                                strSearch2 = strSearch2.Substring(0, strSearch2.Length - 4)
                            End If
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.HardCode32_str) + " " + LocGetStr(ELocGuruStringID.Hardcode66_str) + ": " + .sDDSearch + " " + strSearch2)
                            ' Tag 1003 next expects "class,subclass1" in the path.
                            .Plot1.Tag = 1003
                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 1003 Then
                            ' Tag 1003: the two-part path keeps one Sub-Class 1, and clip remedies
                            ' are grouped by Sub-Class 2 name.
                            nChartCategory = 2
                            sFamilyInfo = "SELECT * FROM [Sub Class 2] INNER JOIN ([Sub Class 1] INNER JOIN (Rem" &
                                "edies INNER JOIN Classifications ON Remedies.Classification = Classifications" &
                                ".[Class Code]) ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) ON " &
                                "[Sub Class 2].[Sub-Class 2 Ref] = Remedies.[Sub-Class 2] Where [" + sClassText + "]=? AND [" + sSubClass1Name + "]=?"
                            strFld(0) = sSubClass2Name
                            strSearch(0) = "Sub-Class 2"
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            nRubricCount = -1

                            For a = 0 To lClipSymp.GetUpperBound(0)
                                If lClipSymp(a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = alClipData(a).Firstrem To alClipData(a).Lastrem
                                        strOne = ""
                                        remRecord = lClipRem(nCheckRemedyCount)
                                        If Not remRecord.iCodeRem = -1 Then
                                            bFoundRub = False
                                            If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                                bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                            End If

                                            If Not bFoundRub Then
                                                nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                                If nStart > -1 Then
                                                    bFoundRub = False
                                                    For nLine = 0 To nChartRubricStart
                                                        If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), rstSymptom(nStart)("Abbreviation"), True) = 0 Then
                                                            bFoundRub = True
                                                            Exit For
                                                        End If
                                                    Next nLine
                                                    If bFoundRub Then
                                                        ' i keeps its default of 0, so the label column is
                                                        ' strFld(0), the Sub-Class 2 name. There is no
                                                        ' DBNull check on it.
                                                        strOne = CStr(rstSymptom(nStart).Item(strFld(i))).ToUpper
                                                        bFoundRub = False
                                                        For nCounter = 0 To .aChData.Count - 1
                                                            If String.Compare(.aChData(nCounter).SRem, strOne, True) = 0 Then
                                                                bFoundRub = True
                                                                Exit For
                                                            End If
                                                        Next 'nCounter
                                                        If bFoundRub Then
                                                            .aChData.Item(nCounter).Count += 1
                                                        Else
                                                            remData = New RCRemedy
                                                            remData.Count = 1
                                                            remData.SRem = UpperLower(strOne)
                                                            .aChData.Add(remData)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' Counts every slot in range.
                                        .nChartMax += 1
                                    Next 'nCheckRemedyCount
                                End If
                            Next
                            .nMode = 0
                            MoveToEndStr(.aChData, -1)
                            strSearch2 = fSrch.Text1.Text.Replace(vbCrLf, " or ")
                            ' Same trailing " or " trim as in Tag 1002.
                            If strSearch2.LastIndexOf(" or ") > -1 And strSearch2.LastIndexOf(" or ") = strSearch2.Length - 4 Then
                                strSearch2 = strSearch2.Substring(0, strSearch2.Length - 4)
                            End If
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, LocGetStr(ELocGuruStringID.HardCode32_str) + " " + LocGetStr(ELocGuruStringID.Hardcode66_str) + ": " + .sDDSearch + " " + strSearch2)
                            .Plot1.Tag = 1004
                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 1004 Then
                            ' Tag 1004: the three-part path narrows remedies to one Sub-Class 2,
                            ' and the bars are labelled by Abbreviation.
                            nChartCategory = 3
                            sFamilyInfo = "SELECT [" + sClassText + "], * FROM Classifications INNER JOIN (([Sub Class 1] INNER" &
                                " JOIN Remedies ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) INNE" &
                                "R JOIN [Sub Class 2] ON Remedies.[Sub-Class 2] = [Sub Class 2].[Sub-Class 2 Ref" &
                                "]) ON Remedies.Classification = Classifications.[Class Code] Where [" + sClassText + "]=? AND [" + sSubClass1Name + "]=? AND [" + sSubClass2Name + "]=?"
                            strFld(0) = "Abbreviation"
                            strSearch(0) = ""
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(0))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(1))
                            OledbCommand1.Parameters.AddWithValue("?", .sDDSearch.Split(",")(2))
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.Sort = "Remedy_Number"
                            nRubricCount = -1

                            For a = 0 To UBound(lClipSymp)
                                If lClipSymp(a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = alClipData(a).Firstrem To alClipData(a).Lastrem
                                        strOne = ""
                                        remRecord = lClipRem(nCheckRemedyCount)
                                        If Not remRecord.iCodeRem = -1 Then
                                            bFoundRub = False
                                            If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                                bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                            End If
                                            If Not bFoundRub Then
                                                nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                                If nStart > -1 Then
                                                    bFoundRub = False
                                                    For nLine = 0 To nChartRubricStart
                                                        If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), rstSymptom(nStart)("Abbreviation"), True) = 0 Then
                                                            bFoundRub = True
                                                            Exit For
                                                        End If
                                                    Next nLine
                                                    If bFoundRub Then
                                                        strOne = CStr(rstSymptom(nStart).Item(strFld(i))).ToUpper
                                                        bFoundRub = False
                                                        For nCounter = 0 To .aChData.Count - 1
                                                            ' Option Compare Text already makes = ignore case,
                                                            ' so this matches the String.Compare tests used in
                                                            ' the other branches.
                                                            If UCase(.aChData(nCounter).SRem) = strOne Then
                                                                bFoundRub = True
                                                                Exit For
                                                            End If
                                                        Next 'nCounter
                                                        If bFoundRub Then
                                                            .aChData.Item(nCounter).Count += 1
                                                        Else
                                                            remData = New RCRemedy
                                                            remData.Count = 1
                                                            remData.SRem = UpperLower(strOne)
                                                            .aChData.Add(remData)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        .nChartMax += 1
                                    Next 'nCheckRemedyCount
                                End If
                            Next

                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            strSearch2 = fSrch.Text1.Text.Replace(vbCrLf, " or ")
                            If strSearch2.LastIndexOf(" or ") > -1 And strSearch2.LastIndexOf(" or ") = strSearch2.Length - 4 Then
                                strSearch2 = strSearch2.Substring(0, strSearch2.Length - 4)
                            End If
                            ' The remedy-level title joins the localized "Remedies" text, the path
                            ' and the trimmed search text.
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, GetLocalString("Remedies") + ": " + .sDDSearch + " " + strSearch2)
                            .Plot1.Tag = 10
                            ShowGraph(frmDrillDownChart)
                        ElseIf Plot1.Tag = 1005 Then
                            nChartCategory = 4
                            sFamilyInfo = "SELECT Remedies.*, Families.[Family Code] As Fam1, Families.[" + sFamilyText + "] As " &
                                "Family1, Families_1.[Family Code] As Fam2, Families_1.[" + sFamilyText + "] As " &
                                "Family2, Families_2.[Family Code] As Fam3, Families_2.[" + sFamilyText + "] As " &
                                "Family3, Families_3.[Family Code] As Fam4, Families_3.[" + sFamilyText + "] As " &
                                "Family4, Families_4.[Family Code] As Fam5, Families_4.[" + sFamilyText + "] As " &
                                "Family5, Families_5.[Family Code] As Fam6, Families_5.[" + sFamilyText + "] As " &
                                "Family6 FROM" &
                                " (((((Families RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1" &
                                ") LEFT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Cod" &
                                "e]) LEFT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family " &
                                "Code]) LEFT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Fami" &
                                "ly Code]) LEFT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[F" &
                                "amily Code]) LEFT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5" &
                                ".[Family Code]"
                            sFamilyFilter = "Family1='" & .sDDSearch & "' OR Family2='" & .sDDSearch & "' OR Family" &
                                "3='" & .sDDSearch & "' OR Family4='" & .sDDSearch & "' OR Family5='" & .sDDSearch &
                                "' OR Family6= '" & .sDDSearch & "'"
                            strFld(0) = "Abbreviation"
                            strSearch(0) = ""
                            OledbCommand1 = New OleDbCommand(sFamilyInfo, OledbConnection1)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            rstSymptom = New DataView(dtb)
                            rstSymptom.RowFilter = sFamilyFilter
                            rstSymptom.Sort = "Remedy_Number"
                            nRubricCount = -1

                            For a = 0 To UBound(lClipSymp)
                                If lClipSymp(a).lCrossRef > 0 Then
                                    For nCheckRemedyCount = alClipData(a).Firstrem To alClipData(a).Lastrem
                                        strOne = ""
                                        remRecord = lClipRem(nCheckRemedyCount)
                                        bFoundRub = False
                                        If Not remRecord.iCodeSrc = -1 And bShowAuthors Then
                                            bFoundRub = asAuthEx.IndexOf(remRecord.iCodeSrc) > -1
                                        End If

                                        If Not bFoundRub Then
                                            nStart = rstSymptom.Find(remRecord.iCodeRem Mod 10000)
                                            If nStart > -1 Then
                                                strOne = CStr(rstSymptom(nStart).Item("Abbreviation")).ToUpper
                                                bFoundRub = False
                                                For nLine = 0 To nChartRubricStart
                                                    If String.Compare(tmpRepSort(0, tmpasSort(1, nLine)), strOne, True) = 0 Then
                                                        bFoundRub = True
                                                        Exit For
                                                    End If
                                                Next nLine
                                                If bFoundRub Then
                                                    bFoundRub = False
                                                    For nCounter = 0 To .aChData.Count - 1
                                                        If String.Compare(.aChData(nCounter).SRem, strOne, True) = 0 Then
                                                            bFoundRub = True
                                                            Exit For
                                                        End If
                                                    Next 'nCounter
                                                    If bFoundRub Then
                                                        ' Example: one remedy met twice with iLibCt 3 and 2
                                                        ' gives Count 3 + 2 = 5.
                                                        .aChData.Item(nCounter).Count += remRecord.iLibCt
                                                    Else
                                                        remData = New RCRemedy
                                                        remData.Count = remRecord.iLibCt
                                                        remData.SRem = UpperLower(strOne)
                                                        .aChData.Add(remData)
                                                    End If
                                                End If
                                                ' Counts remedies found in the family view, one per
                                                ' occurrence, whatever their iLibCt.
                                                .nChartMax += 1
                                            End If
                                        End If
                                    Next 'nCheckRemedyCount

                                End If
                            Next
                            .nMode = 3
                            MoveToEndStr(.aChData, -1)
                            strSearch2 = fSrch.Text1.Text.Replace(vbCrLf, " or ")
                            If strSearch2.LastIndexOf(" or ") > -1 And strSearch2.LastIndexOf(" or ") = strSearch2.Length - 4 Then
                                strSearch2 = strSearch2.Substring(0, strSearch2.Length - 4)
                            End If
                            .DrawGraph(.aChData, 1, .aChData.Count - 1, GetLocalString("Remedies") + ": " + .sDDSearch + " " + strSearch2)
                            .Plot1.Tag = 10

                            ShowGraph(frmDrillDownChart)

                        ElseIf Plot1.Tag = 9 Or Plot1.Tag = 10 Or Plot1.Tag = 11 Or Plot1.Tag = 1001 Then
                            nChartCategory = 4 'Remedy
                            lngPosMM = 0
                            lngPos(0).nCodeNo = 0
                            lngPos(0).sAbb = aChData(nPoint).SRem
                            'Link to Lac MM
                            OledbCommand1 = New OleDbCommand("SELECT Long_Name, Abbrevia" &
                                "tion, [Common Name] FROM Remedies WHERE Abbreviation=?", OledbConnection1)
                            ' The abbreviation is bound as a parameter, and Long_Name comes back
                            ' as column 0.
                            OledbCommand1.Parameters.AddWithValue("?", lngPos(0).sAbb)
                            dtb = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtb)
                            'Used as code search
                            rstSymptom = New DataView(dtb)
                            ' No match leaves both names empty, and MatMedLink still runs.
                            If rstSymptom.Count > 0 Then
                                lngPos(0).sLongname = CStr(rstSymptom(0).Item(0))
                                lngPos(0).sCommonname = NulltoBlank(rstSymptom(0).Item("Common Name"))
                            Else
                                lngPos(0).sLongname = ""
                                lngPos(0).sCommonname = ""
                            End If
                            lngPos(0).Y = 0
                            ' sRemed is shared state written just before MatMedLink is called.
                            sRemed = aChData(nPoint).SRem 'Just to keep hold of it as this gets called later
                            Call MatMedLink()
                            For a = 1 To cChartForm.Count
                                CType(cChartForm(a), FChart).WindowState = FormWindowState.Minimized
                            Next a
                            If Not IsNothing(fRSD) Then
                                fRSD.WindowState = FormWindowState.Minimized
                                ' fRSD.MyOwner is closed only when fRSD and its owner both exist.
                                If Not IsNothing(fRSD.MyOwner) Then fRSD.MyOwner.Close()
                            End If
                            Me.Cursor = Cursors.Default

                        End If

                    End With
                End If
            End If


        Catch ex As Exception
            ' The exception message is shown with the caption "Chart drilldown". Anything already
            ' placed in the child form stays there, and that form is not shown.
            MsgBox(ex.Message, , "Chart drilldown")
        Finally
            ' Runs on every path, including after an exception, so the wait cursor set at the
            ' start of a branch never stays on.
            Me.Cursor = Cursors.Default
            ' Releases the one-element label array; the next call creates it again with ReDim.
            strFld = Nothing

        End Try

    End Sub

End Class
