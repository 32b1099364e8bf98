' Find-results dialog that turns a picked result into a selection in fDRAVIRIO.TreeView1: a
' chapter hit in LstFind is matched by its ChapterCode, a book in LstFindBk by its BookName, both
' through TVFindvalue, and the form closes once a node is found. When bChapter is set, Load
' restores the window position and size from settings and Closing saves them; otherwise the form
' is centred. Tab changes switch LstFind's view and save it only after Load has cleared Loading.
' The Enter key, Escape key and Button1 reuse these same handlers.
Option Strict Off
Option Explicit On
Public Class FrmBCFind
    ''' <summary>
    ''' Chooses between saved geometry and a centred start; read in Load and Closing.
    ''' </summary>
    Friend bChapter As Boolean
    Friend cLstFind As New Collection
    ''' <summary>
    ''' True only while Load runs, so the view setting is not rewritten during initialisation.
    ''' </summary>
    Dim Loading As Boolean = True
    Private Sub LstFind_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstFind.DoubleClick, LstFind.Click
        If LstFind.SelectedItems.Count > 0 Then
            Dim LstLine As ListViewItem
            Dim RepInfo As RepData
            LstLine = LstFind.SelectedItems(0)
            ' Each LstFind item's Tag is expected to hold a RepData.
            RepInfo = LstLine.Tag
            Dim aNode As TreeNode = TVFindvalue(fDRAVIRIO.TreeView1, RepInfo.ChapterCode, "ChapterCode")
            If Not IsNothing(aNode) Then
                fDRAVIRIO.TreeView1.SelectedNode = aNode
                ' The main form's AfterSelect is called directly with TreeViewAction.Expand, so
                ' its handler sees an expand action for the new node.
                fDRAVIRIO.TreeView1_AfterSelect(fDRAVIRIO.TreeView1, New TreeViewEventArgs(fDRAVIRIO.TreeView1.SelectedNode, TreeViewAction.Expand))
                ' If no node matches, the dialog stays open.
                Me.Close()
            End If
        End If
    End Sub
    Private Sub LstFindBk_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstFindBk.DoubleClick
        If LstFindBk.SelectedItems.Count = 0 Then Exit Sub
        Dim aNode As TreeNode = TVFindvalue(fDRAVIRIO.TreeView1, LstFindBk.SelectedItems(0).Text, "BookName")
        If Not IsNothing(aNode) Then
            ' A book with child nodes selects its first child rather than the book node itself.
            If aNode.GetNodeCount(False) > 0 Then fDRAVIRIO.TreeView1.SelectedNode = aNode.Nodes(0) Else fDRAVIRIO.TreeView1.SelectedNode = aNode
            Me.Close()
        End If
    End Sub
    Private Sub LstFindBk_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LstFindBk.KeyDown, LstFind.KeyDown
        Select Case e.KeyCode
            Case Keys.Return
                If LstFind.Visible Then
                    If LstFind.SelectedItems.Count > 0 Then
                        LstFind_DoubleClick(LstFind, New System.EventArgs)
                    Else
                        ' Enter with nothing selected leaves the Select early, skipping the Close
                        ' below, so the dialog stays open.
                        Exit Select
                    End If
                ElseIf LstFindBk.Visible Then
                    LstFindBk_DoubleClick(LstFindBk, New System.EventArgs)
                End If
                Me.Close()
            Case Keys.Escape : Me.Close()
            Case Else

        End Select
    End Sub
    Private Sub FrmBCFind_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If bChapter Then
            WriteSettingsFile("Settings", "BCFind", Location.X & ":" & Location.Y)
            WriteSettingsFile("Settings", "BCFindHW", Size.Width & ":" & Size.Height)
        End If
    End Sub
    Private Sub FrmBCFind_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetLocalText(Me)
        Dim sAns As String
        If bChapter Then
            sAns = Space(255)
            ' The default X is (desktop width − 200) / 2; for a width of 1024 this gives
            ' "412:100".
            Dim sDefault As String = CStr((DeskTopRct.Width - 200) / 2) & ":" & 100
            sAns = GetStringValue("Settings", "BCFind", sDefault)
            If sAns.Length > 0 Then
                ' At least two colon-separated parts are required; the strings are converted to
                ' integers implicitly because Option Strict is Off.
                If sAns.Split(":").GetUpperBound(0) > 0 Then Location = New Point(sAns.Split(":")(0), sAns.Split(":")(1))
            End If
            ' The default height is never below 220; a form 180 high defaults to "Width:220".
            If Height > 220 Then
                sDefault = CStr(Width) & ":" & CStr(Height)
            Else
                sDefault = CStr(Width) & ":" & CStr(220)
            End If
            sAns = GetStringValue("Settings", "BCFindHW", sDefault)
            If sAns.Length > 0 Then
                If sAns.Split(":").GetUpperBound(0) > 0 Then Size = New Size(sAns.Split(":")(0), sAns.Split(":")(1))
            End If
        Else
            StartPosition = FormStartPosition.CenterScreen
        End If
        ' Only X and Y are applied, so the buttons keep their size and sit at the status bar's top
        ' edge.
        Button1.SetBounds(0, StatusBar1.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        Button2.SetBounds(75, StatusBar1.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        ChkListViewImage.Checked = bListViewImage
        Loading = False
    End Sub

    Private Sub TabControl1_SelIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Select Case TabControl1.SelectedIndex
            Case 0 : LstFind.View = View.LargeIcon
            Case 1 : LstFind.View = View.SmallIcon
            Case 2 : LstFind.View = View.Details
            Case 3 : LstFind.View = View.List
        End Select
        If Not Loading Then
            nListviewState = TabControl1.SelectedIndex
            WriteSettingsFile("Settings", "Chapter Icon Size", CStr(nListviewState))
        End If
    End Sub
    Friend Function LoadBCFResource() As Image
        Try
            Dim resImage As IO.Stream = Me.GetType().Assembly.GetManifestResourceStream("GalroVex.16millbody.bmp")
            ' The array has Length + 1 elements; after Read advances the stream, Position is reset
            ' so Image.FromStream decodes from the start.
            Dim imageBytes(resImage.Length) As Byte
            resImage.Read(imageBytes, 0, resImage.Length)
            resImage.Position = 0
            Return Image.FromStream(resImage)
        Catch
            ' Any failure, such as a missing resource, yields Nothing instead of an exception.
            Return Nothing
        End Try
    End Function
    Private Sub ChkLVImage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkListViewImage.CheckedChanged
        ' sender.checked is resolved late-bound.
        bListViewImage = sender.checked
        WriteSettingsFile("Settings", "Remember Chapter Icon Size", bListViewImage.ToString)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Button1 acts the same as double-clicking the selected book.
        LstFindBk_DoubleClick(LstFindBk, New System.EventArgs)
    End Sub

    Private Sub FrmBCFind_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Button1.SetBounds(0, StatusBar1.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        Button2.SetBounds(75, StatusBar1.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
    End Sub
End Class
