Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' The repertory jobs, from the main window behind the licence on the sample data: browsing a book
''' and coming back to the last place (J1), cross-references and the way back (J2), going to a
''' chapter or a book (J3), the structured find (J6), finding text in the page (J7) and the quick
''' repertory; then the rules they rest on.
''' </summary>
Public Class RepertoryJobTests
    Implements IDisposable

    Private ReadOnly formsBefore As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())

    ''' <summary>
    ''' The windows a test opened go with it, the program's among them, so that the next test finds
    ''' them as a fresh start leaves them.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) Not formsBefore.Contains(x)).ToList()
            f.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' The program, with its find screens (kept in globals) as a fresh start has them: another
    ''' test's may be left disabled by a dialog that ended by hiding itself.
    ''' </summary>
    Private Shared Sub Program()
        TestApp.LoadProgram()
        fDRAVIRIO.Newcase(False, True)
        fStrSrch = New FrmStrSrch
        fFind = New FrmFind
    End Sub

    Private Shared Sub ShowChapter(ByVal nBook As Integer, ByVal nChapter As Integer)
        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(nBook).Nodes(nChapter)
        fDRAVIRIO.PicDisplay.Refresh()
    End Sub

    ''' <summary>A click on the cross-reference marker that the rubric pane drew after rubric i.</summary>
    Private Shared Sub ClickCrossReference(ByVal i As Integer)
        fDRAVIRIO.PicDisplay.Refresh()
        Dim rows As IList = CType(GetType(FrmDRAVIRIOMain).GetField("aRows", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fDRAVIRIO), IList)
        Dim row As Object = rows.Cast(Of Object)().First(Function(r) CInt(r.GetType().GetField("nIndex").GetValue(r)) = i)
        Dim marker As RectangleF = CType(row.GetType().GetField("rXRef").GetValue(row), RectangleF)
        Assert.False(marker.IsEmpty, "no cross-reference marker after rubric " & i)
        ProgramCopy.Invoke(fDRAVIRIO, "PicDisplay_MouseDown", fDRAVIRIO.PicDisplay, New MouseEventArgs(MouseButtons.Left, 1, CInt(marker.X + marker.Width / 2), CInt(marker.Y + marker.Height / 2), 0))
    End Sub

    ''' <summary>The rubrics of clipboard n, each with its remedies (abbreviation and grade).</summary>
    Private Shared Function Clipboard(ByVal n As Integer) As List(Of String)
        Dim l As New List(Of String)
        For j As Integer = 0 To ClipSymp.GetUpperBound(1)
            If String.IsNullOrEmpty(ClipSymp(n, j).strRubric) Then Continue For
            Dim rems As New List(Of String)
            For k As Integer = ClipData(n, j).Firstrem To ClipData(n, j).Lastrem
                rems.Add(fDRAVIRIO.RemedyAbbrev(ClipRem(k).iCodeRem) & " " & GetGradeValue(ClipRem(k).iCodeRem))
            Next
            l.Add(ClipSymp(n, j).strRubric & ": " & String.Join(", ", rems.OrderBy(Function(s) s)))
        Next
        Return l
    End Function

    ' J1: a book opens onto its chapters, a chapter shows its rubrics with their remedies in their
    ' grades from its first rubric; the place the user left comes back after File, Exit (one
    ' question) and a new start, when the option is on.
    <Fact>
    Public Sub J1_BrowsingABook_ShowsRubricsAndGrades_AndTheLastPlaceComesBack()
        Using answers As New DialogAnswers With {.Answer = "Yes"}
            Dim mdi As MDIForm = TestApp.LoadProgram()
            Dim tv As TreeView = fDRAVIRIO.TreeView1
            tv.SelectedNode = tv.Nodes(1)
            Assert.True(tv.Nodes(1).IsExpanded)
            ShowChapter(1, 1)
            Assert.Equal(1002, nLoadedChapter)
            Assert.Equal({"Pain", "Pain; knee", "Pain; knee; walking agg.", "Coldness; hands", "Cramps; calves; night"}, recSymptom.Select(Function(s) s.strRubric))
            ' The heading levels drawn: a run shares its first level, a lone rubric (the last too) is one.
            Assert.Equal({"Pain", "Pain|knee", "Pain|knee|walking agg.", "Coldness, hands", "Cramps, calves, night"}, recSymptom.Select(Function(s) String.Join("|", s.sNode.Where(Function(n) n.Length > 0))))
            Dim drawn = arrRLink.Cast(Of Hyper)().Where(Function(h) h.nMkr = 1).Select(Function(h) h.hypertext & " " & GetGradeValue(h.dRem.iCodeRem))
            Assert.Equal({"Ros-m 3"}, drawn)
            Assert.Equal(10, arrRLink.Count)
            fDRAVIRIO.VScrollBar1.Value = 3
            ShowChapter(1, 0)
            Assert.Equal(0, fDRAVIRIO.VScrollBar1.Value)

            fDRAVIRIO.VScrollBar1.Value = 2
            bRememberRep = True
            mdi = TestApp.RestartProgram(mdi)
            Assert.Equal("Practical\Mind", fDRAVIRIO.TreeView1.SelectedNode.FullPath)
            Assert.Equal(1001, nLoadedChapter)
            Assert.Equal(2, fDRAVIRIO.VScrollBar1.Value)
            Assert.Equal(2, intFirst)
            Assert.Equal({"Do you want to quit GalroVex?"}, answers.Messages)
        End Using
    End Sub

    ' J1: the rubric the user left on the Repertory view comes back after a restart, when the
    ' program was closed on another view; also when a search had shown its results meanwhile, and
    ' on coming back by the tabs or the Search menu. A chapter loaded meanwhile starts at its top.
    <Fact>
    Public Sub J1_TheRubricLeftOnTheRepertoryComesBack_WhenClosedOnAnotherView()
        Using answers As New DialogAnswers With {.Answer = "Yes"}
            Dim mdi As MDIForm = TestApp.LoadProgram()
            ShowChapter(1, 0)
            fDRAVIRIO.VScrollBar1.Value = 1
            fDRAVIRIO.TabControl2.SelectedIndex = 1
            bRememberRep = True
            mdi = TestApp.RestartProgram(mdi)
            Assert.Equal("Practical\Mind", fDRAVIRIO.TreeView1.SelectedNode.FullPath)
            Assert.Equal(1, intFirst)
            fDRAVIRIO.TabControl2.SelectedIndex = 1
            answers.Answer = "Cancel"
            fDRAVIRIO.MnuMyRep.PerformClick()
            answers.Answer = "Yes"
            fDRAVIRIO.TabControl2.SelectedIndex = 0
            Assert.Equal({38, 0}, {nLoadedChapter, intFirst})

            ShowChapter(0, 2)
            fDRAVIRIO.VScrollBar1.Value = 2
            fDRAVIRIO.MnuSearch.PerformClick()
            fSrch.Text1.Text = "pain"
            fSrch.Command12.PerformClick()
            Assert.Equal(5, nTabCtlIndex)
            fDRAVIRIO.TabControl2.SelectedIndex = 0
            Assert.Equal(2, intFirst)
            fDRAVIRIO.TabControl2.SelectedIndex = 4
            fDRAVIRIO.VScrollBar1.Value = 0
            fStrSrch = New FrmStrSrch
            fDRAVIRIO.MnuStrSrch.PerformClick()
            Assert.Equal(2, intFirst)
            fStrSrch.Close()
            fDRAVIRIO.TabControl2.SelectedIndex = 2
            bRememberRep = True
            mdi = TestApp.RestartProgram(mdi)
            Assert.Equal("Combined\Sleep", fDRAVIRIO.TreeView1.SelectedNode.FullPath)
            Assert.Equal(2, intFirst)
        End Using
    End Sub

    ' J2: a rubric's cross-references: jump to one and go back; combine the rubric with all of them;
    ' copy one into the first clipboard.
    <Fact>
    Public Sub J2_CrossReferences_JumpBackCombineAndCopy()
        Program()
        Using answers As New DialogAnswers With {.Answer = "Jump"}
            ShowChapter(0, 0)
            ClickCrossReference(4)
            Assert.Equal({"Sleep; Dreams; of falling", "Anxiety; about health"}, asList.Select(Function(x) x.sName))
            Assert.Equal(903, nLoadedChapter)
            Assert.Equal("Dreams; of falling", recSymptom(fDRAVIRIO.VScrollBar1.Value).strRubric)
            ' The dialog closed, the windows that it disabled take input again.
            Assert.True(fDRAVIRIO.Enabled)
            Dim back As MenuItem = fDRAVIRIO.MnuRBBack.MenuItems(0)
            Assert.Equal("Fear", back.Text)
            back.PerformClick()
            Assert.Equal(901, nLoadedChapter)
            Assert.Equal(0, fDRAVIRIO.VScrollBar1.Value)

            answers.Answer = "Combine All"
            ClickCrossReference(3)
            answers.Answer = "Copy to CB1"
            ClickCrossReference(3)
            Assert.Equal({"Anxiety; about health and all xrefs: Apis-c 1, Lac-v 1, Lil-n 1, Ros-m 1", "Fear; of disease: Lac-v 2, Lil-n 1"}, Clipboard(0))
            Assert.Equal({"FrmXRef: Jump", "FrmXRef: Combine All", "FrmCboRubric: OK", "FrmXRef: Copy to CB1"}, answers.Messages)
            Assert.True(fDRAVIRIO.Enabled)
        End Using
    End Sub

    ' J2 in the repertorisation: a rubric with a cross-reference is substituted by the one chosen.
    <Fact>
    Public Sub J2_CrossReferenceInTheRepertorisation_SubstitutesTheRubric()
        Program()
        Using answers As New DialogAnswers With {.Answer = "Substitute"}
            ShowChapter(0, 2)
            fDRAVIRIO.CopyRubric(recSymptom, 0)
            fDRAVIRIO.CopyRubric(recSymptom, 3)
            CType(fDRAVIRIO.TsddRepertorise.DropDownItems(0), ToolStripMenuItem).PerformClick()
            Dim r As FrmRepert = Application.OpenForms.OfType(Of FrmRepert)().Last()
            r.PicSymp.Refresh()
            Dim marker As RectangleF = asRepList.First(Function(x) x.nIndex = 1).rPosn
            Dim p As New Point(CInt(marker.X + marker.Width / 2), CInt(marker.Y + marker.Height / 2))
            r.PicSymp_MouseMove(r.PicSymp, New MouseEventArgs(MouseButtons.None, 0, p.X, p.Y, 0))
            ProgramCopy.Invoke(r, "PicSymp_MouseDown", r.PicSymp, New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
            Assert.Equal({"Sleeplessness", "Fear"}, Clipboard(0).Select(Function(s) s.Split(":"c)(0)))
            Assert.Equal({"FrmXRef: Substitute"}, answers.Messages)
            Assert.True(r.Enabled)
        End Using
    End Sub

    ''' <summary>A click (or double click) on rubric i of the quick repertory, where PnlQRep drew it.</summary>
    Private Shared Sub ClickQRep(ByVal i As Integer, ByVal nClicks As Integer)
        fDRAVIRIO.PnlQRep.Refresh()
        Dim r As RectangleF = QRepRow(i)
        ProgramCopy.Invoke(fDRAVIRIO, "PnlQRep_MouseDown", fDRAVIRIO.PnlQRep, New MouseEventArgs(MouseButtons.Left, nClicks, CInt(r.X + r.Width / 2), CInt(r.Y + r.Height / 2), 0))
    End Sub

    ''' <summary>Where PnlQRep drew rubric i.</summary>
    Private Shared Function QRepRow(ByVal i As Integer) As RectangleF
        Dim rows As IList = CType(GetType(FrmDRAVIRIOMain).GetField("aQRows", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fDRAVIRIO), IList)
        Dim row As Object = rows.Cast(Of Object)().First(Function(r) CInt(r.GetType().GetField("nIndex").GetValue(r)) = i)
        Return CType(row.GetType().GetField("rRubric").GetValue(row), RectangleF)
    End Function

    ''' <summary>Whether PnlQRep, drawn, has a pixel of colour c about rubric i.</summary>
    Private Shared Function QRepShows(ByVal i As Integer, ByVal c As Color) As Boolean
        Dim p As Panel = fDRAVIRIO.PnlQRep
        Using bmp As New Bitmap(p.Width, p.Height)
            p.DrawToBitmap(bmp, New Rectangle(0, 0, p.Width, p.Height))
            Dim r As Rectangle = Rectangle.Intersect(Rectangle.Inflate(Rectangle.Round(QRepRow(i)), 1, 1), New Rectangle(0, 0, p.Width, p.Height))
            For x As Integer = r.Left To r.Right - 1
                For y As Integer = r.Top To r.Bottom - 1
                    If bmp.GetPixel(x, y).ToArgb() = c.ToArgb() Then Return True
                Next
            Next
        End Using
        Return False
    End Function

    ' The quick repertory: its chapter shows its rubrics on PnlQRep; a click picks one, a double
    ' click copies it into the current clipboard, where it shows highlighted until it leaves the
    ' clipboard; another book brings the rubric pane back.
    <Fact>
    Public Sub QuickRepertory_PicksCopiesAndMarksItsRubrics()
        Program()
        Using answers As New DialogAnswers
            fDRAVIRIO.TreeView1.SelectedNode = TVFindvalue(fDRAVIRIO.TreeView1, 1701, "Chaptercode")
            Assert.True(bIsQRep)
            Assert.True(fDRAVIRIO.PnlQRep.Visible)
            Assert.False(fDRAVIRIO.PnlRep.Visible)
            Assert.Equal(4, qItem.Length)
            ClickQRep(2, 1)
            ClickQRep(1, 1)
            ClickQRep(1, 2)
            Assert.Equal({"Fear: Apis-c 3, Lac-v 2, Ros-m 1"}, Clipboard(0))
            Assert.Equal("Sherr Qrep, Mind", ClipData(0, 0).Book & ", " & ClipData(0, 0).Chapter)
            Assert.Equal({False, True, True, False}, qItem.Select(Function(q) q.Selected))
            Assert.Equal({False, True, False, False}, qItem.Select(Function(q) q.Highlight))
            Dim high As Color = Color.FromArgb(255, 255, 200)
            Assert.True(QRepShows(1, high))
            Assert.False(QRepShows(2, high))
            Assert.True(QRepShows(2, SystemColors.Highlight))
            Assert.False(QRepShows(0, SystemColors.Highlight))

            ' Removed from the clipboard, the rubric is no longer highlighted.
            fDRAVIRIO.MnuClipboards.MenuItems(0).PerformClick()
            Dim fc As FrmClip = CType(cClipForm("C0"), FrmClip)
            fc.PicDisplay.Refresh()
            Dim rc As RectangleF = CType(ProgramCopy.GetField(fc, "arrCRep"), RectangleF())(0)
            ProgramCopy.Invoke(fc, "PicDisplay_MouseUp", fc.PicDisplay, New MouseEventArgs(MouseButtons.Left, 1, CInt(rc.X + 2), CInt(rc.Y + rc.Height / 2), 0))
            fc.MnuRemCB.PerformClick()
            Assert.Empty(Clipboard(0))
            Assert.False(qItem(1).Highlight)
            Assert.False(QRepShows(1, high))
            ' Nor after a new case.
            ClickQRep(3, 2)
            Assert.True(qItem(3).Highlight)
            fDRAVIRIO.Newcase(False, True)
            Assert.False(QRepShows(3, high))

            ShowChapter(0, 0)
            Assert.False(bIsQRep)
            Assert.True(fDRAVIRIO.PnlRep.Visible)
            Assert.False(fDRAVIRIO.PnlQRep.Visible)
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' J2 in the repertorisation: each of the sample's rubrics with cross-references has its own
    ' there, in both books.
    <Fact>
    Public Sub J2_EveryRubricWithCrossReferences_HasThemInTheRepertorisation()
        Program()
        Using answers As New DialogAnswers
            For Each p In {(0, 0, 3), (0, 0, 4), (0, 0, 5), (0, 2, 3), (1, 0, 2), (1, 1, 4)}
                ShowChapter(p.Item1, p.Item2)
                fDRAVIRIO.CopyRubric(recSymptom, p.Item3)
            Next
            CType(fDRAVIRIO.TsddRepertorise.DropDownItems(0), ToolStripMenuItem).PerformClick()
            Dim found = asRepXRefData.Select(Function(x) x.nChapter & " " & x.nSymRef & " " & x.nEntries)
            Assert.Equal({"901 3 2", "901 4 2", "901 5 1", "903 3 1", "1001 2 1", "1002 4 1"}, found)
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' J3: go to a chapter of the current book (its list in the view the user keeps), or to a book
    ' (its first chapter); Enter or Select with nothing chosen leaves the list open.
    <Fact>
    Public Sub J3_GoToChapterOrBook()
        Program()
        ShowChapter(0, 0)
        bListViewImage = True
        nListviewState = 3
        fDRAVIRIO.MnuBCFind.PerformClick()
        Dim f As FrmBCFind = Application.OpenForms.OfType(Of FrmBCFind)().Last()
        Assert.Equal({"Mind", "Head", "Sleep"}, f.LstFind.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        Assert.Equal(View.List, f.LstFind.View)
        ProgramCopy.Invoke(f, "LstFindBk_KeyDown", f.LstFind, New KeyEventArgs(Keys.Return))
        Assert.False(f.IsDisposed)
        f.LstFind.FindItemWithText("Sleep").Selected = True
        ProgramCopy.Invoke(f, "LstFindBk_KeyDown", f.LstFind, New KeyEventArgs(Keys.Return))
        Assert.True(f.IsDisposed)
        Assert.Equal(903, nLoadedChapter)

        fDRAVIRIO.MnuBkFind.PerformClick()
        f = Application.OpenForms.OfType(Of FrmBCFind)().Last()
        Assert.Equal({"Combined", "Practical", "Sherr Qrep"}, f.LstFindBk.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        f.Button1.PerformClick()
        Assert.False(f.IsDisposed)
        f.LstFindBk.FindItemWithText("Practical").Selected = True
        f.Button1.PerformClick()
        Assert.True(f.IsDisposed)
        Assert.Equal(1001, nLoadedChapter)
    End Sub

    ' J6: the structured find moves the page to the next and previous rubric that fits the words,
    ' in the chapter chosen in its list; a chapter that isn't there is said so.
    <Fact>
    Public Sub J6_StructuredFind_NextAndPreviousInTheChosenChapter()
        Program()
        Using answers As New DialogAnswers
            ShowChapter(0, 0)
            fDRAVIRIO.MnuStrSrch.PerformClick()
            Dim fs As FrmStrSrch = fStrSrch
            ' Activated, which a window manager raises as the window comes up.
            ProgramCopy.Invoke(fs, "FrmStrSrch_Activated", fs, EventArgs.Empty)
            Assert.Equal({"Head", "Mind", "Sleep"}, fs.CboChapter.Items.Cast(Of String)())
            Assert.Equal("Mind", fs.CboChapter.Text)
            fs.CmdClear.PerformClick()
            fs.Text0.Text = "anx"
            Assert.Equal(0, fDRAVIRIO.VScrollBar1.Value)
            fs.CmdKey1.PerformClick()
            fs.CmdKey1.PerformClick()
            Assert.Equal(2, fDRAVIRIO.VScrollBar1.Value)
            fs.CmdKey0.PerformClick()
            Assert.Equal(1, fDRAVIRIO.VScrollBar1.Value)

            ' A name typed in the list's box, as a user types it: no entry of the list is chosen.
            fs.CboChapter.SelectedIndex = -1
            fs.CboChapter.Text = "Nowhere"
            ProgramCopy.Invoke(fs, "CboChapter_Leave", fs.CboChapter, EventArgs.Empty)
            Assert.Equal(901, nLoadedChapter)
            fs.CboChapter.Text = "Sleep"
            ProgramCopy.Invoke(fs, "CboChapter_Leave", fs.CboChapter, EventArgs.Empty)
            Assert.Equal(903, nLoadedChapter)
            fs.CmdClear.PerformClick()
            fs.Text0.Text = "dr"
            fs.CmdKey1.PerformClick()
            Assert.Equal("Dreams; of falling", recSymptom(fDRAVIRIO.VScrollBar1.Value).strRubric)
            Assert.Equal({"Nowhere not found"}, answers.Messages)
        End Using
    End Sub

    ' J7: Find in page steps through the rubrics that hold the text, then says the search ended; in
    ' a book's text the find marks every place and steps round them, and says when there is none.
    <Fact>
    Public Sub J7_FindInPage_RepertoryAndBook()
        Program()
        Using answers As New DialogAnswers With {.Answer = "&Find"}
            ShowChapter(0, 2)
            fDRAVIRIO.VScrollBar1.Value = 3
            fDRAVIRIO.MnuFind.PerformClick()
            fFind.Text1.Text = "sleep"
            fFind.CmdOK.PerformClick()
            Assert.Equal(0, fDRAVIRIO.VScrollBar1.Value)
            fFind.CmdNext.PerformClick()
            Assert.Equal(1, fDRAVIRIO.VScrollBar1.Value)
            fFind.CmdNext.PerformClick()
            Assert.Equal(1, fDRAVIRIO.VScrollBar1.Value)
            Assert.Equal({LocGetStr(ELocGuruStringID.Hardcode102_str)}, answers.Messages)
            ' Whole words: a word that ends a rubric, or is all of it, is found there.
            fFind.Check11.Checked = True
            For Each w In {(1, 1, "knee", "Pain; knee"), (0, 0, "health", "Anxiety; about health"), (0, 0, "fear", "Fear")}
                ShowChapter(w.Item1, w.Item2)
                fFind.Text1.Text = w.Item3
                fFind.CmdOK.PerformClick()
                Assert.Equal(w.Item4, recSymptom(fDRAVIRIO.VScrollBar1.Value).strRubric)
            Next
            fFind.Check11.Checked = False

            fDRAVIRIO.TabControl2.SelectedIndex = 1
            Dim mm As TreeView = fDRAVIRIO.TreeView2
            mm.Nodes(1).Expand()
            mm.SelectedNode = mm.Nodes(1).Nodes(0)
            ' The book's bar (not the notes' one): Find with nothing typed finds nothing.
            Dim bar As ToolStrip = fDRAVIRIO.PnlMM.Controls.OfType(Of Toolbar.GeneralToolBar)().Single(Function(t) t.Visible)
            Assert.Null(bar.Items("btnSave"))
            bar.Items("btnFind").PerformClick()
            Assert.Equal({"FrmMMFind: &Find", GetLocalString("No items found")}, answers.Messages.Skip(1))
            ' Search, Find in page opens the same finder on this tab.
            Dim sFound As String = Nothing
            answers.FormAnswer = Function(f)
                                     Dim mf As FrmMMFind = TryCast(f, FrmMMFind)
                                     If mf Is Nothing Then Return False
                                     mf.Text1.Text = "worse"
                                     mf.CmdOK.PerformClick()
                                     sFound = fDRAVIRIO.RtbMM1.SelectedText
                                     mf.CmdCancel.PerformClick()
                                     Return True
                                 End Function
            fDRAVIRIO.MnuFind.PerformClick()
            Assert.Equal("worse", sFound, ignoreCase:=True)
            answers.FormAnswer = Nothing

            Dim rtb As RichTextBoxEx = fDRAVIRIO.RtbMM1
            Using f As New FrmMMFind With {.rtb = rtb}
                f.Show()
                f.Text1.Text = "worse"
                f.CmdOK.PerformClick()
                Dim places As New List(Of Integer) From {rtb.SelectionStart}
                f.CmdNext.PerformClick()
                places.Add(rtb.SelectionStart)
                f.CmdNext.PerformClick()
                places.Add(rtb.SelectionStart)
                Dim first As Integer = rtb.Text.IndexOf("worse", StringComparison.OrdinalIgnoreCase)
                Assert.Equal({first, rtb.Text.IndexOf("worse", first + 1, StringComparison.OrdinalIgnoreCase), first}, places)
                Assert.Equal(Color.RoyalBlue.ToArgb(), rtb.SelectionBackColor.ToArgb())
                f.CmdCancel.PerformClick()
                rtb.Select(first, 5)
                Assert.Equal(rtb.BackColor.ToArgb(), rtb.SelectionBackColor.ToArgb())
            End Using
        End Using
    End Sub

    ' The structured find (TextFind) on Mind, as the words are typed: in a positional find box k is
    ' the start of word k of the rubric; otherwise box 0 starts the rubric and the others start any
    ' of its words. Words that fit no rubric leave the page where it was.
    <Theory>
    <InlineData(True, "fea", "of", "Fear; of disease")>
    <InlineData(True, "anx", "about", "Anxiety; about health")>
    <InlineData(True, "anx", "health", "Anxiety")>
    <InlineData(False, "anx", "health", "Anxiety; about health")>
    <InlineData(False, "anx", "bed", "Anxiety; evening; in bed")>
    <InlineData(False, "health", "", "Weeping; consolation agg.")>
    <InlineData(False, "weep", "consolation agg", "Weeping; consolation agg.")>
    <InlineData(True, "weep", "x", "Weeping")>
    Public Sub StructuredFind_PositionalOrAnyOrder(ByVal bPositional As Boolean, ByVal sWord0 As String, ByVal sWord1 As String, ByVal sShown As String)
        Dim fs As FrmStrSrch = StructuredFind(bPositional, 9)
        fs.Text0.Text = sWord0
        fs.Text1.Text = sWord1
        Assert.Equal(sShown, recSymptom(fDRAVIRIO.VScrollBar1.Value).strRubric)
    End Sub

    ' Back (<<) from rubric 1, when no rubric starts with box 0, finds nothing either.
    <Fact>
    Public Sub StructuredFind_BackWithNoRubricStartingAsBox0_StaysPut()
        Dim fs As FrmStrSrch = StructuredFind(False, 1)
        fs.Text0.Text = "health"
        fs.CmdKey0.PerformClick()
        Assert.Equal(1, fDRAVIRIO.VScrollBar1.Value)
    End Sub

    ''' <summary>The structured find on Mind, cleared, with the page at rubric nRubric.</summary>
    Private Shared Function StructuredFind(ByVal bPositional As Boolean, ByVal nRubric As Integer) As FrmStrSrch
        Program()
        ShowChapter(0, 0)
        fDRAVIRIO.MnuStrSrch.PerformClick()
        fStrSrch.OptPositional.Checked = bPositional
        fStrSrch.CmdClear.PerformClick()
        fDRAVIRIO.VScrollBar1.Value = nRubric
        Return fStrSrch
    End Function

    ' Find in page (FindString) from the top of Mind, by the options of the Find dialog: the text
    ' anywhere, in its case, as a whole word, or at the start of the rubric.
    <Theory>
    <InlineData("evening", False, False, False, 1)>
    <InlineData("EVENING", True, False, False, -1)>
    <InlineData("about", False, True, False, 3)>
    <InlineData("abou", False, True, False, -1)>
    <InlineData("weep", False, False, True, 8)>
    <InlineData("morning", False, False, True, -1)>
    <InlineData("about", False, True, True, 3)>
    Public Sub FindInPage_Options(ByVal sText As String, ByVal bCase As Boolean, ByVal bWhole As Boolean, ByVal bStart As Boolean, ByVal nFound As Integer)
        Program()
        Using answers As New DialogAnswers
            ShowChapter(0, 0)
            fDRAVIRIO.VScrollBar1.Value = 9
            fDRAVIRIO.MnuFind.PerformClick()
            fFind.Text1.Text = sText
            fFind.Check10.Checked = bCase
            fFind.Check11.Checked = bWhole
            fFind.Check12.Checked = bStart
            fFind.CmdOK.PerformClick()
            Assert.Equal(If(nFound < 0, 9, nFound), fDRAVIRIO.VScrollBar1.Value)
            Assert.Equal(If(nFound < 0, 1, 0), answers.Messages.Count)
        End Using
    End Sub
End Class
