Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' The main window (fDRAVIRIO) behind the licence screen, on the sample data: it opens with the
''' first book's chapters and the first chapter's rubrics, its tabs follow the view numbers of the
''' code (nTabCtlIndex), a missing chapter file shows an empty chapter, and each entry of its menu
''' and toolbar opens the screen that nothing else in the program opens.
''' </summary>
Public Class MainWindowTests

    ' The program is brought up once for these tests; what the window showed first is kept.
    Private Shared mdi As MDIForm
    Private Shared ReadOnly startDialogs As New List(Of String)
    Private Shared sFirstTree As String, nFirstChapter As Integer, nFirstRubrics As Integer, nFirstLinks As Integer, sFirstStatus As String

    Private Shared Sub Program()
        If mdi IsNot Nothing AndAlso Not mdi.IsDisposed AndAlso fDRAVIRIO IsNot Nothing AndAlso fDRAVIRIO.MdiParent Is mdi Then Exit Sub
        startDialogs.AddRange(DialogAnswers.During(Sub() mdi = TestApp.LoadProgram()))
        Application.DoEvents()
        sFirstTree = String.Join(";", fDRAVIRIO.TreeView1.Nodes.Cast(Of TreeNode).Select(Function(b) b.Text & ":" & String.Join(",", b.Nodes.Cast(Of TreeNode).Select(Function(c) c.Text))))
        nFirstChapter = nLoadedChapter
        nFirstRubrics = If(recSymptom Is Nothing, 0, recSymptom.Length)
        sFirstStatus = fDRAVIRIO.SRepLabel.Text
        fDRAVIRIO.PicDisplay.Refresh()
        nFirstLinks = arrRLink.Count
    End Sub

    ''' <summary>
    ''' Runs the action and tells whether a form of type t came up, modal or not, and closes it
    ''' again (a modal one from a timer, as its ShowDialog returns only then). Message boxes shown
    ''' meanwhile are closed too and go to dialogs.
    ''' </summary>
    Private Shared Function Opens(ByVal t As Type, ByVal action As Action, ByVal dialogs As List(Of String)) As Boolean
        Dim seen As Boolean = False
        Dim closeIt = Sub()
                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                              If f.GetType().FullName.Contains("MessageBox") Then
                                  dialogs.Add(f.Text & ": " & String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                                  f.Close()
                              ElseIf t.IsInstanceOfType(f) Then
                                  seen = True
                                  If f.Modal Then f.DialogResult = DialogResult.Cancel
                                  f.Close()
                              End If
                          Next
                      End Sub
        Using tm As New Timer With {.Interval = 200}
            AddHandler tm.Tick, Sub(s, e) closeIt()
            tm.Start()
            action()
            Application.DoEvents()
            tm.Stop()
        End Using
        closeIt()
        Application.DoEvents()
        Return seen
    End Function

    <Fact>
    Public Sub MainWindow_OpensBehindTheLicence_WithTheFirstBooksChapters()
        Program()
        Assert.Empty(startDialogs)
        Assert.NotNull(fDRAVIRIO)
        Assert.True(fDRAVIRIO.Visible)
        Assert.Same(mdi, fDRAVIRIO.MdiParent)
        Assert.Empty(Application.OpenForms.OfType(Of FrmTrial)())
        ' The licensed repertories in the user's order, each with its chapters; the first chapter
        ' loaded, and its rubrics drawn with their remedies (one link per remedy).
        Assert.Equal("Combined:Mind,Head,Sleep;Practical:Mind,Extremities;Sherr Qrep:Mind", sFirstTree)
        Assert.Equal(901, nFirstChapter)
        Assert.True(nFirstRubrics = 10, "rubrics: " & nFirstRubrics & ", " & sFirstStatus)
        Assert.True(nFirstLinks >= 20, "remedies drawn: " & nFirstLinks)
        ' The window, with the rubric pane's scroll bar and the right-hand pane, is on the screen.
        Dim r As Rectangle = fDRAVIRIO.RectangleToScreen(fDRAVIRIO.ClientRectangle)
        Assert.True(Screen.PrimaryScreen.Bounds.Contains(r), "main window " & r.ToString)
    End Sub

    ' The Case menu and the Repertorise list name each clipboard as its window and the strip do.
    <Fact>
    Public Sub ClipboardMenus_NameTheClipboardsAsTheirWindowsDo()
        Program()
        fDRAVIRIO.MnuClipboards.MenuItems(3).PerformClick()
        Dim f As FrmClip = Application.OpenForms.OfType(Of FrmClip)().Single(Function(c) c.clipindex = 3)
        Assert.Equal(f.Text, fDRAVIRIO.MnuClipboards.MenuItems(3).Text)
        Assert.Equal(f.Text, fDRAVIRIO.TsddRepertorise.DropDownItems(3).Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub MissingChapterFile_ShowsAnEmptyChapter()
        Program()
        Dim head As TreeNode = fDRAVIRIO.TreeView1.Nodes(0).Nodes(1)
        Dim sFile As String = sAppPath & "Data\SYM00902.bin"
        Dim sHidden As String = sAppPath & "Data\SYM00902.hidden"
        IO.File.Move(sFile, sHidden)
        Try
            fDRAVIRIO.TreeView1.SelectedNode = head
            Assert.Equal(902, nLoadedChapter)
            Assert.False(IO.File.Exists(sFile), "the reader made the missing file")
            Assert.True(recSymptom.All(Function(s) String.IsNullOrEmpty(s.strRubric)))
            fDRAVIRIO.PicDisplay.Refresh()
        Finally
            IO.File.Move(sHidden, sFile)
        End Try
        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(0).Nodes(0)
        Assert.Equal(901, nLoadedChapter)
        Assert.Equal(10, recSymptom.Length)
    End Sub

    <Fact>
    Public Sub Tabs_FollowTheViewNumbers_AndShowTheirBooks()
        Program()
        For n As Integer = 1 To 6
            fDRAVIRIO.TabControl2.SelectedIndex = n - 1
            Application.DoEvents()
            Assert.Equal(n, nTabCtlIndex)
        Next
        ' Materia medica: My Notes first, then the books; a chapter shows its text.
        Dim mm As TreeView = fDRAVIRIO.TreeView2
        Assert.Equal({LocGetStr(ELocGuruStringID.Hardcode80_str), "Sample Materia Medica", "Sample Provings"}, mm.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        mm.Nodes(1).Expand()
        Assert.True(mm.Nodes(1).GetNodeCount(False) > 0)
        mm.SelectedNode = mm.Nodes(1).Nodes(0)
        Assert.Contains(mm.Nodes(1).Nodes(0).Text.Split(" "c)(0), fDRAVIRIO.RtbMM1.Text, StringComparison.OrdinalIgnoreCase)
        ' Remedies: a remedy shows its keynotes and relationships.
        Dim rx As TreeNode = TVFindvalue(fDRAVIRIO.TreeView3, "Ros-m", "abbrev")
        Assert.NotNull(rx)
        fDRAVIRIO.TreeView3.SelectedNode = rx
        Assert.Equal("Ros-m", fDRAVIRIO.sNode)
        Assert.True(fDRAVIRIO.RTBRx1.TextLength > 0)
        Assert.True(fDRAVIRIO.RTBRx2.TextLength > 0)
        fDRAVIRIO.TabControl2.SelectedIndex = 0
        Assert.Equal(1, nTabCtlIndex)
        Assert.True(fDRAVIRIO.PnlRep.Visible)
    End Sub

    <Fact>
    Public Sub DoubleClickedRubric_GoesToTheCurrentClipboard_AndTheCaseIsSaved()
        Program()
        fDRAVIRIO.Newcase(False, True)
        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(0).Nodes(0)
        fDRAVIRIO.CopyRubric(recSymptom, 0)
        Assert.Equal(recSymptom(0).strRubric, ClipSymp(0, 0).strRubric)
        Assert.True(fDRAVIRIO.TsddRepertorise.Enabled)
        fDRAVIRIO.PicClips.Refresh()
        ' The case file in the layout that LoadFile reads: header, bounds, then the rubrics.
        Dim sFile As String = sAppPath & "Cases\test.cdt"
        IO.Directory.CreateDirectory(sAppPath & "Cases")
        fDRAVIRIO.SaveCase(False, sFile, False, False)
        Assert.Equal(sFile, SaveFileName)
        Using br As New BinaryReader(IO.File.OpenRead(sAppPath.TrimEnd("\"c) & "/Cases/test.cdt"), fEnc)
            Assert.Equal("DRAVIRIO CASE FILE V44", br.ReadString())
            br.ReadInt32()
            Assert.Equal(ClipSymp.GetUpperBound(0), br.ReadInt32())
            Assert.Equal(ClipSymp.GetUpperBound(1), br.ReadInt32())
            Assert.Equal(ClipSymp(0, 0).lOrdRef, br.ReadInt64())
            Assert.Equal(ClipSymp(0, 0).strRubric, br.ReadString())
        End Using
        ' The recent cases menu has it (UpdateCaseFile); a new case empties the clipboards.
        Assert.Contains(fDRAVIRIO.MenuItem13.MenuItems.Cast(Of MenuItem), Function(m) sFile.EndsWith(m.Text))
        fDRAVIRIO.Newcase(False, True)
        Assert.True(String.IsNullOrEmpty(ClipSymp(0, 0).strRubric))
        Assert.Equal("", SaveFileName)
    End Sub

    <Fact>
    Public Sub RepertoriseAndMultiAnalysis_OpenTheirScreens()
        Program()
        fDRAVIRIO.Newcase(False, True)
        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(0).Nodes(0)
        fDRAVIRIO.CopyRubric(recSymptom, 0)
        fDRAVIRIO.CopyRubric(recSymptom, 4)
        Dim dialogs As New List(Of String)
        Assert.True(Opens(GetType(FrmRepert), Sub() fDRAVIRIO.MnuRepertorise.PerformClick(), dialogs), String.Join(" | ", dialogs))
        Assert.True(Opens(GetType(FrmRepert), Sub() CType(fDRAVIRIO.TsddRepertorise.DropDownItems(0), ToolStripMenuItem).PerformClick(), dialogs), String.Join(" | ", dialogs))
        Assert.True(Opens(GetType(FrmRepMultiAn), Sub() fDRAVIRIO.MnuMultiAn.PerformClick(), dialogs), String.Join(" | ", dialogs))
        fDRAVIRIO.Newcase(False, True)
    End Sub

    Public Shared ReadOnly Screens As New TheoryData(Of String, String) From {
        {"MnuSearch", "FrmSearch"}, {"MnuQSearch", "FrmQSearch"}, {"MnuFind", "FrmFind"},
        {"MnuStrSrch", "FrmStrSrch"}, {"MnuBCFind", "FrmBCFind"}, {"MnuRemSrch", "FrmRemSrch"},
        {"MnuAuthorSearch", "FrmAuthorSearch"},
        {"MnuCaseManager", "FrmCVMain"}, {"MnuBackup", "FrmBackup"},
        {"MnuUserRubric", "FrmUserRubric"}, {"MnuMyRep", "FrmMyRepertory"}, {"MnuConnections", "FrmConnections"},
        {"MnuInsight", "FrmInsight"}, {"MnuPolarity", "FrmPolarity"}, {"MnuKFilter", "FrmKFilter"},
        {"MnuMultiMedia", "FrmMultiMedia"}, {"MnuOptions", "FrmOptions"}, {"MnuAppearance", "FrmAppearance"},
        {"MnuColourset", "FrmColourset"}, {"MnuRegister", "FrmRegister"}, {"MnuUpdate", "frmDRAVIRIOUpdate"},
        {"MnuClipboards.0", "FrmClip"}}

    ''' <summary>Each menu entry opens its screen (the toolbar buttons share the menu's handlers).</summary>
    <Theory, MemberData(NameOf(Screens))>
    Public Sub MenuEntry_OpensItsScreen(ByVal sMenu As String, ByVal sForm As String)
        Program()
        Dim p() As String = sMenu.Split("."c)
        Dim m As MenuItem = CType(GetType(FrmDRAVIRIOMain).GetProperty(p(0), BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(fDRAVIRIO), MenuItem)
        If p.Length > 1 Then m = m.MenuItems(CInt(p(1)))
        Dim t As Type = GetType(MDIForm).Assembly.GetType("GalroVex." & sForm, True)
        Dim dialogs As New List(Of String)
        Assert.True(Opens(t, Sub() m.PerformClick(), dialogs), sMenu & " did not open " & sForm & ": " & String.Join(" | ", dialogs))
    End Sub

    Public Shared ReadOnly Buttons As New TheoryData(Of String, String) From {
        {"TsbSearch", "FrmSearch"}, {"TsbQSearch", "FrmQSearch"}, {"TsbRemSrch", "FrmRemSrch"},
        {"TsbFind", "FrmFind"}, {"TsbMM", "FrmCVMain"}}

    <Theory, MemberData(NameOf(Buttons))>
    Public Sub ToolbarButton_OpensItsScreen(ByVal sButton As String, ByVal sForm As String)
        Program()
        Dim b As ToolStripItem = fDRAVIRIO.ToolStrip1.Items(sButton)
        Dim t As Type = GetType(MDIForm).Assembly.GetType("GalroVex." & sForm, True)
        Assert.True(Opens(t, Sub() b.PerformClick(), New List(Of String)), sButton & " did not open " & sForm)
    End Sub

    <Fact>
    Public Sub BackHistory_ReturnsToWhereTheJumpStarted()
        Program()
        Dim mind As TreeNode = fDRAVIRIO.TreeView1.Nodes(0).Nodes(0)
        fDRAVIRIO.TreeView1.SelectedNode = mind
        ' What MoveXRef keeps before a cross-reference jump: the place, its top rubric and text.
        oldHyperC(0).pos = mind
        oldHyperC(0).topMarker = 3
        oldHyperC(0).rubMarker = 3
        oldHyperC(0).sText = recSymptom(3).strRubric
        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(0).Nodes(2)
        Assert.Equal(903, nLoadedChapter)
        fDRAVIRIO.TsbUndo.Enabled = True
        fDRAVIRIO.TsbUndo.PerformClick()
        Assert.Equal(901, nLoadedChapter)
        Assert.Equal(3, fDRAVIRIO.VScrollBar1.Value)
        Assert.True(recSymptom(3).bHighlight)
        Assert.False(fDRAVIRIO.TsbUndo.Enabled)
        recSymptom(3).bHighlight = False
        oldHyperC(0).pos = Nothing
    End Sub
End Class
