' Provides search helpers for the repertory module: a name lookup into the g_asBook list, a
' builder that gathers remedies from chapters of the fDRAVIRIO tree into one combined "Virtual
' Rubric", and a dialog front end that collects options and hands the search to CopySearchMM2.
' CopySearchRep shares state with the rest of the module through the ClipData, ClipSymp and
' ClipRem arrays and the SrchSymp array. It takes the chapter from the tree's selected node,
' refills SrchSymp for each chapter it visits, and writes the merged remedy list as a contiguous
' block at the end of ClipRem. It then records the block in a new ClipData/ClipSymp slot for each
' target clip and calls ActivateClipboard to show it.
Imports GalroVex.ModLocal
Imports GalroVex.ModSort
Imports GalroVex.modDeclare
Imports GalroVex.modMain
Imports System.Data.OleDb
Partial Module modSearch

    ''' <summary>
    ''' Accepts either a bare file name or "folder\...\file". With one part it matches SFile only.
    ''' Otherwise it matches the last part against SFile and the first part against SFolder, so
    ''' middle parts are ignored. All comparisons ignore case. For example, "kent\mind" matches an
    ''' entry with SFolder "Kent" and SFile "MIND". Returns the first matching position, or -1 when
    ''' nothing matches.
    ''' </summary>
    Friend Function GetMyNotesIndex(ByVal sValue As String) As Integer
        Dim i As Integer
        Dim bNotesPart() As String
        bNotesPart = sValue.Split("\")
        For i = 0 To g_asBook.Count - 1
            ' Split always yields at least one element, so an empty or separator-free value takes
            ' this single-part branch.
            If bNotesPart.GetUpperBound(0) = 0 Then
                If String.Compare(g_asBook.Item(i).SFile, bNotesPart(0), True) = 0 Then Return i
            Else
                If (String.Compare(g_asBook.Item(i).SFile, bNotesPart(bNotesPart.GetUpperBound(0)), True) = 0) AndAlso (String.Compare(g_asBook.Item(i).SFolder, bNotesPart(0), True) = 0) Then Return i
            End If
        Next i
        Return -1
    End Function
    ''' <summary>
    ''' Builds one virtual rubric from every rubric in the chosen chapters and appends it to one or
    ''' more clips. strRubric and nGrade are Static, so a call with bShowForm False reuses the
    ''' rubric and grade mode from the last dialog. frmCbo is still a fresh form on that call, so
    ''' its option boxes hold their default states.
    ''' </summary>
    Public Sub CopySearchRep(ByVal Index As Short, ByVal bShowForm As Boolean)
        Dim countrub As Integer
        Dim lCounter As Integer
        Dim j As Integer
        Dim i As Integer
        Dim k As Integer
        Dim iDrug As Integer
        Dim naffich As Integer
        Dim RemData As Drug
        Dim L As Integer
        Dim trem As Drug
        Dim ChapterFilter As DataView = Nothing
        Dim ChapterData As DataTable = Nothing
        Dim rgDrug As New ArrayList
        ' Static values keep their contents between calls. That is what makes a second call
        ' without the dialog possible.
        Static strRubric As String
        Static nGrade As Short
        Static OldGrade As Short
        Dim bChoice As Boolean
        Dim bChoice2 As Boolean
        Dim frmCbo As New FrmCboRubric
        Dim sKeywords As String
        Dim oStartByChapter As ArrayList
        Dim n As Integer
        Dim nStart As Integer
        Dim RemIndex As Integer
        Dim oRepData As RepData
        Dim Synonyms As Integer
        Dim SelectedChapter As String
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
            If bShowForm Then
                sKeywords = gsKeywords
                If sKeywords.IndexOf(vbCr) > -1 Then sKeywords = sKeywords.Replace(vbCr, "")
                If sKeywords.IndexOf(vbLf) > -1 Then sKeywords = sKeywords.Replace(vbLf, "")
                frmCbo.TxtRubric.Text = sKeywords
                Synonyms = 0
                frmCbo.FraGrade.Visible = True
                frmCbo.GroupBox1.Visible = True
                frmCbo.ShowDialog()
                strRubric = frmCbo.strRubric
                nGrade = frmCbo.nGrade
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            If strRubric.Length > 0 Then
                oStartByChapter = New ArrayList
                ' Each aCPHL entry loses its first two characters and becomes a clip index for the
                ' For Each below. With no entries, only clip 0 is filled. The Index argument is
                ' overwritten on each pass.
                If fDRAVIRIO.aCPHL.Count > 0 Then
                    For n = 0 To fDRAVIRIO.aCPHL.Count - 1
                        oStartByChapter.Add(CStr(fDRAVIRIO.aCPHL(n)).Substring(2))
                    Next
                Else
                    oStartByChapter.Add(0)
                End If
                For Each nStart In oStartByChapter
                    Index = nStart
                    ' The remedies in every rubric so far, for "Include only remedies in all rubrics".
                    Dim nCommon As New HashSet(Of Integer), nRubrics As Integer = 0
                    OldGrade = 1
                    oRepData = CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData)
                    ' ChapterCode -1 marks a book node, so the book name is the node's own text;
                    ' for a chapter node it is the parent's text.
                    If oRepData.ChapterCode = -1 Then
                        SelectedChapter = fDRAVIRIO.TreeView5.SelectedNode.Text
                    Else
                        SelectedChapter = fDRAVIRIO.TreeView5.SelectedNode.Parent.Text
                    End If
                    OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Chapters;", OledbConnection1)
                    ChapterData = New DataTable
                    OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(ChapterData)
                    ChapterFilter = New DataView(ChapterData)
                    ' Single quotes are doubled so a book name containing an apostrophe still
                    ' forms a valid RowFilter literal. Sorting on "Chapter Code" is required
                    ' because DataView.Find searches the sort column.
                    ChapterFilter.RowFilter = "[Book Name]='" & SelectedChapter.Replace("'", "''") & "'"
                    ChapterFilter.Sort = "Chapter Code"
                    If fDRAVIRIO.picrowindex < 0 Then fDRAVIRIO.picrowindex = 0
                    ' Slots with Counter 0 mark the end of a clip's used rubrics. If every slot is
                    ' used, the loop leaves lCounter one past the upper bound and the array is
                    ' widened by one slot to hold the new rubric.
                    For lCounter = 0 To ClipData.GetUpperBound(1)
                        If ClipData(Index, lCounter).Counter = 0 Then Exit For
                    Next lCounter
                    countrub = lCounter
                    If countrub > ClipData.GetUpperBound(1) And ClipData(Index, ClipData.GetUpperBound(1)).Counter <> 0 Then
                        ReDim Preserve ClipData(ClipData.GetUpperBound(0), countrub)
                    End If
                    ' Counter is 1-based, so the rubric at slot 3 gets Counter 4. The Chapter set
                    ' on the next line is then cleared to an empty string.
                    ClipData(Index, countrub).Counter = lCounter + 1
                    ClipData(Index, countrub).Chapter = fDRAVIRIO.TreeView5.SelectedNode.Text
                    ClipData(Index, countrub).Book = "Virtual Rubric"
                    ClipData(Index, countrub).Chapter = ""
                    ' Rescans to find the last used slot, which is the one just filled. Example:
                    ' slots 0..3 used and slot 4 empty gives countrub 3.
                    countrub = ClipData.GetUpperBound(1)
                    For i = 0 To ClipData.GetUpperBound(1)
                        If ClipData(Index, i).Counter = 0 Then
                            countrub = i - 1
                            Exit For
                        End If
                    Next i
                    ' Widens ClipData and ClipSymp together so that an empty slot with Counter 0
                    ' still follows the last rubric. Example: upper bound 9 and countrub 9 gives
                    ' new bound 10.
                    If Synonyms + countrub >= ClipData.GetUpperBound(1) Then
                        ReDim Preserve ClipData(ClipData.GetUpperBound(0), Synonyms + countrub + 1)
                        ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), Synonyms + countrub + 1)
                    End If
                    bChoice2 = frmCbo.OptAll.Checked
                    If bChoice2 = True Then
                        If IsNothing(fPr) Then
                            fPr = New FrmProgress
                        End If
                        fPr.ProgressBar1.Value = 0
                        fPr.Refresh()
                        fPr.Text = LocGetStr(ELocGuruStringID.Hardcode65_str) ' "Searching rubric in all repertories"
                        ' The progress dialog only appears for the all-repertories option.
                        ' UpdateProgress is called once per top-level node below.
                        fPr.ProgressBar1.Maximum = fDRAVIRIO.TreeView5.GetNodeCount(True)
                        fPr.Visible = True
                        fPr.Refresh()
                    End If
                    naffich = fDRAVIRIO.TreeView5.GetNodeCount(False)
                    For j = 0 To fDRAVIRIO.TreeView5.GetNodeCount(False) - 1
                        For k = 0 To fDRAVIRIO.TreeView5.Nodes(j).GetNodeCount(False) - 1
                            oRepData = CType(fDRAVIRIO.TreeView5.Nodes(j).Nodes(k).Tag, RepData)
                            ' Book nodes are never searched. OptCurrent keeps only the selected
                            ' chapter, OptRepertory keeps chapters whose code is found in the same
                            ' book's Chapters rows, and any other option keeps every chapter.
                            If oRepData.ChapterCode = -1 Then
                                bChoice = False
                            Else
                                If frmCbo.OptCurrent.Checked Then
                                    bChoice = oRepData.ChapterCode = CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData).ChapterCode
                                Else
                                    If frmCbo.OptRepertory.Checked Then
                                        RemIndex = ChapterFilter.Find(oRepData.ChapterCode)
                                        bChoice = RemIndex > -1
                                    Else
                                        bChoice = True
                                    End If
                                End If
                            End If
                            If bChoice Then
                                L = L + 1
                                RefillSrchSympArray(oRepData.ChapterCode)
                                For i = 0 To SrchSymp.GetUpperBound(0)
                                    ' The chapter code is the integer part of lOrdRef divided by
                                    ' 1,000,000. Example: 12034567 gives chapter 12.
                                    If ((SrchSymp(i).lOrdRef \ 1000000) = oRepData.ChapterCode) Then
                                        Dim nInRubric As New HashSet(Of Integer)
                                        For lCounter = 0 To SrchSymp(i).lCrossRef - 1
                                            RemData = GetRemedies(SrchSymp(i).iNumRem, lCounter, SrchSymp(i).lOrdRef \ 1000000, False)
                                            ' iCodeRem packs the grade into the ten-thousands and
                                            ' the remedy into the rest. Example: 30123 is grade 3,
                                            ' remedy 123. Grades 1 to 5 are kept only when their
                                            ' checkbox is ticked; any other grade always passes.
                                            Select Case RemData.iCodeRem \ 10000
                                                Case 1
                                                    bChoice = frmCbo.ChkGrade1.Checked
                                                Case 2
                                                    bChoice = frmCbo.ChkGrade2.Checked
                                                Case 3
                                                    bChoice = frmCbo.ChkGrade3.Checked
                                                Case 4
                                                    bChoice = frmCbo.ChkGrade4.Checked
                                                Case 5
                                                    bChoice = frmCbo.ChkGrade5.Checked
                                                Case Else
                                                    bChoice = True
                                            End Select
                                            If bChoice Then
                                                ' A remedy whose source is in asAuthEx leaves
                                                ' bChoice True. It is not recorded for the
                                                ' common-remedy test, and it is never added as a new
                                                ' entry. It can only change the grade of a remedy
                                                ' already collected.
                                                bChoice = asAuthEx.IndexOf(RemData.iCodeSrc) > -1
                                                If Not bChoice Then nInRubric.Add(RemData.iCodeRem Mod 10000)
                                                For iDrug = 0 To rgDrug.Count - 1
                                                    ' Entries are matched on the remedy part alone.
                                                    ' nGrade 1 keeps the higher GetGradeValue, nGrade 2
                                                    ' keeps the lower, and any other mode leaves the
                                                    ' stored grade unchanged. The result is written back
                                                    ' into the list.
                                                    If CType(rgDrug.Item(iDrug), Drug).iCodeRem Mod 10000 = RemData.iCodeRem Mod 10000 Then
                                                        trem = CType(rgDrug.Item(iDrug), Drug)
                                                        bChoice = True
                                                        If nGrade = 1 Then
                                                            If GetGradeValue(trem.iCodeRem) < GetGradeValue(RemData.iCodeRem) Then trem.iCodeRem = RemData.iCodeRem
                                                        Else
                                                            If nGrade = 2 Then
                                                                If GetGradeValue(trem.iCodeRem) > GetGradeValue(RemData.iCodeRem) Then trem.iCodeRem = RemData.iCodeRem
                                                            End If
                                                        End If
                                                        rgDrug.Item(iDrug) = trem
                                                        Exit For
                                                    End If
                                                Next
                                                ' Reached only for a remedy from a source outside
                                                ' asAuthEx that is not yet in the list.
                                                If bChoice = False Then rgDrug.Add(RemData)
                                            End If
                                        Next
                                        ' The first rubric seeds the set and each later rubric
                                        ' intersects with it. Example: {5,7} then {7,9} leaves
                                        ' {7}. If no rubric matched, the set stays empty.
                                        If nRubrics = 0 Then nCommon.UnionWith(nInRubric) Else nCommon.IntersectWith(nInRubric)
                                        nRubrics += 1
                                    End If
                                Next
                            End If
                        Next
                        If bChoice2 = True Then
                            fPr.UpdateProgress()
                            fPr.Refresh()
                        End If
                    Next
                    If Not IsNothing(fPr) Then fPr.Hide()
                    ' With "common remedies" chosen, only remedies present in every visited rubric
                    ' survive. An empty nCommon therefore removes them all.
                    If frmCbo.OptCommRemedy.Checked Then rgDrug = New ArrayList(rgDrug.Cast(Of Drug)().Where(Function(d) nCommon.Contains(d.iCodeRem Mod 10000)).ToArray())
                    ' Grade mode 0 flattens every entry to grade OldGrade (1). Example: 30123
                    ' becomes 10123. Entries with iCodeRem -1 are left as they are.
                    If nGrade = 0 Then
                        For i = 0 To rgDrug.Count - 1
                            If CType(rgDrug.Item(i), Drug).iCodeRem <> -1 Then
                                trem = CType(rgDrug.Item(i), Drug)
                                If trem.iCodeRem \ 10000 <> OldGrade Then
                                    trem.iCodeRem = OldGrade * 10000 + trem.iCodeRem Mod 10000
                                    rgDrug.Item(i) = trem
                                End If
                            End If
                        Next i
                    End If
                    MoveToEndRem(rgDrug, 0, 0, 0)

                    'si le rubrique virtuelle est affichée dans la dernière optique
                    oRepData = CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData)
                    ' The chapter loop left SrchSymp filled for the last visited chapter, so it is
                    ' refilled for the selected node's chapter.
                    RefillSrchSympArray(oRepData.ChapterCode)

                    ' Slot 0 holding -1 means ClipRem is still empty and is reused. Otherwise one
                    ' slot is added and RemIndex points to it.
                    If ClipRem(0).iCodeRem <> -1 Then ReDim Preserve ClipRem(ClipRem.GetUpperBound(0) + 1)
                    RemIndex = ClipRem.GetUpperBound(0)
                    'ajuster la Ligne de début de remede des rubrique suivantes s'il y en a des rubrique inférieures
                    If countrub > 0 Then
                        ' Keeps the new block from overlapping the previous rubric's remedies. If
                        ' that rubric ends at or past RemIndex, the block starts just after it.
                        If ClipData(Index, countrub - 1).Lastrem >= RemIndex Then
                            RemIndex = ClipData(Index, countrub - 1).Lastrem + 1
                            ReDim Preserve ClipRem(RemIndex)
                        End If
                    End If
                    ClipData(Index, countrub).Firstrem = RemIndex
                    ' RemIndex already addresses the first new slot, so adding Count-1 gives
                    ' exactly Count slots. Example: bound 20, RemIndex 20 and three remedies give
                    ' bound 22, filled 20..22, with Lastrem 22. With no remedies, Lastrem ends one
                    ' below Firstrem and lCrossRef becomes 0.
                    ReDim Preserve ClipRem(ClipRem.GetUpperBound(0) + rgDrug.Count - 1)
                    For lCounter = 0 To rgDrug.Count - 1
                        ClipRem(RemIndex) = rgDrug.Item(lCounter)
                        RemIndex = RemIndex + 1
                    Next
                    ClipData(Index, countrub).Lastrem = RemIndex - 1
                    If bEqualisation = True Then
                        RepEqualisation(ClipData(Index, countrub), ClipRem)
                    End If
                    MoveToEndRem(ClipRem, 0, ClipData(Index, countrub).Firstrem, ClipData(Index, countrub).Lastrem)
                    ' A global weight of 0 is stored as 1.
                    If nWeight = 0 Then
                        ClipData(Index, countrub).Weight = 1
                    Else
                        ClipData(Index, countrub).Weight = nWeight
                    End If
                    With ClipSymp(Index, countrub)
                        .Initialize()
                        .strRubric = strRubric
                        BreakSymptom(.strRubric, .sNode, Nothing, 0, 0)
                        .lCrossRef = ClipData(Index, countrub).Lastrem - ClipData(Index, countrub).Firstrem + 1
                        .iNumRem = rgDrug.Count
                    End With
                    ' A rubric built for another clip is also added to clip 0. That entry reuses
                    ' the same Firstrem..Lastrem range of ClipRem, so both clips read the same
                    ' remedy entries.
                    If Index <> 0 Then
                        'Ajouter la rubrique dans l'optique 0 sauf si elle y est déjà
                        'This Sub fully treats the Index=0; Saddened myself repeating the code so may be it can very well be a new sub on it's own
                        For lCounter = 0 To ClipData.GetUpperBound(1)
                            If ClipData(0, lCounter).Counter = 0 Then Exit For
                        Next lCounter
                        naffich = lCounter
                        ' Same slot search and widening as for the target clip, here applied to
                        ' row 0.
                        If naffich > ClipData.GetUpperBound(1) And ClipData(0, ClipData.GetUpperBound(1)).Counter <> 0 Then
                            ReDim Preserve ClipData(ClipData.GetUpperBound(0), naffich)
                        End If
                        ClipData(0, naffich).Counter = lCounter + 1
                        oRepData = CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData)
                        If oRepData.ChapterCode = -1 Then
                            ClipData(0, naffich).Book = fDRAVIRIO.TreeView5.SelectedNode.Text
                        Else
                            ClipData(0, naffich).Book = fDRAVIRIO.TreeView5.SelectedNode.Parent.Text
                        End If
                        ClipData(0, naffich).Chapter = fDRAVIRIO.TreeView5.SelectedNode.Text
                        'Maintenant extension du tableau de rubrique image pour tenir compte de la nouvelle rubrique chargée
                        'Relecture des grades ajoutés dans le tableau des remedes image
                        naffich = ClipData.GetUpperBound(1)
                        For i = 0 To ClipData.GetUpperBound(1)
                            If ClipData(0, i).Counter = 0 Then
                                naffich = i - 1
                                Exit For
                            End If
                        Next i
                        'verifier si le tableau des rubrique optique 0 est plein sinon le redimensionner
                        If Synonyms + naffich >= ClipData.GetUpperBound(1) Then
                            ReDim Preserve ClipData(ClipData.GetUpperBound(0), Synonyms + naffich + 1)
                            ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), Synonyms + naffich + 1)
                        End If
                        ClipData(0, naffich).Firstrem = ClipData(Index, countrub).Firstrem
                        ClipData(0, naffich).Lastrem = ClipData(Index, countrub).Lastrem
                        If bEqualisation = True Then
                            RepEqualisation(ClipData(0, naffich), ClipRem)
                        End If
                        If nWeight = 0 Then
                            ClipData(0, naffich).Weight = 1
                        Else
                            ClipData(0, naffich).Weight = nWeight
                        End If
                        With ClipSymp(0, naffich)
                            .Initialize()
                            .strRubric = strRubric
                            BreakSymptom(.strRubric, .sNode, Nothing, i, 0)
                            .lCrossRef = ClipData(Index, countrub).Lastrem - ClipData(Index, countrub).Firstrem + 1
                            .iNumRem = rgDrug.Count
                        End With
                        lCounter = 0
                        Dim ofrmcl As New FrmClip
                        ' Clip 0 is activated first, then the target clip. When Index is 0, only
                        ' the second activation runs.
                        ActivateClipboard(lCounter, ofrmcl)
                    End If
                    Dim NextIndex As Short = Index
                    Dim offrmcl As New FrmClip
                    ActivateClipboard(NextIndex, offrmcl)
                Next nStart
            End If
            frmCbo.Close()
            frmCbo.Dispose()
            If IsNothing(fSrch) Then
                fSrch = New FrmSearch
            End If
        Catch ex As Exception
            ' Fichier non trouvé...
            MessageBox.Show(ex.Message)
        Finally
            ' Only the table, view, adapter and command from the last pass are still referenced
            ' here. OledbDataAdapter1 and OledbCommand1 are module-level and are replaced on each
            ' pass.
            If Not IsNothing(ChapterFilter) Then
                ChapterFilter.Dispose()
            End If
            If Not IsNothing(ChapterData) Then
                ChapterData.Dispose()
            End If
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
            fDRAVIRIO.PicDisplay.Refresh()
            fDRAVIRIO.PicClips.Refresh()
            If Not IsNothing(fPr) Then fPr.Hide()
            frmCbo.Dispose()
        End Try
    End Sub
    'This sub searches the same rubric inside a book or all repertory organon
    'After acquiring the required rubrci to be searched this sub calls another sub with the rubric , clipboard index, and option for search
    'option values accepted are 0 for current book, 1 for multi book including opened books and 2 for all repertory
    Public Sub CopySearchMM(ByRef Index As Short)
        Dim strRubric As String
        Dim nOption As Integer
        Dim bCommon As Boolean
        Dim frmCbo As New FrmCboRubric
        Try
            ' Takes the keywords from fSrch's text box. If fSrch is Nothing, the resulting
            ' exception is swallowed by the empty Catch and the sub simply ends.
            Dim sKeywords As String = fSrch.Text1.Text
            If sKeywords.IndexOf(vbCr) > -1 Then sKeywords = sKeywords.Replace(vbCr, "")
            If sKeywords.IndexOf(vbLf) > -1 Then sKeywords = sKeywords.Replace(vbLf, "")
            frmCbo.TxtRubric.Text = sKeywords
            ' The grade frame and GroupBox1 are hidden because this search takes no grade or
            ' source options.
            frmCbo.FraGrade.Visible = False
            frmCbo.GroupBox1.Visible = False
            frmCbo.ShowDialog()
            strRubric = frmCbo.strRubric
            ' Starts from the dialog's nGrade value, which is kept only when none of the three
            ' scope options is checked.
            nOption = frmCbo.nGrade
            If frmCbo.OptCurrent.Checked Then
                nOption = 0
            ElseIf frmCbo.OptRepertory.Checked Then
                nOption = 1
            ElseIf frmCbo.OptAll.Checked Then
                nOption = 2
            End If
            ' Read before the form is closed and disposed, since the checkbox cannot be read
            ' afterwards.
            bCommon = frmCbo.OptCommRemedy.Checked
            frmCbo.Close()
            frmCbo.Dispose()
            ' An empty rubric means nothing is searched. Any exception in this sub is swallowed
            ' without a message.
            If strRubric.Length > 0 Then CopySearchMM2(strRubric, Index, nOption, bCommon)
        Catch
            ' Fichier non trouvé...
        End Try
    End Sub

End Module
