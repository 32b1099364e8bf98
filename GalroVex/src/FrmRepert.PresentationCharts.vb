' Builds tallies for an FChart window from selected entries, and replaces clipboard rubrics with
' undo support. ShowChart runs the query in sql(0) and sorts a DataView by sql(1). It then passes
' the view to one of three fill routines, chosen by tag, which add to the chart form's aChData
' list. Each fill routine walks assort, skips entries whose Val0 is 0, finds that entry's row, and
' counts how often each upper-cased value of the listed fields occurs. ReplaceRubric snapshots the
' clipboard arrays and pushes an undo entry before it overwrites a row, then resolves book and
' chapter names and appends remedies to ClipRem. The scroll handlers only repaint the picture
' boxes.
Option Compare Text
Option Strict Off
Option Explicit On

Imports OxyPlot.WindowsForms
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports OxyPlot

Partial Friend Class FrmRepert
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts field values across the active entries of assort. Each entry's row is found by the
    ''' string in repsort(0, Val1), and a value is counted only when FieldisValid accepts sCode(k)
    ''' for that row. For example, if two active entries both hold "abc" in a listed field, data
    ''' ends with one item "ABC" whose Count is 2. The list is then passed to MoveToEndStr, and the
    ''' plot Tag is set to 3.
    ''' </summary>
    Public Sub FillRepData(ByRef data As List(Of RCRemedy), ByRef Index As Short, ByRef dv As DataView, ByRef sField() As String, ByRef sCode() As String, ByRef pfrm As FChart)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim n As Integer
        Dim bFound As Boolean
        Dim sx As String

        Dim NewRemObj As RCRemedy

        'Compare element list with table list

        For j = 0 To UBound(assort)

            If assort(j).Val0 = 0 Then Continue For

            sx = ""

            ' DataView.Find searches the view's Sort columns and returns -1 when nothing matches,
            ' so dv must already be sorted on the key held in repsort.
            n = dv.Find(repsort(0, assort(j).Val1))

            If n > -1 Then
                ' Search criteria
                bFound = False

                For k = 0 To UBound(sField)
                    If IsDBNull(dv(n).Item(sField(k))) = False Then
                        sx = CStr(dv(n).Item(sField(k))).ToUpper
                        If FieldisValid(sCode(k), dv(n)) Then
                            bFound = False

                            ' Exit For leaves i on the matching item. Without a match the loop
                            ' ends with i equal to data.Count, which is why the bFound flag
                            ' decides the branch and i alone is not used.
                            For i = 0 To data.Count - 1
                                If data(i).SRem.ToUpper = sx Then
                                    bFound = True
                                    Exit For
                                End If
                            Next

                            If bFound Then
                                data(i).Count += 1
                            Else
                                NewRemObj = New RCRemedy()
                                NewRemObj.Count = 1
                                NewRemObj.SRem = sx
                                data.Add(NewRemObj)
                            End If
                        End If

                    End If
                Next k
            End If

        Next j

        MoveToEndStr(data, -1)

        ' ShowChart overwrites this Tag with its own tag value after the fill returns.
        pfrm.Plot1.Tag = 3

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Same tally as FillRepData but without the FieldisValid filter, so every non-null value of
    ''' every listed field is counted.
    ''' </summary>
    Public Sub FillRepData2(ByRef data As List(Of RCRemedy), ByRef Index As Short, ByRef dv As DataView, ByRef sField() As String, ByRef sCode() As String, ByRef pfrm As FChart)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim n As Integer
        Dim bFound As Boolean
        Dim sx As String

        Dim NewRemObj As RCRemedy

        'Compare element list with table list

        For j = 0 To UBound(assort)

            If assort(j).Val0 = 0 Then Continue For

            sx = ""

            n = dv.Find(repsort(0, assort(j).Val1))

            If n > -1 Then
                ' Search criteria
                bFound = False

                For k = 0 To UBound(sField)
                    If IsDBNull(dv(n).Item(sField(k))) = False Then
                        sx = CStr(dv(n).Item(sField(k))).ToUpper
                        bFound = False

                        For i = 0 To data.Count - 1
                            If data(i).SRem.ToUpper = sx Then
                                bFound = True
                                Exit For
                            End If
                        Next

                        If bFound Then
                            data(i).Count += 1
                        Else
                            NewRemObj = New RCRemedy()
                            NewRemObj.Count = 1
                            NewRemObj.SRem = sx
                            data.Add(NewRemObj)
                        End If

                    End If
                Next k
            End If

        Next j

        MoveToEndStr(data, -1)

        pfrm.Plot1.Tag = 3

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Bubble variant: rows are found by the entry's sAbb rather than through repsort, and each
    ''' item also sums the entries' Val2 into Size. For example, "X" seen in entries with Val2 4 and
    ''' 6 gives Count 2 and Size 10.
    ''' </summary>
    Public Sub FillRepDataBubble(ByRef data As List(Of RCRemedy), ByRef Index As Short, ByRef dv As DataView, ByRef sField() As String, ByRef sCode() As String, ByRef pfrm As FChart)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim n As Integer
        Dim bFound As Boolean
        Dim sx As String

        Dim NewRemObj As RCRemedy

        'Compare element list with table list

        For j = 0 To UBound(assort)

            If assort(j).Val0 = 0 Then Continue For

            sx = ""

            n = dv.Find(assort(j).sAbb)

            If n > -1 Then
                ' Search criteria
                bFound = False

                For k = 0 To UBound(sField)
                    If IsDBNull(dv(n).Item(sField(k))) = False Then
                        sx = CStr(dv(n).Item(sField(k))).ToUpper
                        If FieldisValid(sCode(k), dv(n)) Then
                            bFound = False

                            For i = 0 To data.Count - 1
                                If data(i).SRem.ToUpper = sx Then
                                    bFound = True
                                    Exit For
                                End If
                            Next

                            If bFound Then
                                data(i).Count += 1
                                data(i).Size += assort(j).Val2
                            Else
                                NewRemObj = New RCRemedy()
                                NewRemObj.Count = 1
                                NewRemObj.SRem = sx
                                NewRemObj.Size = assort(j).Val2
                                data.Add(NewRemObj)
                            End If
                        End If

                    End If
                Next k
            End If

        Next j

        ' Orders the list with the default comparer for RCRemedy, instead of MoveToEndStr as in
        ' the other two fill routines.
        data.Sort()

        pfrm.Plot1.Tag = 3

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Opens a new FChart for one query. sql(0) is the SELECT, and sql(1) is the sort expression
    ''' that the fill routines' Find calls rely on. A tag of 101 draws bars and any other tag draws
    ''' columns; 105 and 106 pick the unfiltered and bubble fills, and any other tag uses
    ''' FillRepData.
    ''' </summary>
    Public Sub ShowChart(ByRef sql() As String, ByRef Title As String, ByRef sField() As String, ByRef sCode() As String, ByVal tag As Integer, ByVal nChartCat As Integer)
        Dim Index As Short
        Dim i As Integer
        Dim dt As DataTable
        Dim dv As DataView
        Dim ifrm As New FChart With {.nChartCategory = nChartCat}

        ifrm.aChData = New List(Of RCRemedy)

        ' tmpasSort keeps a copy of assort with four rows, Val0 to Val3, and one column per entry.
        ' tmpRepSort below copies repsort cell for cell. Both copies are made before the chart is
        ' built.
        ReDim tmpasSort(3, UBound(assort))

        For Index = 0 To UBound(assort)
            tmpasSort(0, Index) = assort(Index).Val0
            tmpasSort(1, Index) = assort(Index).Val1
            tmpasSort(2, Index) = assort(Index).Val2
            tmpasSort(3, Index) = assort(Index).Val3
        Next Index

        ReDim tmpRepSort(UBound(repsort, 1), UBound(repsort, 2))

        For Index = 0 To UBound(repsort, 1)
            For i = 0 To UBound(repsort, 2)
                tmpRepSort(Index, i) = repsort(Index, i)
            Next i
        Next Index

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        With ifrm
            .clipindex = Me.clipindex
            .nChartMax = 0
            If tag = 101 Then
                .nMode = FChart.eMode.Bars
            Else
                .nMode = FChart.eMode.Columns
            End If

            OledbCommand1 = New System.Data.OleDb.OleDbCommand(sql(0), OledbConnection1)
            dt = New DataTable
            OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dt)
            dv = New DataView(dt)
            ' The sort must be set before the fill call, because DataView.Find only works against
            ' the sort key.
            dv.Sort = sql(1)
            If tag = 105 Then
                FillRepData2(.aChData, 0, dv, sField, sCode, ifrm)
            ElseIf tag = 106 Then
                FillRepDataBubble(.aChData, 0, dv, sField, sCode, ifrm)
            Else
                FillRepData(.aChData, 0, dv, sField, sCode, ifrm)

            End If

            ' Centres a 1000x700 window when the desktop is larger than that, otherwise an 800x560
            ' one. On a 1366x768 desktop this gives left 183 and top 34.
            If (DeskTopRct.Width - 1000) > 0 And (DeskTopRct.Height - 700) > 0 Then
                .SetBounds((DeskTopRct.Width - 1000) / 2, (DeskTopRct.Height - 700) / 2, 1000, 700)
            Else
                .SetBounds((DeskTopRct.Width - 800) / 2, (DeskTopRct.Height - 560) / 2, 800, 560)
            End If

            ' Replaces the Tag of 3 set inside the fill routine.
            .Plot1.Tag = tag
            .Text = .Text + " - " + Title
            .sTitle = Title
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            .Show()

        End With

        ' The chart form keeps only aChData, which is filled in place, so the view, table, adapter
        ' and command are released after Show.
        If IsNothing(dv) = False Then dv.Dispose()
        If IsNothing(dt) = False Then dt.Dispose()

        If IsNothing(OledbDataAdapter1) = False Then OledbDataAdapter1.Dispose()
        If IsNothing(OledbCommand1) = False Then OledbCommand1.Dispose()

    End Sub

    ''' <summary>
    ''' Lists the lower-cased repsort names of active entries in assort order. The loop bound comes
    ''' from repsort's second dimension while assort is indexed, so assort needs at least that many
    ''' entries.
    ''' </summary>
    Public Sub LoadRemedyMenu()

        'The remedy listing
        Dim i As Integer
        Dim Index As Integer

        ListBox1.Items.Clear()

        Index = -1
        For i = 0 To UBound(repsort, 2)
            If assort(i).Val0 <> 0 Then
                ' sort just refers to the sorting, and index must not be used here

                ListBox1.Items.Add(repsort(0, assort(i).Val1).ToLower)

            End If
        Next i

    End Sub

    ''' <summary>
    ''' Replaces clip row nFrom with the rubric that cross-reference nTo points to. The full
    ''' ClipSymp and ClipData arrays are copied into DelClipSymp and DelClipdata first, and the old
    ''' row goes onto OUndo, so the change can be reversed. The new row's book and chapter names and
    ''' its remedies are then rebuilt.
    ''' </summary>
    Public Sub ReplaceRubric(ByRef nFrom As Integer, ByRef nTo As Integer)

        ReDim DelClipSymp(UBound(ClipSymp, 1), UBound(ClipSymp, 2))
        ReDim DelClipdata(UBound(ClipData, 1), UBound(ClipData, 2))
        Dim i As Integer
        Dim k As Integer

        For i = 0 To UBound(ClipSymp, 1)
            For k = 0 To UBound(ClipSymp, 2)
                DelClipSymp(i, k) = ClipSymp(i, k)
            Next k
        Next i

        For i = 0 To UBound(ClipData, 1)
            For k = 0 To UBound(ClipData, 2)
                DelClipdata(i, k) = ClipData(i, k)
            Next k
        Next i

        Dim undoEntry As UndoItem = New UndoItem With {
            .nLoc = nFrom,
            .SyRub = ClipSymp(clipindex, nFrom),
            .CiRub = ClipData(clipindex, nFrom)
        }

        OUndo.Add(undoEntry)

        TsbUndo.Enabled = True

        ' From here on, ClipSymp holds the new rubric, and its lOrdRef drives the lookups below.
        ClipSymp(clipindex, nFrom) = GetRepertory(tXRefData(nTo).nSymRef + 1, tXRefData(nTo).nChapter, False)

        ' assign book and chapter to chapter/book
        OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Books", OledbConnection1)
        Dim dt As DataTable
        dt = New DataTable
        OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        Dim dv1 As New DataView(dt)
        Dim dv2 As DataView
        ' Integer division keeps the leading digits of lOrdRef as the Book Code. For example,
        ' 1203456789 \ 100000000 gives 12, and the chapter filter's \ 1000000 gives 1203. If no
        ' row matches, the name is left as it was.
        dv1.RowFilter = "[Book Code]=" & ClipSymp(clipindex, nFrom).lOrdRef \ 100000000
        dv2 = dv1
        If dv2.Count > 0 Then ClipData(clipindex, nFrom).Book = dv2(0)("Book Name")

        OledbDataAdapter1.Dispose()
        OledbCommand1.Dispose()
        OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Chapters", OledbConnection1)
        dt = New DataTable
        OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        dv1 = New DataView(dt)
        dv1.RowFilter = "[Chapter Code]=" & ClipSymp(clipindex, nFrom).lOrdRef \ 1000000
        dv2 = dv1

        If dv2.Count > 0 Then ClipData(clipindex, nFrom).Chapter = dv2(0)("Chapter Name")

        OledbDataAdapter1.Dispose()
        OledbCommand1.Dispose()

        'assign remedies to new records

        ' Resize number of rows

        i = ClipRem.GetUpperBound(0)
        ' The new remedies go after everything already in ClipRem, and the old ones are not
        ' removed. Firstrem is the old upper bound plus 1.
        ClipData(clipindex, nFrom).Firstrem = i + 1

        ReDim Preserve ClipRem(i + ClipSymp(clipindex, nFrom).lCrossRef)

        For k = 0 To ClipSymp(clipindex, nFrom).lCrossRef - 1
            ClipRem(i + k + 1) = GetRemedies(ClipSymp(clipindex, nFrom).iNumRem, k, ClipSymp(clipindex, nFrom).lOrdRef \ 1000000, False)
        Next k

        ' After the loop, k equals lCrossRef. With an upper bound of 49 and lCrossRef 3, slots 50
        ' to 52 are filled and Lastrem is 52. With lCrossRef 0, Lastrem is 49, below Firstrem.
        ClipData(clipindex, nFrom).Lastrem = i + k

        ' Equalisation runs only while bEqualisation is set, and it receives the new row together
        ' with the whole remedy array.
        If bEqualisation = True Then RepEqualisation(ClipData(clipindex, nFrom), ClipRem)

    End Sub

    ''' <summary>
    ''' Puts a given rubric and clip item straight into row nFrom. Unlike the other overload, it
    ''' makes no undo entry and does not touch ClipRem.
    ''' </summary>
    Public Sub ReplaceRubric(ByVal nFrom As Integer, ByVal Rb As Symptom, ByVal Ci As ClipItem)
        ClipSymp(clipindex, nFrom) = Rb
        ClipData(clipindex, nFrom) = Ci

        If bEqualisation = True Then RepEqualisation(ClipData(clipindex, nFrom), ClipRem)

    End Sub

    Private Sub HsbSymp_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles HsbSymp.Scroll

        PicSymp.Refresh()

    End Sub

    ''' <summary>
    ''' Focus returns to Combo1 after the repaint.
    ''' </summary>
    Private Sub HsbSymp_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HsbSymp.ValueChanged
        PicSymp.Refresh()
        Combo1.Focus()
    End Sub

    ''' <summary>
    ''' The horizontal bar scrolls the data and remedy columns, so only those two pictures are
    ''' repainted.
    ''' </summary>
    Private Sub HScroll2_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles HScroll2.Scroll
        PicData.Refresh()
        PicRem.Refresh()
    End Sub

    ''' <summary>
    ''' The vertical bar moves the symptom and data rows together, so both pictures are repainted.
    ''' </summary>
    Private Sub VScroll1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll1.Scroll

        PicSymp.Refresh()
        PicData.Refresh()

    End Sub


    ''' <summary>
    ''' Focus returns to Combo1 after the repaint, as in the horizontal handler.
    ''' </summary>
    Private Sub VScroll1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScroll1.ValueChanged

        PicSymp.Refresh()
        PicData.Refresh()
        Combo1.Focus()

    End Sub


End Class
