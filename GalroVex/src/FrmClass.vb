' Lets the user pick entries from a classification tree of checkboxes built from the database,
' then stores the keys and texts of the checked nodes in row clipindex of the shared asClass
' array. On load the form finds its parent report form with cRepertForm, using clipindex. It then
' builds the tree with FillNodes and re-checks each node whose Tag equals a key already stored for
' that row. All four buttons share one handler that branches on the sender's Tag: filter saves the
' checked nodes and closes, cancel resets the parent's Combo3 and closes, and the other two clear
' or set every check. clipindex must be set before the form loads, because both the parent lookup
' and the storage use it.
Option Compare Text
Option Strict Off
Option Explicit On
Friend Class FrmClass
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Row of asClass that this dialog reads and writes, and the suffix of the "R" key used to find
	''' the parent report form.
	''' </summary>
	Public clipindex As Short
	
	
	''' <summary>
	''' Parent report form found at load; only Cancel touches it.
	''' </summary>
	Dim fPrevRepert As FrmRepert
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click, Command1.Click, Command0.Click, Command2.Click
        ' The clicked button's Tag, converted to a number, picks the action, so each of the four
        ' buttons must carry a Tag of 0 to 3.
        Dim Index As Short = eventSender.tag
        Dim i As Short
        Dim J As Short, K As Short, l As Short
        Dim nC As Short

        ' Starting at -1 makes the first checked node land in column 0.
        nC = -1

        Select Case Index
            Case 0 '==== Filter =================================================
                ' Without Preserve this empties the whole array, keeping the first dimension's
                ' size and one column. If nothing is checked, column 0 keeps an empty key, which
                ' the load code skips.
                ReDim asClass(UBound(asClass, 1), 0)
                ' The walk goes four levels deep (root, classes, sub class 1, sub class 2),
                ' matching the depth FillNodes builds. Parents come before children, so a checked
                ' root, one checked class and one checked child of it fill columns 0, 1 and 2.
                For i = 0 To Treeview1.GetNodeCount(0) - 1
                    If Treeview1.Nodes.Item(CInt(i)).Checked Then
                        nC = nC + 1
                        ' Preserve can only resize the last dimension, so the column count grows
                        ' by one per checked node; after three checked nodes its upper bound is 2.
                        If nC > asClass.GetUpperBound(1) Then ReDim Preserve asClass(asClass.GetUpperBound(0), nC)
                        ' The Tag holds "Root", "Key n", "SC1Key n" or "SC2Key n", so the stored
                        ' key also records which level was chosen.
                        asClass(clipindex, nC).key = Treeview1.Nodes.Item(CInt(i)).Tag
                        asClass(clipindex, nC).text = Treeview1.Nodes.Item(CInt(i)).Text
                    End If
                    For J = 0 To Treeview1.Nodes.Item(CInt(i)).GetNodeCount(0) - 1
                        If Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Checked Then
                            nC = nC + 1
                            If nC > asClass.GetUpperBound(1) Then ReDim Preserve asClass(asClass.GetUpperBound(0), nC)
                            asClass(clipindex, nC).key = Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Tag
                            asClass(clipindex, nC).text = Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Text
                        End If
                        For K = 0 To Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).GetNodeCount(0) - 1
                            If Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Checked Then
                                nC = nC + 1
                                If nC > asClass.GetUpperBound(1) Then ReDim Preserve asClass(asClass.GetUpperBound(0), nC)
                                asClass(clipindex, nC).key = Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Tag
                                asClass(clipindex, nC).text = Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Text
                            End If
                            For l = 0 To Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).GetNodeCount(0) - 1
                                If Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Nodes.Item(l).Checked Then
                                    nC = nC + 1
                                    If nC > asClass.GetUpperBound(1) Then ReDim Preserve asClass(asClass.GetUpperBound(0), nC)
                                    asClass(clipindex, nC).key = Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Nodes.Item(l).Tag
                                    asClass(clipindex, nC).text = Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Nodes.Item(l).Text
                                End If
                            Next l
                        Next K
                    Next J
                Next i
                Close()
            Case 1 '==== Cancel =================================================
                ' Cancel leaves asClass as it was and sets the parent's Combo3 back to its first
                ' entry.
                fPrevRepert.Combo3.SelectedIndex = 0

                Close()
            Case 2 '==== Clear All ==============================================
                For i = 0 To Treeview1.GetNodeCount(0) - 1
                    ' Clearing and selecting only change the checkboxes and leave the dialog open;
                    ' nothing is stored until Filter is pressed.
                    If Treeview1.Nodes.Item(CInt(i)).Checked Then Treeview1.Nodes.Item(CInt(i)).Checked = False
                    For J = 0 To Treeview1.Nodes.Item(CInt(i)).GetNodeCount(0) - 1
                        If Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Checked Then Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Checked = False
                        For K = 0 To Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).GetNodeCount(0) - 1
                            If Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Checked Then Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Checked = False
                            For l = 0 To Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).GetNodeCount(0) - 1
                                If Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Nodes.Item(l).Checked Then Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Nodes.Item(l).Checked = False
                            Next l
                        Next K
                    Next J
                Next i
            Case 3 '==== Select all =============================================
                For i = 0 To Treeview1.GetNodeCount(0) - 1
                    If Treeview1.Nodes.Item(CInt(i)).Checked = False Then Treeview1.Nodes.Item(CInt(i)).Checked = True
                    For J = 0 To Treeview1.Nodes.Item(CInt(i)).GetNodeCount(0) - 1
                        If Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Checked = False Then Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Checked = True
                        For K = 0 To Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).GetNodeCount(0) - 1
                            If Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Checked = False Then Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Checked = True
                            For l = 0 To Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).GetNodeCount(0) - 1
                                If Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Nodes.Item(l).Checked = False Then Treeview1.Nodes.Item(CInt(i)).Nodes.Item(J).Nodes.Item(K).Nodes.Item(l).Checked = True
                            Next l
                        Next K
                    Next J
                Next i
        End Select
    End Sub

    Private Sub FrmClass_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim tmp As Double
        ' 112 is the key code of F1.
        If KeyCode = 112 Then 'F1 for help 
            ' The help file path is wrapped in double quotes so a path with spaces reaches hh.exe
            ' as one argument; Shell returns the started process's id.
            tmp = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
            KeyCode = 0
        End If
    End Sub

    Private Sub FrmClass_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim ii As Integer
        Dim I As Integer
        Dim J As Integer, K As Integer, l As Integer

        Try
            Call SetLocalText(Me)

            I = I + 1

            fPrevRepert = cRepertForm("R" & clipindex)

            I = I + 1

            Try
                ' The scroll bar holds the font size times four, so 9.75 pt becomes 39. The inner
                ' Try keeps a value outside the scroll bar's range from stopping the load.
                VsbFnt.Value = Treeview1.Font.SizeInPoints * 4
            Catch
            End Try

            I = I + 1
            Call FillNodes()
            I = I + 1
            ' Nodes(0) is the root that FillNodes adds first; expanding it shows the class level.
            Treeview1.Nodes(0).Expand()
        Catch ex As Exception
            MsgBox(ex.Message & " at point " & I, MsgBoxStyle.OkOnly, "FrmClass")
        End Try

        ' This block runs even when the first one failed, and its errors are dropped without a
        ' message, so the dialog still opens.
        Try
            ' Each non-empty stored key of this row is compared with every node Tag at all four
            ' levels, so one key can check more than one node if Tags repeat.
            For ii = 0 To asClass.GetUpperBound(1)
                If Len(asClass(clipindex, ii).key) > 0 Then
                    For I = 0 To Treeview1.GetNodeCount(0) - 1
                        If asClass(clipindex, ii).key = Treeview1.Nodes.Item(CInt(I)).Tag Then
                            Treeview1.Nodes.Item(CInt(I)).Checked = True
                        End If
                        For J = 0 To Treeview1.Nodes.Item(CInt(I)).GetNodeCount(0) - 1
                            If asClass(clipindex, ii).key = Treeview1.Nodes.Item(CInt(I)).Nodes.Item(J).Tag Then
                                Treeview1.Nodes.Item(CInt(I)).Nodes.Item(J).Checked = True
                            End If
                            For K = 0 To Treeview1.Nodes.Item(CInt(I)).Nodes.Item(J).GetNodeCount(0) - 1
                                If asClass(clipindex, ii).key = Treeview1.Nodes.Item(CInt(I)).Nodes.Item(J).Nodes.Item(K).Tag Then
                                    Treeview1.Nodes.Item(CInt(I)).Nodes.Item(J).Nodes.Item(K).Checked = True
                                    ' Expanding the parent of a matched node makes the restored
                                    ' check visible; matches at the class level rely on the root
                                    ' already being expanded.
                                    Treeview1.Nodes.Item(CInt(I)).Nodes.Item(J).Expand()
                                End If
                                For l = 0 To Treeview1.Nodes.Item(CInt(I)).Nodes.Item(J).Nodes.Item(K).GetNodeCount(0) - 1
                                    If asClass(clipindex, ii).key = Treeview1.Nodes.Item(CInt(I)).Nodes.Item(J).Nodes.Item(K).Nodes.Item(l).Tag Then
                                        Treeview1.Nodes.Item(CInt(I)).Nodes.Item(J).Nodes.Item(K).Nodes.Item(l).Checked = True
                                        Treeview1.Nodes.Item(CInt(I)).Nodes.Item(J).Nodes.Item(K).Expand()
                                    End If
                                Next l
                            Next K
                        Next J
                    Next I
                End If
            Next ii
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Fills the tree from three tables in a fixed order: Classifications, then Sub Class 1, then
    ''' Sub Class 2. Each pass hangs its rows under nodes from the previous pass, found by Tag with
    ''' TVFindvalue, so the order cannot change.
    ''' </summary>
    Public Sub FillNodes()
        Dim ii As Integer
        Dim theTable As DataTable = Nothing
        Dim theView As DataView = Nothing
        Try
            OledbCommand1 = New OleDb.OleDbCommand("SELECT * From Classifications;", OledbConnection1)
            theTable = New DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(theTable)
            theView = New DataView(theTable)
            ' The sort column name comes from sClassText; rows are added in this order, so sibling
            ' nodes appear sorted.
            theView.Sort = sClassText
            Dim tvn, tvcn As TreeNode
            With Treeview1
                .CollapseAll()
                ' The root text is localized; its Tag "Root" is what Filter stores when the root
                ' is checked.
                tvN = .Nodes.Add(LocGetStr(ELocGuruStringID.Feature19_str))
                tvN.Tag = "Root"

                If theView.Count > 0 Then
                    For ii = 0 To theView.Count - 1
                        ' Null, "NOT ASSIGNED" and "NONE" texts get no node; ToUpper makes the
                        ' test case-insensitive, and AndAlso stops the string tests from running
                        ' on a null.
                        If Not IsDBNull(theView.Item(ii)("Class Text")) AndAlso _
                            CStr(theView.Item(ii)("Class Text")).ToUpper <> "NOT ASSIGNED" AndAlso _
                            CStr(theView.Item(ii)("Class Text")).ToUpper <> "NONE" Then

                            tvcn = tvN.Nodes.Add(theView.Item(ii)(sClassText))
                            ' A class code of 7 gives the Tag "Key 7", which the sub class 1 pass
                            ' looks for.
                            tvcn.Tag = "Key " & theView.Item(ii)("Class Code")

                        End If
                    Next
                End If

                ' The objects from this pass are disposed before the same variables are reused for
                ' the next table.
                If Not IsNothing(theView) Then theView.Dispose()
                If Not IsNothing(theTable) Then theTable.Dispose()
                If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
                If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

                OledbCommand1 = New OleDb.OleDbCommand("SELECT * From [Sub Class 1];", OledbConnection1)
                theTable = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(theTable)
                theView = New DataView(theTable)
                theView.Sort = sSubClass1Name
                If theView.Count > 0 Then
                    For ii = 0 To theView.Count - 1
                        If Not IsDBNull(theView(ii).Item(sSubClass1Name)) Then
                            ' A row whose Class Ref is 7 is attached under the node tagged "Key
                            ' 7". Rows whose class was filtered out or is missing get no node.
                            tvN = TVFindvalue(Treeview1, "Key " & CStr(theView(ii)("Class Ref")), "Key")
                            If Not IsNothing(tvN) Then
                                If CStr(theView.Item(ii)("Sub Class 1 Name")).ToUpper <> "NOT ASSIGNED" And _
                                   CStr(theView.Item(ii)("Sub Class 1 Name")).ToUpper <> "NONE" Then

                                    tvcn = tvN.Nodes.Add(theView.Item(ii)(sSubClass1Name))
                                    ' The "SC1Key " prefix keeps these Tags apart from class Tags
                                    ' with the same number.
                                    tvcn.Tag = "SC1Key " & theView.Item(ii)("Sub Class 1 Ref")

                                End If
                            End If
                        End If
                    Next
                End If
                If Not IsNothing(theView) Then theView.Dispose()
                If Not IsNothing(theTable) Then theTable.Dispose()
                If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
                If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

                OledbCommand1 = New OleDb.OleDbCommand("SELECT * From [Sub Class 2];", OledbConnection1)
                theTable = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(theTable)
                theView = New DataView(theTable)
                theView.Sort = sSubClass2Name
                If theView.Count > 0 Then
                    For ii = 0 To theView.Count - 1
                        If Not IsDBNull(theView(ii).Item(sSubClass2Name)) Then
                            ' CInt turns the reference into a whole number, so 3 gives "SC1Key 3",
                            ' matching the Tags made in the previous pass.
                            tvN = TVFindvalue(Treeview1, "SC1Key " & CInt(theView(ii)("Sub-Class 1 Ref")), "Key")
                            If Not IsNothing(tvN) Then
                                If CStr(theView.Item(ii)("Sub-Class 2 Name")).ToUpper <> "NOT ASSIGNED" And _
                                   CStr(theView.Item(ii)("Sub-Class 2 Name")).ToUpper <> "NONE" Then

                                    tvcn = tvN.Nodes.Add(theView.Item(ii)(sSubClass2Name))
                                    ' Sub class 2 nodes are the deepest level that the Filter,
                                    ' Clear, Select and load walks visit.
                                    tvcn.Tag = "SC2Key " & theView.Item(ii)("Sub-Class 2 Ref")
                                End If
                            End If
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
            ' On any error loading stops with a message, and the tree keeps whatever nodes were
            ' already added.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "FrmClass")
            Exit Sub
        Finally
            ' Finally also runs after the Exit Sub in the Catch, so the objects of whichever pass
            ' was last are disposed.
            If Not IsNothing(theView) Then theView.Dispose()
            If Not IsNothing(theTable) Then theTable.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
        End Try
    End Sub

    Private Sub FrmClass_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' Converts the quarter-point scroll value back to points, so 39 becomes 9.75.
        nTreeFont = VsbFnt.Value / 4
    End Sub

    Private Sub VsbFnt_Change(ByVal newScrollValue As Integer)
        ' Shows the value in points, so 42 is displayed as 10.5.
        TxtFont.Text = CStr(newScrollValue / 4)
    End Sub
	
	Private Sub VsbFnt_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VsbFnt.Scroll
		Dim newScrollValue As Integer
		Dim Type As System.Windows.Forms.ScrollEventType = eventArgs.Type
		newScrollValue = eventArgs.NewValue

        ' Only EndScroll updates the text box, so it changes when the user lets go of the scroll
        ' bar, not while dragging.
        Select Case Type
            Case System.Windows.Forms.ScrollEventType.EndScroll
                VsbFnt_Change(newScrollValue)
        End Select
        Exit Sub
    End Sub

End Class
