Imports System.Windows.Forms

''' <summary>
''' The searches as a user runs them from the main window behind the licence, on the sample data:
''' the search dialog (repertories by keywords, themes and My Connections; materia medica; remedies;
''' dictionary) with its results on the main window's search tab, quick search, the search results
''' combined into a clipboard (FrmCboRubric), the author search and the dictionary of terms; then
''' the rules those searches rest on.
''' </summary>
Public Class SearchJobTests

    ' The program is brought up once for these tests.
    Private Shared mdi As MDIForm

    Private Shared Sub Program()
        If mdi IsNot Nothing AndAlso Not mdi.IsDisposed AndAlso fDRAVIRIO IsNot Nothing AndAlso fDRAVIRIO.MdiParent Is mdi Then Exit Sub
        Assert.Empty(DialogAnswers.During(Sub() mdi = TestApp.LoadProgram()))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The search dialog from the main window's menu, on tab nTab (a click on the tab), with the
    ''' options of the repertory tab as they first come: keywords, synonyms, no chapter word, no
    ''' remedy count, results by book.
    ''' </summary>
    Private Shared Function OpenSearch(ByVal nTab As Integer) As FrmSearch
        Program()
        fDRAVIRIO.Newcase(False, True)
        fDRAVIRIO.MnuSearch.PerformClick()
        fSrch.TabStrip.SelectedIndex = nTab
        ProgramCopy.Invoke(fSrch, "TabStrip_ClickEvent", fSrch.TabStrip, EventArgs.Empty)
        fSrch.OptKeywords.Checked = True
        fSrch.ChkSynonym.Checked = True
        fSrch.ChkChapter.Checked = False
        fSrch.ChkRem.Checked = False
        fSrch.RadDispRepBook.Checked = True
        fSrch.ChkAutoCombine.Checked = False
        Return fSrch
    End Function

    ''' <summary>Types the text and clicks Search; returns the messages shown.</summary>
    Private Shared Function Search(ByVal sText As String) As List(Of String)
        Using answers As New DialogAnswers
            fSrch.Text1.Text = sText
            fSrch.Command12.PerformClick()
            Return answers.Messages
        End Using
    End Function

    ''' <summary>Double-clicks the node of that text in a tree of the dialog (its handler by name).</summary>
    Private Shared Sub Pick(ByVal tv As TreeView, ByVal sHandler As String, ByVal sText As String)
        tv.SelectedNode = All(tv.Nodes).First(Function(n) n.Text = sText)
        ProgramCopy.Invoke(fSrch, sHandler, tv, EventArgs.Empty)
    End Sub

    Private Shared Function All(ByVal nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return nodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(All(n.Nodes)))
    End Function

    ''' <summary>The results tree the search tab shows, "book:chapter,chapter;book:...".</summary>
    Private Shared Function ResultTree() As String
        Dim tv As TreeView = If(fDRAVIRIO.TvwMMSearch.Visible, fDRAVIRIO.TvwMMSearch, fDRAVIRIO.TreeView5)
        Return String.Join(";", tv.Nodes.Cast(Of TreeNode).Select(Function(b) b.Text & ":" & String.Join(",", b.Nodes.Cast(Of TreeNode).Select(Function(c) c.Text))))
    End Function

    ''' <summary>The rubrics the rubric pane shows for the selected result, in order.</summary>
    Private Shared Function Shown() As String()
        Return SrchSymp.Where(Function(s) Not String.IsNullOrEmpty(s.strRubric)).Select(Function(s) s.strRubric).ToArray()
    End Function

    ''' <summary>The hits of the last search as "chapter.rubric", or "book.chapter" for books.</summary>
    Private Shared Function Hits(Optional ByVal bBooks As Boolean = False) As String()
        Return srchLookup.Cast(Of SLU)().Select(Function(h) If(bBooks, h.nBk & "." & h.nCh, h.nCh & "." & h.nSc)).Distinct().OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>The remedy codes (grade * 10000 + remedy) of the first rubric of the first clipboard.</summary>
    Private Shared Function FirstClipboard() As Integer()
        Dim d As ClipItem = ClipData(0, 0)
        If d.Counter = 0 Then Return New Integer() {}
        Return Enumerable.Range(d.Firstrem, d.Lastrem - d.Firstrem + 1).Select(Function(i) ClipRem(i).iCodeRem).OrderBy(Function(n) n Mod 10000).ToArray()
    End Function

    ' J4: the repertory keyword search; an empty search field finds nothing and the dialog stays.
    <Fact>
    Public Sub SearchDialog_Keywords_ShowTheRubricsFoundOnTheSearchTab()
        OpenSearch(0)
        Assert.Equal({"No items found"}, Search(""))
        Assert.True(fSrch.Visible)

        Assert.Empty(Search("pain"))
        Assert.False(fSrch.Visible)
        Assert.Equal(5, nTabCtlIndex)
        Assert.Equal("Combined:Head;Practical:Extremities;Sherr Qrep:", ResultTree())
        Assert.True(fDRAVIRIO.PnlRep.Visible)
        Assert.Equal({"Pain", "Pain; morning", "Pain; forehead", "Pain; forehead; stooping agg."}, Shown())
        fDRAVIRIO.TreeView5.SelectedNode = fDRAVIRIO.TreeView5.Nodes(1).Nodes(0)
        Assert.Equal({"Pain", "Pain; knee", "Pain; knee; walking agg."}, Shown())
        Assert.Equal("Practical, Extremities", fDRAVIRIO.SRepLabel.Text)
        fDRAVIRIO.PicDisplay.Refresh()

        ' The first book with hits is the one shown ("knee": Practical only).
        OpenSearch(0)
        Assert.Empty(Search("knee"))
        Assert.Equal("Practical, Extremities", fDRAVIRIO.SRepLabel.Text)
        Assert.Equal({"Pain; knee", "Pain; knee; walking agg."}, Shown())
    End Sub

    ' J4: themes and My Connections (the rubrics marked with them), and remedies by family,
    ' kingdom, miasm or state; the second chapter of a theme search shows its own rubrics.
    <Theory>
    <InlineData("Themes", "Sensitivity", "Combined:Mind;Practical:;Sherr Qrep:", "Anxiety; about health|Weeping; consolation agg.")>
    <InlineData("Themes", "Anticipation", "Combined:Mind,Sleep;Practical:;Sherr Qrep:", "Dreams; of falling")>
    <InlineData("Themes", "Anticipation|Sensitivity", "Combined:Mind,Sleep;Practical:;Sherr Qrep:", "")>
    <InlineData("Connections", "accompanied by", "Combined:Mind,Sleep;Practical:;Sherr Qrep:", "Sleeplessness")>
    <InlineData("ChkRxFamilies", "Insects|Lilies", "Remedy Search:Apis-c,Lil-n", "")>
    <InlineData("ChkRxKingdoms", "Arthropods", "Remedy Search:Apis-c", "")>
    <InlineData("ChkRxMiasm", "Cancer", "Remedy Search:Lac-v", "")>
    <InlineData("ChkRxState", "Acute", "Remedy Search:Apis-c,Ferr-r,Ros-m", "")>
    Public Sub SearchDialog_ThemesConnectionsAndRemedyGroups_ListWhatTheyMark(ByVal sMode As String, ByVal sPicks As String, ByVal sTree As String, ByVal sLastChapter As String)
        OpenSearch(If(sMode.StartsWith("ChkRx"), 2, 0))
        Dim tv As TreeView, sHandler As String
        If sMode.StartsWith("ChkRx") Then
            fSrch.TvRxSelect.Nodes.Clear()
            CType(GetType(FrmSearch).GetProperty(sMode).GetValue(fSrch), CheckBox).Checked = True
            tv = fSrch.TreRx : sHandler = "TreRx_DblClick"
        Else
            If sMode = "Themes" Then fSrch.OptThemes.Checked = True Else fSrch.OptConnections.Checked = True
            tv = fSrch.TvThemes : sHandler = "TvThemes_DoubleClick"
        End If
        For Each s As String In sPicks.Split("|"c)
            Pick(tv, sHandler, s)
        Next
        Assert.Empty(Search(""))
        Assert.Equal(sTree, ResultTree())
        If sLastChapter.Length > 0 Then
            Assert.Equal("Combined, " & sPicks, fDRAVIRIO.SRepLabel.Text) ' the book shown, then what was searched
            fDRAVIRIO.TreeView5.SelectedNode = fDRAVIRIO.TreeView5.Nodes(0).LastNode
            Assert.Equal(sLastChapter.Split("|"c), Shown())
        End If
    End Sub

    ' A connection whose rubric was renamed is repaired when the user agrees; the search goes on
    ' through the file written again, which leaves out an entry with no links left.
    <Fact>
    Public Sub ConnectionsSearch_GoesOnAfterARepair()
        OpenSearch(0)
        Dim sFile As String = Path.Combine(sAppPath.TrimEnd("\"c), "Data", "CON00901.bin")
        Dim old As Byte() = File.ReadAllBytes(sFile)
        Try
            Dim c(1) As Connection
            c(0).Initialize() : c(0).strRubric = "Anxiety" : c(0).sConnection = Enumerable.Repeat(vbNullChar, 11).ToArray()
            c(1).Initialize() : c(1).nIndex = 8 : c(1).strRubric = "Weeping, old name" : c(1).sConnection(0) = "accompanied by"
            acConnections = c
            StreamWriteConnections(CShort(901))
            fSrch.OptConnections.Checked = True
            Pick(fSrch.TvThemes, "TvThemes_DoubleClick", "accompanied by")
            Using answers As New DialogAnswers With {.Answer = "Yes"}
                fSrch.Command12.PerformClick()
                Assert.Single(answers.Messages)
            End Using
            Assert.Equal("Combined:Mind,Sleep;Practical:;Sherr Qrep:", ResultTree())
        Finally
            File.WriteAllBytes(sFile, old)
        End Try
    End Sub

    ' J4: the materia medica search lists the books and their chapters found; with auto-combine
    ' the remedies of those chapters become a rubric of the first clipboard.
    <Fact>
    Public Sub SearchDialog_MateriaMedica_ShowsTheChaptersAndAutoCombinesTheirRemedies()
        OpenSearch(1).ChkAutoCombine.Checked = True
        Assert.Empty(Search("fear"))
        Assert.True(fDRAVIRIO.TvwMMSearch.Visible)
        Assert.Contains("Fear that something will happen", fDRAVIRIO.RtbMM2.Text)
        fDRAVIRIO.TvwMMSearch.SelectedNode = fDRAVIRIO.TvwMMSearch.Nodes(1)
        Assert.Equal("Sample Materia Medica:Calx Viridis,Lilium Nocturnum;Sample Provings:Apis Caerulea,Lac Vulpinum", ResultTree())
        Assert.Equal("fear", ClipSymp(0, 0).strRubric.TrimEnd()) ' the search text, one line
        Assert.Equal({10001, 10003, 10006, 10007}, FirstClipboard()) ' Calx-v, Lil-n, Apis-c, Lac-v
        fSrch.ChkAutoCombine.Checked = False
    End Sub

    ' J4: materia medica results by remedy, searched with the main window on another tab; a remedy
    ' shows its chapter.
    <Fact>
    Public Sub SearchDialog_MateriaMedicaByRemedy_ShowsTheRemedysChapter()
        OpenSearch(1).RbDisplayRemedy.Checked = True
        fDRAVIRIO.BuildDisplay(1)
        Try
            Assert.Empty(Search("night"))
            Assert.True(fDRAVIRIO.TvwMMSearch.Visible)
            Assert.False(fDRAVIRIO.TreeView5.Visible) ' the empty repertory tree isn't laid over it
            Assert.Equal("Ferrum roseum:Ferrum roseum;Lac vulpinum:Lac vulpinum;Lilium nocturnum:Lilium nocturnum", ResultTree())
            fDRAVIRIO.TvwMMSearch.SelectedNode = fDRAVIRIO.TvwMMSearch.Nodes(1)
            Assert.Contains("Cramps in the calves at night", fDRAVIRIO.RtbMM2.Text)
            Combine("night", "OptCurrent", "") ' the remedy shown
            Assert.Equal({10007}, FirstClipboard())
        Finally
            fSrch.RbDisplayBook.Checked = True
        End Try
    End Sub

    ' J5: quick search in the book of the selected chapter; a word of fewer than 3 letters is
    ' refused; Open shows the rubric chosen in its chapter.
    <Fact>
    Public Sub QuickSearch_ListsTheRubrics_AndOpensTheOneChosen()
        Program()
        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(0).Nodes(2)
        fDRAVIRIO.MnuQSearch.PerformClick()
        Using q As FrmQSearch = Application.OpenForms.OfType(Of FrmQSearch)().Last()
            Assert.Equal("Combined", q.Text)
            q.TextBox1.Text = "an"
            q.Button1.PerformClick()
            Assert.True(q.PnlMessage.Visible)
            Assert.Equal("You must type at least 3 characters for each word", ProgramCopy.GetField(q, "sMsg1"))
            Assert.Equal(0, q.ListView1.Items.Count)

            q.TextBox1.Text = "anxiety evening"
            q.Button1.PerformClick()
            Assert.Equal({"Mind: Anxiety; evening", "Mind: Anxiety; evening; in bed"}, q.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & ": " & i.SubItems(1).Text))
            q.ListView1.Items(1).Selected = True
            q.Button3.PerformClick()
            Assert.False(q.Visible)
        End Using
        Assert.Equal(901, nLoadedChapter)
        Assert.Equal(2, fDRAVIRIO.VScrollBar1.Value)
        Assert.True(recSymptom(2).bHighlight)
        recSymptom(2).bHighlight = False
    End Sub

    ' J8: the rubric of the search results searched again in the displayed chapter, the book or all
    ' books and combined into the first clipboard, with the grades the dialog asks for; a repertory
    ' search ("of": Combined Mind and Sleep, Practical Mind) or a materia medica one ("fear";
    ' "night" shows Ferrum roseum first). A rubric without a name adds nothing; with "only remedies
    ' in all rubrics" the remedies common to the rubrics, or to the books of materia medica.
    <Theory>
    <InlineData(0, "of", "of", "OptCurrent", "OptGrade1", New Integer() {10003, 10007})>
    <InlineData(0, "of", "of", "OptRepertory", "OptLow", New Integer() {10003, 20004, 10006, 20007})>
    <InlineData(0, "of", "of", "OptAll", "OptHigh", New Integer() {10001, 10003, 20004, 10006, 30007})>
    <InlineData(0, "of", "", "OptAll", "OptHigh", New Integer() {})>
    <InlineData(0, "anxiety evening", "anxiety evening", "OptAll+OptCommRemedy", "OptHigh", New Integer() {20001})>
    <InlineData(1, "fear", "fear", "OptRepertory", "", New Integer() {10001, 10003})>
    <InlineData(1, "fear", "fear", "OptAll", "", New Integer() {10001, 10003, 10006, 10007})>
    <InlineData(1, "night", "night", "OptCurrent", "", New Integer() {10002})>
    <InlineData(1, "night", "night", "OptAll+OptCommRemedy", "", New Integer() {})>
    Public Sub CombineSearchResults_PutsTheRemediesOfTheScopeIntoAClipboard(ByVal nTab As Integer, ByVal sSearch As String, ByVal sRubric As String, ByVal sScope As String, ByVal sGrade As String, ByVal anRemedies As Integer())
        OpenSearch(nTab)
        Assert.Empty(Search(sSearch))
        fPr = Nothing ' as in a session that has shown no progress yet
        Assert.Equal(sSearch, Combine(sRubric, sScope, sGrade))
        Assert.True(mdi.Enabled AndAlso fSrch.Enabled, "the windows stay usable after the dialog")
        Assert.Equal(If(sRubric = "", Nothing, sRubric), ClipSymp(0, 0).strRubric)
        Assert.Equal(anRemedies, FirstClipboard())
    End Sub

    ' J8: materia medica results combined into a default clipboard other than the first: the
    ' rubric goes to it and to the first clipboard, named after the book.
    <Fact>
    Public Sub CombineSearchResults_OfMateriaMedica_IntoAnotherDefaultClipboard()
        OpenSearch(1)
        Assert.Empty(Search("night"))
        fDRAVIRIO.aCPHL.Add("CB3")
        Try
            Combine("night", "OptAll", "")
        Finally
            fDRAVIRIO.aCPHL.Clear()
        End Try
        Assert.Equal("night", ClipSymp(3, 0).strRubric)
        Assert.Equal("night", ClipSymp(0, 0).strRubric)
        Assert.Equal("Sample Materia Medica", ClipData(0, 0).Book)
    End Sub

    ' J8: search results combined into the first clipboard while its window is open: the window
    ' draws the rubric added (its rows as last drawn), of repertory or materia medica results.
    <Theory>
    <InlineData(0, "pain")>
    <InlineData(1, "night")>
    Public Sub CombineSearchResults_IntoAnOpenClipboard_AreShownThere(ByVal nTab As Integer, ByVal sSearch As String)
        OpenSearch(nTab)
        Assert.Empty(Search(sSearch))
        Combine("first", "OptCurrent", "")
        fDRAVIRIO.OpenClipboard(0)
        ' The window's clipboard strip counts the rubrics as they are when it is drawn last.
        Dim bStripCounted As Boolean = False
        AddHandler CType(cClipForm("C0"), FrmClip).PicClips.Paint, Sub() bStripCounted = ClipSymp.GetUpperBound(1) > 0 AndAlso ClipSymp(0, 1).strRubric = "second"
        Combine("second", "OptCurrent", "")
        Assert.Equal("second", ClipSymp(0, 1).strRubric)
        Dim drawn As Drawing.RectangleF() = CType(ProgramCopy.GetField(cClipForm("C0"), "arrCRep"), Drawing.RectangleF())
        Assert.True(drawn.Length > 1 AndAlso drawn(1).Width > 0, "the rubric added is drawn")
        Assert.True(bStripCounted, "the clipboard strip counts the rubric added")
    End Sub

    ' J8: after a search that found nothing, Combine leaves the clipboards as they are, and the
    ' next combine of found results lands whole.
    <Theory>
    <InlineData(0, "pain")>
    <InlineData(1, "night")>
    Public Sub CombineSearchResults_AfterNothingWasFound_AddNothing(ByVal nTab As Integer, ByVal sSearch As String)
        OpenSearch(nTab)
        Assert.Equal({"No items found"}, Search("zebra"))
        Combine("nothing", "OptCurrent", "")
        Assert.Equal(0, ClipData(0, 0).Counter)
        Assert.Empty(Search(sSearch))
        Combine("found", "OptCurrent", "")
        Assert.Equal("found", ClipSymp(0, 0).strRubric)
        Assert.True(ClipData(0, 0).Lastrem >= ClipData(0, 0).Firstrem, "the rubric has its remedies")
    End Sub

    ''' <summary>
    ''' Search > Combine, answering its dialog (FrmCboRubric) with the rubric, the options checked
    ''' ("+" between them) and the grade; returns the rubric the dialog offered.
    ''' </summary>
    Private Shared Function Combine(ByVal sRubric As String, ByVal sOptions As String, ByVal sGrade As String) As String
        Dim sOffered As String = Nothing
        Using answers As New DialogAnswers
            answers.FormAnswer = Function(f)
                                     Dim c As FrmCboRubric = TryCast(f, FrmCboRubric)
                                     If c Is Nothing Then Return False
                                     sOffered = c.TxtRubric.Text
                                     c.TxtRubric.Text = sRubric
                                     c.OptAllRemedy.Checked = True
                                     For Each sOption As String In sOptions.Split("+"c)
                                         CType(GetType(FrmCboRubric).GetProperty(sOption).GetValue(c), RadioButton).Checked = True
                                     Next
                                     If sGrade.Length > 0 Then CType(GetType(FrmCboRubric).GetProperty(sGrade).GetValue(c), RadioButton).Checked = True
                                     c.CmdOK.PerformClick()
                                     Return True
                                 End Function
            fDRAVIRIO.MnuCopySearch.PerformClick()
            Assert.Empty(answers.Messages)
        End Using
        Return sOffered
    End Function

    ' J20: the rubrics of a chapter with remedies by an author, and the list saved; with no author
    ' chosen the search asks for one.
    <Fact>
    Public Sub AuthorSearch_ListsTheAuthorsRubrics_AndSavesTheList()
        Program()
        fDRAVIRIO.MnuAuthorSearch.PerformClick()
        Using a As FrmAuthorSearch = Application.OpenForms.OfType(Of FrmAuthorSearch)().Last(), answers As New DialogAnswers
            a.TreeView1.SelectedNode = a.TreeView1.Nodes(0).Nodes(2)
            a.ListBox1.SelectedIndex = -1
            a.Button1.PerformClick()
            Assert.Equal({"Select an author"}, answers.Messages)

            a.ListBox1.SelectedItem = "3" & vbTab & "C. Writer"
            a.Button1.PerformClick()
            Assert.Equal("2 found", answers.Messages.Last())
            Assert.Equal({"Dreams: Ros-m", "Dreams; of falling: Ros-m"}, a.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & ": " & i.SubItems(1).Text))

            answers.FilePath = Path.Combine(Path.GetTempPath(), "authors-" & Guid.NewGuid().ToString("N") & ".txt")
            a.Button2.PerformClick()
            Assert.Equal({"Dreams; Ros-m", "Dreams; of falling; Ros-m"}, File.ReadAllLines(answers.FilePath).Where(Function(l) l.Length > 0))
            Assert.Equal(2, answers.Messages.Count)
        End Using
    End Sub

    ' J22: the dictionary tab lists the terms and shows a term's definition; the search dialog's
    ' dictionary finds the terms whose definition has the word, shown on the search tab; an empty
    ' word finds nothing.
    <Fact>
    Public Sub Dictionary_ShowsTheTerms_AndFindsThemByAWordOfTheirDefinition()
        Program()
        fDRAVIRIO.TabControl2.SelectedIndex = 3
        Dim terms As TreeView = fDRAVIRIO.TreeView4
        Assert.Equal({"Aggravation", "Amelioration", "Modality", "Proving", "Rubric"}, terms.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        terms.SelectedNode = terms.Nodes(3)
        Assert.Contains("The trial of a substance on healthy people", fDRAVIRIO.RtbMM2.Text)

        OpenSearch(3)
        Assert.Equal({"No items found"}, Search(""))
        Assert.Empty(Search("symptom"))
        Assert.True(fDRAVIRIO.TvwMMSearch.Visible)
        Assert.True(fDRAVIRIO.RtbMM2.Visible)
        Assert.Equal("Dictionary:Amelioration,Modality,Rubric", ResultTree())
        fDRAVIRIO.TvwMMSearch.SelectedNode = fDRAVIRIO.TvwMMSearch.Nodes(0).Nodes(1)
        Assert.Contains("A circumstance that makes a symptom better or worse", fDRAVIRIO.RtbMM2.Text)
    End Sub

    ' The keyword search: every word in one rubric, synonyms (XRef.dat) and stems added, "or" and
    ' "not" lines, the first word naming the chapter, a least number of remedies, the last word of
    ' the index, and the trial, which searches the first word only. Shown by all, "All" shows every
    ' rubric found, a book its own and a chapter its own.
    <Theory>
    <InlineData("anxiety evening", "", "901.1 901.2")>
    <InlineData("anxiety", "", "1001.0 1001.1 1001.2 901.0 901.1 901.2 901.3 901.4 901.5")>
    <InlineData("anxiety", "no synonyms", "1001.0 1001.1 901.0 901.1 901.2 901.3")>
    <InlineData("heav", "", "902.5")>
    <InlineData("pain or not knee", "", "1002.0 902.0 902.1 902.2 902.3")>
    <InlineData("head pain", "chapter", "902.0 902.1 902.2 902.3")>
    <InlineData("pain", "3 remedies", "1002.0 902.0")>
    <InlineData("weeping", "", "901.8 901.9")>
    <InlineData("anxiety evening", "no synonyms, trial", "1001.0 1001.1 901.0 901.1 901.2 901.3")>
    <InlineData("of", "by all", "1001.2 901.5 903.3")>
    Public Sub KeywordSearch_FindsTheRubricsTheQueryAsks(ByVal sQuery As String, ByVal sOptions As String, ByVal sHits As String)
        OpenSearch(0)
        fSrch.ChkSynonym.Checked = Not sOptions.Contains("no synonyms")
        fSrch.ChkChapter.Checked = sOptions.Contains("chapter")
        fSrch.ChkRem.Checked = sOptions.Contains("remedies")
        fSrch.NumericUpDown2.Value = 3
        fSrch.RadDispRepAll.Checked = sOptions.Contains("by all")
        Dim bWasFull As Boolean = bFull
        bFull = Not sOptions.Contains("trial")
        Try
            Assert.Empty(Search(sQuery))
        Finally
            bFull = bWasFull
        End Try
        If sOptions.Contains("chapter") Then
            Assert.Equal("Combined:Head;Practical:;Sherr Qrep:", ResultTree())
        Else
            Assert.Equal(sHits.Split(" "c), Hits())
        End If
        If sOptions.Contains("by all") Then
            Assert.Equal("All:;Combined:Mind,Sleep;Practical:Mind;Sherr Qrep:", ResultTree())
            Assert.Equal({"Fear; of disease", "Dreams; of falling", "Fear; of falling"}, Shown())
            fDRAVIRIO.TreeView5.SelectedNode = fDRAVIRIO.TreeView5.Nodes(1)
            Assert.Equal({"Fear; of disease", "Dreams; of falling"}, Shown())
            fDRAVIRIO.TreeView5.SelectedNode = fDRAVIRIO.TreeView5.Nodes(1).Nodes(0)
            Assert.Equal({"Fear; of disease"}, Shown())
        End If
        fSrch.ChkChapter.Checked = False
        fSrch.RadDispRepBook.Checked = True
    End Sub

    ' The materia medica search finds the words together in a section (the default), a paragraph
    ' ("=") or a sentence ("#").
    <Theory>
    <InlineData("fear disease", "51.3 52.3")>
    <InlineData("weeping=anxiety", "51.3")>
    <InlineData("weeping#anxiety", "")>
    <InlineData("and hands", "51.4")>
    Public Sub MateriaMedicaSearch_FindsTheWordsInTheSamePlace(ByVal sQuery As String, ByVal sHits As String)
        OpenSearch(1)
        Dim messages As List(Of String) = Search(sQuery)
        If sHits = "" Then
            Assert.Equal({"No items found"}, messages)
        Else
            Assert.Empty(messages)
            Assert.Equal(sHits.Split(" "c), Hits(True))
        End If
    End Sub

    ' Quick search: at most three words, the last word of the index, and a book whose index is in
    ' the second set (Index32).
    <Theory>
    <InlineData(0, "fear of disease now", "A maximum of 3 words can be used to search", "")>
    <InlineData(0, "weeping", "", "Mind: Weeping|Mind: Weeping; consolation agg.")>
    <InlineData(1, "pain knee", "", "Extremities: Pain; knee|Extremities: Pain; knee; walking agg.")>
    Public Sub QuickSearch_FollowsItsRules(ByVal nBook As Integer, ByVal sQuery As String, ByVal sMessage As String, ByVal sRows As String)
        Program()
        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(nBook).Nodes(0)
        fDRAVIRIO.MnuQSearch.PerformClick()
        Using q As FrmQSearch = Application.OpenForms.OfType(Of FrmQSearch)().Last(), answers As New DialogAnswers
            q.TextBox1.Text = sQuery
            q.Button1.PerformClick()
            Assert.Empty(answers.Messages)
            Assert.Equal(sMessage.Length > 0, q.PnlMessage.Visible)
            If sMessage.Length > 0 Then Assert.Equal(sMessage, ProgramCopy.GetField(q, "sMsg1"))
            Assert.Equal(sRows.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries), q.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & ": " & i.SubItems(1).Text))
        End Using
    End Sub

    ' The author search in a book: its chapters' rubrics, named by chapter; in a book whose remedies
    ' have their authors (SDA) and publications listed, a remedy's own author counts only with
    ' "Only author for this remedy", else its publications.
    <Theory>
    <InlineData(0, "1" & vbTab & "A. Example", False, 18)>
    <InlineData(1, "2" & vbTab & "B. Sample", True, 4)>
    <InlineData(1, "2" & vbTab & "B. Sample", False, 0)>
    Public Sub AuthorSearch_InABook_FollowsTheRecordsOfItsRemedies(ByVal nBook As Integer, ByVal sAuthor As String, ByVal bOwnAuthor As Boolean, ByVal nFound As Integer)
        Program()
        fDRAVIRIO.MnuAuthorSearch.PerformClick()
        Using a As FrmAuthorSearch = Application.OpenForms.OfType(Of FrmAuthorSearch)().Last(), answers As New DialogAnswers
            a.TreeView1.SelectedNode = a.TreeView1.Nodes(nBook)
            a.ListBox1.SelectedItem = sAuthor
            a.CheckBox1.Checked = bOwnAuthor
            a.Button1.PerformClick()
            Assert.Equal({nFound & " found"}, answers.Messages)
            Assert.Equal(nFound, a.ListView1.Items.Count)
            Assert.All(a.ListView1.Items.Cast(Of ListViewItem), Sub(i) Assert.StartsWith("Chapter ", i.Text))
        End Using
    End Sub
End Class
