' Copies remedy lists from a materia medica tree into one or more drug clipboards as a new rubric
' entry. The book comes from the tree's selected node, and the rubric text comes from a chooser
' dialog. For each highlighted clipboard the routine appends a slot to ClipData and collects
' remedy codes for chapter nodes by looking their text up in the Remedies and MM Browse tables. It
' writes those codes into the shared ClipRem array, and the slot records their range as
' Firstrem..Lastrem. ClipSymp gets the rubric text and counts for the same slot, and the clipboard
' is activated and redrawn however the copy ended.
Imports GalroVex.modDeclare
Imports System.Data.Oledb

Partial Module modSearch
    ''' <summary>
    ''' Index is ByRef and ends as the last clipboard number processed, which the Finally block then
    ''' activates. booSingleBook limits the copy to chapters of the selected node's book; otherwise
    ''' chapter nodes of every book are read. Any exception is swallowed by the empty Catch.
    ''' </summary>
    Public Sub CopySearchMMBook(ByRef Index As Short, ByRef booSingleBook As Boolean)

        Dim i, d, j, k, x, iTemp As Integer
        Dim ClipTemp() As Drug
        Dim fSelectRubric As New FrmCboRubric
        Dim DTempRemAbbrev As DataTable = Nothing
        Dim DViewTemp As DataView = Nothing
        Dim DViewTempBrowseHL As DataView = Nothing
        Dim DViewTempBrowse As DataView = Nothing
        Dim DTempBrowseHL As DataTable = Nothing
        Dim DTempRemItems As DataTable = Nothing

        Try

            ' ClipTemp collects remedy codes for one clipboard before they go into ClipRem, and
            ' iTemp is its last filled index, with -1 meaning none yet.
            ReDim ClipTemp(0)
            iTemp = -1
            'find source mm book details
            Dim iCode As Integer
            Dim rows As Integer
            Dim iSourceBook As Integer
            Dim iSourceBookNode As Integer
            Dim strSourceBook As String
            Dim arrHighlight As ArrayList
            Dim iStartRef As Integer
            ' A node with ChapterNumber -1 is a book node. Otherwise the selected node is a
            ' chapter, and its parent holds the book code and tree position.
            If CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, MMData).ChapterNumber = -1 Then
                iSourceBook = CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, MMData).Bookcode
                iSourceBookNode = fDRAVIRIO.TreeView5.SelectedNode.Index
            Else
                iSourceBook = CType(fDRAVIRIO.TreeView5.SelectedNode.Parent.Tag, MMData).Bookcode
                iSourceBookNode = fDRAVIRIO.TreeView5.SelectedNode.Parent.Index
            End If

            'set up rubric chooser
            fSelectRubric.FraGrade.Visible = False
            fSelectRubric.GroupBox1.Visible = False
            ' Grade and group box controls are hidden before the modal dialog, and strRubric is
            ' read after ShowDialog returns and before Dispose. An empty string skips all copying,
            ' but the Finally block still activates the clipboard.
            fSelectRubric.ShowDialog()
            Dim strRubric As String
            strRubric = fSelectRubric.strRubric
            fSelectRubric.Close()
            fSelectRubric.Dispose()
            If strRubric.Length > 0 Then
                'get highlighted references
                arrHighlight = New ArrayList
                ' Each aCPHL entry has its first two characters dropped and the rest is taken as a
                ' clipboard number. With nothing highlighted, clipboard 0 is used.
                If fDRAVIRIO.aCPHL.Count > 0 Then
                    For rows = 0 To fDRAVIRIO.aCPHL.Count - 1
                        arrHighlight.Add(CStr(fDRAVIRIO.aCPHL(rows)).Substring(2))
                    Next rows
                Else
                    arrHighlight.Add(0)
                End If

                ' Each entry is converted to Integer as the loop reads it, so a non-numeric
                ' remainder throws and ends the whole copy through the Catch.
                For Each iCode In arrHighlight
                    ' copy highlighted rubrics and display in drug clipboard
                    Index = iCode ' select clipboard giving index number
                    ReDim ClipTemp(0)
                    iTemp = -1

                    If fDRAVIRIO.picrowindex < 0 Then fDRAVIRIO.picrowindex = 0
                    ' Finds the first empty slot (Counter 0) in this clipboard's row. If every
                    ' slot is used, i ends one past the upper bound and the next check grows the
                    ' second dimension by one; ReDim Preserve can only change the last dimension,
                    ' which is why slots run along it.
                    For i = 0 To ClipData.GetUpperBound(1)
                        If ClipData(Index, i).Counter = 0 Then Exit For
                    Next i
                    j = i
                    If j > ClipData.GetUpperBound(1) And ClipData(Index, ClipData.GetUpperBound(1)).Counter <> 0 Then
                        ReDim Preserve ClipData(ClipData.GetUpperBound(0), j)
                    Else
                        j = i
                    End If

                    ' Counter is the slot's 1-based position, so slot 2 gets 3.
                    ClipData(Index, j).Counter = i + 1
                    If CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, MMData).ChapterNumber = -1 Then
                        ClipData(Index, j).Book = fDRAVIRIO.TreeView5.SelectedNode.Text
                    Else
                        ClipData(Index, j).Book = fDRAVIRIO.TreeView5.SelectedNode.Parent.Text
                    End If
                    ClipData(Index, j).Chapter = fDRAVIRIO.TreeView5.SelectedNode.Text
                    j = ClipData.GetUpperBound(1)

                    ' Re-scans so j is the last used slot, one before the first empty one. When no
                    ' slot is empty, j stays at the upper bound.
                    For i = 0 To ClipData.GetUpperBound(1)
                        If ClipData(Index, i).Counter = 0 Then j = i - 1 : Exit For
                    Next i

                    ' Keeps ClipSymp's second dimension sized with ClipData's so that
                    ' ClipSymp(Index, j) below is valid.
                    If Not iStartRef + j < ClipData.GetUpperBound(1) Then
                        ReDim Preserve ClipData(ClipData.GetUpperBound(0), iStartRef + j)
                        ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), iStartRef + j)
                    End If

                    ' The tables are reloaded for every clipboard. Remedies is filled twice
                    ' through the same adapter so one view can sort by Long_Name and the other by
                    ' Abbreviation. DataView.Find searches the Sort column and returns a row index
                    ' or -1, so each Sort must be set before Find is called.
                    OledbCommand1 = New OledbCommand("SELECT * FROM Remedies;", OledbConnection1)
                    DTempRemItems = New DataTable
                    OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(DTempRemItems)
                    DViewTempBrowse = New DataView(DTempRemItems)
                    With DViewTempBrowse
                        .Sort = "Long_Name"
                    End With

                    DTempRemAbbrev = New DataTable
                    OledbDataAdapter1.Fill(DTempRemAbbrev)
                    DViewTemp = New DataView(DTempRemAbbrev)
                    With DViewTemp
                        .Sort = "Abbreviation"
                    End With

                    OledbCommand1 = New OledbCommand("SELECT * FROM [MM Browse];", OledbConnection1)
                    DTempBrowseHL = New DataTable
                    OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(DTempBrowseHL)
                    DViewTempBrowseHL = New DataView(DTempBrowseHL)
                    With DViewTempBrowseHL
                        .Sort = "[MM Remedy Name]"
                    End With

                    ' copy remedies from selected rubrics in mm book to clipboard array clipitem
                    Dim iRemNode As Integer
                    ' Walks every book node and its child nodes, reading only chapter nodes
                    ' (ChapterNumber other than -1). In single-book mode it also requires the
                    ' child's Bookcode to match the source book, and the node text is taken as a
                    ' remedy name.
                    For x = 0 To fDRAVIRIO.TreeView5.GetNodeCount(False) - 1
                        For d = 0 To fDRAVIRIO.TreeView5.Nodes(x).GetNodeCount(False) - 1
                            If ((booSingleBook) And (CType(fDRAVIRIO.TreeView5.Nodes(x).Nodes(d).Tag, MMData).Bookcode = iSourceBook) And (Not CType(fDRAVIRIO.TreeView5.Nodes(x).Nodes(d).Tag, MMData).ChapterNumber = -1)) Then
                                iRemNode = DViewTempBrowse.Find(fDRAVIRIO.TreeView5.Nodes(x).Nodes(d).Text)
                                If iRemNode > -1 Then
                                    'This is the remedy
                                    'need to add it this way to get iICodeRem in right format
                                    iTemp += 1
                                    ReDim Preserve ClipTemp(iTemp)
                                    ' Remedy codes are stored offset by 10000, so Remedy_Number 42
                                    ' becomes 10042. iCodeSrc is set to -1 on every copied entry.
                                    ClipTemp(iTemp).iCodeRem = 10000 + DViewTempBrowse(iRemNode).Item("Remedy_Number")
                                    ClipTemp(iTemp).iCodeSrc = -1
                                Else
                                    strSourceBook = fDRAVIRIO.TreeView5.Nodes(iSourceBookNode).Text
                                    ' When the text is not a long name, it is looked up in MM
                                    ' Browse restricted to the source book's rows, with quotes
                                    ' doubled for the filter expression. That row's abbreviation
                                    ' is then found in the Remedies view sorted by Abbreviation.
                                    DViewTempBrowseHL.RowFilter = "[MM Book]='" & strSourceBook.Replace("'", "''") & "'"
                                    iRemNode = DViewTempBrowseHL.Find(fDRAVIRIO.TreeView5.Nodes(x).Nodes(d).Text)
                                    If iRemNode > -1 Then
                                        'This is the remedy...don't forget to add to remD...this only occurs with remedies
                                        'that have alternate names and need to be found for browse
                                        iRemNode = DViewTemp.Find(DViewTempBrowseHL(iRemNode).Item("MM Remedy Abbrev"))
                                        If iRemNode > -1 Then
                                            'this is the remedy
                                            'need to add it this way to get iICodeRem in right format
                                            iTemp += 1
                                            ReDim Preserve ClipTemp(iTemp)
                                            ClipTemp(iTemp).iCodeRem = 10000 + DViewTemp(iRemNode).Item("Remedy_Number")
                                            ClipTemp(iTemp).iCodeSrc = -1
                                        End If
                                    End If
                                End If
                            ElseIf ((Not booSingleBook) And (Not CType(fDRAVIRIO.TreeView5.Nodes(x).Nodes(d).Tag, MMData).ChapterNumber = -1)) Then
                                iRemNode = DViewTempBrowse.Find(fDRAVIRIO.TreeView5.Nodes(x).Nodes(d).Text)
                                If iRemNode > -1 Then
                                    'This is the remedy
                                    'need to add it this way to get iICodeRem in right format
                                    iTemp += 1
                                    ReDim Preserve ClipTemp(iTemp)
                                    ClipTemp(iTemp).iCodeRem = 10000 + DViewTempBrowse(iRemNode).Item("Remedy_Number")
                                    ClipTemp(iTemp).iCodeSrc = -1
                                Else
                                    ' In this branch too the filter uses the source book chosen at
                                    ' the start, not the book node x being walked.
                                    strSourceBook = fDRAVIRIO.TreeView5.Nodes(iSourceBookNode).Text
                                    DViewTempBrowseHL.RowFilter = "[MM Book]='" & strSourceBook.Replace("'", "''") & "'"
                                    iRemNode = DViewTempBrowseHL.Find(fDRAVIRIO.TreeView5.Nodes(x).Nodes(d).Text)
                                    If iRemNode > -1 Then
                                        'This is the remedy...don't forget to add to remD...this only occurs with remedies
                                        'that have alternate names and need to be found for browse
                                        iRemNode = DViewTemp.Find(DViewTempBrowseHL(iRemNode).Item("MM Remedy Abbrev"))
                                        If iRemNode > -1 Then
                                            'this is the remedy
                                            'need to add it this way to get iICodeRem in right format
                                            iTemp += 1
                                            ReDim Preserve ClipTemp(iTemp)
                                            ClipTemp(iTemp).iCodeRem = 10000 + DViewTemp(iRemNode).Item("Remedy_Number")
                                            ClipTemp(iTemp).iCodeSrc = -1
                                        End If
                                    End If
                                End If
                            End If
                        Next d
                    Next x

                    ' copy remedy items into clip array
                    '3/9/2012 17:10 some refs apprear to have no remedies - this now catches them
                    'code is RemItem arrayth item 1
                    If Not ClipRem(0).iCodeRem = -1 Then _
                        ReDim Preserve ClipRem(ClipRem.GetUpperBound(0) + 1)
                    ' A -1 code in ClipRem(0) marks an empty array, which is then filled from
                    ' index 0. Otherwise one slot was just appended and k points at it.
                    k = ClipRem.GetUpperBound(0)

                    If j > 0 Then
                        ' If the previous slot's remedies end at or after k, k moves just past
                        ' them and ClipRem is resized to that index, so the ranges of consecutive
                        ' slots do not overlap.
                        If Not ClipData(Index, j - 1).Lastrem < k Then
                            k = ClipData(Index, j - 1).Lastrem + 1 : ReDim Preserve ClipRem(k)
                        End If
                    End If
                    ClipData(Index, j).Firstrem = k
                    ' Growing by ClipTemp's upper bound gives exactly ClipTemp's length of slots
                    ' from k. For example, upper bound 9 and three remedies (upper bound 2) make
                    ' it 11, so indices 9, 10 and 11 are written and Lastrem becomes 11.
                    ReDim Preserve ClipRem(ClipRem.GetUpperBound(0) + ClipTemp.GetUpperBound(0))
                    For i = 0 To ClipTemp.GetUpperBound(0)
                        ClipRem(k).iCodeRem = ClipTemp(i).iCodeRem
                        ClipRem(k).iCodeSrc = ClipTemp(i).iCodeSrc
                        k += 1
                    Next
                    ClipData(Index, j).Lastrem = k - 1

                    ' do equalisation
                    If bEqualisation Then RepEqualisation(ClipData(Index, j), ClipRem)

                    ' add default weighting 
                    If nWeight = 0 Then
                        ' A zero nWeight is treated as unset, so weight 1 is used.
                        ClipData(Index, j).Weight = 1
                    Else
                        ClipData(Index, j).Weight = nWeight
                    End If

                    ' copy rubric symptom data into array ClipSymp(index, j).sNode()...use BreakSymptom
                    With ClipSymp(Index, j)
                        .strRubric = strRubric
                        BreakSymptom(.strRubric, .sNode, Nothing, 0, 0)
                        ' lCrossRef is the length of the Firstrem..Lastrem range, so 9..11 gives
                        ' 3. iNumRem counts ClipTemp's elements.
                        .lCrossRef = ClipData(Index, j).Lastrem - ClipData(Index, j).Firstrem + 1
                        .iNumRem = ClipTemp.GetUpperBound(0) + 1
                    End With
                Next iCode
            End If

        Catch obj As Exception

        Finally

            ' Runs after success, cancel or a swallowed error alike. Clipboard Index, now the last
            ' one processed, is shown in a new FrmClip and both picture boxes repaint.
            ActivateClipboard(Index, New FrmClip)
            fDRAVIRIO.PicDisplay.Refresh()
            fDRAVIRIO.PicClips.Refresh()

            'clean up
            ClipTemp = Nothing
            If Not IsNothing(DViewTempBrowseHL) Then DViewTempBrowseHL.Dispose()
            If Not IsNothing(DTempBrowseHL) Then DTempBrowseHL.Dispose()
            If Not IsNothing(DViewTempBrowse) Then DViewTempBrowse.Dispose()
            If Not IsNothing(DTempRemItems) Then DTempRemItems.Dispose()
            If Not IsNothing(DViewTemp) Then DViewTemp.Dispose()
            If Not IsNothing(DTempRemAbbrev) Then DTempRemAbbrev.Dispose()
            ' The adapter and command are not local to this routine and are disposed here, so
            ' later queries must create new ones, as this routine does each time.
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

        End Try

    End Sub
End Module
