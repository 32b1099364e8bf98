' Lets the user add, edit or delete a rubric and its graded remedies in a user-maintained
' repertory stored under chapter code 38. On Load the form fills the full remedy list and preloads
' the selected remedies and grades from one of three sources: clipboard data, the current
' repertory record or a search result. Until saving, LstSelRemedy, LstSelGrades and cSelRemedy
' hold the working selection; the two lists are kept parallel by index. Save and Delete first
' reload the chapter with LoadmyRepData, change MyRepSymptom and MyRepRemedy, and then write both
' arrays back through WriteMyRepertory.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class FrmMyRepertory
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Index of the rubric being worked on; the code treats -1 as no rubric, and CmdSave may set it
	''' to a matched or newly appended entry.
	''' </summary>
	Friend nIndex As Integer
	''' <summary>
	''' Rubric records of chapter 38; each record's iNumRem and lCrossRef locate its block of
	''' entries in MyRepRemedy.
	''' </summary>
	Dim MyRepSymptom() As Symptom
	''' <summary>
	''' Remedy records of chapter 38, stored as consecutive blocks, one block per rubric.
	''' </summary>
	Dim MyRepRemedy() As Drug
	''' <summary>
	''' True when an existing rubric is being edited; together with nIndex &gt;= 0 it also decides
	''' whether Delete is enabled.
	''' </summary>
	Friend bEdit As Boolean
    ''' <summary>
    ''' Keyed by the remedy's display name, with the grade as the value; every lookup and removal in
    ''' this form uses the key, never the position.
    ''' </summary>
    Dim cSelRemedy As New Collection ' Temporary collection while adding or Editing Rx
    ''' <summary>
    ''' When this equals "frmClip", Load reads the selection from ClipData and ClipRem instead of
    ''' the repertory arrays.
    ''' </summary>
    Friend sSource As String
    ''' <summary>
    ''' First index into ClipData, used together with nIndex when sSource is "frmClip".
    ''' </summary>
    Friend ClipIndex As Integer

    ''' <summary>
    ''' Adds the highlighted remedies in the same way a double-click on the list does.
    ''' </summary>
    Private Sub CmdAddlst_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdAddlst.Click
        LstRemedy_DoubleClick(LstRemedy, New System.EventArgs())
    End Sub

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Deletes by blanking the rubric text; RebuildMyRepArrays then drops every rubric with empty
    ''' text, together with its remedy block, before the data is written.
    ''' </summary>
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDelete.Click

        If TxtRubric.TextLength > 0 Then
            ' Reloads the chapter from disk, so nIndex must refer to a position in the freshly
            ' read array.
            LoadmyRepData(38)
            If nIndex >= 0 Then
                If nIndex <= MyRepSymptom.GetUpperBound(0) Then
                    MyRepSymptom(nIndex).strRubric = ""
                End If
            End If
            RebuildMyRepArrays()
            WriteMyRepertory()
            Close()
        End If
    End Sub

    Private Sub CmdRemlst_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdRemlst.Click

        LstSelRemedy_DoubleClick(LstSelRemedy, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Saves the rubric text and its selected remedies. A new rubric reuses or appends an array
    ''' slot, and its remedy block is appended to the end of MyRepRemedy. The data is then written,
    ''' in sorted order when OptAlpha is checked, and the form closes.
    ''' </summary>
    Private Sub CmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSave.Click
        Dim N, i, t As Integer
        Dim j, k As Integer
        Dim Located As Boolean
        Dim strItem As String
        LoadmyRepData(38)
        Dim ClipRef, NoClipRef As CBRubs
        If Len(TxtRubric.Text) > 0 Then
            ' Rubric text is limited to 200 characters.
            If Len(TxtRubric.Text) > 200 Then TxtRubric.Text = TxtRubric.Text.Substring(0, 200)
            ' Find out if it's a new rubric
            If Not bEdit Then ' Add a New Rubric, if not existing already
                For N = 0 To MyRepSymptom.GetUpperBound(0)
                    strItem = MyRepSymptom(N).strRubric
                    If InStr(strItem, vbNullChar) > 0 Then ' Check for Chapter fields
                        strItem = strItem.Substring(0, InStr(strItem, vbNullChar) - 1)
                    End If
                    ' Compare mode 1 is a text compare, so a rubric that differs only in letter
                    ' case counts as a duplicate and is edited in place.
                    If StrComp(strItem, TxtRubric.Text, 1) = 0 Then
                        Located = True
                        nIndex = N
                        Exit For
                    End If
                Next
                If Not Located Then
                    ' Load data array and check sizes
                    If InStr(MyRepSymptom(MyRepSymptom.GetUpperBound(0)).strRubric, vbNullChar) > 1 Or MyRepSymptom(MyRepSymptom.GetUpperBound(0)).strRubric.Trim.Length > 0 Then
                        ' The last slot is reused when it is blank (it has no text before a null
                        ' character and trims to nothing); otherwise the array grows by one.
                        ReDim Preserve MyRepSymptom(UBound(MyRepSymptom) + 1)
                        MyRepSymptom(MyRepSymptom.GetUpperBound(0)).Initialize()
                    End If
                    nIndex = MyRepSymptom.GetUpperBound(0)
                End If
            Else ' Edit this entry
                ' If no rubric text matches, nIndex keeps the value the caller set, so that entry
                ' is overwritten; a slot is appended only when nIndex is -1.
                For N = 0 To MyRepSymptom.GetUpperBound(0)
                    strItem = MyRepSymptom(N).strRubric
                    If InStr(strItem, vbNullChar) > 0 Then ' Check for Chapter fields
                        strItem = strItem.Substring(0, InStr(strItem, vbNullChar) - 1)
                    End If
                    If StrComp(strItem, TxtRubric.Text, 1) = 0 Then
                        nIndex = N
                        Exit For
                    End If
                Next
                ' If a New Rubric while editing, add it
                If nIndex = -1 Then
                    ' Load data array and check sizes
                    If InStr(MyRepSymptom(MyRepSymptom.GetUpperBound(0)).strRubric, vbNullChar) > 1 Or MyRepSymptom(MyRepSymptom.GetUpperBound(0)).strRubric.Trim.Length > 0 Then
                        ReDim Preserve MyRepSymptom(UBound(MyRepSymptom) + 1)
                        MyRepSymptom(MyRepSymptom.GetUpperBound(0)).Initialize()
                    End If
                    nIndex = MyRepSymptom.GetUpperBound(0)
                End If
            End If
            MyRepSymptom(nIndex).strRubric = TxtRubric.Text
            ' lCrossRef holds the number of remedies that belong to this rubric.
            MyRepSymptom(nIndex).lCrossRef = LstSelRemedy.Items.Count
            ' Computed before the new remedies are appended, so the offset points at the first of
            ' them. For example, 12 existing remedy records give 13 * 8 = 104, and the new block
            ' starts at array index 13.
            MyRepSymptom(nIndex).iNumRem = (UBound(MyRepRemedy) + 1) * 8
            ' Now Update Remedy Data
            ' Update MyRep.Rx subscripts from Rubric to Rx
            Dim LstTemp As ListBox = New ListBox
            LstTemp.Sorted = True
            LstTemp.Items.AddRange(LstSelRemedy.Items)
            ' BinarySearch only works when the list is in the order its finder compares by. The
            ' list is therefore sorted alphabetically for the name lookup and returned to RLSorter
            ' order afterwards, which Load also relies on.
            Remedy.Sort(New ClsCompare.RLSorterAlpha)
            Dim srchremed As New ClsCompare.RLFinderAlpha
            For i = 0 To LstSelRemedy.Items.Count - 1
                ReDim Preserve MyRepRemedy(UBound(MyRepRemedy) + 1)
                Try
                    ' t = NewRubric Rx subscript
                    t = Remedy.BinarySearch(LstSelRemedy.Items(i), srchremed)
                    If t > -1 Then
                        ' The code joins the grade to the remedy ID padded to four digits. Grade 3
                        ' with ID 42 gives "3" & "0042" = 30042, and any grade not above 1 becomes
                        ' 10042. Load recovers the ID with Mod 10000.
                        If cSelRemedy.Item(LstSelRemedy.Items(i)) > 1 Then
                            MyRepRemedy(MyRepRemedy.GetUpperBound(0)).iCodeRem = CInt(CType(cSelRemedy.Item(LstSelRemedy.Items(i)), String) & Format(CType(Remedy.Item(t), RemedyList).ID, "0000"))
                        Else
                            MyRepRemedy(MyRepRemedy.GetUpperBound(0)).iCodeRem = CInt(1 & Format(CType(Remedy.Item(t), RemedyList).ID, "0000"))
                        End If
                        MyRepRemedy(MyRepRemedy.GetUpperBound(0)).iCodeSrc = -1
                    End If
                Catch ex As Exception
                    ' A failed lookup leaves the appended slot empty and shows the entry index,
                    ' then continues with the next remedy.
                    MsgBox(ex.Message & ": entry " & i.ToString)
                End Try
            Next
            Remedy.Sort(New ClsCompare.RLSorter)
            ' After the loop, i equals the number of selected remedies, so only the new block is
            ' sorted. It starts at iNumRem / 8, which in the example above is indices 13 to 13 + i
            ' - 1.
            System.Array.Sort(MyRepRemedy, CType(MyRepSymptom(nIndex).iNumRem / 8, Integer), i, New RxSorter())
        End If

        ' Alphabetic mode reorders the rubrics, which changes their lOrdRef values. Clipboard
        ' references into this chapter are therefore remembered by rubric text and matched again
        ' after the rewrite.
        If OptAlpha.Checked Then
            ' Remember the clipboard references to rubrics of this chapter
            Dim ClipRubrics As New ArrayList
            Dim ClipSymp As Symptom
            If anRubrictoClip.Count > 0 Then
                For N = 0 To anRubrictoClip.Count - 1
                    ' The chapter sits in the millions of lOrdRef; for example, 38000517 \ 1000000
                    ' = 38.
                    If anRubrictoClip(N).lOrdref \ 1000000 = 38 Then
                        For j = 0 To MyRepSymptom.GetUpperBound(0)
                            If MyRepSymptom(j).lOrdRef = anRubrictoClip(N).lOrdref Then
                                ClipSymp.lOrdRef = anRubrictoClip(N).lOrdref
                                ClipSymp.lOrdRefAdd = anRubrictoClip(N).nAdd
                                ClipSymp.strRubric = MyRepSymptom(j).strRubric
                                ClipRubrics.Add(ClipSymp)
                            End If
                        Next
                    End If
                Next
            End If
            MoveToEndRub2(MyRepSymptom, 1)
            WriteMyRepertory()
            ' Reading the chapter again gives the reordered rubrics their new lOrdRef and
            ' lOrdRefAdd values.
            RepReader(38, MyRepSymptom, True)
            ' Point the clipboard references to the sorted rubrics
            If ClipRubrics.Count > 0 Then
                For N = 0 To anRubrictoClip.Count - 1
                    If anRubrictoClip(N).lOrdref \ 1000000 = 38 Then
                        ' If no remembered rubric matches, the loop ends with k equal to
                        ' ClipRubrics.Count, and the check below then clears the reference.
                        For k = 0 To ClipRubrics.Count - 1
                            If anRubrictoClip(N).lOrdref = CType(ClipRubrics(k), Symptom).lOrdRef Then
                                Exit For
                            End If
                        Next
                        ' Matching is by rubric text; if several rubrics share the same text, the
                        ' last match is the one kept.
                        If k > -1 And k < ClipRubrics.Count Then
                            For j = 0 To MyRepSymptom.GetUpperBound(0)
                                If MyRepSymptom(j).strRubric = CType(ClipRubrics(k), Symptom).strRubric Then
                                    ClipRef.lOrdref = MyRepSymptom(j).lOrdRef
                                    ClipRef.nAdd = MyRepSymptom(j).lOrdRefAdd
                                    anRubrictoClip(N) = ClipRef
                                End If
                            Next
                        Else
                            ' A reference whose rubric can no longer be found is reset to zero.
                            NoClipRef.lOrdref = 0
                            NoClipRef.nAdd = 0
                            anRubrictoClip(N) = NoClipRef
                        End If
                    End If
                Next
            End If
        Else
            'Remedy Rx and Symp Indexes don't change, just write data
            WriteMyRepertory()
        End If
        Close()

    End Sub

    ''' <summary>
    ''' F1 opens the application help file with the HTML Help viewer, maximized.
    ''' </summary>
    Private Sub FrmMyRepertory_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            Dim i As Double = VB.Interaction.Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
            KeyCode = 0
        End If
    End Sub
    ''' <summary>
    ''' Fills the full remedy list alphabetically and then loads the preselected remedies. For each
    ''' one it looks up the name from the ID (the code Mod 10000) and adds the name and grade to
    ''' cSelRemedy, LstSelRemedy and LstSelGrades at the same position.
    ''' </summary>
    Private Sub FrmMyRepertory_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim x As Drug
        SetLocalText(Me)
        ' Delete makes sense only for an existing rubric that is being edited.
        If bEdit And nIndex >= 0 Then
            CmdDelete.Enabled = True
        Else : CmdDelete.Enabled = False
        End If
        ' Load entire Rem list and remedy sub boxes
        Remedy.Sort(New ClsCompare.RLSorterAlpha)
        ' LstRemedy's order follows the alphabetic sort made just above.
        For i = 0 To Remedy.Count - 1
            Dim tempvar As String
            tempvar = UpperLower(CType(Remedy.Item(i), RemedyList).sRem)
            LstRemedy.Items.Add(tempvar)
        Next i
        Remedy.Sort(New ClsCompare.RLSorter)
        LstRemedy.Font = New System.Drawing.Font(fntStd(15).Name, LstRemedy.Font.Size)
        LstSelGrades.Items.Clear()
        LstSelRemedy.Items.Clear()
        Dim rStr As String
        ' RLFinder searches by the numeric remedy ID, so Remedy must be in RLSorter order when it
        ' is used.
        Dim searchremedy As New ClsCompare.RLFinder
        ' Get the new selected remedies
        Remedy.Sort(New ClsCompare.RLSorter)
        If sSource = "frmClip" Then
            For i = ClipData(ClipIndex, nIndex).Firstrem To ClipData(ClipIndex, nIndex).Lastrem
                ' Locate selected remedy codes with matching numeric codes in remedy data
                Try
                    x = ClipRem(i)
                    ' For example, a code of 30042 gives 30042 Mod 10000 = 42 as the key.
                    Dim sub_Renamed As Integer = Remedy.BinarySearch(x.iCodeRem Mod 10000, searchremedy)
                    If sub_Renamed > -1 Then
                        rStr = UpperLower(CType(Remedy.Item(sub_Renamed), RemedyList).sRem)
                        ' Add Remedy to temp collection
                        cSelRemedy.Add(GetGradeValue(x.iCodeRem), rStr)
                        ' A remedy name that is already in cSelRemedy makes Add throw, so the
                        ' duplicate is reported and left out of both lists, which stay aligned.
                        LstSelRemedy.Items.Add(rStr)
                        LstSelGrades.Items.Add(GetGradeValue(x.iCodeRem))
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message & ": entry " & i.ToString)
                End Try
            Next i
        Else
            If nTabCtlIndex = 1 Then
                ' Preset data values based on current remedy info
                If nIndex >= 0 Then
                    ' The remedy block starts at iNumRem \ RemedyFileSize and holds lCrossRef
                    ' entries; reading stops early if the block would go past the end of
                    ' recRemedy.
                    For i = 0 To (recSymptom(nIndex).lCrossRef - 1)
                        ' Load Rx data
                        If ((recSymptom(nIndex).iNumRem \ RemedyFileSize) + i > recRemedy.GetUpperBound(0)) Then
                            Exit For
                        End If
                        Try
                            x = recRemedy((recSymptom(nIndex).iNumRem \ RemedyFileSize) + i)
                            Dim sub_Renamed As Integer = Remedy.BinarySearch(x.iCodeRem Mod 10000, searchremedy)
                            If sub_Renamed > -1 Then
                                rStr = UpperLower(CType(Remedy.Item(sub_Renamed), RemedyList).sRem)
                                ' Add Remedy to temp collection
                                cSelRemedy.Add(GetGradeValue(x.iCodeRem), rStr)
                                LstSelRemedy.Items.Add(rStr)
                                LstSelGrades.Items.Add(GetGradeValue(x.iCodeRem))
                            End If
                        Catch ex As Exception
                            MsgBox(ex.Message & ": entry " & i.ToString)
                        End Try
                    Next i
                End If
            Else
                ' Load Search Rx
                If nIndex >= 0 Then
                    For i = 0 To (SrchSymp(nIndex).lCrossRef - 1)
                        Try
                            ' The chapter is taken from the millions of the search rubric's
                            ' lOrdRef and passed to GetRemedies together with the offset and the
                            ' entry number.
                            x = GetRemedies(SrchSymp(nIndex).iNumRem, i, CType(SrchSymp(nIndex).lOrdRef \ 1000000, Integer), False)
                            Dim sub_Renamed As Integer = Remedy.BinarySearch(x.iCodeRem Mod 10000, searchremedy)
                            If sub_Renamed > -1 Then
                                rStr = UpperLower(CType(Remedy.Item(sub_Renamed), RemedyList).sRem)
                                ' Add Remedy to temp collection
                                cSelRemedy.Add(GetGradeValue(x.iCodeRem), rStr)
                                LstSelRemedy.Items.Add(rStr)
                                LstSelGrades.Items.Add(GetGradeValue(x.iCodeRem))
                            End If
                        Catch ex As Exception
                            MsgBox(ex.Message & ": entry " & i.ToString)
                        End Try
                    Next i
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws three localized labels at fixed positions with the shared brush.
    ''' </summary>
    Private Sub FrmMyRepertory_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        fFont = New Font("Arial", 8)
        'print the form caption
        Dim hStr As String = LocGetStr(ELocGuruStringID.HardCode48_str)
        eventArgs.Graphics.DrawString(hStr, fFont, bBr, 10, 10)
        hStr = LocGetStr(ELocGuruStringID.HardCode49_str)
        eventArgs.Graphics.DrawString(hStr, fFont, bBr, 10, 50)
        hStr = LocGetStr(ELocGuruStringID.HardCode50_str)
        eventArgs.Graphics.DrawString(hStr, fFont, bBr, 150, 50)
    End Sub

    ''' <summary>
    ''' Stores the new grade for the selected remedy. A Collection cannot replace a value, so the
    ''' entry is removed and added again under the same key.
    ''' </summary>
    Private Sub HsbGrade_Change(ByVal newScrollValue As Integer)
        TxtGrade.Text = CType(newScrollValue, String)
        If LstSelRemedy.SelectedIndex > -1 Then
            ' Remove Grade from Collection and overwrite existing
            cSelRemedy.Remove(LstSelRemedy.Items(LstSelRemedy.SelectedIndex))
            Try
                ' When the selected index is 0, the After position is -1 and Add throws; the Catch
                ' branch then positions the entry with Before instead. Either way, lookups are by
                ' key.
                cSelRemedy.Add(newScrollValue, LstSelRemedy.Items(LstSelRemedy.SelectedIndex), , LstSelRemedy.SelectedIndex - 1)
            Catch
                cSelRemedy.Add(newScrollValue, LstSelRemedy.Items(LstSelRemedy.SelectedIndex), LstSelRemedy.SelectedIndex + 1)
            End Try
            ' Keeps the grade column in step with the collection.
            LstSelGrades.Items(LstSelRemedy.SelectedIndex) = newScrollValue
        End If
    End Sub
    ''' <summary>
    ''' Adds each highlighted remedy that is not already selected, with a default grade of 1.
    ''' </summary>
    Private Sub LstRemedy_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstRemedy.DoubleClick
        Dim i, j As Short
        Dim bFound As Boolean
        For i = 0 To LstRemedy.Items.Count - 1
            If LstRemedy.GetSelected(i) Then
                bFound = False
                ' Check if duplicate
                bFound = LstSelRemedy.Items.IndexOf(LstRemedy.Items(i)) > -1
                If Not bFound Then
                    ' Add returns the index where the item landed, and the grade is inserted at
                    ' that same index, so both lists stay parallel.
                    j = LstSelRemedy.Items.Add(LstRemedy.Items(i))
                    LstSelGrades.Items.Insert(j, 1)
                    ' Add Remedy to temp collection
                    cSelRemedy.Add(1, LstRemedy.Items(i))
                End If
            End If
        Next i
    End Sub
    Private Sub LstSelGrades_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstSelGrades.SelectedIndexChanged
        If LstSelGrades.SelectedIndex > -1 Then
            LstSelRemedy.SelectedIndex = LstSelGrades.SelectedIndex
            ' Setting the scroll bar value fires ValueChanged, which writes the same grade back
            ' through HsbGrade_Change.
            HsbGrade.Value = cSelRemedy.Item(LstSelRemedy.Items(LstSelRemedy.SelectedIndex))
        End If
    End Sub

    ''' <summary>
    ''' Keeps the grade list's selection in step and shows the remedy's grade on the scroll bar.
    ''' </summary>
    Private Sub LstSelRemedy_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstSelRemedy.SelectedIndexChanged
        If LstSelRemedy.SelectedIndex > -1 Then
            LstSelGrades.SelectedIndex = LstSelRemedy.SelectedIndex
            HsbGrade.Value = cSelRemedy.Item(LstSelRemedy.Items(LstSelRemedy.SelectedIndex))
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected remedy from the working selection. It is also unhighlighted in the full
    ''' list, so a later Add does not add it again.
    ''' </summary>
    Private Sub LstSelRemedy_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstSelRemedy.DoubleClick
        Dim i, j As Integer
        i = LstSelRemedy.SelectedIndex
        If i > -1 Then
            For j = 0 To LstRemedy.Items.Count - 1
                If LstRemedy.Items(j) = LstSelRemedy.Items(i) Then
                    LstRemedy.SetSelected(j, False)
                    cSelRemedy.Remove(LstRemedy.Items(j))
                End If
            Next j
            Try
                ' Removing the grade is wrapped in a Try so that a grade list shorter than the
                ' remedy list does not stop the removal of the remedy.
                LstSelGrades.Items.RemoveAt(i)
            Catch
            End Try
            LstSelRemedy.Items.RemoveAt(i)
        End If
    End Sub

    ''' <summary>
    ''' Rubrics and remedies are written as a pair because each rubric's iNumRem refers to positions
    ''' in the remedy array.
    ''' </summary>
    Private Sub WriteMyRepertory()
        Write38Data(38, MyRepSymptom)
        Write38Rem(38, MyRepRemedy)

    End Sub
    ''' <summary>
    ''' Replaces both arrays with the chapter's data from disk and trims trailing records that are
    ''' unusable, always keeping at least one rubric element.
    ''' </summary>
    Public Sub LoadmyRepData(ByRef chCode As Short)
        ReDim MyRepSymptom(0)
        ReDim MyRepRemedy(0)
        Dim vCurs As Cursor = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        RepReader(chCode, MyRepSymptom)
        ' A missing string is turned into "" so the text checks below do not fail on Nothing.
        If IsNothing(MyRepSymptom(MyRepSymptom.GetUpperBound(0)).strRubric) Then
            MyRepSymptom(MyRepSymptom.GetUpperBound(0)).strRubric = ""
        End If
        ' Strip out Nulls read an empty record which may exist at the end of the array
        While (InStr(MyRepSymptom(MyRepSymptom.GetUpperBound(0)).strRubric, vbNullChar) = 1 Or Len(MyRepSymptom(MyRepSymptom.GetUpperBound(0)).strRubric) = 0)
            If MyRepSymptom.GetUpperBound(0) > 0 Then
                ReDim Preserve MyRepSymptom(MyRepSymptom.GetUpperBound(0) - 1)
                If IsNothing(MyRepSymptom(MyRepSymptom.GetUpperBound(0)).strRubric) Then
                    MyRepSymptom(MyRepSymptom.GetUpperBound(0)).strRubric = ""
                End If
            Else
                Exit While
            End If
        End While
        ' Strip out lines starting with a number 
        While IsNumeric(MyRepSymptom(MyRepSymptom.GetUpperBound(0)).strRubric)
            If MyRepSymptom.GetUpperBound(0) > 0 Then
                ReDim Preserve MyRepSymptom(MyRepSymptom.GetUpperBound(0) - 1)
                If IsNothing(MyRepSymptom(MyRepSymptom.GetUpperBound(0)).strRubric) Then
                    MyRepSymptom(MyRepSymptom.GetUpperBound(0)).strRubric = ""
                End If
            Else
                Exit While
            End If
        End While
        ' Remedies are read only if the chapter's file exists; for code 38 the name is
        ' Data\SDL00038.bin. Otherwise MyRepRemedy keeps its single empty element.
        If IO.File.Exists(sAppPath & "Data\SDL" & Format(chCode, "00000") & ".bin") Then
            RemReader(chCode, MyRepRemedy, True)
        End If
        ' Records for other code which chapter is now in memory.
        nLoadedChapter = chCode
        System.Windows.Forms.Cursor.Current = vCurs
    End Sub

    ''' <summary>
    ''' Keeps the grade selection aligned when the user clicks in the remedy list.
    ''' </summary>
    Private Sub LstSelRemedy_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LstSelRemedy.MouseDown
        LstSelGrades.SelectedIndex = LstSelRemedy.SelectedIndex
    End Sub
    ''' <summary>
    ''' Commits the grade when the user releases the scroll bar.
    ''' </summary>
    Private Sub HsbGrade_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles HsbGrade.Scroll
        Dim newScrollEventArgs As System.Windows.Forms.ScrollEventArgs = eventArgs
        Select Case newScrollEventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll
                HsbGrade_Change(eventArgs.NewValue)
        End Select
    End Sub

    ''' <summary>
    ''' Every value change, including one set in code, is written to the collection and the grade
    ''' box.
    ''' </summary>
    Private Sub HsbGrade_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HsbGrade.ValueChanged
        HsbGrade_Change(sender.value)
        TxtGrade.Text = HsbGrade.Value.ToString()
    End Sub

    ''' <summary>
    ''' Compacts both arrays. It keeps only rubrics with non-empty text and copies each kept
    ''' rubric's remedy block so the blocks sit together in the same order, with each rubric's
    ''' iNumRem rewritten to point at its new position.
    ''' </summary>
    Public Sub RebuildMyRepArrays()
        Dim x, y As Integer
        ' Working arrays start with 1001 slots, grow 100 past the need, and are trimmed to the
        ' used size at the end.
        Dim tempRubric(1000) As Symptom
        Dim tempRemedy(1000) As Drug
        Dim irub, irx As Integer
        irub = -1
        irx = -1

        For x = 0 To MyRepSymptom.GetUpperBound(0)
            If MyRepSymptom(x).strRubric.Length > 0 Then
                irub += 1
                If irub > tempRubric.GetUpperBound(0) Then
                    ReDim Preserve tempRubric(irub + 100)
                End If
                tempRubric(irub) = MyRepSymptom(x)
                ' The offset is taken before the block is copied. For example, if rubric A keeps 2
                ' remedies (irx becomes 1), the next kept rubric gets (1 + 1) * 8 = 16.
                tempRubric(irub).iNumRem = (irx + 1) * 8
                For y = 0 To MyRepSymptom(x).lCrossRef - 1
                    ' Copying stops if a block points past the end of MyRepRemedy, so a kept
                    ' rubric can end up with fewer copied remedies than lCrossRef states.
                    If ((MyRepSymptom(x).iNumRem \ RemedyFileSize) + y > MyRepRemedy.GetUpperBound(0)) Then
                        Exit For
                    End If
                    irx += 1
                    If irx > tempRemedy.GetUpperBound(0) Then
                        ReDim Preserve tempRemedy(irx + 100)
                    End If
                    tempRemedy(irx) = MyRepRemedy((MyRepSymptom(x).iNumRem \ RemedyFileSize) + y)
                Next
            End If
        Next
        'redim to fit new arrays
        If irub < tempRubric.GetUpperBound(0) Then ReDim Preserve tempRubric(irub)
        If irx < tempRemedy.GetUpperBound(0) Then ReDim Preserve tempRemedy(irx)
        ' If no rubric has text, both arrays end up empty, with an upper bound of -1.
        MyRepSymptom = tempRubric
        MyRepRemedy = tempRemedy

    End Sub

    ''' <summary>
    ''' Does the same removal as double-clicking an entry in the selected list.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i, j As Integer
        If LstSelRemedy.SelectedIndex < 0 Then Exit Sub
        i = LstSelRemedy.SelectedIndex
        If i > -1 Then
            For j = 0 To LstRemedy.Items.Count - 1
                If LstRemedy.Items(j) = LstSelRemedy.Items(i) Then
                    LstRemedy.SetSelected(j, False)
                    cSelRemedy.Remove(LstRemedy.Items(j))
                End If
            Next j
            Try
                LstSelGrades.Items.RemoveAt(i)
            Catch
            End Try
            LstSelRemedy.Items.RemoveAt(i)
        End If

    End Sub
End Class
