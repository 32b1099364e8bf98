' Lets the user pick which sub-classes of four kingdoms to include in a filter, with one tree view
' and image button per kingdom. Load reads the [Sub Class 1] table once and fills each tree by
' changing a row filter on a single view, storing each row's ref in the node Tag. Buttons invert a
' tree's checks, a double-click toggles a node and opens FrmSubClass for it, and CloseApp turns
' the checked state into AddtoFilter calls before closing with DialogResult OK. Option Compare
' Text makes the control-name Select Case matches below case-insensitive.
Option Compare Text

Public Class FrmKFilter

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim icount As Integer
        modMain.SetLocalText(Me)
        ' Column 0 is the ref and column 1 is the name column held in sSubClass1Name, so the name
        ' is concatenated as an identifier; ORDER BY on that column gives each tree alphabetical
        ' nodes.
        OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT [Sub Class 1 ref], [" & sSubClass1Name & "],[Class Ref] From [Sub Class 1] ORDER BY [" & sSubClass1Name & "];", OledbConnection1)
        Dim MyDataTable2 As New System.Data.DataTable
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(MyDataTable2)
        Dim MyView As DataView
        MyView = New DataView(MyDataTable2)
        ' The same view is reused with Class Ref 2, 3, 4 and 5 in turn, so one query feeds all
        ' four trees in order.
        MyView.RowFilter = "[Class Ref]=2"

        ' OpenRead throws if the picture is missing, which ends Load before the remaining trees
        ' are filled. (Read through a stream: Mono's Bitmap.FromFile takes no "\" in a path.)
        Me.Button1.Image = System.Drawing.Bitmap.FromStream(IO.File.OpenRead(sAppPath & "Kingdoms\" & "Minerals.jpg"))
        With TreeView1
            For icount = 0 To MyView.Count - 1
                ' Each node shows the name (Item 1) and keeps the ref (Item 0) in its Tag, which
                ' the double-click handler passes on as nSCRef.
                With .Nodes.Add(MyView(icount).Item(1))
                    .Checked = False
                    .Tag = MyView(icount).Item(0)
                End With
            Next icount
            ' Scales an 18-pixel row by nDPIy; a factor of 1.5 gives rows 27 pixels high.
            .ItemHeight = 18 * nDPIy
        End With

        MyView.RowFilter = "[Class Ref]=3"

        Me.Button2.Image = System.Drawing.Bitmap.FromStream(IO.File.OpenRead(sAppPath & "Kingdoms\" & "Plants.jpg"))

        With Me.Treeview2
            For icount = 0 To MyView.Count - 1
                With .Nodes.Add(MyView(icount).Item(1))
                    .Checked = False
                    .Tag = MyView(icount).Item(0)
                End With
            Next icount
            .ItemHeight = 18 * nDPIy
        End With

        MyView.RowFilter = "[Class Ref]=4"

        Me.Button3.Image = System.Drawing.Bitmap.FromStream(IO.File.OpenRead(sAppPath & "Kingdoms\" & "Animals.jpg"))
        With Treeview3
            For icount = 0 To MyView.Count - 1
                With .Nodes.Add(MyView(icount).Item(1))
                    .Checked = False
                    .Tag = MyView(icount).Item(0)
                End With
            Next icount

            .ItemHeight = 18 * nDPIy
        End With

        MyView.RowFilter = "[Class Ref]=5"
        Me.Button4.Image = System.Drawing.Bitmap.FromStream(IO.File.OpenRead(sAppPath & "Kingdoms\" & "Other.jpg"))
        With Treeview4
            For icount = 0 To MyView.Count - 1
                With .Nodes.Add(MyView(icount).Item(1))
                    .Checked = False
                    .Tag = MyView(icount).Item(0)
                End With
            Next icount
            .ItemHeight = 18 * nDPIy
        End With
    End Sub

    ''' <summary>
    ''' Releases the four bitmaps loaded in Load and clears the references so the buttons no longer
    ''' point at disposed images.
    ''' </summary>
    Private Sub FrmKFilter_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If Button1.Image IsNot Nothing Then Button1.Image.Dispose() : Button1.Image = Nothing
        If Button2.Image IsNot Nothing Then Button2.Image.Dispose() : Button2.Image = Nothing
        If Button3.Image IsNot Nothing Then Button3.Image.Dispose() : Button3.Image = Nothing
        If Button4.Image IsNot Nothing Then Button4.Image.Dispose() : Button4.Image = Nothing
    End Sub

    ''' <summary>
    ''' Shared by all four buttons; the sender's name picks the tree, with TreeView1 as the fallback
    ''' for any other name.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click
        Dim icount As Integer
        Dim oTV As TreeView
        Select Case CType(sender, Control).Name()
            Case "Button1"
                oTV = TreeView1
            Case "Button2"
                oTV = Treeview2
            Case "Button3"
                oTV = Treeview3
            Case "Button4"
                oTV = Treeview4
            Case Else
                oTV = TreeView1
        End Select

        ' GetNodeCount(0) counts only top-level nodes, and each is inverted rather than set, so
        ' checked/unchecked/checked becomes unchecked/checked/unchecked.
        For icount = 0 To oTV.GetNodeCount(0) - 1
            oTV.Nodes.Item(icount).Checked = Not (oTV.Nodes.Item(icount).Checked)
        Next icount

    End Sub

    ''' <summary>
    ''' The sender is late-bound here, so SelectedNode is resolved at run time on whichever tree
    ''' raised the double-click.
    ''' </summary>
    Private Sub AxTList_ItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Treeview2.DoubleClick, Treeview3.DoubleClick, Treeview4.DoubleClick, TreeView1.DoubleClick

        Dim handle As New FrmSubClass

        ' The dialog was created before the check, so it is disposed when nothing is selected.
        If IsNothing(sender.selectedNode) Then handle.Dispose() : Exit Sub
        ' A double-click also flips the node's check, so opening the dialog changes the filter
        ' choice too.
        sender.selectedNode.Checked = Not (sender.selectedNode.Checked)
        handle.nSCRef = sender.selectedNode.Tag
        handle.sSCName = sender.selectedNode.Text

        ' When another language is active the node text comes from the translated column, so the
        ' row is looked up by that text and the "Sub Class 1 Name" value is passed to the dialog
        ' instead; with no match the translated text is kept.
        If nLangNum <> 1 Then 'translated names
            OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * From [Sub Class 1] ;", OledbConnection1)
            Dim MyDataTable2 As New System.Data.DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(MyDataTable2)
            Dim MyView As New DataView(MyDataTable2)
            ' Single quotes are doubled so a name such as Lion's mane becomes 'Lion''s mane' and
            ' does not break the filter expression.
            MyView.RowFilter = "[" & sSubClass1Name & "]='" & Replace(handle.sSCName, "'", "''") & "'"
            If MyView.Count > 0 Then handle.sSCName = MyView(0)("Sub Class 1 Name")

        End If


        handle.ShowDialog()
        ' If the dialog set bClose, this form commits its filter and closes as well; the dialog is
        ' disposed first either way.
        If handle.bClose Then
            handle.Dispose()
            CloseApp()
        Else
            handle.Dispose()
        End If

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked, LinkLabel2.LinkClicked, LinkLabel3.LinkClicked, LinkLabel4.LinkClicked

        Dim sText As String = ""
        ' Each link maps to a kingdom base name that, with sKingExt, names a file in the Kingdoms
        ' folder.
        Select Case CType(sender, LinkLabel).Name()
            Case "LinkLabel1"
                sText = "Minerals"
            Case "LinkLabel2"
                sText = "Plants"
            Case "LinkLabel3"
                sText = "Animals"
            Case "LinkLabel4"
                sText = "Other"
        End Select

        ' The file is opened with its associated program only when it exists; otherwise the click
        ' does nothing.
        If System.IO.File.Exists(sAppPath & "Kingdoms\" & sText & "." & sKingExt) Then
            System.Diagnostics.Process.Start(sAppPath & "Kingdoms\" & sText & "." & sKingExt)
        End If

    End Sub

    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        CloseApp()
    End Sub

    ''' <summary>
    ''' For each tree, counts checked top-level nodes. If all are checked, e.g. 5 of 5, the whole
    ''' class is added through the button's Tag with a key column; if 3 of 5 are checked, the tree
    ''' itself is passed. An empty tree counts 0 of 0 and takes the whole-class branch.
    ''' </summary>
    Public Sub CloseApp()
        Dim icount, bool As Integer
        For icount = 0 To TreeView1.GetNodeCount(0) - 1
            If TreeView1.Nodes.Item(icount).Checked = True Then bool = bool + 1
        Next icount
        If bool = TreeView1.GetNodeCount(0) Then
            'All checked
            AddtoFilter(Button1.Tag, "Classification", "Key 2")
        Else
            AddtoFilter(TreeView1)
        End If

        ' The counter is reset for each tree so counts from the previous tree do not carry over.
        bool = 0
        For icount = 0 To Treeview2.GetNodeCount(0) - 1
            If Treeview2.Nodes.Item(icount).Checked = True Then bool = bool + 1
        Next icount
        If bool = Treeview2.GetNodeCount(0) Then
            'All checked
            AddtoFilter(Button2.Tag, "Classification", "Key 3")
        Else
            AddtoFilter(Treeview2)
        End If

        bool = 0
        For icount = 0 To Treeview3.GetNodeCount(0) - 1
            If Treeview3.Nodes.Item(icount).Checked = True Then bool = bool + 1
        Next icount
        If bool = Treeview3.GetNodeCount(0) Then
            'All checked
            AddtoFilter(Button3.Tag, "Classification", "Key 4")
        Else
            AddtoFilter(Treeview3)
        End If

        bool = 0
        For icount = 0 To Treeview4.GetNodeCount(0) - 1
            If Treeview4.Nodes.Item(icount).Checked = True Then bool = bool + 1
        Next icount
        If bool = Treeview4.GetNodeCount(0) Then
            'All checked
            AddtoFilter(Button4.Tag, "Classification", "Key 5")
        Else
            AddtoFilter(Treeview4)
        End If
        ' Only this path sets OK and calls AddtoFilter; Button5 closes without either.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unchecks every top-level node in all four trees but leaves the form open.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim icount As Integer
        For icount = 0 To TreeView1.GetNodeCount(0) - 1
            TreeView1.Nodes.Item(icount).Checked = False
        Next icount

        For icount = 0 To Treeview2.GetNodeCount(0) - 1
            Treeview2.Nodes.Item(icount).Checked = False
        Next icount

        For icount = 0 To Treeview3.GetNodeCount(0) - 1
            Treeview3.Nodes.Item(icount).Checked = False
        Next icount

        For icount = 0 To Treeview4.GetNodeCount(0) - 1
            Treeview4.Nodes.Item(icount).Checked = False
        Next icount

    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Close()
    End Sub
End Class
