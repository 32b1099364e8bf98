' Drives the four option combo boxes and the keyboard of the repertorisation form. Each combo
' handler copies its selection into a matching nRepCombo field, then adjusts the sort order,
' filters or chart. It reruns Repertorise(False) and stores the choice through SaveIniSetting,
' whose keys end in the current clipindex, so each clipboard keeps its own settings. Combo1,
' Combo3 and Combo4 share the bIndChange flag to ignore events raised while one of them is
' running. The loading flag lets Combo1 set Combo2 without Combo2 repeating the repertorisation or
' saving. The key handlers map shortcuts, scrolling, rubric deletion with undo, and type-ahead
' remedy search onto the same form state.
#Region " IMPORTS "

Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports OxyPlot
Imports OxyPlot.WindowsForms
Imports C1.C1Zip
#End Region

Partial Friend Class FrmRepert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores one combo's state in the "Settings" section under a key that ends in the clipindex,
    ''' e.g. "Rep Chart Order 2" for N=1 on clipboard 2. The value is the combo's SelectedIndex
    ''' converted to text. An N outside 0 to 3 leaves both name and value empty and still calls
    ''' WriteSettingsFile.
    ''' </summary>
    Private Sub SaveIniSetting(ByVal N As Integer)
        'N=0 - Chart analysis; N=1 - Chart order; N=2 - Filters; N=3 - Presentation style
        Dim Iname As String = ""
        Dim Istring As String = ""
        ' The filter list always starts with "#", so for N=2 the saved value is the index followed
        ' by "#" even when no filter is set, e.g. "0#".
        Dim str1 As String = "#"
        Select Case N
            Case 0
                Iname = "Rep Chart Analysis " & Me.clipindex.ToString
                Istring = Combo1.SelectedIndex
            Case 1
                Iname = "Rep Chart Order " & Me.clipindex.ToString
                Istring = Combo2.SelectedIndex
            Case 2
                Iname = "Rep Chart Filters " & Me.clipindex.ToString
                Istring = Combo3.SelectedIndex
                ' Entries are appended in a fixed tag order, Cl, Fr, Mi, Fa, Ge, St, then PT, each
                ' closed by ";". Only the current clipindex row is read, and null or empty slots
                ' are skipped, so slot positions are not kept. With Combo3 at 2 and one frequency
                ' "abc", the saved value is "2#Fr|abc;".
                Dim x As Integer
                For x = 0 To asClass.GetUpperBound(1)
                    ' A classification entry needs both a present item and a key; its key and text
                    ' are joined with "/".
                    If Not IsNothing(asClass(Me.clipindex, x)) AndAlso Not IsNothing(asClass(Me.clipindex, x).key) Then
                        str1 = str1 & "Cl|" & asClass(Me.clipindex, x).key & "/" & asClass(Me.clipindex, x).text & ";"
                    End If
                Next x
                For x = 0 To asFreq.GetUpperBound(1)
                    If Not IsNothing(asFreq(Me.clipindex, x)) AndAlso asFreq(Me.clipindex, x).Length > 0 Then
                        str1 = str1 & "Fr|" & asFreq(Me.clipindex, x) & ";"
                    End If
                Next x
                For x = 0 To asMiasm.GetUpperBound(1)
                    If Not IsNothing(asMiasm(Me.clipindex, x)) AndAlso asMiasm(Me.clipindex, x).Length > 0 Then
                        str1 = str1 & "Mi|" & asMiasm(Me.clipindex, x) & ";"
                    End If
                Next x
                For x = 0 To asFamily.GetUpperBound(1)
                    If Not IsNothing(asFamily(Me.clipindex, x)) AndAlso asFamily(Me.clipindex, x).Length > 0 Then
                        str1 = str1 & "Fa|" & asFamily(Me.clipindex, x) & ";"
                    End If
                Next x
                For x = 0 To asGeneral.GetUpperBound(1)
                    If Not IsNothing(asGeneral(Me.clipindex, x)) AndAlso asGeneral(Me.clipindex, x).Length > 0 Then
                        str1 = str1 & "Ge|" & asGeneral(Me.clipindex, x) & ";"
                    End If
                Next x
                For x = 0 To asState.GetUpperBound(1)
                    If Not IsNothing(asState(Me.clipindex, x)) AndAlso asState(Me.clipindex, x).Length > 0 Then
                        str1 = str1 & "St|" & asState(Me.clipindex, x) & ";"
                    End If
                Next x
                ' The pertinent-time entry packs Str, X, Y and nFamilyCode separated by "/" and is
                ' written only when Str is set.
                If Not IsNothing(asPer(Me.clipindex).Str) Then
                    str1 = str1 & "PT|" & asPer(Me.clipindex).Str & "/" & asPer(Me.clipindex).X & "/" & asPer(Me.clipindex).Y & "/" & asPer(Me.clipindex).nFamilyCode & ";"
                End If
                Istring = Istring & str1
            Case 3
                Iname = "Rep Chart Presentation " & Me.clipindex.ToString
                Istring = Combo4.SelectedIndex
        End Select
        WriteSettingsFile("Settings", Iname, Istring)
    End Sub

    ''' <summary>
    ''' Chart analysis selection: picks a matching chart order in Combo2 and a sort for assort, then
    ''' recomputes and saves setting 0.
    ''' </summary>
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        Try
            ' A change made while a guarded handler is running is ignored; Exit Sub inside Try
            ' still runs the Finally, so the pictures repaint anyway.
            If bIndChange = True Then Exit Sub
            bIndChange = True
            'Chart analysis
            nRepCombo1 = CShort(Combo1.SelectedIndex)
            If Not loading Then
                ' Raising loading before setting Combo2 makes Combo2's handler only record
                ' nRepCombo2 and repaint, so the analysis is computed once, below, instead of
                ' twice.
                loading = True
                ' Indices 1 to 3 force chart order 1. When that changes Combo2's index, its
                ' handler runs at once and nRepCombo2 already holds the new order when it is
                ' tested below.
                If nRepCombo1 = 1 Or nRepCombo1 = 2 Or nRepCombo1 = 3 Then
                    Combo2.SelectedIndex = 1
                    If bBgHShow = True Then
                        bBgHShow = False
                    End If
                    ' assort is re-sorted with PolSort0 only when the chart order is 0.
                    If nRepCombo2 = 0 Then
                        Array.Sort(assort, New PolSort0())
                    End If
                    Me.Refresh()
                ElseIf nRepCombo1 = 0 Then
                    ' Index 0 forces chart order 0; once Combo2's handler has recorded it, the
                    ' PolSort0 sort below applies.
                    Combo2.SelectedIndex = 0
                    If bBgHShow = True Then
                        bBgHShow = False
                    End If
                    If nRepCombo2 = 0 Then
                        Array.Sort(assort, New PolSort0())
                    End If
                    Me.Refresh()
                ElseIf nRepCombo1 = 5 Then
                    ' Index 5 turns bBgHShow on and re-sorts assort with PolSortBgH whatever the
                    ' chart order. Index 4 and any other index skip straight to the recompute.
                    If bBgHShow = False Then
                        bBgHShow = True
                    End If
                    Array.Sort(assort, New PolSortBgH())
                    Me.Refresh()
                End If
                ' loading is cleared before Repertorise so that later combo events are handled
                ' normally again.
                loading = False
                Repertorise(False)
                SaveIniSetting(0)
            End If
            bIndChange = False
        Catch ex As Exception
            MsgBox(ex.Message)

        Finally
            ' All four panels repaint on every exit path, including the early guarded exit and an
            ' exception shown in the message box.
            Me.PicSymp.Refresh()
            Me.PicRem.Refresh()
            Me.PicAna.Refresh()
            Me.PicData.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves all four combos. Marking every typed character handled stops it from
    ''' reaching the combo's own typed-text selection, so selections come only from the list or from
    ''' arrow keys, which raise no KeyPress.
    ''' </summary>
    Private Sub Combo1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Combo1.KeyPress, Combo4.KeyPress, Combo3.KeyPress, Combo2.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Chart order. It has no bIndChange guard, so it also runs when Combo1 sets its index; the
    ''' loading check keeps that nested call from recomputing and saving.
    ''' </summary>
    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        'Chart order
        nRepCombo2 = CShort(Combo2.SelectedIndex)
        If loading = False Then
            Repertorise(False)
            SaveIniSetting(1)
        End If
        Me.PicSymp.Refresh()
        Me.PicRem.Refresh()
        Me.PicAna.Refresh()
        Me.PicData.Refresh()
    End Sub


    ''' <summary>
    ''' Filter selection. It gathers the current filter values and clears the filter arrays unless
    ''' bCumulative is set. It lets the chosen dialog or the remedy selection run, then recomputes,
    ''' rebuilds the remedy menu and saves setting 2.
    ''' </summary>
    Private Sub Combo3_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo3.SelectedIndexChanged
        Try
            If bIndChange = True Then Exit Sub
            bIndChange = True
            Dim frmClass1 As FrmClass
            Dim frmClass1Str As String
            Dim frmFreq As FrmFrequency
            Dim frmFreqStr As String

            Dim frmPer As FrmPT
            Dim frmPerStr As String
            Dim x As Integer
            Dim y As Integer
            Dim z As Integer
            nRepCombo3 = CShort(Combo3.SelectedIndex)
            ' While loading, only the index is recorded; the Finally still clears bIndChange and
            ' repaints.
            If loading = True Then
                Exit Sub
            End If
            HidePrefs()
            ' For Each over a two-dimensional array visits every element row by row. sCurrent
            ' therefore collects the non-empty values of every clipindex row, in the order
            ' frequencies, miasms, families, states, general. It is built before any clearing, so
            ' it still holds the previous selections when handed to the frequency dialogs below.
            Dim sCurrent As New ArrayList
            For Each Temp As String In asFreq
                If Not IsNothing(Temp) AndAlso Temp.Length > 0 Then
                    sCurrent.Add(Temp)
                End If
            Next Temp
            For Each Temp As String In asMiasm
                If Not IsNothing(Temp) AndAlso Temp.Length > 0 Then
                    sCurrent.Add(Temp)
                End If
            Next Temp
            For Each Temp As String In asFamily
                If Not IsNothing(Temp) AndAlso Temp.Length > 0 Then
                    sCurrent.Add(Temp)
                End If
            Next Temp
            For Each Temp As String In asState
                If Not IsNothing(Temp) AndAlso Temp.Length > 0 Then
                    sCurrent.Add(Temp)
                End If
            Next Temp
            For Each Temp As String In asGeneral
                If Not IsNothing(Temp) AndAlso Temp.Length > 0 Then
                    sCurrent.Add(Temp)
                End If
            Next Temp
            ' LSelRem starts empty on every filter change; only case 8 fills it.
            LSelRem = New List(Of String)

            ' ReDim without Preserve keeps the number of clipboard rows but cuts each row to one
            ' empty slot and discards the values in all rows, not just the current one. asPer
            ' keeps its length but every element returns to its default.
            If bCumulative = False Then
                ReDim asFreq(asFreq.GetUpperBound(0), 0)
                ReDim asMiasm(asMiasm.GetUpperBound(0), 0)
                ReDim asFamily(asFamily.GetUpperBound(0), 0)
                ReDim asState(asState.GetUpperBound(0), 0)
                ReDim asClass(asClass.GetUpperBound(0), 0)
                ReDim asGeneral(asGeneral.GetUpperBound(0), 0)
                ReDim asPer(asPer.GetUpperBound(0))
            End If

            Select Case nRepCombo3
                Case 0
                    'Reset all
                    ReDim asFreq(asFreq.GetUpperBound(0), 0)
                    ReDim asMiasm(asMiasm.GetUpperBound(0), 0)
                    ReDim asFamily(asFamily.GetUpperBound(0), 0)
                    ReDim asState(asState.GetUpperBound(0), 0)
                    ReDim asClass(asClass.GetUpperBound(0), 0)
                    ReDim asGeneral(asGeneral.GetUpperBound(0), 0)
                    ReDim asPer(asPer.GetUpperBound(0))
                Case 1 'Classifications
                    ' Each dialog gets this form's clipindex so it works on the same clipboard
                    ' row. ShowDialog blocks until it closes, so the recompute below sees its
                    ' outcome.
                    frmClass1 = New FrmClass
                    frmClass1.clipindex = Me.clipindex
                    frmClass1Str = "frmClass"
                    frmClass1.ShowDialog(Me)
                Case 2 'Frequencies
                    frmFreq = New FrmFrequency
                    frmFreq.strSource = LocGetStr(ELocGuruStringID.Feature20_str)
                    frmFreq.clipindex = Me.clipindex
                    frmFreq.sCurrent = sCurrent
                    frmFreqStr = "frmFrequency"
                    ' The frequencies dialog is placed at 12% of the primary screen's working area
                    ' and spans 76% of it. On a 1920-wide area that gives a left of 230 and a
                    ' width of 1459 after conversion to Integer. Its list columns are about a
                    ' 4.5th of the list width, e.g. 320 for a 1440-wide list.
                    frmFreq.SetBounds(System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width * 0.12, System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height * 0.12, System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width * 0.76, System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height * 0.76)
                    frmFreq.List1.ColumnWidth = CInt(Fix(frmFreq.List1.ClientSize.Width / 4.5))
                    frmFreq.ShowDialog(Me)
                Case 3 ' Pertinent Times
                    frmPer = New FrmPT
                    frmPer.clipindex = Me.clipindex
                    frmPerStr = "frmPT"
                    frmPer.ShowDialog(Me)
                Case 4  ' Miasms
                    frmFreq = New FrmFrequency
                    frmFreq.strSource = LocGetStr(ELocGuruStringID.HardCode35_str)
                    frmFreq.clipindex = Me.clipindex
                    frmFreq.sCurrent = sCurrent
                    frmFreqStr = "frmFrequency"
                    ' Miasms, affinities, systematic and sensations reuse FrmFrequency with a
                    ' different source string, placed at this form's top-left. Its size is 615 by
                    ' 450 scaled by nDPIx and nDPIy, so nDPIx 1.5 gives 922.5, which CInt rounds
                    ' to 922. The list gets five columns.
                    frmFreq.SetBounds(Me.Left, Me.Top, CInt(615 * nDPIx), CInt(450 * nDPIy))
                    frmFreq.List1.ColumnWidth = frmFreq.List1.ClientSize.Width / 5
                    frmFreq.ShowDialog(Me)

                Case 5  ' Affinities 
                    frmFreq = New FrmFrequency
                    frmFreq.strSource = LocGetStr(ELocGuruStringID.Hardcode82_str)
                    frmFreq.clipindex = Me.clipindex
                    frmFreq.sCurrent = sCurrent
                    frmFreqStr = "frmFrequency"
                    frmFreq.SetBounds(Me.Left, Me.Top, CInt(615 * nDPIx), CInt(450 * nDPIy))
                    frmFreq.List1.ColumnWidth = frmFreq.List1.ClientSize.Width / 5
                    frmFreq.ShowDialog(Me)
                Case 6  'Systematic
                    frmFreq = New FrmFrequency
                    frmFreq.strSource = LocGetStr(ELocGuruStringID.Feature24_str)
                    frmFreq.clipindex = Me.clipindex
                    frmFreq.sCurrent = sCurrent
                    frmFreqStr = "frmFrequency"
                    frmFreq.SetBounds(Me.Left, Me.Top, CInt(615 * nDPIx), CInt(450 * nDPIy))
                    frmFreq.List1.ColumnWidth = frmFreq.List1.ClientSize.Width / 5
                    frmFreq.ShowDialog(Me)
                Case 7  'Sensations
                    frmFreq = New FrmFrequency
                    frmFreq.strSource = LocGetStr(ELocGuruStringID.Feature25_str)
                    frmFreq.clipindex = Me.clipindex
                    frmFreq.sCurrent = sCurrent
                    frmFreqStr = "frmFrequency"
                    frmFreq.SetBounds(Me.Left, Me.Top, CInt(615 * nDPIx), CInt(450 * nDPIy))
                    frmFreq.List1.ColumnWidth = frmFreq.List1.ClientSize.Width / 5
                    frmFreq.ShowDialog(Me)
                Case 8 ' Selected Reps
                    ' Each flagged entry of aBnRemSelect is mapped through assort(x).Val1 to a
                    ' column of repsort row 0, so the flag index follows the current display
                    ' order. The collected values are then sorted with the default string
                    ' comparison.
                    For x = 0 To aBnRemSelect.GetUpperBound(0)
                        If aBnRemSelect(x) = True Then
                            LSelRem.Add(repsort(0, assort(x).Val1))
                        End If
                    Next x
                    LSelRem.Sort()
            End Select
            ' Forms shown with ShowDialog are not disposed when they close, so whichever dialog
            ' was created is disposed here; the other variables are still Nothing.
            If frmClass1 IsNot Nothing Then frmClass1.Dispose()
            If frmFreq IsNot Nothing Then frmFreq.Dispose()
            If frmPer IsNot Nothing Then frmPer.Dispose()
            ' The recompute and SaveIniSetting(2) run after any dialog has closed, so the saved
            ' filter string reflects the arrays as they stand at that point.
            Repertorise(False)
            Call LoadRemedyMenu()
            SaveIniSetting(2)
        Catch ex As Exception
            MsgBox(ex.Message, , "Repertorization Module 3")
        Finally
            bIndChange = False
            Me.PicSymp.Refresh()
            Me.PicRem.Refresh()
            Me.PicAna.Refresh()
            Me.PicData.Refresh()
        End Try
    End Sub


    ''' <summary>
    ''' Presentation chart. Index 0 only recomputes. Indices 1 to 4 build a query and column lists
    ''' for ShowChart, then return the combo to 0.
    ''' </summary>
    Friend Sub Combo4_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.SelectedIndexChanged
        Dim frmList1Str As String
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim rxTbl(,) As String
        Dim fl As String
        Dim sel0(1) As String
        Dim sel1() As String
        Dim sel2() As String
        Dim sel4() As String
        Dim ln As Integer
        Try
            If bIndChange = True Then Exit Sub
            bIndChange = True

            'check that we have unrestricted access
            ReDim rxTbl(1, 0)
            ' Without full access, any choice above 0 calls FullRestriction and leaves; the
            ' Finally still clears bIndChange and repaints.
            If bFull = False And Combo4.SelectedIndex > 0 Then
                Call FullRestriction()
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor
            z = -1
            For x = 0 To assort.GetUpperBound(0)
                If assort(x).Val0 = 0 Then
                    z = x - 1
                    Exit For
                End If
            Next
            If z = -1 Then z = x - 1

            nRepCombo4 = CShort(Combo4.SelectedIndex)
            If loading = False Then
                If nRepCombo4 = 0 Then
                    Repertorise(False)
                ElseIf nRepCombo4 = 2 Then  'class
                    ReDim sel1(0)
                    ReDim sel2(0)
                    sel1(0) = sClassText
                    sel2(0) = "Classification"
                    ' sel0 carries the query and its key column. sel1 names the columns whose text
                    ' is shown and sel2 the columns with the matching codes, filled in parallel,
                    ' one pair per grouping.
                    sel0(0) = "SELECT * FROM Remedies INNER JOIN [Classifications] ON Remedies.[Classification]=[Classifications].[Class Code];"
                    sel0(1) = "Abbreviation"
                    ' Setting the combo back to 0 raises this handler again, but the bIndChange
                    ' guard makes that nested call return at once. nRepCombo4 keeps the chosen
                    ' chart, while SaveIniSetting(3) below stores 0 for indices 1 to 4.
                    Combo4.SelectedIndex = 0
                    fl = LocGetStr(ELocGuruStringID.Hardcode160_str) & ": " & LocGetStr(ELocGuruStringID.Hardcode131_str)
                    ShowChart(sel0, fl, sel1, sel2, 101, 0)
                ElseIf nRepCombo4 = 1 Then  'FAMILY
                    ' The family query joins Families six times, once per Family_1 to Family_6
                    ' column, exposing each code as FamN and its text from the sFamilyText column
                    ' as FamilyN. The first join is a RIGHT JOIN, so every remedy appears even
                    ' with no first family; the LEFT JOINs return nulls for missing families.
                    sel0(0) = "SELECT Remedies.*, Families.[Family Code] As Fam1, Families.[" & sFamilyText & "] As Family1, Families_1.[Family Code] As Fam2, Families_1.[" & sFamilyText & "] As Family2, Families_2.[Family Code] As Fam3,"
                    sel0(0) &= " Families_2.[" & sFamilyText & "] As Family3, Families_3.[Family Code] As Fam4, Families_3.[" & sFamilyText & "] As Family4, Families_4.[Family Code] As Fam5, Families_4.[" & sFamilyText & "] As Family5, Families_5.[Family Code] As Fam6, Families_5.[" & sFamilyText & "] As Family6 FROM (((((Families RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1) LEFT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Code]) LEFT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family Code]) LEFT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Family Code]) LEFT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[Family Code]) LEFT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5.[Family Code];"
                    sel0(1) = "Abbreviation"
                    ' Both arrays have six slots to match the six aliases, and only the first
                    ' nCntFamilies are filled; with a count of 4, slots 4 and 5 stay Nothing.
                    ReDim sel1(5)
                    ReDim sel2(5)
                    For ln = 0 To nCntFamilies - 1
                        sel1(ln) = "Family" & (ln + 1)
                        sel2(ln) = "Fam" & (ln + 1)
                    Next
                    Combo4.SelectedIndex = 0
                    fl = LocGetStr(ELocGuruStringID.Hardcode160_str) & ": " & LocGetStr(ELocGuruStringID.Feature20_str)
                    ShowChart(sel0, fl, sel1, sel2, 104, 3)
                    y = 6
                ElseIf nRepCombo4 = 4 Then  'state (miasmatic)
                    ' Only remedies with a non-null StateType above -1 are charted. The RIGHT JOIN
                    ' keeps remedies whose StateType has no States row, with State and Descn null.
                    sel0(0) = "SELECT Remedies.*, States.[" & sStateTypeText & "] As State, States.[" & sDescription & "] As Descn FROM States RIGHT JOIN Remedies ON States.[StateType] = Remedies.StateType Where not isnull(Remedies.StateType) and  Remedies.StateType>-1 order by States.[StateTypeText];"
                    sel0(1) = "Abbreviation"
                    ReDim sel1(0)
                    ReDim sel2(0)
                    sel1(0) = "State"
                    sel2(0) = "Descn"
                    Combo4.SelectedIndex = 0
                    fl = LocGetStr(ELocGuruStringID.Hardcode160_str) & ": " & GetLocalString("Miasmatic")
                    ShowChart(sel0, fl, sel1, sel2, 105, 0)
                ElseIf nRepCombo4 = 3 Then  'state (visionary)
                    ' The visionary chart reuses the family query and column setup unchanged; only
                    ' the title and the ShowChart arguments differ.
                    sel0(0) = "SELECT Remedies.*, Families.[Family Code] As Fam1, Families.[" & sFamilyText & "] As Family1, Families_1.[Family Code] As Fam2, Families_1.[" & sFamilyText & "] As Family2, Families_2.[Family Code] As Fam3,"
                    sel0(0) &= " Families_2.[" & sFamilyText & "] As Family3, Families_3.[Family Code] As Fam4, Families_3.[" & sFamilyText & "] As Family4, Families_4.[Family Code] As Fam5, Families_4.[" & sFamilyText & "] As Family5, Families_5.[Family Code] As Fam6, Families_5.[" & sFamilyText & "] As Family6 FROM (((((Families RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1) LEFT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Code]) LEFT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family Code]) LEFT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Family Code]) LEFT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[Family Code]) LEFT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5.[Family Code];"
                    sel0(1) = "Abbreviation"
                    ReDim sel1(5)
                    ReDim sel2(5)
                    For ln = 0 To nCntFamilies - 1
                        sel1(ln) = "Family" & (ln + 1)
                        sel2(ln) = "Fam" & (ln + 1)
                    Next
                    Combo4.SelectedIndex = 0
                    fl = LocGetStr(ELocGuruStringID.Hardcode160_str) & ": " & GetLocalString("Visionary")
                    ShowChart(sel0, fl, sel1, sel2, 106, 3)
                End If
                ' The setting is saved only outside loading, after any chart has been shown.
                SaveIniSetting(3)
            End If

            y = 1
            y = 2
            rxTbl = Nothing
            y = 3
            sel1 = Nothing
            y = 4
            ' The wait cursor set above is put back here on a normal finish.
            Cursor.Current = Cursors.Arrow
            y = 5
        Catch ex As Exception
            MsgBox(ex.Message, , "Repertorisation Module 4")
        Finally
            bIndChange = False
            Me.PicSymp.Refresh()
            Me.PicRem.Refresh()
            Me.PicAna.Refresh()
            Me.PicData.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' While Panel4 is shown, every key is forwarded to ListBox1_KeyDown and none of the other
    ''' branches run.
    ''' </summary>
    Private Sub FrmRepert_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyC As Short = eventArgs.KeyCode
        Dim x As Integer
        Dim nReturnValue As Double
        If Panel4.Visible = True Then
            ListBox1_KeyDown(eventSender, eventArgs)
        ElseIf eventArgs.Control Then
            ' Ctrl-P prints only when gbPrinter is set. Ctrl-Z calls UndoAction; the Delete branch
            ' below is what adds entries to OUndo.
            If KeyC = System.Windows.Forms.Keys.P Then      'Ctrl-P
                If gbPrinter Then MnuFPrint_Click(MnuFPrint, New System.EventArgs())
            ElseIf KeyC = System.Windows.Forms.Keys.Z Then
                UndoAction()
            End If
        ElseIf KeyC = System.Windows.Forms.Keys.F1 Then
            'Show the Help Topics dialog.
            nReturnValue = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
            KeyC = 0
        ElseIf KeyC = System.Windows.Forms.Keys.Escape Then
            ' Escape closes the kingdom key panel first, then the preferences panel, collapsed to
            ' zero height and parked at the bottom of PicData. Only when neither is open does it
            ' exit through MnuFExit_Click.
            If PnlKingdomKey.Visible Then
                PnlKingdomKey.Visible = False
            ElseIf PnlPref.Height > 0 Then
                PnlPref.Height = 0
                PnlPref.Top = PicData.Height + PicData.Top
            Else : MnuFExit_Click(MnuFExit, New System.EventArgs())
            End If
        Else
            ' Right and Left step HScroll2, Down and Up step VScroll1, by one and never past
            ' Minimum or Maximum. The key is marked handled only when the bar actually moved.
            If eventArgs.KeyCode = System.Windows.Forms.Keys.Right Then
                If HScroll2.Value < HScroll2.Maximum Then
                    HScroll2.Value += 1
                    eventArgs.Handled = True
                End If
            ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.Left Then
                If HScroll2.Value > HScroll2.Minimum Then
                    HScroll2.Value -= 1
                    eventArgs.Handled = True
                End If
            ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.Down Then
                If Me.VScroll1.Value < Me.VScroll1.Maximum Then
                    Me.VScroll1.Value += 1
                    eventArgs.Handled = True
                End If
            ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.Up Then
                If Me.VScroll1.Value > Me.VScroll1.Minimum Then
                    Me.VScroll1.Value -= 1
                    eventArgs.Handled = True
                End If
            ElseIf eventArgs.KeyCode = Keys.PageDown Then
                ' The page keys move VScroll1 by LargeChange and clamp at the ends. With Maximum
                ' 100 and LargeChange 10, PageDown from 95 fails the test against 90 and lands on
                ' 100 instead of 105.
                If Me.VScroll1.Value <= (Me.VScroll1.Maximum - Me.VScroll1.LargeChange) Then
                    Me.VScroll1.Value += Me.VScroll1.LargeChange
                Else
                    Me.VScroll1.Value = Me.VScroll1.Maximum
                End If
                eventArgs.Handled = True
            ElseIf eventArgs.KeyCode = Keys.PageUp Then
                If Me.VScroll1.Value >= (Me.VScroll1.Minimum + Me.VScroll1.LargeChange) Then
                    Me.VScroll1.Value -= Me.VScroll1.LargeChange
                Else
                    Me.VScroll1.Value = Me.VScroll1.Minimum
                End If
                eventArgs.Handled = True
            ElseIf eventArgs.KeyCode = Keys.End Then
                ' End and Home jump HScroll2 to its ends.
                Me.HScroll2.Value = Me.HScroll2.Maximum
                eventArgs.Handled = True
            ElseIf eventArgs.KeyCode = Keys.Home Then
                Me.HScroll2.Value = Me.HScroll2.Minimum
                eventArgs.Handled = True
            ElseIf eventArgs.KeyCode = Keys.Delete Then
                Dim y As Integer
                ' Only the first selected rubric, the lowest index x, is removed per key press,
                ' because the loop exits after handling it.
                For x = 0 To aBnRubSelect.GetUpperBound(0)
                    If aBnRubSelect(x) Then
                        Dim Syj As New List(Of Symptom)
                        Dim Cje As New List(Of ClipItem)
                        Dim Item As UndoItem
                        Item = New UndoItem
                        ' The undo record keeps the removed symptom, its clip data and the
                        ' position, stored negated.
                        Item.nLoc = -x
                        Item.SyRub = ClipSymp(clipindex, x)
                        Item.CiRub = ClipData(clipindex, x)
                        OUndo.Add(Item)
                        TsbUndo.Enabled = True
                        ' The clipboard row is compacted: every other entry is copied in order
                        ' into the two lists, then written back from slot 0.
                        For y = 0 To ClipSymp.GetUpperBound(1)
                            If x <> y Then
                                Syj.Add(ClipSymp(clipindex, y))
                                Cje.Add(ClipData(clipindex, y))
                            End If
                        Next
                        For y = 0 To Syj.Count - 1
                            ClipSymp(clipindex, y) = Syj(y)
                        Next
                        ' A VB For loop leaves y one past its end value, so this loop starts at
                        ' Syj.Count and clears the tail. With five slots and x = 2, the four kept
                        ' entries fill slots 0 to 3 and slot 4 becomes Nothing.
                        For y = y To ClipSymp.GetUpperBound(1)
                            ClipSymp(clipindex, y) = Nothing
                        Next
                        For y = 0 To Cje.Count - 1
                            ClipData(clipindex, y) = Cje(y)
                        Next
                        For y = y To ClipData.GetUpperBound(1)
                            ClipData(clipindex, y) = Nothing
                        Next

                        ' The selection flags shift left by one from x+1 so they stay aligned with
                        ' the compacted rows, and the freed last flag is cleared.
                        Array.Copy(aBnRubSelect, x + 1, aBnRubSelect, x, aBnRubSelect.GetUpperBound(0) - x)
                        aBnRubSelect(aBnRubSelect.GetUpperBound(0)) = False
                        Repertorise(False)
                        Me.PicSymp.Refresh()
                        ' The clipboard window keyed "C" plus the clipindex is repainted along
                        ' with the symptom panel.
                        cClipForm("C" & clipindex).Refresh()
                        Exit For
                    End If
                Next 'Delete
            Else ' This should start a remedy search - for keys in the alphabet
                ' Letter keys are the only ones whose KeyCode name is a single character, so
                ' digits ("D1"), function keys and the like are ignored. KeyValue 189 is turned
                ' into "-" so it is accepted too.
                Dim sKey As String = eventArgs.KeyCode.ToString()
                If eventArgs.KeyValue = 189 Then 'minus key
                    sKey = "-"
                End If
                If sKey.Length = 1 Then
                    ' Stopping and restarting TmrRemSearch on each accepted key makes its interval
                    ' count from the latest key, so a quick run of letters accumulates in
                    ' sRxSearch.
                    Me.TmrRemSearch.Stop()
                    Me.sRxSearch &= sKey
                    Me.TmrRemSearch.Start()
                    eventArgs.Handled = True
                End If
            End If
        End If
        Me.Focus()
    End Sub
    ''' <summary>
    ''' The character codes 37 to 40 equal the virtual-key codes of Left, Up, Right and Down. Here
    ''' 38 moves HScroll2 forward, 37 back, 39 moves VScroll1 forward and 40 back. Because
    ''' characters are tested, typing "&amp;", "%", "'" or "(" also scrolls.
    ''' </summary>
    Private Sub FrmRepert_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        'possible scroll lock actions
        If e.KeyChar = Chr(38) Then
            If Me.HScroll2.Value < Me.HScroll2.Maximum Then
                Me.HScroll2.Value += 1
                e.Handled = True
            End If
        ElseIf e.KeyChar = Chr(37) Then
            If Me.HScroll2.Value > Me.HScroll2.Minimum Then
                Me.HScroll2.Value -= 1
                e.Handled = True
            End If
        ElseIf e.KeyChar = Chr(39) Then
            If Me.VScroll1.Value < Me.VScroll1.Maximum Then
                Me.VScroll1.Value += 1
                e.Handled = True
            End If
        ElseIf e.KeyChar = Chr(40) Then
            If Me.VScroll1.Value > Me.VScroll1.Minimum Then
                Me.VScroll1.Value -= 1
                e.Handled = True
            End If
        End If
    End Sub

End Class
