Imports System.Windows.Forms

''' <summary>
''' Remedies and materia medica from the main window behind the licence, on the sample data: a
''' remedy's materia medica, its keynotes and relationships edited and saved, its family and kingdom
''' sheets, remedies compared (FrmRemSrch, FrmRSDisp) and the materia medica books chosen for a
''' search (FrmMMBooks); then the branches of the comparison window they rest on.
''' </summary>
Public Class RemedyJobTests

    Private Shared mdi As MDIForm

    Private Shared Sub Program()
        If mdi IsNot Nothing AndAlso Not mdi.IsDisposed AndAlso fDRAVIRIO IsNot Nothing AndAlso fDRAVIRIO.MdiParent Is mdi Then Exit Sub
        Assert.Empty(DialogAnswers.During(Sub() mdi = TestApp.LoadProgram()))
        Application.DoEvents()
    End Sub

    Private Shared Sub Click(ByVal target As Object, ByVal sHandler As String, ByVal sender As Control, ByVal x As Single, ByVal y As Single)
        ProgramCopy.Invoke(target, sHandler, sender, New MouseEventArgs(MouseButtons.Left, 1, CInt(x), CInt(y), 0))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' In the Mind chapter of the first repertory, clicks the nth link of remedy sRem (UCRemedy
    ''' shows the remedy) and, with bMark, marks the rubric of that link.
    ''' </summary>
    Private Shared Sub ShowRemedyOf(ByVal sRem As String, Optional ByVal nth As Integer = 0, Optional ByVal bMark As Boolean = False)
        fDRAVIRIO.TabControl2.SelectedIndex = 0
        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(0).Nodes(0)
        For i As Integer = 0 To recSymptom.GetUpperBound(0)
            recSymptom(i).bHighlight = False
        Next
        fDRAVIRIO.PicDisplay.Refresh()
        Dim hy As Hyper = arrRLink.Cast(Of Hyper)().Where(Function(h) h.hypertext = sRem)(nth)
        Click(fDRAVIRIO, "PicDisplay_MouseDown", fDRAVIRIO.PicDisplay, hy.Rect.X + 2, hy.Rect.Y + 2)
        If bMark Then Click(fDRAVIRIO, "PicDisplay_MouseDown", fDRAVIRIO.PicDisplay, 2, hy.Rect.Y + 2)
        fDRAVIRIO.UcRemedy1.Refresh()
    End Sub

    ''' <summary>Clicks the remedy information page (UCRemedy) at height y.</summary>
    Private Shared Sub ClickRemedyPage(ByVal y As Integer)
        Click(fDRAVIRIO.UcRemedy1, "PicRemedy_MouseDown", fDRAVIRIO.UcRemedy1.PicRemedy, 5, y + 2)
    End Sub

    ''' <summary>
    ''' The remedy search (Search menu) compares the remedies chosen from its list: the result window.
    ''' Messages shown meanwhile go to answers, else none may come.
    ''' </summary>
    Private Shared Function Compare(ByVal aRem As String(), Optional ByVal answers As DialogAnswers = Nothing) As FrmRSDisp
        Using own As New DialogAnswers
            Dim r As FrmRSDisp = CompareIn(aRem)
            If answers Is Nothing Then Assert.Empty(own.Messages) Else answers.Messages.AddRange(own.Messages)
            Return r
        End Using
    End Function

    Private Shared Function CompareIn(ByVal aRem As String()) As FrmRSDisp
        fDRAVIRIO.MnuRemSrch.PerformClick()
        Dim f As FrmRemSrch = fRmSrch
        f.CmdClear.PerformClick()
        f.OptAll.Checked = True
        f.OptFull.Checked = True
        f.CboBook.SelectedIndex = 0
        For Each s As String In aRem
            f.TreRemedy.SelectedNode = f.TreRemedy.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = s)
            ProgramCopy.Invoke(f, "TreRemedy_DblClick", f.TreRemedy, EventArgs.Empty)
        Next
        f.CmdComp.PerformClick()
        Application.DoEvents()
        Return frsd
    End Function

    ''' <summary>Clicks the column of remedy sRem in the comparison (PicRem).</summary>
    Private Shared Sub ChooseRemedy(ByVal r As FrmRSDisp, ByVal sRem As String)
        Dim k As Integer = Enumerable.Range(0, r.l_asRemSort.GetLength(1)).First(Function(i) r.l_RepRemSort(0, r.l_asRemSort(1, i)) = sRem)
        Click(r, "PicRem_MouseDown", r.PicRem, r.nRemWid * (k - r.HScrollBar2.Value) + r.nRemWid \ 2, 10)
    End Sub

    Private Shared Function Tree(ByVal tv As TreeView) As String()
        Return tv.Nodes.Cast(Of TreeNode)().Select(Function(b) b.Text & ": " & String.Join(", ", b.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text))).ToArray()
    End Function

    Private Shared Sub CloseAll(Of T As Form)()
        For Each f As T In Application.OpenForms.OfType(Of T)().ToList()
            f.Close()
        Next
    End Sub

    ' J16: the remedy clicked in a rubric has its materia medica listed, the user's notes first (the
    ' first note is shown), then the chapters of the books that hold the remedy.
    <Fact>
    Public Sub MateriaMedicaOfARemedy_ListsTheChaptersAboutIt()
        Program()
        Using answers As New DialogAnswers
            ShowRemedyOf("Ros-m")
            ClickRemedyPage(lngPosMM)
            Assert.Equal(6, nTabCtlIndex)
            Assert.Equal({"My Notes: Observations, Clinic", "Sample Provings: Rosa Montana"}, Tree(fDRAVIRIO.TreeView6))
            Assert.Equal("Observations", fDRAVIRIO.TreeView6.SelectedNode.Text)
            fDRAVIRIO.TreeView6.SelectedNode = fDRAVIRIO.TreeView6.Nodes(1).Nodes(0)
            Assert.Contains("mountain rose", fDRAVIRIO.RtbMM1.Text)
            ' A remedy that no book holds: only the notes.
            ShowRemedyOf("Ros-a")
            ClickRemedyPage(lngPosMM)
            Assert.Equal({"My Notes: Observations, Clinic"}, Tree(fDRAVIRIO.TreeView6))
            ' A user with no notes: the book's chapters, none shown yet.
            Dim notes As New List(Of MyNoteBook)(g_asBook)
            g_asBook.Clear()
            Try
                ShowRemedyOf("Ros-m")
                ClickRemedyPage(lngPosMM)
                Assert.Equal({"My Notes: ", "Sample Provings: Rosa Montana"}, Tree(fDRAVIRIO.TreeView6))
                Assert.Equal("", fDRAVIRIO.RtbMM1.Text)
            Finally
                g_asBook.AddRange(notes)
            End Try
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' J17: the remedies view shows a remedy's page, keynotes and relationships; the user's own are
    ' saved as RTF beside the shipped ones and shown in their place.
    <Fact>
    Public Sub KeynotesAndRelationships_EditedByTheUser_AreKeptAsTheirOwn()
        Program()
        Using answers As New DialogAnswers
            fDRAVIRIO.TabControl2.SelectedIndex = 2
            fDRAVIRIO.TreeView3.SelectedNode = Nothing
            Dim bars = {"tbKey", "tbRel"}.Select(Function(s) CType(ProgramCopy.GetField(fDRAVIRIO, s), ToolStrip)).ToArray()
            Dim user = {sAppPath & "My KeyNotes/Ros-m.user.key", sAppPath & "Relate/Ros-m.user.rel"}
            ' No remedy chosen: nothing is saved.
            bars(0).Items("btnSave").PerformClick()
            Assert.False(File.Exists(user(0)))

            fDRAVIRIO.TreeView3.SelectedNode = TVFindvalue(fDRAVIRIO.TreeView3, "Ros-m", "abbrev")
            fDRAVIRIO.UcRemedy1.Refresh()
            Assert.Equal("Rosa montana", lngPos(0).sLongname)
            Dim panes = {fDRAVIRIO.RTBRx1, fDRAVIRIO.RTBRx2}
            Assert.StartsWith("Rosa montana", panes(0).Text)
            For n As Integer = 0 To 1
                panes(n).SelectionStart = panes(n).TextLength
                panes(n).SelectedText = "Seen in practice " & n
                bars(n).Items("btnSave").PerformClick()
                Assert.StartsWith("{\rtf", File.ReadAllText(user(n)))
            Next
            fDRAVIRIO.TreeView3.SelectedNode = TVFindvalue(fDRAVIRIO.TreeView3, "Calx-v", "abbrev")
            Assert.DoesNotContain("Seen in practice", panes(0).Text)
            fDRAVIRIO.TreeView3.SelectedNode = TVFindvalue(fDRAVIRIO.TreeView3, "Ros-m", "abbrev")
            Assert.Contains("Seen in practice 0", panes(0).Text)
            Assert.Contains("Seen in practice 1", panes(1).Text)
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' A remedy's page shows its picture above its keynotes, the user's own (Ros-m) as the shipped
    ' one (Lil-n); a remedy without one, or another view, shows none.
    <Fact>
    Public Sub RemedyPage_ShowsTheRemedysPicture()
        Program()
        fDRAVIRIO.TabControl2.SelectedIndex = 2
        Dim pic As PictureBox = fDRAVIRIO.PicImage
        Dim shown = Function(sRem As String)
                        fDRAVIRIO.TreeView3.SelectedNode = TVFindvalue(fDRAVIRIO.TreeView3, sRem, "abbrev")
                        Return pic.Visible AndAlso pic.Bottom <= fDRAVIRIO.PnlRx.Top AndAlso CType(pic.Image, Drawing.Bitmap).GetPixel(8, 8).ToArgb() = Drawing.Color.MediumPurple.ToArgb()
                    End Function
        Assert.Equal({True, True, False, True}, {"Lil-n", "Ros-m", "Calx-v", "Lil-n"}.Select(shown))
        fDRAVIRIO.TabControl2.SelectedIndex = 0
        Assert.False(pic.Visible)
    End Sub

    ' Reset asks first; Yes deletes the user's keynotes and shows the shipped ones again.
    <Theory>
    <InlineData("Yes")>
    <InlineData("No")>
    Public Sub ResetKeynotes_DeletesTheUsersOwnOnlyWhenConfirmed(ByVal sAnswer As String)
        Program()
        fDRAVIRIO.TabControl2.SelectedIndex = 2
        fDRAVIRIO.TreeView3.SelectedNode = TVFindvalue(fDRAVIRIO.TreeView3, "Ferr-r", "abbrev")
        Dim bar As ToolStrip = CType(ProgramCopy.GetField(fDRAVIRIO, "tbKey"), ToolStrip)
        fDRAVIRIO.RTBRx1.AppendText("Mine")
        bar.Items("btnSave").PerformClick()
        Using answers As New DialogAnswers With {.Answer = sAnswer}
            bar.Items("btnReset").PerformClick()
            Assert.Single(answers.Messages)
        End Using
        Dim bKept As Boolean = (sAnswer = "No")
        Assert.Equal(bKept, File.Exists(sAppPath & "My KeyNotes/Ferr-r.user.key"))
        Assert.Equal(bKept, fDRAVIRIO.RTBRx1.Text.Contains("Mine"))
        File.Delete(sAppPath & "My KeyNotes/Ferr-r.user.key")
    End Sub

    ' J18: the remedy page links its kingdom, sub-classes and families: a link opens the sheet of
    ' its group and lists the group's other remedies, which open in the remedies view.
    <Fact>
    Public Sub FamilyAndKingdom_OfARemedy_ShowTheirSheetsAndMembers()
        Program()
        Using answers As New DialogAnswers
            Dim rowsOf = Function(sRem As String)
                             ShowRemedyOf(sRem)
                             Return lngPos.Skip(1).Where(Function(l) l.Y > 0).ToList()
                         End Function
            Assert.Equal({"Minerals", "Iron series", "Stage 2", "Metals", "Chilly"}, rowsOf("Calx-v").Select(Function(l) l.sLongname))
            Assert.Equal({"Plants", "Flowering plants", "Monocots", "Lilies", "Warm-blooded"}, rowsOf("Lil-n").Select(Function(l) l.sLongname))
            Dim uc As UCRemedy = fDRAVIRIO.UcRemedy1
            Dim rows = rowsOf("Ros-m")
            Assert.Equal({"Plants", "Flowering plants", "Dicots", "Roses", "Chilly"}, rows.Select(Function(l) l.sLongname))
            ' A group without a sheet says there is none.
            ClickRemedyPage(rows(1).Y)
            Assert.Contains(Application.OpenForms.OfType(Of FrmFadeMsg)(), Function(m) m.Label1.Text = GetLocalString("No further information is available for your selection"))
            ClickRemedyPage(rows(3).Y)
            Dim sheet As FrmTxtView = Application.OpenForms.OfType(Of FrmTxtView)().Single()
            Assert.Equal("Roses", sheet.Text)
            Assert.Contains("The rose family", sheet.RichTextBox1.Text)
            Assert.Equal("Roses", uc.LblFamily.Text)
            Assert.Equal({"Ros-a"}, uc.LstFamily.Items.Cast(Of String)())
            Assert.True(uc.LstFamily.ClientSize.Height >= uc.LstFamily.ItemHeight, "the list shows its remedy")
            uc.LstFamily.SelectedIndex = 0
            ProgramCopy.Invoke(uc, "LstFamily_Click", uc.LstFamily, EventArgs.Empty)
            Assert.Equal(3, nTabCtlIndex)
            Assert.Equal("Ros-a", fDRAVIRIO.sNode)
            CloseAll(Of FrmTxtView)()
            CloseAll(Of FrmFadeMsg)()
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' J19: remedies chosen in the remedy search are compared rubric by rubric in the book's
    ' chapters, with the number of rubrics and the grades of each.
    <Fact>
    Public Sub RemedySearch_ComparesTheChosenRemediesRubricByRubric()
        Program()
        Using answers As New DialogAnswers
            Compare({}, answers)
            Assert.Equal({LocGetStr(ELocGuruStringID.Hardcode99_str)}, answers.Messages)
            Dim r As FrmRSDisp = Compare({"Calx-v", "Sep-al"})
            Assert.True(r.Visible)
            Assert.StartsWith("Search Results: Combined", r.Text)
            Dim cols = Enumerable.Range(0, 2).Select(Function(k) r.l_asRemSort(1, k)).ToArray()
            Assert.Equal({"Calx-v 7 12", "Sep-al 6 12"}, Enumerable.Range(0, 2).Select(Function(k) r.l_RepRemSort(0, cols(k)) & " " & r.l_asRemSort(0, k) & " " & r.l_asRemSort(2, k)))
            Dim grid = Enumerable.Range(0, r.l_aRSSymp.Length).Select(Function(i) r.l_RSItem(i).Chapter & ", " & r.l_aRSSymp(i).strRubric & ": " & String.Join(" ", cols.Select(Function(c) If(r.l_RepRemSort(i + 1, c), "-")))).ToArray()
            Assert.Equal({"Mind, Anxiety: 3 2", "Mind, Anxiety; evening: 2 1", "Mind, Anxiety; evening; in bed: 1 -",
                          "Mind, Irritability: - 3", "Mind, Irritability; morning: - 2", "Mind, Weeping; consolation agg.: - 2",
                          "Head, Pain: 2 -", "Head, Pain; forehead: 1 -", "Head, Heaviness: - 2",
                          "Sleep, Sleeplessness: 2 -", "Sleep, Sleeplessness; after midnight: 1 -"}, grid)
            Assert.Single(answers.Messages)
            r.Close()
        End Using
    End Sub

    ' The comparison's toolbar does what its menus do, on the remedy chosen in the grid.
    <Theory>
    <InlineData("TsbRxInfo", "view 3: Ros-m")>
    <InlineData("TsbMMRx", "view 6: Sample Provings: Rosa Montana")>
    <InlineData("TsbFamMembers", "FrmFamily: Dicots, Roses, Chilly")>
    <InlineData("TsbChart", "FChart")>
    <InlineData("TsbRep", "FrmRepert")>
    Public Sub ComparisonToolbar_ActsOnTheChosenRemedy(ByVal sButton As String, ByVal sDone As String)
        Program()
        Dim r As FrmRSDisp = Compare({"Ros-m", "Lil-n"})
        ChooseRemedy(r, "Ros-m")
        Assert.Equal("Rosa montana; Mountain rose", r.TSLabel.Text)
        Dim before = Application.OpenForms.Cast(Of Form)().ToList()
        Dim sOut As String
        Using answers As New DialogAnswers
            r.ToolBar1.Items(sButton).PerformClick()
            Application.DoEvents()
            Dim opened = Application.OpenForms.Cast(Of Form)().Except(before).Where(Function(f) f.Visible AndAlso f IsNot fPr).ToList()
            If answers.Messages.Count > 0 Then
                sOut = answers.Messages(0).Replace("unexpected window ", "")
            ElseIf opened.Count > 0 Then
                sOut = opened(0).GetType().Name
            Else
                sOut = "view " & nTabCtlIndex & ": " & If(nTabCtlIndex = 3, fDRAVIRIO.TreeView3.SelectedNode.Text, Tree(fDRAVIRIO.TreeView6).Last())
            End If
            For Each f As Form In opened
                f.Close()
            Next
        End Using
        r.Close()
        Assert.Equal(sDone, sOut)
    End Sub

    ' Remedy mm opens the materia medica of the remedy chosen in the comparison, whichever remedy
    ' the main window's remedy page shows meanwhile.
    <Fact>
    Public Sub ComparisonMateriaMedica_IsOfTheChosenRemedy()
        Program()
        Dim r As FrmRSDisp = Compare({"Lil-n", "Calx-v"})
        ChooseRemedy(r, "Lil-n")
        fDRAVIRIO.TabControl2.SelectedIndex = 2
        fDRAVIRIO.TreeView3.SelectedNode = TVFindvalue(fDRAVIRIO.TreeView3, "Sep-al", "abbrev")
        fDRAVIRIO.UcRemedy1.Refresh()
        r.TsbMMRx.PerformClick()
        Assert.Equal("Sample Materia Medica: Lilium Nocturnum", Tree(fDRAVIRIO.TreeView6).Last())
        r.Close()
    End Sub

    ' Copy results saves the comparison as BMP.bmp beside the program and opens it with the
    ' desktop's program for it, or says where it is.
    <Fact>
    Public Sub CopyResults_SavesTheComparisonBesideTheProgram()
        Program()
        Dim sBmp As String = Path.Combine(sAppPath.TrimEnd("\"c), "BMP.bmp")
        If File.Exists(sBmp) Then File.Delete(sBmp)
        Dim r As FrmRSDisp = Compare({"Lil-n", "Calx-v"})
        Using answers As New DialogAnswers
            r.TsbCopy.PerformClick()
            Assert.All(answers.Messages, Sub(m) Assert.EndsWith("BMP.bmp.", m))
        End Using
        Using b As New Drawing.Bitmap(sBmp)
            Assert.Equal(r.Width, b.Width)
        End Using
        r.Close()
    End Sub

    ' Show book / Show chapter (in Preferences) set their option and save it.
    <Theory>
    <InlineData("CheckBox2", "Show book remedy compare chart")>
    <InlineData("CheckBox3", "Show chapter remedy compare chart")>
    Public Sub ShowBookOrChapter_IsSetAndSaved(ByVal sBox As String, ByVal sKey As String)
        Program()
        Dim r As FrmRSDisp = Compare({"Lac-v", "Apis-c"})
        Dim box As CheckBox = CType(r.PnlPref.Controls(sBox), CheckBox)
        For Each b As Boolean In {True, False}
            box.Checked = b
            Assert.Equal(b, If(sBox = "CheckBox2", bShowBkRxComp, bShowChapRxComp))
            Assert.Equal(b, GetBoolValue("Settings", sKey, Not b))
        Next
        r.Close()
    End Sub

    ' Preferences shows the panel with the current options, and hides it again.
    <Fact>
    Public Sub Preferences_ShowsThePanelWithTheCurrentOptions()
        Program()
        Dim r As FrmRSDisp = Compare({"Lac-v", "Apis-c"})
        bShowRxCompGridLines = True
        r.ToolStripSplitButton1.PerformClick()
        Assert.True(r.PnlPref.Visible)
        Assert.Equal(CInt(234 * nDPIy), r.PnlPref.Height)
        Assert.Equal({True, bShowBkRxComp, bShowChapRxComp}, {r.CheckBox1.Checked, r.CheckBox2.Checked, r.CheckBox3.Checked})
        r.ToolStripSplitButton1.PerformClick()
        Assert.False(r.PnlPref.Visible)
        r.Close()
    End Sub

    ' A rubric the pointer rests on pops up its English text (the chapter's sye file), if it has
    ' one; moving over the grid hides it.
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub RestingOnARubric_PopsUpItsEnglishText(ByVal bTranslated As Boolean)
        Program()
        Dim sye As String = sAppPath & "Data/sye00901.bin"
        If bTranslated Then File.Copy(sAppPath & "Data/SYM00901.bin", sye)
        bShowRxPopUp = True
        Try
            Dim r As FrmRSDisp = Compare({"Lil-n", "Apis-c"})
            Click(r, "PicSymp_MouseMove", r.PicSymp, 20, nLineHt * 1.5)
            Assert.True(r.TmrPopup.Enabled)
            Dim t0 As Date = Date.Now
            Do While r.TmrPopup.Enabled AndAlso (Date.Now - t0).TotalSeconds < 5
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            Assert.Equal(bTranslated, r.PicRemPopup.Visible)
            If bTranslated Then
                Assert.Equal(r.l_aRSSymp(1).strRubric & "|" & r.l_aRSSymp(1).strRubric, CStr(r.PicRemPopup.Tag))
                r.PicRemPopup.Refresh()
                Click(r, "PicAna_MouseMove", r.PicData, 20, 20)
                Assert.False(r.PicRemPopup.Visible)
            End If
            r.Close()
        Finally
            File.Delete(sye)
        End Try
    End Sub

    ' The width given to the rubric pane is kept for the next comparison.
    <Fact>
    Public Sub RubricPaneWidth_IsKeptForTheNextComparison()
        Program()
        Dim r As FrmRSDisp = Compare({"Lac-v", "Apis-c"})
        r.Panel1.Width = 260
        ProgramCopy.Invoke(r, "Splitter1_SplitterMoved", r.Splitter1, New SplitterEventArgs(260, 100, 260, 100))
        r.Close()
        r = Compare({"Lac-v", "Apis-c"})
        Assert.Equal(260, r.Panel1.Width)
        r.Close()
    End Sub

    ' Family info on the chosen remedy (FrmFamily): a family lists its other remedies, and
    ' Repertorisation finds the one chosen among the compared remedies and closes the list.
    <Fact>
    Public Sub FamilyInfo_ListsTheFamily_AndFindsAMemberInTheComparison()
        Program()
        Dim r As FrmRSDisp = Compare({"Ros-m", "Calx-v", "Sep-al", "Lil-n", "Ferr-r", "Apis-c", "Lac-v", "Ros-a"})
        ChooseRemedy(r, "Ros-m")
        Dim fam As FrmFamily = Nothing, sLinks As String = "", sMembers As String = ""
        Using answers As New DialogAnswers With {.FormAnswer = Function(f)
                                                                   fam = TryCast(f, FrmFamily)
                                                                   If fam Is Nothing Then Return False
                                                                   Dim links = fam.Picture1.Controls.OfType(Of Label)().Where(Function(l) l.Visible).ToList()
                                                                   sLinks = String.Join(", ", links.Select(Function(l) l.Text))
                                                                   ProgramCopy.Invoke(fam, "Label1_Click", links.First(Function(l) l.Text = "Roses"), EventArgs.Empty)
                                                                   sMembers = String.Join(", ", fam.LstFamily.Items.Cast(Of String)())
                                                                   fam.LstFamily.SelectedIndex = 0
                                                                   fam.MnuPURep.PerformClick()
                                                                   Return True
                                                               End Function}
            r.TsbFamMembers.PerformClick()
            Assert.Empty(answers.Messages)
        End Using
        Assert.Equal("Chilly, Roses, Dicots", sLinks)
        Assert.Equal("Ros-a", sMembers)
        Assert.False(fam.Visible)
        r.Close()
    End Sub

    ' J21: a rubric and a remedy searched in the materia medica: FrmMMBooks takes the words and
    ' the kind of books, and the search tab shows what the chosen books hold.
    <Fact>
    Public Sub MateriaMedicaSearch_InTheChosenBooks_ShowsWhatTheyHold()
        Program()
        ShowRemedyOf("Ros-m", 1)
        Using answers As New DialogAnswers
            ClickRemedyPage(lngPosMMSrch)
            Assert.Equal({GetLocalString("You must highlight a rubric and a remedy to perform a Materia Medica search.")}, answers.Messages)
        End Using
        ShowRemedyOf("Ros-m", 1, True)
        Dim sWords As String = ""
        Using answers As New DialogAnswers With {.FormAnswer = Function(f)
                                                                   Dim mm As FrmMMBooks = TryCast(f, FrmMMBooks)
                                                                   If mm Is Nothing Then Return False
                                                                   sWords = mm.sAbb & ": " & String.Join(" ", mm.List2.CheckedItems.Cast(Of String)())
                                                                   mm.Option2.Checked = True
                                                                   mm.List1.SetItemChecked(mm.List1.Items.IndexOf("Provings"), True)
                                                                   mm.Command0.PerformClick()
                                                                   Return True
                                                               End Function}
            ClickRemedyPage(lngPosMMSrch)
            Assert.Empty(answers.Messages)
        End Using
        Assert.Equal("Ros-m: Weeping", sWords)
        Assert.Equal(5, nTabCtlIndex)
        Assert.Equal({"Sample Provings: Rosa Montana"}, Tree(fDRAVIRIO.TvwMMSearch))
        Assert.Contains("Weeping when alone", fDRAVIRIO.RtbMM2.Text)
        Assert.True(mdi.Enabled AndAlso fDRAVIRIO.Enabled)
    End Sub

    ' Find in materia medica (the comparison's rubric menu) searches all books, the kinds chosen,
    ' or nothing when the choice is cancelled.
    <Theory>
    <InlineData("All", "Sample Materia Medica|Sample Provings")>
    <InlineData("Classic", "Sample Materia Medica")>
    <InlineData("Provings", "Sample Provings")>
    <InlineData("Cancel", "")>
    Public Sub FindInMateriaMedica_SearchesTheKindsOfBookChosen(ByVal sChoice As String, ByVal sBooks As String)
        Program()
        Dim r As FrmRSDisp = Compare({"Calx-v", "Lac-v"})
        Click(r, "PicSymp_MouseDown", r.PicSymp, 5, nLineHt * 0.5)
        fDRAVIRIO.TvwMMSearch.Nodes.Clear()
        Using answers As New DialogAnswers With {.FormAnswer = Function(f)
                                                                   Dim mm As FrmMMBooks = TryCast(f, FrmMMBooks)
                                                                   If mm Is Nothing Then Return False
                                                                   For i As Integer = 0 To mm.List2.Items.Count - 1
                                                                       mm.List2.SetItemChecked(i, CStr(mm.List2.Items(i)) = "Anxiety")
                                                                   Next
                                                                   mm.Option2.Checked = (sChoice <> "All")
                                                                   If mm.Option2.Checked AndAlso sChoice <> "Cancel" Then mm.List1.SetItemChecked(mm.List1.Items.IndexOf(sChoice), True)
                                                                   If sChoice = "Cancel" Then mm.Command1.PerformClick() Else mm.Command0.PerformClick()
                                                                   Return True
                                                               End Function}
            r.MnuFindMM.PerformClick()
            Assert.Empty(answers.Messages)
        End Using
        Assert.Equal(sBooks, String.Join("|", fDRAVIRIO.TvwMMSearch.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text)))
        r.Close()
    End Sub
End Class
