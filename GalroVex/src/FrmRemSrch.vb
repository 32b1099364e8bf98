' Compares chosen remedies across the rubrics of a repertory book and opens the results in a
' separate window. On load the form lists the repertory books that SearchRepDV permits and the
' remedies in alphabetical order, and it builds a tree of families and classifications. The user
' picks remedies into TreRemSel, either one at a time or as whole groups through TreSelect, and
' can also pick chapters into TreChSel. Drags between trees use the shared label LblDrag, whose
' Text, Tag and Parent carry the node and its source tree to the DragEnter and DragDrop handlers.
' CmdComp_Click runs SearchRemedy, which calls AnalyseData once per chapter to fill the global
' result arrays, and then hands those arrays to a new FrmRSDisp. Closing the form only hides it.
Option Compare Text
Option Strict Off
Option Explicit On

''' <summary>
''' Option Compare Text makes string comparisons with = and Select Case in this class ignore case,
''' in line with the StrComp(..., CompareMethod.Text) calls. Option Strict Off lets Tag objects
''' index SelectList and lets eventSender.Checked bind late. Closing is cancelled and the form is
''' hidden, so fields such as SelectList and the tree contents keep their values while the instance
''' lives.
''' </summary>
Friend Class FrmRemSrch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the rubrics of the chapter being scanned. SearchRemedy passes it to RepReader and may
    ''' replace it with a copy merged with user rubrics, and AnalyseData then walks it. It is
    ''' overwritten for each chapter.
    ''' </summary>
    Dim RSSymptom() As Symptom
    ''' <summary>
    ''' Holds the full tree paths of the groups added to TreSelect, and each TreSelect node's Tag is
    ''' an index into this array. TreRem_DblClick fills slot 0 first and grows the array by one only
    ''' when the last slot already holds text. Entries are never removed, so a Tag index stays valid
    ''' after its node is deleted.
    ''' </summary>
    Dim SelectList() As String
    ''' <summary>
    ''' Holds book codes keyed by book name. It is rebuilt in FrmRemSrch_Load together with CboBook,
    ''' so both hold the same books in the same order.
    ''' </summary>
    Dim colBook As New Collection
    ''' <summary>
    ''' Index of the last result row written. SearchRemedy sets it to -1 before the chapter loop,
    ''' and AnalyseData raises it by one for each rubric it keeps, so after a search the result
    ''' arrays hold sctr + 1 rows.
    ''' </summary>
    Dim sctr As Integer

    ''' <summary>
    ''' Handles both SelectedIndexChanged and TextChanged, so the chapter list is rebuilt on every
    ''' edit of the combo text as well as on a pick from the list. The whole Chapters table is read
    ''' and then narrowed in memory by a DataView RowFilter on the book name. Apostrophes are
    ''' doubled so that a name containing one stays a single quoted literal. TreChSel is cleared
    ''' because chapters picked for the previous book do not belong to the new one.
    ''' </summary>
    Private Sub CboBook_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CboBook.SelectedIndexChanged, CboBook.TextChanged
        '
        TreChapter.Nodes.Clear()
        TreChSel.Nodes.Clear()
        OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Chapters ORDER BY [Chapter Code];", OledbConnection1)
        Dim OledbDataTable1 As New System.Data.DataTable
        OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(OledbDataTable1)
        Dim oV1 As New DataView(OledbDataTable1)
        Try
            ' A filter string that cannot be parsed is swallowed here. The view then stays
            ' unfiltered and lists chapters from every book.
            oV1.RowFilter = "[Book Name]='" & CboBook.Text.Replace("'", "''") & "'"
        Catch
            '
        End Try
        If oV1.Count > 0 Then
            For i As Integer = 0 To oV1.Count - 1
                ' Rows with no text in the current-language column sChapterName get no node. Each
                ' node's Tag keeps the Chapter Code, which SearchRemedy writes into its query in
                ' selected-chapter mode.
                If IsDBNull(oV1(i)(sChapterName)) = False Then
                    Dim n As TreeNode = TreChapter.Nodes.Add(oV1(i)(sChapterName))
                    n.Tag = oV1(i)("Chapter Code")
                End If
            Next
        End If
        If IsNothing(oV1) = False Then oV1.Dispose()
        If IsNothing(OledbDataTable1) = False Then OledbDataTable1.Dispose()
        If IsNothing(OledbDataAdapter1) = False Then OledbDataAdapter1.Dispose()
        If IsNothing(OledbCommand1) = False Then OledbCommand1.Dispose()
        '
    End Sub

    ''' <summary>
    ''' Close raises FrmRemSrch_Closing, which saves the current remedy list, cancels the close and
    ''' hides the form, so Cancel also records the selection.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        '
        Me.Close()
        '
    End Sub

    ''' <summary>
    ''' Resets the chosen chapters, chosen remedies, chosen groups, the keyword and exclusion boxes
    ''' and the OR option. TreChapter and TreRemedy keep their nodes and only lose their selection.
    ''' The grades, the coverage option and the slider are left unchanged.
    ''' </summary>
    Private Sub CmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClear.Click
        '
        TreChapter.SelectedNode = Nothing
        TreChSel.Nodes.Clear()
        TreRemSel.Nodes.Clear()
        TreRemedy.SelectedNode = Nothing
        TreSelect.Nodes.Clear()

        TxtKey1.Text = ""
        TxtKey2.Text = ""
        TxtKey3.Text = ""
        TxtExcl.Text = ""
        ChkOR.Checked = False
        '
    End Sub

    ''' <summary>
    ''' Runs a comparison and opens the results. The global arrays are reset, and SearchRemedy fills
    ''' them and returns the book and remedy captions through its ByRef arguments. The arrays are
    ''' then assigned to the new FrmRSDisp and the globals are set to Nothing, so the display form's
    ''' fields hold the results. RsOrganize is called only after every field has been assigned.
    ''' </summary>
    Private Sub CmdComp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdComp.Click
        '
        Dim sBook As String
        Dim sRem As String
        ' GetNodeCount(True) counts nodes at all levels, but every add to TreRemSel is at top
        ' level, so this is the number of chosen remedies. SearchRemedy makes similar checks with
        ' the same messages.
        If TreRemSel.GetNodeCount(True) = 0 Then
            MessageBox.Show(LocGetStr(ELocGuruStringID.Hardcode99_str))
            Exit Sub
        End If
        If OptSelect.Checked = True And TreChSel.GetNodeCount(True) = 0 Then
            MessageBox.Show(LocGetStr(ELocGuruStringID.Hardcode100_str))
            Exit Sub
        End If
        ' One-element arrays give SearchRemedy valid bounds to start from. SearchRemedy
        ' re-dimensions g_aRSSymp, g_RSItem and g_aRSRem itself, while rsRemedy is passed to
        ' RemReader for each chapter.
        g_aRSRem = New Drug(0, 0) {}
        rsRemedy = New Drug(0) {}
        g_aRSSymp = New Symptom(0) {}
        g_RSItem = New ClipItem(0) {}
        sBook = ""
        sRem = ""
        SearchRemedy(sBook, sRem)
        frsd = New FrmRSDisp
        frsd.MyOwner = Me
        frsd.l_aRSSymp = g_aRSSymp
        frsd.l_RSItem = g_RSItem
        frsd.l_aRSRem = g_aRSRem
        frsd.l_aRSRemList = g_aRSRemList
        frsd.l_asRemSort = asRemSort
        frsd.l_RepRemSort = RepRemSort
        g_aRSSymp = Nothing
        g_RSItem = Nothing
        g_aRSRem = Nothing
        g_aRSRemList = Nothing
        asRemSort = Nothing
        RepRemSort = Nothing
        '
        frsd.RsOrganize()
        ' When the remedy chart is not maximised, the results window is lined up with the left
        ' edge of fDRAVIRIO.Panel1.
        If bRemChartMaximised = False Then
            frsd.Left = fDRAVIRIO.Panel1.Left
        End If
        ' The caption joins the localised title, the book description and the remedy list, for
        ' example Title: Book - Chapter A, Chapter B - Option; Abc, Def.
        frsd.Text = GetLocalString(frsd.Text) & ": " & sBook & "; " & sRem
        If frsd.WindowState = FormWindowState.Minimized Then frsd.WindowState = FormWindowState.Normal
        '
        Dim aSelect As String = ""
        For Each n As TreeNode In TreRemSel.Nodes
            If n.Text.Length > 0 Then
                If aSelect.Length > 0 Then aSelect += ";"
                aSelect += n.Text
            End If
        Next
        SaveRxCompare(aSelect)
        WriteSettingsFile("Settings", "Sort RxCompare Results", ChkSort.Checked.ToString)
        ' This form is minimised before the results window is shown and brought to the front.
        Me.WindowState = FormWindowState.Minimized
        frsd.Show()
        frsd.BringToFront()
        '
    End Sub


    ''' <summary>
    ''' KeyPreview is set in FrmRemSrch_Load, so F1 reaches this handler even when a child control
    ''' has focus. The help path is wrapped in double quotes (Chr(34)) so that a path with spaces
    ''' stays one argument to hh.exe, which Shell starts maximised with focus.
    ''' </summary>
    Private Sub FrmRemSrch_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyAscii As Short = eventArgs.KeyCode
        Select Case KeyAscii
            Case System.Windows.Forms.Keys.F1 ' F1
                '
                Dim nTaskID As Double = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
                KeyAscii = 0
                '
        End Select

    End Sub

    ''' <summary>
    ''' Prepares the form in this order: localised texts; empty result arrays; the permitted
    ''' repertory books, which also loads the chapters of the first book; the alphabetical remedy
    ''' tree; grade colours; the family and classification tree; the saved comparisons; the slider
    ''' tooltip; and the saved sort option.
    ''' </summary>
    Private Sub FrmRemSrch_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '
        SetLocalText(Me)
        Dim nInd As Integer = -1
        Dim oV1 As DataView
        Dim OledbDataTable1 As DataTable
        '
        ReDim g_aRSSymp(0)
        ReDim g_RSItem(0)
        ReDim rsRemedy(0)
        ReDim SelectList(0)

        ' Microsoft.VisualBasic.Collection is one-based, so removing item 1 until the count is
        ' zero empties it. CboBook is cleared alongside it so both are rebuilt together.
        While colBook.Count > 0
            colBook.Remove(1)
        End While
        CboBook.Items.Clear()

        ' Without bFull the family and classification tree is disabled, and LoadTreeView also
        ' greys its two roots.
        TreRem.Enabled = bFull

        KeyPreview = True

        OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * From Books;", OledbConnection1)
        OledbDataTable1 = New System.Data.DataTable
        OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(OledbDataTable1)
        oV1 = New System.Data.DataView(OledbDataTable1)
        ' Only books whose Book Type is Repertory are listed, in their Book Screen Display Order.
        oV1.RowFilter = "[Book Type]='Repertory'"
        oV1.Sort = "[Book Screen Display Order]"
        If oV1.Count > 0 Then
            ' If bRepOrder is set or asRepBook is empty, books appear in display order. Otherwise
            ' asRepBook gives the order. The view is re-sorted by Book Name because DataView.Find
            ' searches the sort column, and a name Find cannot locate is skipped. In that mode a
            ' repertory book missing from asRepBook is not listed.
            If bRepOrder Or asRepBook.Count = 0 Then
                For i As Integer = 0 To oV1.Count - 1
                    ' SearchRepDV decides from RepDongleType and the book name whether a book is
                    ' offered. Collection.Add uses the book name as its key, so a second book with
                    ' the same name would make Add raise an error.
                    If SearchRepDV(oV1(i)("RepDongleType"), oV1(i)("Book Name")) = True Then
                        CboBook.Items.Add(oV1(i)("Book Name"))
                        colBook.Add(oV1(i)("Book Code"), oV1(i)("Book Name"))
                    End If
                Next
            Else
                oV1.Sort = "[Book Name]"
                For i As Integer = 0 To asRepBook.Count - 1
                    Dim nnn As Integer = oV1.Find(asRepBook(i))
                    If nnn > -1 Then
                        If SearchRepDV(oV1(nnn)("RepDongleType"), oV1(nnn)("Book Name")) = True Then
                            CboBook.Items.Add(oV1(nnn)("Book Name"))
                            colBook.Add(oV1(nnn)("Book Code"), oV1(nnn)("Book Name"))
                        End If
                        '
                    End If
                Next
            End If
        End If

        ' Moving SelectedIndex from -1 to 0 raises CboBook_SelectedIndexChanged, which fills
        ' TreChapter for the first book.
        If CboBook.Items.Count > 0 Then CboBook.SelectedIndex = 0

        If IsNothing(oV1) = False Then oV1.Dispose()
        If IsNothing(OledbDataTable1) = False Then OledbDataTable1.Dispose()
        If IsNothing(OledbDataAdapter1) = False Then OledbDataAdapter1.Dispose()
        If IsNothing(OledbCommand1) = False Then OledbCommand1.Dispose()

        Dim nod1 As TreeNode
        TreRemedy.BeginUpdate()
        TreRemedy.Nodes.Clear()
        ' Remedy is sorted alphabetically only while the tree is built and is then put back into
        ' RLSorter order. LstRxCompare_SelectedIndexChanged and SearchRemedy do the same around
        ' their binary searches. Each node's Tag is the remedy ID, and an entry that fails to
        ' convert or add is skipped by the empty Catch.
        Remedy.Sort(New ClsCompare.RLSorterAlpha)
        For i As Integer = 0 To Remedy.Count - 1
            Try
                nod1 = TreRemedy.Nodes.Add(CType(Remedy(i), RemedyList).sRem)
                nod1.Tag = CType(Remedy(i), RemedyList).ID
            Catch
                '
            End Try
        Next
        Remedy.Sort(New ClsCompare.RLSorter)
        TreRemedy.EndUpdate()

        ' fntCol(0) to fntCol(4) colour the grade 1 to grade 5 boxes in order. AnalyseData reads
        ' these boxes as bGrade(1) to bGrade(5).
        ChkGrade1.ForeColor = fntCol(0)
        ChkGrade2.ForeColor = fntCol(1)
        ChkGrade3.ForeColor = fntCol(2)
        ChkGrade4.ForeColor = fntCol(3)
        ChkGrade5.ForeColor = fntCol(4)

        LoadTreeView()

        ' Checking OptAll raises OptAll_CheckedChanged, which disables the chapter trees until
        ' OptSelect is chosen.
        OptAll.Checked = True
        LstRxCompare.Items.Clear()
        ' Saved comparisons are copied in order, so a list index is also an asRxCompare index.
        ' LstRxCompare_MouseMove uses this for its tooltips.
        For i As Integer = 0 To asRxCompare.Count - 1
            LstRxCompare.Items.Add(asRxCompare(i))
        Next
        ' The tooltip shows the slider value negated, so -30 appears as 30, and -50 appears as
        ' All. SldFilter_ValueChanged keeps the same rule.
        If SldFilter.Value = -50 Then
            ToolTip1.SetToolTip(SldFilter, "All")
        Else
            ToolTip1.SetToolTip(SldFilter, CStr(-CDbl(SldFilter.Value.ToString)))
        End If
        ChkSort.Checked = GetBoolValue("Settings", "Sort RxCompare Results", False)
    End Sub


    ''' <summary>
    ''' Saves the chosen remedies to the comparison history and stores the sort option. It then sets
    ''' e.Cancel and hides the form, so the controls and fields keep their state for the next
    ''' showing.
    ''' </summary>
    Private Sub FrmRemSrch_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        '
        Dim aSelect As String = ""
        For Each n As TreeNode In TreRemSel.Nodes
            If n.Text.Length > 0 Then
                If aSelect.Length > 0 Then aSelect += ";"
                aSelect += n.Text
            End If
        Next
        SaveRxCompare(aSelect)
        WriteSettingsFile("Settings", "Sort RxCompare Results", ChkSort.Checked.ToString)
        e.Cancel = True
        Me.Hide()
        '
    End Sub

    ''' <summary>
    ''' Adds the chosen chapter to TreChSel unless a node with the same text, ignoring case, is
    ''' already there. The Tag carries the chapter code.
    ''' </summary>
    Private Sub TreChapter_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TreChapter.DoubleClick
        '
        If IsNothing(TreChapter.SelectedNode) Then Exit Sub
        Dim bb As Boolean
        For Each n As TreeNode In TreChSel.Nodes
            If StrComp(n.Text, TreChapter.SelectedNode.Text, CompareMethod.Text) = 0 Then
                bb = True
                Exit For
            End If
        Next
        If bb = False Then
            Dim z1 As TreeNode = TreChSel.Nodes.Add(TreChapter.SelectedNode.Text)
            z1.Tag = TreChapter.SelectedNode.Tag

        End If
        '
    End Sub

    ''' <summary>
    ''' Dropping a node dragged from TreChSel onto TreChapter removes it from the chosen chapters.
    ''' The source is read from LblDrag.Parent, which each MouseMove handler sets before starting a
    ''' drag.
    ''' </summary>
    Private Sub TreChapter_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreChapter.DragDrop
        If LblDrag.Parent Is TreChSel And Not IsNothing(TreChSel.SelectedNode) Then
            TreChSel.Nodes.Remove(TreChSel.SelectedNode)
            LblDrag.DoDragDrop(Nothing, DragDropEffects.None)
        Else
            LblDrag.DoDragDrop(Nothing, DragDropEffects.None)
        End If

    End Sub

    ''' <summary>
    ''' Starts a drag when the mouse moves with the left button held. The node under the cursor is
    ''' selected, and its Text and Tag are copied into LblDrag, whose Parent marks TreChapter as the
    ''' source. DoDragDrop returns only when the drag ends.
    ''' </summary>
    Private Sub TreChapter_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles TreChapter.MouseMove
        With eventArgs
            If .Button = System.Windows.Forms.MouseButtons.Left Then
                TreChapter.SelectedNode = TreChapter.GetNodeAt(.X, .Y)
                If IsNothing(TreChapter.SelectedNode) Then Exit Sub

                LblDrag.SetBounds(TreChapter.Left + .X, TreChapter.Top + .Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                LblDrag.Text = TreChapter.SelectedNode.Text
                LblDrag.Tag = TreChapter.SelectedNode.Tag
                LblDrag.Parent = TreChapter
                TreRemedy.DoDragDrop(LblDrag, DragDropEffects.All)

            End If
        End With
    End Sub

    ''' <summary>
    ''' Removes the double-clicked chapter from the chosen list and clears the selection in
    ''' TreChapter.
    ''' </summary>
    Private Sub TreChSel_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TreChSel.DoubleClick
        '
        If IsNothing(TreChSel.SelectedNode) Then Exit Sub
        TreChapter.SelectedNode = Nothing
        TreChSel.Nodes.Remove(TreChSel.SelectedNode)
        '
    End Sub

    ''' <summary>
    ''' Accepts only nodes dragged from TreChapter, which is the same rule as in TreChSel_DragEnter.
    ''' A chapter whose text is already present, ignoring case, is not added again.
    ''' </summary>
    Private Sub TreChSel_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreChSel.DragDrop
        If LblDrag.Parent Is TreChapter Then
            Dim bb As Boolean
            For Each n As TreeNode In TreChSel.Nodes
                If StrComp(n.Text, LblDrag.Text, CompareMethod.Text) = 0 Then
                    bb = True
                    Exit For
                End If
            Next
            If bb = False Then
                Dim r1 As TreeNode = TreChSel.Nodes.Add(LblDrag.Text)
                r1.Tag = LblDrag.Tag
            End If
            LblDrag.DoDragDrop(Nothing, DragDropEffects.None)
        Else
            LblDrag.DoDragDrop(Nothing, DragDropEffects.None)
        End If

    End Sub

    Private Sub TreChSel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles TreChSel.MouseMove
        '
        Dim nButtonPressed As Short = (eventArgs.Button \ &H100000) 'Left button
        Dim fX As Single = eventArgs.X
        Dim fY As Single = eventArgs.Y
        '
        If nButtonPressed = 1 Then
            TreChSel.SelectedNode = TreChSel.GetNodeAt(eventArgs.X, eventArgs.Y)
            If IsNothing(TreChSel.SelectedNode) Then Exit Sub
            LblDrag.SetBounds(CInt(TreChSel.Left + fX), CInt(TreChSel.Top + fY), 0, 0, BoundsSpecified.X Or BoundsSpecified.Y) 'Place label on cursor
            LblDrag.Text = TreChSel.SelectedNode.Text
            LblDrag.Tag = TreChSel.SelectedNode.Tag
            LblDrag.Parent = TreChSel
            TreChSel.DoDragDrop(LblDrag, DragDropEffects.All)
        End If
        '
    End Sub

    ''' <summary>
    ''' Adds the remedy to TreRemSel unless a node with the same text, ignoring case, is already
    ''' there. The Tag is the remedy ID, but SearchRemedy looks remedies up by node text.
    ''' </summary>
    Private Sub TreRemedy_DblClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreRemedy.DoubleClick
        If IsNothing(TreRemedy.SelectedNode) Then Exit Sub
        Dim bb As Boolean
        For Each n As TreeNode In TreRemSel.Nodes
            If StrComp(n.Text, TreRemedy.SelectedNode.Text, CompareMethod.Text) = 0 Then
                bb = True
                Exit For
            End If
        Next
        If bb = False Then
            Dim z1 As TreeNode = TreRemSel.Nodes.Add(TreRemedy.SelectedNode.Text)
            z1.Tag = TreRemedy.SelectedNode.Tag
        End If
    End Sub

    ''' <summary>
    ''' Dropping a chosen remedy back onto TreRemedy removes it. TreRemSel_MouseMove selects the
    ''' dragged node before starting the drag, so SelectedNode is the node being dragged.
    ''' </summary>
    Private Sub TreRemedy_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreRemedy.DragDrop
        If LblDrag.Parent Is TreRemSel Then
            TreRemSel.Nodes.Remove(TreRemSel.SelectedNode)
            TreRemSel.DoDragDrop(Nothing, DragDropEffects.None)
        Else
            TreRemSel.DoDragDrop(Nothing, DragDropEffects.None)
        End If
    End Sub

    Private Sub TreRemedy_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreRemedy.DragEnter
        If LblDrag.Parent Is TreRemSel Then e.Effect = DragDropEffects.All
    End Sub

    ''' <summary>
    ''' Starts a drag of a remedy node using the same LblDrag pattern as the other trees.
    ''' FraSource's caption is set after DoDragDrop returns.
    ''' </summary>
    Private Sub TreRemedy_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreRemedy.MouseMove
        With e
            If .Button = System.Windows.Forms.MouseButtons.Left Then
                TreRemedy.SelectedNode = TreRemedy.GetNodeAt(e.X, e.Y)
                If IsNothing(TreRemedy.SelectedNode) Then Exit Sub

                LblDrag.SetBounds(TreRemedy.Left + .X, TreRemedy.Top + .Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                LblDrag.Text = TreRemedy.SelectedNode.Text
                LblDrag.Tag = TreRemedy.SelectedNode.Tag
                LblDrag.Parent = TreRemedy
                TreRemedy.DoDragDrop(LblDrag, DragDropEffects.All)
                FraSource.Text = "Source"
            End If
        End With
    End Sub

    ''' <summary>
    ''' Removes the double-clicked chosen remedy and clears TreRemedy's selection.
    ''' </summary>
    Private Sub TreRemSel_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TreRemSel.DoubleClick
        '
        If IsNothing(TreRemSel.SelectedNode) Then Exit Sub
        TreRemedy.SelectedNode = Nothing
        TreRemSel.Nodes.Remove(TreRemSel.SelectedNode)
        '
    End Sub

    ''' <summary>
    ''' The node under the cursor is checked before it becomes the selection, so pressing on empty
    ''' space leaves the selection unchanged.
    ''' </summary>
    Private Sub TreRemSel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles TreRemSel.MouseMove
        Dim fX As Single = eventArgs.X
        Dim fY As Single = eventArgs.Y
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim n As TreeNode = TreRemSel.GetNodeAt(eventArgs.X, eventArgs.Y)
            If IsNothing(n) Then Exit Sub
            TreRemSel.SelectedNode = n

            LblDrag.SetBounds(CInt(TreRemSel.Left + fX), CInt(TreRemSel.Top + fY), 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
            LblDrag.Text = TreRemSel.SelectedNode.Text
            LblDrag.Tag = TreRemSel.SelectedNode.Tag
            LblDrag.Parent = TreRemSel
            TreRemedy.DoDragDrop(LblDrag, DragDropEffects.All)

        End If
    End Sub

    ''' <summary>
    ''' Replaces the chosen remedies with a saved comparison. The entry is split on semicolons, and
    ''' each name is found by binary search in Remedy, which is sorted alphabetically for the search
    ''' and restored to RLSorter order afterwards. A name not found is dropped, so Abc;Def;Xyz with
    ''' no remedy Xyz gives two nodes. SelectedIndex must point to an item.
    ''' </summary>
    Private Sub LstRxCompare_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstRxCompare.SelectedIndexChanged
        '
        Dim sarr() As String
        Dim tfinder As New ClsCompare.RLFinderAlpha()
        Dim n As TreeNode
        Dim b As Integer
        Dim i As Integer
        TreRemSel.Nodes.Clear()
        Remedy.Sort(New ClsCompare.RLSorterAlpha)
        sarr = CStr(LstRxCompare.Items.Item(LstRxCompare.SelectedIndex)).Split(";"c)
        For i = 0 To sarr.GetUpperBound(0)
            b = Remedy.BinarySearch(sarr(i), tfinder)
            If b > -1 Then
                n = TreRemSel.Nodes.Add(sarr(i))
                n.Tag = CType(Remedy(b), RemedyList).ID
            End If
        Next
        Remedy.Sort(New ClsCompare.RLSorter)
        '
    End Sub
    Private Sub LstRxCompare_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LstRxCompare.MouseMove
        ' IndexFromPoint returns -1 over empty space. The range check keeps the lookup inside
        ' asRxCompare, and any exception clears the tooltip.
        Dim nInd As Int16 = LstRxCompare.IndexFromPoint(eventArgs.X, eventArgs.Y)
        '
        Try
            If nInd > -1 And nInd <= asRxCompare.Count - 1 Then
                ToolTip1.SetToolTip(LstRxCompare, CStr(asRxCompare(nInd)))
            Else
                ToolTip1.SetToolTip(LstRxCompare, "")
            End If
        Catch ex As Exception
            ToolTip1.SetToolTip(LstRxCompare, "")
        End Try
        '
    End Sub

    ''' <summary>
    ''' Removes from TreRemSel every remedy of the double-clicked group and then removes the group
    ''' node. The Tag indexes SelectList, whose path is split on backslashes, the TreeView path
    ''' separator. The number of parts sets the level: two for a family or classification, three for
    ''' sub-class 1, four for sub-class 2. The first query turns the group name into codes, and the
    ''' second finds the Remedies rows with those codes.
    ''' </summary>
    Private Sub TreSelect_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TreSelect.DoubleClick
        '
        Dim Arr() As String
        Dim SQLQ1 As String
        Dim aRep As String
        Dim OledbDataTable1 As DataTable = Nothing
        Dim oV As DataView = Nothing
        '
        If IsNothing(TreSelect.SelectedNode) Then Exit Sub

        aRep = ""
        SQLQ1 = ""
        Try
            Arr = SelectList(TreSelect.SelectedNode.Tag).Split("\"c)
            ' At the family or classification level, Arr(0) is the root text and chooses the
            ' table. The root whose text is LocGetStr(Feature20_str) is the one LoadTreeView fills
            ' from Families.
            Select Case Arr.GetUpperBound(0)
                Case 4 'Subclass 3
                Case 3 'Subclass 2
                    SQLQ1 = "SELECT * FROM [Sub Class 2]"
                    aRep = "[" & sSubClass2Name & "]='" & Arr(3) & "'"
                Case 2 'Subclass 1
                    SQLQ1 = "SELECT * FROM [Sub Class 1];"
                    aRep = "[" & sSubClass1Name & "]='" & Arr(2) & "'"
                Case 1 'Family/Classification
                    If Arr(0) = LocGetStr(ELocGuruStringID.Feature20_str) Then
                        SQLQ1 = "SELECT * FROM Families;"
                        aRep = "[" & sFamilyText & "]='" & Arr(1) & "'"
                    Else
                        SQLQ1 = "SELECT * FROM Classifications;"
                        aRep = "[" & sClassText & "]='" & Arr(1) & "'"
                    End If
                Case 0
            End Select
            OledbCommand1 = New OleDb.OleDbCommand(SQLQ1, OledbConnection1)
            OledbDataTable1 = New DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(OledbDataTable1)
            oV = New DataView(OledbDataTable1)
            oV.RowFilter = aRep
            aRep = ""
            'Read one block
            If oV.Count > 0 Then
                ' Each matching group row adds its code to an OR filter for Remedies. A family
                ' code is tested against all six columns, so code 7 adds Family_1=7 OR Family_2=7
                ' through Family_6=7. At upper bound 1, Arr(GetUpperBound - 1) is Arr(0), the root
                ' text.
                For k As Integer = 0 To oV.Count - 1
                    If Arr.GetUpperBound(0) = 3 Then
                        If Len(aRep) > 0 Then aRep += " OR "
                        aRep += "[Sub-Class 2]=" & oV(k)("Sub-Class 2 Ref")
                    ElseIf Arr.GetUpperBound(0) = 2 Then
                        If Len(aRep) > 0 Then aRep += " OR "
                        aRep += "[Sub-Class 1]=" & oV(k)("Sub Class 1 Ref")
                    ElseIf Arr(Arr.GetUpperBound(0) - 1) = LocGetStr(ELocGuruStringID.Feature20_str) Then
                        If Len(aRep) > 0 Then aRep += " OR "
                        aRep += "Family_1=" & oV(k)("Family Code") & " OR Family_2=" & oV(k)("Family Code") & " OR Family_3=" & oV(k)("Family Code") & " OR Family_4=" & oV(k)("Family Code") & " OR Family_5=" & oV(k)("Family Code") & " OR Family_6=" & oV(k)("Family Code")
                    ElseIf Arr(Arr.GetUpperBound(0) - 1) = LocGetStr(ELocGuruStringID.Feature19_str) Then
                        If Len(aRep) > 0 Then aRep += " OR "
                        aRep += "Classification=" & oV(k)("Class Code")
                    End If
                Next
            End If
            If IsNothing(oV) = False Then oV.Dispose()
            If IsNothing(OledbDataTable1) = False Then OledbDataTable1.Dispose()
            If IsNothing(OledbDataAdapter1) = False Then OledbDataAdapter1.Dispose()
            If IsNothing(OledbCommand1) = False Then OledbCommand1.Dispose()
            SQLQ1 = "SELECT * FROM Remedies;"
            OledbCommand1 = New OleDb.OleDbCommand(SQLQ1, OledbConnection1)
            OledbDataTable1 = New DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(OledbDataTable1)
            oV = New DataView(OledbDataTable1)
            oV.RowFilter = aRep
            oV.Sort = "[Abbreviation] Desc"
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            If oV.Count > 0 Then
                For k As Integer = 0 To oV.Count - 1
                    ' Exit For right after Remove is needed because the collection being
                    ' enumerated has just changed. Only the first node matching the abbreviation,
                    ' ignoring case, is removed for each row.
                    For Each rx As TreeNode In TreRemSel.Nodes
                        If StrComp(rx.Text, CStr(oV(k)("Abbreviation")), CompareMethod.Text) = 0 Then
                            TreRemSel.Nodes.Remove(rx)
                            Exit For
                        End If
                    Next
                Next
            End If
            '
        Finally
            ' Runs even when a query fails: the cursor is reset, the data objects are disposed and
            ' the group node is removed from TreSelect.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            If IsNothing(oV) = False Then oV.Dispose()
            If IsNothing(OledbDataTable1) = False Then OledbDataTable1.Dispose()
            If IsNothing(OledbDataAdapter1) = False Then OledbDataAdapter1.Dispose()
            If IsNothing(OledbCommand1) = False Then OledbCommand1.Dispose()
            Arr = Nothing
            TreSelect.Nodes.Remove(TreSelect.SelectedNode)
        End Try
        '
    End Sub
    ''' <summary>
    ''' Starts a drag of a chosen group with LblDrag.Parent set to TreSelect. Dropping it on TreRem
    ''' runs TreSelect_DoubleClick through TreRem_DragDrop1.
    ''' </summary>
    Private Sub TreSelect_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles TreSelect.MouseMove
        Dim fX As Single = eventArgs.X
        Dim fY As Single = eventArgs.Y
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim n As TreeNode = TreSelect.GetNodeAt(eventArgs.X, eventArgs.Y)
            If IsNothing(n) Then Exit Sub
            TreSelect.SelectedNode = n
            LblDrag.SetBounds(CInt(TreSelect.Left + fX), CInt(TreSelect.Top + fY), 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
            LblDrag.Text = TreSelect.SelectedNode.Text
            LblDrag.Tag = TreSelect.SelectedNode.Tag
            LblDrag.Parent = TreSelect
            TreSelect.DoDragDrop(LblDrag, DragDropEffects.All)
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the option being cleared and for the one being set, so each
    ''' handler acts only when its own option becomes checked. Only OptSelect enables the chapter
    ''' trees, and OptAll and OptMind disable them.
    ''' </summary>
    Private Sub OptAll_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptAll.CheckedChanged
        If eventSender.Checked Then
            TreChapter.Enabled = False
            TreChSel.Enabled = False
        End If
    End Sub

    Private Sub OptMind_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptMind.CheckedChanged
        If eventSender.Checked Then
            TreChapter.Enabled = False
            TreChSel.Enabled = False
        End If
    End Sub

    Private Sub OptSelect_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptSelect.CheckedChanged
        If eventSender.Checked Then
            TreChapter.Enabled = True
            TreChSel.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Turns the chosen remedies and options into the global result arrays, one chapter at a time.
    ''' It resolves the TreRemSel nodes to g_aRSRemList and queries Chapters for the chosen mode.
    ''' For each chapter whose SYM and SDL files exist, it loads rubrics and remedy records, merges
    ''' user rubrics and calls AnalyseData, which appends rows. The arrays are then cut to sctr + 1
    ''' rows and sorted if ChkSort is checked. sBook and sRem return the caption parts.
    ''' </summary>
    Sub SearchRemedy(ByRef sBook As String, ByRef sRem As String)
        '
        Dim nChap As Integer
        Dim nProgress As Integer
        Dim OledbDataTable1 As DataTable = Nothing
        Dim oV As DataView = Nothing
        Dim aBook As String = ""
        Dim aChap As String = ""
        Dim aParams As New List(Of Object)
        Dim nRubric() As Integer     'Rubric "number" if sorting is required
        Dim nRubCount As Integer
        Dim q As Integer
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Each chosen name found in Remedy gets one g_aRSRemList slot. nRubCount ends as the
            ' last filled index, so -1 means none of the names was found.
            ReDim g_aRSRemList(0)
            ReDim g_aRSSymp(0)
            ReDim g_RSItem(0)
            ReDim nRubric(0)
            nRubCount = -1
            ' The list is pre-sized to the node count and grows only if needed. sRem collects the
            ' names, for example Abc, Def.
            If TreRemSel.GetNodeCount(True) > 0 Then ReDim g_aRSRemList(TreRemSel.GetNodeCount(True) - 1)
            Dim tFinder As New ClsCompare.RLFinderAlpha()
            Remedy.Sort(New ClsCompare.RLSorterAlpha)
            For Each r As TreeNode In TreRemSel.Nodes
                q = Remedy.BinarySearch(r.Text, tFinder)
                If q > -1 Then
                    nRubCount += 1
                    If nRubCount > g_aRSRemList.GetUpperBound(0) Then ReDim Preserve g_aRSRemList(nRubCount)
                    g_aRSRemList(nRubCount).iRemNo = CType(Remedy(q), RemedyList).ID
                    g_aRSRemList(nRubCount).Abbr = CType(Remedy(q), RemedyList).sRem
                    If sRem.Length > 0 Then sRem += ", "
                    sRem += CType(Remedy(q), RemedyList).sRem
                End If
            Next
            Remedy.Sort(New ClsCompare.RLSorter)
            If nRubCount = -1 Then 'No remedies selected
                MsgBox(LocGetStr(ELocGuruStringID.Hardcode99_str))
                Windows.Forms.Cursor.Current = Cursors.Default
                Exit Sub
            End If

            ' g_aRSRem(k, row) holds the k-th accepted remedy record of a result row. The first
            ' bound is nRubCount, and the second grows as AnalyseData adds rows.
            ReDim g_aRSRem(nRubCount, 0)

            ' OleDb parameters are positional: each ? is filled from aParams in the order the
            ' values were added. Values must therefore be added in the order their placeholders
            ' appear in the SQL.
            If OptAll.Checked = True Then
                sBook = CboBook.Text
                aBook = "[Book Name]=?"
                aParams.Add(CboBook.Text)
                q = 2
            ElseIf OptMind.Checked = True Then
                sBook = CboBook.Text
                aChap = NoAmpersand(OptMind.Text)
                If Mid(aChap, 1, 1) = "&" Then aChap = Mid(aChap, 2) 'Remove ampersand for keyboard shortcuts
                ' Mind mode matches chapters of the book whose name equals the option text or
                ' contains the localised Mind text. The two branches place the equality and the
                ' Instr test in opposite order, so the parameters differ. With nLangNum 1, aChap
                ' feeds the equality and GetLocalString(Mind, 2) feeds Instr. Otherwise aChap
                ' feeds Instr and GetLocalString(Mind, 1) feeds the equality.
                If nLangNum = 1 Then
                    aBook = "[Book Name]=? AND ([" & sChapterName & "]=? OR Instr([" & sChapterName & "], ?)>0)"
                    aParams.Add(CboBook.Text)
                    aParams.Add(aChap)
                    aParams.Add(GetLocalString("Mind", 2))
                Else
                    aBook = "[Book Name]=? AND (Instr([" & sChapterName & "], ?)>0 OR [" & sChapterName & "]=?)"
                    aParams.Add(CboBook.Text)
                    aParams.Add(aChap)
                    aParams.Add(GetLocalString("Mind", 1))
                End If
                sBook += ", " & aChap
            ElseIf OptSelect.Checked = True Then
                ' Selected-chapter mode writes the chapter codes from the node Tags directly into
                ' the SQL, so the book name is the only parameter. Codes 3 and 7 give [Book
                ' Name]=? AND [Chapter Code]=3 OR [Chapter Code]=7, and sBook becomes Book -
                ' Chapter A, Chapter B.
                q = 0
                For Each r As TreeNode In TreChSel.Nodes
                    If Len(aBook) > 0 Then
                        aBook += " OR "
                    Else
                        aBook = " AND "
                    End If
                    aBook += "[Chapter Code]=" & r.Tag
                    q += 1
                    If Len(sBook) > 0 Then sBook += ", " Else sBook = " - "
                    sBook += r.Text
                Next
                sBook = CboBook.Text & sBook
                If Len(aBook) = 0 Then
                    MsgBox(LocGetStr(ELocGuruStringID.Hardcode100_str))
                    Windows.Forms.Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                aBook = "[Book Name]=? " & aBook
                aParams.Add(CboBook.Text)
            End If


            ' The coverage option and any remedy limit are added to the caption, and NoAmpersand
            ' strips the shortcut marker from the option text. At the slider minimum no limit is
            ' added, just as AnalyseData then applies none.
            If OptDiff.Checked Then
                sBook += " - " & NoAmpersand(OptDiff.Text)
            ElseIf OptSim.Checked Then
                sBook += " - " & NoAmpersand(OptSim.Text)
            ElseIf OptFull.Checked Then
                sBook += " - " & NoAmpersand(OptFull.Text)
            ElseIf OptMost.Checked Then
                sBook += " - " & NoAmpersand(OptMost.Text)
            ElseIf Opt2.Checked Then
                sBook += " - " & NoAmpersand(Opt2.Text) & " " & nRxCompCount.ToString
            End If
            If SldFilter.Value > SldFilter.Minimum Then sBook += " - " & GetLocalString("Maximum remedies") & ": " & -SldFilter.Value

            ' If no mode option is checked, the query has no WHERE clause and every chapter is
            ' scanned.
            If aBook.Length > 0 Then
                aBook = "SELECT [Chapter Code], [" & sChapterName & "], [Book Name] FROM Chapters WHERE " & aBook & " ORDER BY [Chapter Code];"
            Else
                aBook = "SELECT [Chapter Code], [" & sChapterName & "], [Book Name] FROM Chapters ORDER BY [Chapter Code];"
            End If
            OledbCommand1 = New OleDb.OleDbCommand(aBook, OledbConnection1)
            For Each oParam As Object In aParams
                OledbCommand1.Parameters.AddWithValue("?", oParam)
            Next
            OledbDataTable1 = New DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(OledbDataTable1)
            oV = New DataView(OledbDataTable1)

            ' Progress runs two steps per chapter, one after loading and merging and one at the
            ' end, hence Maximum = count * 2. A chapter whose files are missing takes only the
            ' second step.
            sctr = -1
            If oV.Count > 0 Then
                Dim i1 As Integer
                If IsNothing(fPr) Then fPr = New FrmProgress
                fPr.ProgressBar1.Value = 0
                fPr.Refresh()
                fPr.LblCompleted.Text = ""
                fPr.ProgressBar1.Maximum = oV.Count * 2 'Chapters *2 'setting for progress bar
                fPr.Show()
                fPr.Text = LocGetStr(ELocGuruStringID.Hardcode65_str)
                fPr.Refresh()
                nProgress = 0
                For i1 = 0 To oV.Count - 1
                    nChap = oV(i1)("Chapter Code")
                    ' Chapter files are named with the code padded to five digits, so chapter 42
                    ' reads "SYM00042". A chapter without its SYM or SDL file is skipped.
                    If FileExists(sAppPath & "Data\SYM" & Format(nChap, "00000")) AndAlso FileExists(sAppPath & "Data\SDL" & Format(nChap, "00000")) Then
                        ' RSSymptom and rsRemedy are passed to RepReader and RemReader and are
                        ' then read by AnalyseData for this chapter. User rubrics come from
                        ' User\UserSym plus the same five-digit code, for example
                        ' UserSym00042.bin.
                        RepReader(oV(i1)("Chapter Code"), RSSymptom, True)
                        RemReader(nChap, rsRemedy, True, False)
                        If System.IO.File.Exists(sAppPath & "User" & System.IO.Path.DirectorySeparatorChar & "UserSym" & nChap.ToString("00000") & ".bin") Then
                            ' The book rubrics are copied into a List so that user rubrics can be
                            ' inserted or substituted. RubricIndex binary-searches this list by
                            ' lOrdRef, so the list must stay in ascending lOrdRef order.
                            Dim userCollection As List(Of Symptom) = New List(Of Symptom)() : UserRepReader(nChap, userCollection)
                            If userCollection.Count > 0 Then
                                Dim One As List(Of Symptom) = New List(Of Symptom)()
                                Dim Two As Array = RSSymptom
                                One.AddRange(Two)
                                Dim ctr As Int32 = 0
                                For Each symptom As Symptom In userCollection
                                    ctr = RubricIndex(One, symptom.lOrdRef)
                                    If ctr > -1 Then
                                        ' A user rubric with lOrdRefAdd > 0 is inserted directly
                                        ' after the matching rubric, whose index in the merged
                                        ' list already counts earlier inserts. Otherwise it
                                        ' replaces the book rubric at that index. A user rubric
                                        ' with no matching lOrdRef is ignored.
                                        If symptom.lOrdRefAdd > 0 Then
                                            ctr += 1 : One.Insert(ctr, symptom)
                                        Else
                                            One(ctr) = symptom
                                        End If
                                        ' The previous rubric's node is taken from the merged
                                        ' list.
                                        If ctr > 0 Then BreakSymptom(symptom.strRubric, symptom.sNode, One(ctr - 1).sNode, ctr, nChap) Else BreakSymptom(symptom.strRubric, symptom.sNode, Nothing, ctr, nChap)
                                    End If
                                Next
                                ' The merged list replaces RSSymptom only when the user file
                                ' returned rubrics.
                                RSSymptom = One.ToArray()
                            End If
                        End If
                        nProgress += 1
                        fPr.UpdateProgress()
                        fPr.Refresh()
                        ' AnalyseData appends this chapter's matching rubrics and advances sctr.
                        ' It runs only for chapters whose data files exist.
                        AnalyseData(oV(i1)(sChapterName), CInt(oV(i1).Item("Chapter Code")), nRubric)
                    End If
                    nProgress += 1
                    fPr.UpdateProgress()
                    fPr.Refresh()
                Next
            End If

            ' The 1000-slot growth steps made in AnalyseData are trimmed to exactly sctr + 1 rows.
            ' nRubric stays aligned, index for index, with the result rows for the sort below.
            ReDim Preserve g_aRSSymp(sctr)
            ReDim Preserve g_RSItem(sctr)
            ReDim Preserve g_aRSRem(g_aRSRem.GetUpperBound(0), sctr)
            ReDim Preserve nRubric(sctr)
            ' Sorts rows by accepted record count, highest first. Distinct counts are sorted
            ' ascending and walked downward, and each pass copies the rows with that count in
            ' their original order. For counts 2, 3, 2 the new order is row 1, then rows 0 and 2.
            ' All three arrays move by the same row index, so rows stay matched.
            If ChkSort.Checked = True Then
                Dim aTemp As New ArrayList
                Dim TempSymptom(sctr) As Symptom
                Dim TempCl(sctr) As ClipItem
                Dim RxTempR(g_aRSRem.GetUpperBound(0), sctr) As Drug
                Dim qq As Integer
                Dim rr As Integer
                Dim ss As Integer
                For q = 0 To sctr
                    If aTemp.IndexOf(nRubric(q)) = -1 Then aTemp.Add(nRubric(q))
                Next
                aTemp.Sort()
                rr = -1
                For q = aTemp.Count - 1 To 0 Step -1
                    For qq = 0 To sctr
                        If nRubric(qq) = aTemp(q) Then
                            rr += 1
                            TempSymptom(rr) = g_aRSSymp(qq)
                            TempCl(rr) = g_RSItem(qq)
                            For ss = 0 To g_aRSRem.GetUpperBound(0)
                                RxTempR(ss, rr) = g_aRSRem(ss, qq)
                            Next
                        End If
                    Next
                Next


                g_aRSSymp = TempSymptom
                g_RSItem = TempCl
                g_aRSRem = RxTempR
            End If
            ' fPr is reused by the next search, because it is created only when it is Nothing.
            If IsNothing(fPr) = False Then
                fPr.Visible = False
                fPr.Hide()
            End If
        Catch ex As System.Exception
            ' Any error is shown in a message box titled SearchRemedy, and the rows already built
            ' are kept. Finally disposes the data objects and restores the cursor.
            MsgBox(ex.Message, , "SearchRemedy")
        Finally
            If IsNothing(oV) = False Then oV.Dispose()
            If IsNothing(OledbDataTable1) = False Then OledbDataTable1.Dispose()
            If IsNothing(OledbDataAdapter1) = False Then OledbDataAdapter1.Dispose()
            If IsNothing(OledbCommand1) = False Then OledbCommand1.Dispose()
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Scans every rubric of RSSymptom for one chapter. A rubric is tested in this order: total
    ''' remedy count against the slider limit, keywords, exclusion text, chosen remedies at checked
    ''' grades whose source is not in asAuthEx, and finally the coverage option. Rubrics that pass
    ''' are stored at row sctr, and nRubricCount receives each kept row's accepted record count for
    ''' the sort in SearchRemedy.
    ''' </summary>
    Sub AnalyseData(ByVal sChap As String, ByVal lngCode As Integer, ByRef nRubricCount() As Integer) 'lngCode = current code position
        '
        ' Analyses data - called from SearchRemedy
        ' Sets global arrays g_RSItem, g_aRSSymp and g_aRSRem

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim Cnt As Integer
        Dim bKey As Boolean
        Dim bOut As Boolean
        Dim bExcl As Boolean
        Dim colKey As New ArrayList
        Dim ParsedData As New ArrayList
        Dim aExcl As String = ""
        Dim s1 As String
        Dim nFound As Short
        Dim bGrade(5) As Boolean
        Dim nCount As Integer
        Dim nMax As Short
        ' The handler covers the whole scan. Error 7 ends the method through label 2, and any
        ' other error resumes at the next statement, so a failing record affects only that
        ' statement.
        On Error GoTo 3
        nFound = 0
        ' Keywords and the exclusion are lower-cased once and compared with the lower-cased rubric
        ' text, so matching ignores case. An empty box adds no keyword.
        If TxtKey1.Text.Length > 0 Then colKey.Add(TxtKey1.Text.ToLower())
        If TxtKey2.Text.Length > 0 Then colKey.Add(TxtKey2.Text.ToLower())
        If TxtKey3.Text.Length > 0 Then colKey.Add(TxtKey3.Text.ToLower())
        If TxtExcl.Text.Length > 0 Then aExcl = TxtExcl.Text.ToLower()

        If colKey.Count > 0 Then bKey = True
        If aExcl.Length > 0 Then bExcl = True

        bGrade(1) = ChkGrade1.CheckState = CheckState.Checked
        bGrade(2) = ChkGrade2.CheckState = CheckState.Checked
        bGrade(3) = ChkGrade3.CheckState = CheckState.Checked
        bGrade(4) = ChkGrade4.CheckState = CheckState.Checked
        bGrade(5) = ChkGrade5.CheckState = CheckState.Checked

        ' The slider stores the limit negated, so -30 allows rubrics with at most 30 remedies, and
        ' at the slider Minimum the limit becomes 9999. The count is lCrossRef book entries plus
        ' any uRem patient entries.
        nMax = -CShort(SldFilter.Value)
        If nMax = -CShort(SldFilter.Minimum) Then nMax = 9999
        For j = 0 To RSSymptom.GetUpperBound(0)
            Cnt = RSSymptom(j).lCrossRef
            If IsNothing(RSSymptom(j).uRem) = False Then Cnt += RSSymptom(j).uRem.Count 'Include patient remedies
            If Cnt <= nMax Then
                '
                bOut = False
                ParsedData.Clear()
                nCount = 0
                'Check for Keywords
                If bKey = True Then
                    nFound = 0
                    ' A keyword matches if the rubric starts with it, or contains it and also
                    ' contains it preceded by a space. For the keyword head, pain in head matches
                    ' but forehead pain does not. With ChkOR one matching keyword is enough;
                    ' otherwise every keyword must match.
                    If ChkOR.Checked = True Then
                        For Each s1 In colKey
                            If s1.Length > 0 Then
                                If RSSymptom(j).strRubric.ToLower.IndexOf(s1) = 0 Or (RSSymptom(j).strRubric.ToLower.IndexOf(s1) > -1 And RSSymptom(j).strRubric.ToLower.IndexOf(" " & s1) > -1) Then
                                    nFound += 1
                                End If
                            End If
                        Next
                        bOut = nFound = 0
                    Else
                        bOut = True
                        For Each s1 In colKey
                            If s1.Length > 0 Then
                                If RSSymptom(j).strRubric.ToLower.IndexOf(s1) = 0 Or (RSSymptom(j).strRubric.ToLower.IndexOf(s1) > -1 And RSSymptom(j).strRubric.ToLower.IndexOf(" " & s1) > -1) Then
                                    nFound += 1
                                End If
                            End If
                        Next
                        bOut = nFound <> colKey.Count
                    End If
                End If
                ' Any occurrence of the exclusion text drops the rubric, even inside a longer
                ' word.
                If bExcl = True Then
                    If aExcl.Length > 0 Then
                        If RSSymptom(j).strRubric.ToLower.IndexOf(aExcl.ToLower) > -1 Then bOut = True
                    End If
                End If
                If bOut = False Then
                    'Add to RSCOunt and record counter
                    For k = 0 To RSSymptom(j).lCrossRef - 1
                        For i = 0 To g_aRSRemList.GetUpperBound(0)
                            If g_aRSRemList(i).iRemNo = rsRemedy(RSSymptom(j).iNumRem \ RemedyFileSize + k).iCodeRem Mod 10000 Then
                                For Cnt = 1 To 5
                                    ' Only grades 1 to 5 are tested, so bGrade(0) is never read. A
                                    ' selected remedy at an unchecked grade is skipped, and the
                                    ' remaining book remedy records of this rubric are still
                                    ' tested.
                                    If rsRemedy(RSSymptom(j).iNumRem \ RemedyFileSize + k).iCodeRem \ 10000 = Cnt And bGrade(Cnt) = True Then
                                        ' A record whose iCodeSrc is listed in asAuthEx is not
                                        ' counted. bOut holds the result for this record only.
                                        bOut = asAuthEx.IndexOf(rsRemedy(RSSymptom(j).iNumRem \ RemedyFileSize + k).iCodeSrc) > -1
                                        If bOut = False Then
                                            nCount += 1
                                            ParsedData.Add(rsRemedy(RSSymptom(j).iNumRem \ RemedyFileSize + k))
                                        End If
                                    ElseIf rsRemedy(RSSymptom(j).iNumRem \ RemedyFileSize + k).iCodeRem \ 10000 = Cnt And bGrade(Cnt) = False Then
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    Next
                    ' Patient remedies in uRem pass the same grade and source tests as book
                    ' records and add to the same count.
                    If IsNothing(RSSymptom(j).uRem) = False Then
                        For k = 0 To RSSymptom(j).uRem.Count - 1
                            For i = 0 To g_aRSRemList.GetUpperBound(0)
                                If g_aRSRemList(i).iRemNo = RSSymptom(j).uRem(k).iCodeRem Mod 10000 Then
                                    For Cnt = 1 To 5
                                        If RSSymptom(j).uRem(k).iCodeRem \ 10000 = Cnt And bGrade(Cnt) = True Then
                                            bOut = asAuthEx.IndexOf(RSSymptom(j).uRem(k).iCodeSrc) > -1
                                            If bOut = False Then
                                                nCount += 1
                                                ParsedData.Add(RSSymptom(j).uRem(k))
                                            End If
                                        ElseIf RSSymptom(j).uRem(k).iCodeRem \ 10000 = Cnt And bGrade(Cnt) = False Then
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                        Next
                    End If
                    ' nCount counts accepted records, not distinct remedies. With one option
                    ' checked, the Xor chain equals that option's test: OptDiff needs exactly one,
                    ' OptSim one per chosen remedy, OptFull any, OptMost at least half the upper
                    ' bound of g_aRSRemList, and Opt2 at least nRxCompCount. With four chosen
                    ' remedies the upper bound is 3, so OptMost needs 1.5, that is two or more.
                    If nCount > 0 Then
                        'Check Coverage
                        If ((OptDiff.Checked And nCount = 1) Xor (OptSim.Checked And nCount = g_aRSRemList.GetUpperBound(0) + 1) Xor OptFull.Checked Xor (OptMost.Checked And nCount >= g_aRSRemList.GetUpperBound(0) / 2) Xor (Opt2.Checked And nCount >= nRxCompCount)) = True Then
                            '
                            bOut = False
                            If bOut = False Then 'Transferred 12/12/2005 from below
                                ' When sctr passes the current bound, the arrays grow by 1000
                                ' slots at once, and g_aRSRem's second dimension grows the same
                                ' way below. SearchRemedy trims the surplus.
                                sctr += 1
                                If sctr > g_aRSSymp.GetUpperBound(0) Then
                                    ReDim Preserve g_aRSSymp(sctr + 1000)
                                    ReDim Preserve g_RSItem(sctr + 1000)
                                    ReDim Preserve nRubricCount(sctr + 1000)
                                End If
                                nRubricCount(sctr) = nCount
                                g_RSItem(sctr).Book = CboBook.Text
                                g_RSItem(sctr).Chapter = sChap
                                ' Counter is the rubric's one-based position in RSSymptom, and
                                ' Firstrem to Lastrem spans the nCount records written below.
                                ' iBkSrc on the copied symptom records the chapter code.
                                g_RSItem(sctr).Counter = j + 1
                                g_RSItem(sctr).Firstrem = 0
                                g_RSItem(sctr).Lastrem = g_RSItem(sctr).Firstrem + nCount
                                g_aRSSymp(sctr) = RSSymptom(j)
                                g_aRSSymp(sctr).iBkSrc = lngCode
                                If sctr > g_aRSRem.GetUpperBound(1) Then ReDim Preserve g_aRSRem(g_aRSRem.GetUpperBound(0), sctr + 1000)

                                ' Accepted records fill column sctr from row 0 in the order found,
                                ' with book records before patient records.
                                k = -1
                                If bLog = True Then
                                    If ParsedData.Count > 0 Then LogData(CboBook.Text & ": " & sChap & "; " & RSSymptom(j).strRubric)
                                End If
                                For i = 0 To ParsedData.Count - 1
                                    k += 1
                                    g_aRSRem(k, sctr) = CType(ParsedData(i), Drug)
                                Next
                                If bEqualisation = True Then RepEqualisation2(g_RSItem(sctr), g_aRSRem, sctr)
                            End If
                        End If
                    End If
                End If
            End If
        Next
2:
        Exit Sub
3:
        If Err.Number = 7 Then 'Out of memory
            Resume 2
        Else
            Resume Next
        End If
    End Sub

    ''' <summary>
    ''' Binary search of a list sorted ascending by lOrdRef, returning -1 when there is no match. An
    ''' empty list returns -1 at once because highBound starts at -1. The midpoint uses / and is
    ''' converted to Integer with banker's rounding, so 1.5 becomes 2 and 0.5 becomes 0. Either way
    ''' it stays within the bounds, so each pass narrows the range and the loop ends.
    ''' </summary>
    Private Function RubricIndex(ByVal aRubric As List(Of Symptom), ByVal lOrdRef As Int64) As Integer
        'Using binary search return index of rubric. If there is no rubric, return -1.
        'Used by SearchRemedy
        Dim nMid As Integer = 0
        Dim lowBound As Integer = 0
        Dim highBound As Integer = 0
        lowBound = 0
        highBound = aRubric.Count - 1
        'Binary search here
        While lowBound <= highBound
            nMid = (lowBound + highBound) / 2
            'Found index
            If lOrdRef.CompareTo(aRubric(nMid).lOrdRef) = 0 Then
                Return nMid
            ElseIf lOrdRef.CompareTo(aRubric(nMid).lOrdRef) > 0 Then
                lowBound = nMid + 1
            ElseIf lOrdRef.CompareTo(aRubric(nMid).lOrdRef) < 0 Then
                highBound = nMid - 1
            End If
        End While
        Return -1
    End Function

    ''' <summary>
    ''' Adds the double-clicked group to TreSelect and adds every remedy in it to TreRemSel. The two
    ''' roots are ignored, and a group whose text is already in TreSelect stops the method. The
    ''' group's path is stored in SelectList and resolved with the same two queries as
    ''' TreSelect_DoubleClick, but matching remedies are added rather than removed. Paths have two
    ''' to four parts.
    ''' </summary>
    Private Sub TreRem_DblClick(ByVal Sender1 As System.Object, ByVal eventArgs As System.EventArgs) Handles TreRem.DoubleClick
        '
        Dim Arr() As String
        Dim SQLQ1 As String
        Dim aRep As String
        Dim n1 As TreeNode
        Dim TV As TreeView
        Dim OledbDataTable1 As DataTable = Nothing
        Dim oV As DataView = Nothing
        Dim Found As Boolean
        Try
            Dim j As Integer
            TV = TreSelect
            Select Case TreRem.SelectedNode.Text
                Case LocGetStr(ELocGuruStringID.Feature20_str), LocGetStr(ELocGuruStringID.Feature19_str)
                    Exit Sub
                Case Else
                    TV.Enabled = True
            End Select
            '
            For Each n1 In TV.Nodes 'Remove clip items that are ancestors of current node.
                Select Case n1.Text
                    Case TreRem.SelectedNode.Text
                        Exit Sub
                    Case Else
                        If InStr(SelectList(n1.Tag), TreRem.SelectedNode.FullPath, CompareMethod.Text) > 0 Then TV.Nodes.Remove(n1)
                End Select
            Next
            'AddToClippingNodes
            n1 = TV.Nodes.Add(TreRem.SelectedNode.Text)
            ' For the first group, slot 0 is still empty and is filled; each later group grows the
            ' array by one. The Tag holds the index, so the second group gets Tag 1.
            If Len(SelectList(SelectList.GetUpperBound(0))) > 0 Then ReDim Preserve SelectList(SelectList.GetUpperBound(0) + 1)
            SelectList(SelectList.GetUpperBound(0)) = TreRem.SelectedNode.FullPath
            n1.Tag = SelectList.GetUpperBound(0)
            aRep = ""
            SQLQ1 = ""
            Arr = SelectList(SelectList.GetUpperBound(0)).Split("\"c)
            Select Case Arr.GetUpperBound(0)
                Case 4
                    'Subclass 3
                Case 3
                    'Subclass 2
                    SQLQ1 = "SELECT * FROM [Sub Class 2]"
                    aRep = "[" & sSubClass2Name & "]='" & Arr(3) & "'"
                Case 2
                    'Subclass 1
                    SQLQ1 = "SELECT * FROM [Sub Class 1];"
                    aRep = "[" & sSubClass1Name & "]='" & Arr(2) & "'"
                Case 1
                    'Family/Classification
                    If Arr(0) = LocGetStr(ELocGuruStringID.Feature20_str) Then
                        SQLQ1 = "SELECT * FROM Families;"
                        aRep = "[" & sFamilyText & "]='" & Arr(1) & "'"
                    Else
                        'Now a classification - can be left blank so...
                        SQLQ1 = "SELECT * FROM Classifications;"
                        aRep = "[" & sClassText & "]='" & Arr(1) & "'"
                    End If
                Case 0
            End Select
            OledbCommand1 = New OleDb.OleDbCommand(SQLQ1, OledbConnection1)
            OledbDataTable1 = New DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(OledbDataTable1)
            oV = New DataView(OledbDataTable1)
            oV.RowFilter = aRep
            aRep = ""
            'Read one block
            If oV.Count > 0 Then
                For k As Integer = 0 To oV.Count - 1
                    If Arr.GetUpperBound(0) = 3 Then
                        If Len(aRep) > 0 Then aRep += " OR "
                        aRep += "[Sub-Class 2]=" & oV(k)("Sub-Class 2 Ref")
                    ElseIf Arr.GetUpperBound(0) = 2 Then
                        If Len(aRep) > 0 Then aRep += " OR "
                        aRep += "[Sub-Class 1]=" & oV(k)("Sub Class 1 Ref")
                    ElseIf Arr(Arr.GetUpperBound(0) - 1) = LocGetStr(ELocGuruStringID.Feature20_str) Then
                        If Len(aRep) > 0 Then aRep += " OR "
                        aRep += "Family_1=" & oV(k)("Family Code") & " OR Family_2=" & oV(k)("Family Code") & " OR Family_3=" & oV(k)("Family Code") & " OR Family_4=" & oV(k)("Family Code") & " OR Family_5=" & oV(k)("Family Code") & " OR Family_6=" & oV(k)("Family Code")
                    ElseIf Arr(Arr.GetUpperBound(0) - 1) = LocGetStr(ELocGuruStringID.Feature19_str) Then
                        If Len(aRep) > 0 Then aRep += " OR "
                        aRep += "Classification=" & oV(k)("Class Code")
                    End If
                Next
            End If
            If IsNothing(oV) = False Then oV.Dispose()
            If IsNothing(OledbDataTable1) = False Then OledbDataTable1.Dispose()
            If IsNothing(OledbDataAdapter1) = False Then OledbDataAdapter1.Dispose()
            If IsNothing(OledbCommand1) = False Then OledbCommand1.Dispose()
            SQLQ1 = "SELECT * FROM Remedies;"
            OledbCommand1 = New OleDb.OleDbCommand(SQLQ1, OledbConnection1)
            OledbDataTable1 = New DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(OledbDataTable1)
            oV = New DataView(OledbDataTable1)
            ' 1=0 matches no rows, so a group with no codes adds no remedies; an empty RowFilter
            ' would show every row.
            If aRep.Length = 0 Then aRep = "1=0"
            oV.RowFilter = aRep
            oV.Sort = "[Abbreviation] Desc"
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Rows are sorted by descending abbreviation, so new nodes are appended in that order.
            ' Each gets its Remedy_Number as Tag, and names already present, ignoring case, are
            ' skipped.
            If oV.Count > 0 Then
                For k As Integer = 0 To oV.Count - 1
                    Found = False
                    For Each n1 In TreRemSel.Nodes
                        If StrComp(n1.Text, CStr(oV(k)("Abbreviation")), CompareMethod.Text) = 0 Then
                            Found = True
                            Exit For
                        End If
                    Next
                    If Found = False Then
                        n1 = TreRemSel.Nodes.Add(CStr(oV(k)("Abbreviation")))
                        n1.Tag = oV(k)("Remedy_Number")
                    End If
                Next
            End If
            If IsNothing(oV) = False Then oV.Dispose()
            If IsNothing(OledbDataTable1) = False Then OledbDataTable1.Dispose()
            If IsNothing(OledbDataAdapter1) = False Then OledbDataAdapter1.Dispose()
            If IsNothing(OledbCommand1) = False Then OledbCommand1.Dispose()
            TV = Nothing
            Arr = Nothing
        Finally
            ' Finally restores the cursors. There is no Catch, so a query error passes on to the
            ' caller after this block runs.
            TreRem.Cursor = Cursors.Default
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
        '
    End Sub

    ''' <summary>
    ''' Dropping a group dragged from TreSelect back onto TreRem removes the group and its remedies
    ''' through TreSelect_DoubleClick. TreSelect_MouseMove has already selected the dragged node.
    ''' </summary>
    Private Sub TreRem_DragDrop1(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreRem.DragDrop
        If LblDrag.Parent Is TreSelect Then
            TreSelect_DoubleClick(TreSelect, New System.EventArgs)
            LblDrag.DoDragDrop(Nothing, DragDropEffects.None)
        Else
            LblDrag.DoDragDrop(Nothing, DragDropEffects.None)
        End If
    End Sub

    ''' <summary>
    ''' Each edit selects the node that TVFindPartNode returns for the typed text and, if one is
    ''' found, scrolls to it through SetTopNode. A Nothing result clears the selection.
    ''' </summary>
    Private Sub TxtRemedy_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtRemedy.TextChanged
        '
        Dim n As TreeNode = TVFindPartNode(TreRemedy, TxtRemedy.Text, 0, 0, 1)
        TreRemedy.SelectedNode = n
        If IsNothing(TreRemedy.SelectedNode) = False Then SetTopNode(TreRemedy.SelectedNode)
        '
    End Sub

    ''' <summary>
    ''' Rebuilds TreRem with two roots. One has a child for each family, sorted by name; the other
    ''' has classifications with their sub-class 1 and sub-class 2 children. Null names become empty
    ''' nodes. Tags separate the levels: F plus the code for families, 5000 plus the code for
    ''' classifications, 10000 and 20000 plus the reference for the sub-classes, so class code 12 is
    ''' tagged 5012.
    ''' </summary>
    Public Sub LoadTreeView()
        '
        Dim oV1 As DataView = Nothing
        Dim OledbDataTable1 As DataTable = Nothing
        Dim oVsc1 As DataView = Nothing
        Dim oVsc2 As DataView = Nothing
        Dim oledbdatatable2 As DataTable = Nothing
        Dim oledbdatatable3 As DataTable = Nothing
        '
        Try
            Dim n1 As TreeNode
            Dim n2 As TreeNode
            Dim n3 As TreeNode
            Dim n4 As TreeNode
            Dim n5 As TreeNode
            '
            With TreRem
                .Nodes.Clear()
                'Add families

                n1 = .Nodes.Add(LocGetStr(ELocGuruStringID.Feature20_str))
                ' Without bFull each root is drawn in grey, RGB 168, 168, 168, matching the
                ' disabled tree set in FrmRemSrch_Load.
                If bFull = False Then n1.ForeColor = Color.FromArgb(168, 168, 168)
                '
                OledbCommand1 = New OleDb.OleDbCommand("SELECT * From Families;", OledbConnection1)

                OledbDataTable1 = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(OledbDataTable1)
                oV1 = New DataView(OledbDataTable1)
                oV1.Sort = "[" & sFamilyText & "]"
                If oV1.Count > 0 Then
                    Dim z As String
                    For i As Integer = 0 To oV1.Count - 1
                        If IsDBNull(oV1(i)(sFamilyText)) = False Then
                            z = oV1(i)(sFamilyText)
                        Else
                            z = ""
                        End If
                        n2 = n1.Nodes.Add(z)
                        n2.Tag = "F" & CStr(oV1(i)("Family Code"))
                    Next
                End If
                If IsNothing(oV1) = False Then oV1.Dispose()
                If IsNothing(OledbDataTable1) = False Then OledbDataTable1.Dispose()
                If IsNothing(OledbDataAdapter1) = False Then OledbDataAdapter1.Dispose()
                If IsNothing(OledbCommand1) = False Then OledbCommand1.Dispose()

                'Add classifications
                n1 = .Nodes.Add(LocGetStr(ELocGuruStringID.Feature19_str))

                If bFull = False Then n1.ForeColor = Color.FromArgb(168, 168, 168)
                '
                OledbCommand1 = New OleDb.OleDbCommand("SELECT * From Classifications;", OledbConnection1)

                OledbDataTable1 = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(OledbDataTable1)
                oV1 = New DataView(OledbDataTable1)
                oV1.Sort = "[" & sClassText & "]"
                '
                'Add subclass 1
                OledbCommand1 = New OleDb.OleDbCommand("SELECT * From [Sub Class 1] ORDER BY [" & sSubClass1Name & "];", OledbConnection1)
                oledbdatatable2 = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(oledbdatatable2)
                oVsc1 = New DataView(oledbdatatable2)
                ' Sorting each sub-class view on its parent reference lets FindRows return all
                ' children of one parent: oVsc1 is sorted by Class Ref and oVsc2 by Sub-Class 1
                ' Ref.
                oVsc1.Sort = "[Class Ref]"
                'Add subclass 2
                OledbCommand1 = New OleDb.OleDbCommand("SELECT * From [Sub Class 2] ORDER BY [" & sSubClass2Name & "];", OledbConnection1)
                oledbdatatable3 = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(oledbdatatable3)
                oVsc2 = New DataView(oledbdatatable3)
                oVsc2.Sort = "[Sub-Class 1 Ref]"
                If oV1.Count > 0 Then
                    Dim z As String
                    For i As Integer = 0 To oV1.Count - 1
                        If IsDBNull(oV1(i)(sClassText)) = False Then
                            z = oV1(i)(sClassText)
                        Else
                            z = ""
                        End If
                        n3 = n1.Nodes.Add(z)
                        n3.Tag = 5000 + oV1(i)("Class Code")
                        'Classifications
                        Dim aRowSC1 As DataRowView() = oVsc1.FindRows(oV1(i)("Class Code"))
                        For Each rowSC1 As DataRowView In aRowSC1
                            n4 = n3.Nodes.Add(NulltoBlank(rowSC1(sSubClass1Name)))
                            n4.Tag = 10000 + rowSC1("Sub Class 1 Ref")
                            Dim aRowSC2 As DataRowView() = oVsc2.FindRows(rowSC1("Sub Class 1 Ref"))
                            For Each rowSC2 As DataRowView In aRowSC2
                                n5 = n4.Nodes.Add(NulltoBlank(rowSC2(sSubClass2Name)))
                                n5.Tag = 20000 + rowSC2("Sub-Class 2 Ref")
                            Next
                        Next
                    Next
                End If
            End With

        Catch ex As Exception
            ' Errors are shown in a message box, and nodes already added stay. Finally disposes
            ' the views, the tables and the last adapter and command.
            MsgBox(ex.Message, , "Load Treeview in Rx Search")
            '
        Finally
            If IsNothing(oV1) = False Then oV1.Dispose()
            If IsNothing(OledbDataTable1) = False Then OledbDataTable1.Dispose()
            If IsNothing(oVsc1) = False Then oVsc1.Dispose()
            If IsNothing(oledbdatatable2) = False Then oledbdatatable2.Dispose()
            If IsNothing(oVsc2) = False Then oVsc2.Dispose()
            If IsNothing(oledbdatatable3) = False Then oledbdatatable3.Dispose()
            If IsNothing(OledbDataAdapter1) = False Then OledbDataAdapter1.Dispose()
            If IsNothing(OledbCommand1) = False Then OledbCommand1.Dispose()
        End Try
        '
    End Sub

    ''' <summary>
    ''' The preset buttons set the slider to -1, -50, -30 and -10, that is limits of 1, All, 30 and
    ''' 10 remedies. ValueChanged then updates the tooltip.
    ''' </summary>
    Private Sub Ss1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ss1.Click
        SldFilter.Value = -1
    End Sub

    Private Sub SsRibAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SsRibAll.Click
        SldFilter.Value = -50
    End Sub

    Private Sub SsRibMed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SsRibMed.Click
        SldFilter.Value = -30
    End Sub

    Private Sub SsSmall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SsSmall.Click
        SldFilter.Value = -10
    End Sub

    ''' <summary>
    ''' The tooltip shows the limit as a positive number, so -10 appears as 10.
    ''' </summary>
    Private Sub SldFilter_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SldFilter.ValueChanged
        If SldFilter.Value = -50 Then
            ToolTip1.SetToolTip(sender, "All")
        Else
            ToolTip1.SetToolTip(sender, CStr(-CDbl(sender.Value.ToString)))
        End If
    End Sub

    ''' <summary>
    ''' Each DragEnter handler allows a drop from only one source tree, read from LblDrag.Parent;
    ''' otherwise Effect stays None and no DragDrop is raised. The pairs are TreRem to TreSelect,
    ''' TreRemedy to TreRemSel, TreChSel to TreChapter, TreChapter to TreChSel, TreSelect to TreRem,
    ''' and TreRemSel to TreRemedy.
    ''' </summary>
    Private Sub TreSelect_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreSelect.DragEnter
        If LblDrag.Parent Is TreRem Then e.Effect = DragDropEffects.All
    End Sub

    Private Sub TreRemSel_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreRemSel.DragEnter
        If LblDrag.Parent Is TreRemedy Then e.Effect = DragDropEffects.All
    End Sub

    ''' <summary>
    ''' Handles drops on both TreRemSel and TreSelect. A remedy from TreRemedy is added unless its
    ''' text is already present, and = ignores case under Option Compare Text. A group dragged from
    ''' TreRem runs TreRem_DblClick, which adds the group and its remedies.
    ''' </summary>
    Private Sub TreRemSel_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreRemSel.DragDrop, TreSelect.DragDrop
        If LblDrag.Parent Is TreRemedy Then
            Dim bb As Boolean
            For Each n As TreeNode In TreRemSel.Nodes
                If n.Text = LblDrag.Text Then
                    bb = True
                    Exit For
                End If
            Next
            If bb = False Then
                Dim z1 As TreeNode = TreRemSel.Nodes.Add(LblDrag.Text)
                z1.Tag = LblDrag.Tag
            End If
            LblDrag.DoDragDrop(Nothing, DragDropEffects.None)
        ElseIf LblDrag.Parent Is TreSelect Then
            TreSelect_DoubleClick(TreSelect, New System.EventArgs)
        ElseIf LblDrag.Parent Is TreRem Then
            TreRem_DblClick(TreRem, New System.EventArgs)
        Else
            LblDrag.DoDragDrop(Nothing, DragDropEffects.None)
        End If

    End Sub

    Private Sub TreChapter_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreChapter.DragEnter
        If LblDrag.Parent Is TreChSel Then e.Effect = DragDropEffects.All
    End Sub

    Private Sub TreChSel_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreChSel.DragEnter
        If LblDrag.Parent Is TreChapter Then e.Effect = DragDropEffects.All
    End Sub

    Private Sub TreRem_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreRem.DragEnter
        If LblDrag.Parent Is TreSelect Then e.Effect = DragDropEffects.All
    End Sub

    ''' <summary>
    ''' nRxCompCount is the minimum record count for Opt2 in AnalyseData and also appears in the
    ''' caption built by SearchRemedy. Each change is written to the settings file at once.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        nRxCompCount = Convert.ToInt32(NumericUpDown1.Value)
        WriteSettingsFile("Settings", "RxCompare Remedy Count", nRxCompCount.ToString)
    End Sub

    ''' <summary>
    ''' Starts a drag of a family or classification node with LblDrag.Parent set to TreRem. Only
    ''' TreSelect accepts this drop.
    ''' </summary>
    Private Sub TreRem_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreRem.MouseMove
        Dim fX As Single = e.X
        Dim fY As Single = e.Y
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim n As TreeNode = TreRem.GetNodeAt(e.X, e.Y)
            If IsNothing(n) Then Exit Sub
            TreRem.SelectedNode = n
            LblDrag.SetBounds(CInt(TreRem.Left + fX), CInt(TreRem.Top + fY), 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
            LblDrag.Text = TreRem.SelectedNode.Text
            LblDrag.Tag = TreRem.SelectedNode.Tag
            LblDrag.Parent = TreRem
            TreRem.DoDragDrop(LblDrag, DragDropEffects.All)
        End If
    End Sub
End Class
