Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Clipboards and analysis, run from the main window behind the licence on the sample data:
''' rubrics gathered into clipboards and arranged there (J9), repertorised (J10), analysed one or
''' several clipboards at a time (J12), copied and printed (J13), the polarity display (J14) and
''' the insights (J15). The scores are checked against the grades of the sample repertory.
''' </summary>
Public Class AnalysisJobTests

    Private Shared mdi As MDIForm

    Private Shared Sub Program()
        If mdi IsNot Nothing AndAlso Not mdi.IsDisposed AndAlso fDRAVIRIO IsNot Nothing AndAlso fDRAVIRIO.MdiParent Is mdi Then Exit Sub
        DialogAnswers.During(Sub() mdi = TestApp.LoadProgram())
        Application.DoEvents()
    End Sub

    ''' <summary>The remedies and grades of a rubric, read from the sample repertory's source text.</summary>
    Private Shared Function SampleGrades(ByVal chapter As Integer, ByVal rubric As String) As Dictionary(Of String, Integer)
        Dim bIn As Boolean = False
        For Each line As String In File.ReadLines(Path.Combine(TestApp.BuildDir, "..", "GalroVex", "data", "gen", "rubrics.txt"))
            If line.StartsWith("chapter ") Then bIn = (line.Substring(8).Trim() = chapter.ToString()) : Continue For
            Dim p() As String = line.Split(ControlChars.Tab)
            If bIn AndAlso p.Length > 1 AndAlso p(0) = rubric Then Return p(1).Split(","c).Select(Function(r) r.Trim().Split(" "c)).ToDictionary(Function(r) r(0), Function(r) CInt(r(1)))
        Next
        Throw New ArgumentException(rubric)
    End Function

    ''' <summary>
    ''' Clipboard n made current from the Case menu, the given rubrics of the chapter copied into
    ''' it from the main window's rubric pane as a double click copies them (which hides the
    ''' clipboard's window), and its window opened again from the menu.
    ''' </summary>
    Private Shared Function CaseClipboard(ByVal n As Integer, ByVal chapter As Integer, ParamArray rubrics() As String) As FrmClip
        fDRAVIRIO.TabControl2.SelectedIndex = 0
        fDRAVIRIO.TreeView1.SelectedNode = TVFindvalue(fDRAVIRIO.TreeView1, chapter, "Chaptercode")
        fDRAVIRIO.MnuClipboards.MenuItems(n).PerformClick()
        For Each s As String In rubrics
            fDRAVIRIO.CopyRubric(recSymptom, Array.FindIndex(recSymptom, Function(r) r.strRubric = s))
        Next
        fDRAVIRIO.MnuClipboards.MenuItems(n).PerformClick()
        Return CType(cClipForm("C" & n), FrmClip)
    End Function

    ''' <summary>The rubrics of clipboard n, in order, each with its weight and marks.</summary>
    Private Shared Function Rubrics(ByVal n As Integer) As String
        Dim l As New List(Of String)
        For j As Integer = 0 To ClipSymp.GetUpperBound(1)
            If String.IsNullOrEmpty(ClipSymp(n, j).strRubric) Then Continue For
            With ClipData(n, j)
                l.Add(ClipSymp(n, j).strRubric & " " & .Weight & If(.Caus, " caus", "") & If(.Elim, " elim", "") & If(.RuleOut, " rule out", ""))
            End With
        Next
        Return String.Join(", ", l)
    End Function

    ''' <summary>Selects rubric row j of the clipboard as a left click on it does.</summary>
    Private Shared Sub ClickRubric(ByVal fc As FrmClip, ByVal j As Integer)
        fc.PicDisplay.Refresh()
        Dim r As Drawing.RectangleF = CType(ProgramCopy.GetField(fc, "arrCRep"), Drawing.RectangleF())(j)
        ProgramCopy.Invoke(fc, "PicDisplay_MouseUp", fc.PicDisplay, New MouseEventArgs(MouseButtons.Left, 1, CInt(r.X + 2), CInt(r.Y + r.Height / 2), 0))
    End Sub

    ''' <summary>The remedies FrmRepert shows, in its order, as "abbreviation rubrics/score".</summary>
    Private Shared Function Shown(ByVal fr As FrmRepert) As String
        Return String.Join(", ", fr.assort.Where(Function(a) a.Val0 > 0).Select(Function(a) a.sAbb & " " & a.Val0 & "/" & a.Val2))
    End Function

    ''' <summary>Clipboard 0 with Anxiety, Fear and Irritability (weight 3), repertorised from its window.</summary>
    Private Shared Function Repertorised(ByRef fc As FrmClip) As FrmRepert
        fDRAVIRIO.Newcase(False, True)
        fc = CaseClipboard(0, 901, "Anxiety", "Fear", "Irritability")
        ClickRubric(fc, 2)
        fc.MnuWt3.PerformClick()
        ProgramCopy.Invoke(fc, "TsbRep_Click", fc, EventArgs.Empty)
        Dim fr As FrmRepert = CType(cRepertForm("R0"), FrmRepert)
        ' "None" clears the filters, which a new chart window keeps from an earlier one.
        fr.Combo3.SelectedIndex = 8
        fr.Combo3.SelectedIndex = 0
        fr.Combo1.SelectedIndex = 0
        fr.Combo2.SelectedIndex = 0
        Return fr
    End Function

    <Fact>
    Public Sub ClipboardJob_RubricsAreArrangedMarkedCopiedAndCombined()
        Program()
        fDRAVIRIO.Newcase(False, True)
        Dim fc As FrmClip = CaseClipboard(0, 901, "Anxiety", "Fear", "Irritability")
        Assert.True(fc.Visible)
        Assert.Equal("Anxiety 1, Fear 1, Irritability 1", Rubrics(0))
        ' Irritability up one place, weight 3 and causative; Fear eliminative.
        ClickRubric(fc, 2)
        fc.MnuMoveUp.PerformClick()
        fc.MnuWt3.PerformClick()
        fc.MnuCaus.PerformClick()
        ClickRubric(fc, 2)
        fc.MnuElim.PerformClick()
        Assert.Equal("Anxiety 1, Irritability 3 caus, Fear 1 elim", Rubrics(0))
        ' Deleted and brought back by Undo.
        fc.MnuRemCB.PerformClick()
        Assert.Equal("Anxiety 1, Irritability 3 caus", Rubrics(0))
        fc.MnuUndo.PerformClick()
        Assert.Equal("Anxiety 1, Irritability 3 caus, Fear 1 elim", Rubrics(0))
        ' Copied into the open clipboard 2.
        CaseClipboard(1, 901)
        ClickRubric(fc, 0)
        bChangedClipboards = False
        fc.MnuCopy2.PerformClick()
        Assert.Equal("Anxiety 1", Rubrics(1))
        Assert.True(bChangedClipboards)
        ' Uncombining a rubric that was never combined is refused; combining two of them with the
        ' remedies they share makes one rubric in their place, which uncombines again.
        Dim said As List(Of String) = DialogAnswers.During(Sub() fc.MnuUncombine.PerformClick())
        Assert.Equal({"This is not a combined rubric"}, said)
        ClickRubric(fc, 1)
        Dim answers As New DialogAnswers With {.FormAnswer = Function(f)
                                                              Dim d As FrmCboRubric = CType(f, FrmCboRubric)
                                                              d.OptCommRemedy.Checked = True
                                                              d.OptHigh.Checked = True
                                                              ProgramCopy.Invoke(d, "CmdOK_Click", d, EventArgs.Empty)
                                                              Return True
                                                          End Function}
        Using answers
            ClipSymp(0, 0).bHighlight = True
            fc.MnuCombSel.PerformClick()
        End Using
        Assert.Empty(answers.Messages)
        Assert.Equal("Fear 1 elim, Anxiety/Irritability 1", Rubrics(0))
        ClickRubric(fc, 1)
        fc.MnuUncombine.PerformClick()
        Assert.Equal("Fear 1 elim, Anxiety 1, Irritability 3 caus", Rubrics(0))
    End Sub

    Public Shared ReadOnly Combinations As New TheoryData(Of Boolean, String, String, String) From {
        {False, "OptGrade1", "Irritability", "calx-v1 ferr-r1 lil-n1 ros-a1 sep-al1"},
        {False, "OptHigh", "Irritability", "calx-v3 ferr-r2 lil-n1 ros-a1 sep-al3"},
        {False, "OptLow", "Irritability", "calx-v3 ferr-r2 lil-n1 ros-a1 sep-al2"},
        {True, "OptGrade1", "Irritability", "ferr-r1 sep-al1"},
        {True, "OptGrade1", "Fear", ""}}

    ''' <summary>
    ''' Anxiety combined with a second rubric: all their remedies or only those of both, each at
    ''' grade 1, the highest or the lowest of its grades; with no remedy in common the code says so
    ''' and leaves the clipboards as they were.
    ''' </summary>
    <Theory, MemberData(NameOf(Combinations))>
    Public Sub CombinedRubric_TakesTheChosenRemediesAndGrades(ByVal bCommon As Boolean, ByVal sGrade As String, ByVal sSecond As String, ByVal sRemedies As String)
        Program()
        fDRAVIRIO.Newcase(False, True)
        If sRemedies = "" Then CaseClipboard(1, 901, "Anxiety", "Fear", "Irritability")
        Dim fc As FrmClip = CaseClipboard(0, 901, "Anxiety", sSecond)
        fc.MnuSelAll.PerformClick()
        Using answers As New DialogAnswers With {.FormAnswer = Function(f)
                                                                Dim d As FrmCboRubric = CType(f, FrmCboRubric)
                                                                If bCommon Then d.OptCommRemedy.Checked = True Else d.OptAllRemedy.Checked = True
                                                                CType(ProgramCopy.GetField(d, "_" & sGrade), RadioButton).Checked = True
                                                                ProgramCopy.Invoke(d, "CmdOK_Click", d, EventArgs.Empty)
                                                                Return True
                                                            End Function}
            fc.MnuCombSel.PerformClick()
            Assert.Equal(If(sRemedies = "", {"No matching remedies"}, {}), answers.Messages.ToArray())
        End Using
        If sRemedies = "" Then
            Assert.Equal("Anxiety 1, " & sSecond & " 1", Rubrics(0))
            Assert.Equal("Anxiety 1, Fear 1, Irritability 1", Rubrics(1)) ' another clipboard keeps its rubrics
        Else
            Assert.Equal("Anxiety/" & sSecond & " 1", Rubrics(0))
            Dim l As New List(Of String)
            For k As Integer = ClipData(0, 0).Firstrem To ClipData(0, 0).Lastrem
                l.Add(fDRAVIRIO.RemedyAbbrev(ClipRem(k).iCodeRem).ToLower & GetGradeValue(ClipRem(k).iCodeRem))
            Next
            l.Sort()
            Assert.Equal(sRemedies, String.Join(" ", l))
        End If
    End Sub

    <Fact>
    Public Sub RepertoriseJob_ShowsTheSampleGradesScores()
        Program()
        Dim fc As FrmClip = Nothing
        Dim fr As FrmRepert = Repertorised(fc)
        Assert.True(fr.Visible)
        ' Totality: each remedy's number of rubrics and sum of grades, the most rubrics first,
        ' then the highest sum, then by name.
        Dim score As New Dictionary(Of String, Integer())
        For Each s As String In {"Anxiety", "Fear", "Irritability"}
            For Each g As KeyValuePair(Of String, Integer) In SampleGrades(901, s)
                If Not score.ContainsKey(g.Key) Then score(g.Key) = {0, 0}
                score(g.Key)(0) += 1
                score(g.Key)(1) += g.Value
            Next
        Next
        Dim expected As String = String.Join(", ", score.OrderByDescending(Function(k) k.Value(0)).ThenByDescending(Function(k) k.Value(1)).ThenBy(Function(k) k.Key, StringComparer.CurrentCulture).Select(Function(k) k.Key & " " & k.Value(0) & "/" & k.Value(1)))
        Assert.Equal(expected, Shown(fr))
        Assert.Equal("Sep-al 2/5, Ferr-r 2/4, Apis-c 1/3, Calx-v 1/3, Lac-v 1/2, Lil-n 1/1, Ros-a 1/1, Ros-m 1/1", Shown(fr))
        ' "Selected remedies" with none selected keeps them all.
        fr.Combo3.SelectedIndex = 8
        Assert.Equal(expected, Shown(fr))
        fr.Combo3.SelectedIndex = 0
        ' Fear marked "rule out" in the clipboard and the chart shown again: rule out drops its
        ' remedies, and back.
        ClickRubric(fc, 1)
        fc.MnuRuleOut.PerformClick()
        fr.Close()
        ProgramCopy.Invoke(fc, "TsbRep_Click", fc, EventArgs.Empty)
        fr.TsbRuleOut.PerformClick()
        Assert.Equal("Sep-al 2/5, Ferr-r 2/4, Calx-v 1/3, Lil-n 1/1, Ros-a 1/1", Shown(fr))
        fr.TsbRuleOut.PerformClick()
        Assert.Equal(expected, Shown(fr))
        ' Find remedy lists them; the one chosen is scrolled to.
        fr.TsbFindRx.PerformClick()
        Assert.True(fr.Panel4.Visible)
        Assert.Equal(score.Keys.Select(Function(k) k.ToLower).OrderBy(Function(k) k, StringComparer.CurrentCulture), fr.ListBox1.Items.Cast(Of String))
        fr.ListBox1.SelectedItem = "ros-m"
        Assert.False(fr.Panel4.Visible)
    End Sub

    Public Shared ReadOnly Analyses As New TheoryData(Of Integer, Integer, String) From {
        {1, 1, "Sep-al 2/11, Ferr-r 2/8, Apis-c 1/3, Calx-v 1/3, Ros-a 1/3, Lac-v 1/2, Lil-n 1/1, Ros-m 1/1"},
        {2, 1, "Sep-al 2/10, Ferr-r 2/8, Apis-c 1/3, Calx-v 1/3, Lac-v 1/2, Lil-n 1/1, Ros-a 1/1, Ros-m 1/1"},
        {4, 2, "Apis-c 1/3, Lac-v 1/2, Ros-m 1/1"},
        {0, 3, "Ferr-r 2/4, Sep-al 2/5, Apis-c 1/3, Calx-v 1/3, Lac-v 1/2, Lil-n 1/1, Ros-a 1/1, Ros-m 1/1"}}

    ''' <summary>
    ''' The analyses of Combo1 and orders of Combo2 on Anxiety, Fear (eliminative) and Irritability
    ''' (weight 3), worked out by hand: weighted sums grade × weight, incidence multiplies the sum
    ''' by the number of rubrics, eliminating keeps the remedies of every eliminative rubric; the
    ''' orders are by grades, alphabetical, and by rubrics then name.
    ''' </summary>
    <Theory, MemberData(NameOf(Analyses))>
    Public Sub Analysis_ScoresAndOrdersTheRemedies(ByVal nAnalysis As Integer, ByVal nOrder As Integer, ByVal sShown As String)
        Program()
        Dim fc As FrmClip = Nothing
        Dim fr As FrmRepert = Repertorised(fc)
        ClickRubric(fc, 1)
        fc.MnuElim.PerformClick()
        fr.Combo1.SelectedIndex = nAnalysis
        fr.Combo2.SelectedIndex = nOrder
        Assert.Equal(sShown, Shown(fr))
    End Sub

    ''' <summary>
    ''' Runs a statement on the program's reference database (OledbConnection1) with the program's
    ''' OleDbCommand, which the test project names by reflection.
    ''' </summary>
    Private Shared Sub Execute(ByVal sql As String)
        OledbConnection1.Open()
        Activator.CreateInstance(GetType(FrmCVMain).Assembly.GetType("System.Data.OleDb.OleDbCommand"), sql, OledbConnection1).ExecuteNonQuery()
        OledbConnection1.Close()
    End Sub

    ''' <summary>
    ''' Ticks the items of a filter dialog (FrmClass or FrmFrequency), or clicks the periodic table
    ''' (FrmPT) at the x and y given as items, and presses Filter.
    ''' </summary>
    Private Shared Function Tick(ByVal f As Form, ByVal items() As String) As Boolean
        If TypeOf f Is FrmClass Then
            TickNodes(CType(ProgramCopy.GetField(f, "_Treeview1"), TreeView).Nodes(0).Nodes, items)
        ElseIf TypeOf f Is FrmPT Then
            ProgramCopy.Invoke(f, "PicPT_MouseDown", CType(f, FrmPT).PicPT, New MouseEventArgs(MouseButtons.Left, 1, CInt(items(0)), CInt(items(1)), 0))
        Else
            Dim l As CheckedListBox = CType(f, FrmFrequency).List1
            For k As Integer = 0 To l.Items.Count - 1
                l.SetItemChecked(k, items.Contains(CStr(l.Items(k))))
            Next
        End If
        CType(ProgramCopy.GetField(f, "_Command0"), Button).PerformClick()
        Return True
    End Function

    ''' <summary>Ticks the items named at every level of FrmClass' tree.</summary>
    Private Shared Sub TickNodes(ByVal nodes As TreeNodeCollection, ByVal items() As String)
        For Each t As TreeNode In nodes
            t.Checked = items.Contains(t.Text)
            TickNodes(t.Nodes, items)
        Next
    End Sub

    Public Shared ReadOnly Filters As New TheoryData(Of Integer, String, String) From {
        {1, "Plants", "Lil-n, Ros-a, Ros-m"},
        {1, "Animals;Dicots", "Apis-c, Lac-v, Ros-a, Ros-m, Sep-al"},
        {2, "Roses;Metals", "Calx-v, Ferr-r, Ros-a, Ros-m"},
        {4, "Frequent", "Apis-c, Ferr-r"},
        {5, "Sycosis", "Apis-c, Lil-n, Ros-m, Sep-al"},
        {6, "Chronic", "Calx-v, Lac-v, Lil-n, Sep-al"},
        {7, "Chilly", "Calx-v, Lac-v, Ros-m, Sep-al"}}

    ''' <summary>
    ''' Each filter of Combo3 keeps the remedies of what is ticked in its dialog (FrmClass for the
    ''' kingdoms, FrmFrequency for the others), by the sample remedies' classes, families, sizes,
    ''' miasms, states and generals; the caption names the kingdom and families chosen.
    ''' </summary>
    <Theory, MemberData(NameOf(Filters))>
    Public Sub Filter_KeepsTheRemediesOfWhatIsTicked(ByVal nFilter As Integer, ByVal sTicked As String, ByVal sKept As String)
        Program()
        Dim fc As FrmClip = Nothing
        Dim fr As FrmRepert = Repertorised(fc)
        Dim ticked() As String = sTicked.Split(";"c)
        Using answers As New DialogAnswers With {.FormAnswer = Function(f) Tick(f, ticked)}
            fr.Combo3.SelectedIndex = nFilter
            Assert.Empty(answers.Messages)
        End Using
        Assert.Equal(sKept, String.Join(", ", fr.assort.Where(Function(a) a.Val0 > 0).Select(Function(a) a.sAbb).OrderBy(Function(s) s, StringComparer.CurrentCulture)))
        If nFilter <= 2 Then Assert.EndsWith(String.Join(", ", ticked.OrderBy(Function(s) s)), fr.Text)
        ' The clipboard's multi-analysis keeps the same remedies.
        ProgramCopy.Invoke(fc, "TsbFamChart_Click", fc, EventArgs.Empty)
        Dim aTot() As FrmRepAnalyse.SortData = CType(ProgramCopy.GetField(cRepAnForm("R0"), "aTot"), FrmRepAnalyse.SortData())
        Assert.Equal(sKept, String.Join(", ", aTot.Where(Function(a) a.nCount > 0).Select(Function(a) a.sname).OrderBy(Function(s) s, StringComparer.CurrentCulture)))
    End Sub

    ' A periodic table element whose stage is no sub class (Stage 5 in the sample): its series is
    ' the filter.
    <Fact>
    Public Sub Filter_OfAnElementWhoseStageIsNoSubClass_KeepsItsSeries()
        Program()
        Execute("INSERT INTO [Period] ([Period Code], [Period Description]) VALUES (23, 'Stage 5: Iron series')")
        Try
            Filter_KeepsTheRemediesOfWhatIsTicked(3, "298;230", "Calx-v, Ferr-r")
        Finally
            Execute("DELETE FROM [Period] WHERE [Period Code] = 23")
        End Try
    End Sub

    ''' <summary>A saved blend (analysis and filters) comes back after both were changed.</summary>
    <Fact>
    Public Sub Blend_SavedThenRestored_BringsBackAnalysisAndFilter()
        Program()
        Dim fc As FrmClip = Nothing
        Dim fr As FrmRepert = Repertorised(fc)
        fr.Combo1.SelectedIndex = 1
        Using answers As New DialogAnswers With {.FormAnswer = Function(f) Tick(f, {"Roses"})}
            fr.Combo3.SelectedIndex = 2
        End Using
        Assert.Equal("Ros-a 1/3, Ros-m 1/1", Shown(fr))
        fr.TsbSave.PerformClick()
        fr.Combo3.SelectedIndex = 0
        fr.Combo1.SelectedIndex = 0
        Assert.Equal(8, fr.assort.Count(Function(a) a.Val0 > 0))
        fr.TsbRestore.PerformClick()
        Assert.Equal({1, 2}, {fr.Combo1.SelectedIndex, fr.Combo3.SelectedIndex})
        Assert.Equal("Ros-a 1/3, Ros-m 1/1", Shown(fr))
    End Sub

    <Fact>
    Public Sub MultiAnalysisJob_ComparesTheAnalysesAndTheClipboards()
        Program()
        fDRAVIRIO.Newcase(False, True)
        Dim mind As FrmClip = CaseClipboard(0, 901, "Anxiety", "Fear", "Irritability")
        ClickRubric(mind, 2)
        mind.MnuWt3.PerformClick()
        ' One clipboard: nothing to compare it with.
        Assert.False(fDRAVIRIO.TsbRepMultiAn.Enabled)
        ' The clipboard's multi-analysis: the six analyses side by side.
        ProgramCopy.Invoke(mind, "TsbFamChart_Click", mind, EventArgs.Empty)
        Dim fa As FrmRepAnalyse = CType(cRepAnForm("R0"), FrmRepAnalyse)
        Assert.True(fa.Visible)
        Dim column = Function(n As String, v As Func(Of FrmRepAnalyse.SortData, Single)) String.Join(", ", CType(ProgramCopy.GetField(fa, n), FrmRepAnalyse.SortData()).Where(Function(s) v(s) > 0).Take(3).Select(Function(s) s.sname & " " & v(s)))
        Assert.Equal("Sep-al 5, Ferr-r 4, Apis-c 3", column("aTot", Function(s) s.nTot))
        Assert.Equal("Sep-al 11, Ferr-r 8, Apis-c 3", column("aWeight", Function(s) s.nWeight))
        Assert.Equal("Sep-al 10, Ferr-r 8, Apis-c 3", column("aIncidence", Function(s) s.nIncidence))
        ' A click in the weighted column shows that analysis in FrmRepert.
        ProgramCopy.Invoke(fa, "Panel1_MouseUp", fa.Panel1, New MouseEventArgs(MouseButtons.Left, 1, fa.Panel1.Width * 5 \ 12, 10, 0))
        Dim fr As FrmRepert = CType(cRepertForm("R0"), FrmRepert)
        Assert.Equal(1, fr.Combo1.SelectedIndex)
        Assert.StartsWith("Sep-al 2/11, Ferr-r 2/8", Shown(fr))
        ' A second clipboard: the main window's multi-analysis ranks each clipboard's remedies.
        CaseClipboard(1, 902, "Pain", "Heat")
        Assert.True(fDRAVIRIO.TsbRepMultiAn.Enabled, "multi " & cClipForm.Count & " ts=" & fDRAVIRIO.TsbRepMultiAn.Owner.Name & fDRAVIRIO.TsbRepMultiAn.Owner.Enabled & " f=" & fDRAVIRIO.Enabled & " mdi=" & mdi.Enabled & " avail=" & fDRAVIRIO.TsbRepMultiAn.Available)
        fDRAVIRIO.TsbRepMultiAn.PerformClick()
        Dim fm As FrmRepMultiAn = Application.OpenForms.OfType(Of FrmRepMultiAn)().Last()
        Dim ranks As String = String.Join(" | ", Enumerable.Range(0, 2).Select(Function(k) CType(CType(ProgramCopy.GetField(fm, "alCB"), ArrayList)(k), FrmRepMultiAn.SortDataA).sname & ": " &
            String.Join(", ", CType(CType(ProgramCopy.GetField(fm, "alData"), ArrayList)(k), FrmRepMultiAn.SortDataA()).Where(Function(s) s.nCount > 0).Select(Function(s) s.sname & " " & s.nTotR & "/" & s.nTot))))
        Assert.Equal("Clipboard 0: Sep-al 2/5, Ferr-r 2/4, Apis-c 1/3, Calx-v 1/3, Lac-v 1/2, Lil-n 1/1, Ros-a 1/1, Ros-m 1/1 | Clipboard 1: Apis-c 2/5, Ferr-r 1/3, Calx-v 1/2, Lac-v 1/1, Ros-a 1/1", ranks)
        ' A click on the second column repertorises that clipboard.
        ProgramCopy.Invoke(fm, "Panel1_MouseUp", fm.Panel1, New MouseEventArgs(MouseButtons.Left, 1, fm.Panel1.Width - 20, 10, 0))
        Assert.Equal("Apis-c 2/5, Ferr-r 1/3, Calx-v 1/2, Lac-v 1/1, Ros-a 1/1", Shown(CType(cRepertForm("R1"), FrmRepert)))
        fm.Close()
    End Sub

    ''' <summary>A column of the clipboard's multi-analysis: each remedy scored there and its score.</summary>
    Private Shared Function Column(ByVal fc As FrmClip, ByVal sField As String, ByVal v As Func(Of FrmRepAnalyse.SortData, Single)) As String
        ProgramCopy.Invoke(fc, "TsbFamChart_Click", fc, EventArgs.Empty)
        Dim fa As FrmRepAnalyse = CType(cRepAnForm("R0"), FrmRepAnalyse)
        Return String.Join(", ", CType(ProgramCopy.GetField(fa, sField), FrmRepAnalyse.SortData()).Where(Function(s) v(s) > 0).Select(Function(s) s.sname & " " & v(s)))
    End Function

    ' A remedy of no size is weighed by the expert analysis as one of an unknown size, in the chart
    ' and in the multi-analysis.
    <Fact>
    Public Sub ExpertAnalysis_TakesARemedyOfNoSize()
        Program()
        Dim size As Object = ProgramCopy.Query("SELECT [Size] FROM Remedies WHERE Abbreviation=?;", OledbConnection1, "Lil-n").Rows(0)(0)
        Dim setSize = Sub(v As String) Execute("UPDATE Remedies SET [Size] = " & v & " WHERE Abbreviation = 'Lil-n'")
        setSize("NULL")
        Try
            Dim fc As FrmClip = Nothing
            Dim fr As FrmRepert = Repertorised(fc)
            fr.Combo1.SelectedIndex = 3
            Assert.Equal("Sep-al 2/156, Apis-c 1/48, Calx-v 1/48, Ferr-r 2/30, Ros-a 1/12, Lac-v 1/6, Ros-m 1/3, Lil-n 1/1", Shown(fr))
            Assert.Contains("Lil-n", Column(fc, "aExpert", Function(s) s.nExpert))
        Finally
            setSize(size.ToString())
        End Try
    End Sub

    ' The multi-analysis' eliminating column leaves out a remedy that the eliminating rubric lists
    ' only under an excluded author, as FrmRepert's elimination does.
    <Fact>
    Public Sub EliminatingColumn_LeavesOutARemedyListedOnlyByAnExcludedAuthor()
        Program()
        fDRAVIRIO.Newcase(False, True)
        Dim fc As FrmClip = CaseClipboard(0, 901, "Anxiety; about health", "Fear; of disease")
        ClickRubric(fc, 1)
        fc.MnuElim.PerformClick()
        asAuthEx.Add(1)
        Try
            Assert.Equal("Lac-v 2", Column(fc, "aElim", Function(s) s.nElim))
        Finally
            asAuthEx.Clear()
        End Try
    End Sub

    <Fact>
    Public Sub CopyAndPrintJob_CopiesTheRubricsAndSavesTheChart_WithoutAPrinter()
        Program()
        Dim fc As FrmClip = Nothing
        Dim fr As FrmRepert = Repertorised(fc)
        ' Copy with no rubric selected copies nothing; Copy all puts each rubric with its remedies
        ' (as the grades write them) on the Windows clipboard.
        fc.MnuSelNone.PerformClick()
        Clipboard.SetText("before")
        fc.MnuCopyWin.PerformClick()
        Assert.Equal("before", Clipboard.GetText())
        ProgramCopy.Invoke(fc, "TsbCopyAll_Click", fc, EventArgs.Empty)
        Assert.Equal({"Anxiety (4) CALX-V, ferr-r, lil-n, sep-al, ", "Fear (3) APIS-C, lac-v, ros-m, ", "Irritability (3) SEP-AL, ferr-r, ros-a, ", ""},
                     Clipboard.GetText().Replace(vbCrLf, vbLf).Split(ControlChars.Lf))
        ' Printing the clipboard or the chart: the preview says that no printer is installed and
        ' closes. Copy chart saves the chart as BMP.bmp beside the program and opens it with the
        ' program the desktop has for it, or says where it is.
        Dim sBmp As String = Path.Combine(sAppPath.TrimEnd("\"c), "BMP.bmp")
        If File.Exists(sBmp) Then File.Delete(sBmp)
        Using answers As New DialogAnswers With {.FormAnswer = Function(f) TypeOf f Is CoolPrintPreviewDialog}
            ProgramCopy.Invoke(fc, "TsbPrint_Click", fc, EventArgs.Empty)
            fr.TsbPrint.PerformClick()
            fr.TsbCopy.PerformClick()
            Assert.Equal(2, answers.Messages.FindAll(Function(m) m = "No printer is installed. Printing and print preview need a printer.").Count)
            Assert.All(answers.Messages.Skip(2), Sub(m) Assert.EndsWith("BMP.bmp.", m))
        End Using
        Assert.Empty(Application.OpenForms.OfType(Of CoolPrintPreviewDialog)())
        Using b As New Drawing.Bitmap(sBmp)
            Assert.Equal(fr.Width, b.Width)
        End Using
    End Sub

    ' Remedy mm opens the materia medica of the remedy chosen in the chart, whichever remedy the
    ' main window's remedy page shows meanwhile.
    <Fact>
    Public Sub RemedyMM_IsOfTheRemedyChosenInTheChart()
        Program()
        Dim fc As FrmClip = Nothing
        Dim fr As FrmRepert = Repertorised(fc)
        Dim k As Integer = fr.assort.Where(Function(a) a.Val0 > 0).ToList().FindIndex(Function(a) a.sAbb = "Lil-n")
        ProgramCopy.Invoke(fr, "PicRem_MouseDown", fr.PicRem, New MouseEventArgs(MouseButtons.Left, 1, CInt(nRemWid * (k + 0.5 - fr.HScroll2.Value)), 5, 0))
        fDRAVIRIO.TabControl2.SelectedIndex = 2
        fDRAVIRIO.TreeView3.SelectedNode = TVFindvalue(fDRAVIRIO.TreeView3, "Sep-al", "abbrev")
        fDRAVIRIO.UcRemedy1.Refresh()
        fr.TsbMMRx.PerformClick()
        Dim book As TreeNode = fDRAVIRIO.TreeView6.Nodes.Cast(Of TreeNode)().Last()
        Assert.Equal("Sample Materia Medica: Lilium Nocturnum", book.Text & ": " & String.Join(", ", book.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text)))
        fDRAVIRIO.TabControl2.SelectedIndex = 0
    End Sub

    <Fact>
    Public Sub PolarityJob_ShowsTheMarkedRubricWithItsRemediesInTheirGradeColours()
        Program()
        fDRAVIRIO.Newcase(False, True)
        fDRAVIRIO.TabControl2.SelectedIndex = 0
        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(0).Nodes(0)
        For Each s As String In {"Fear", "Anxiety"}
            ' Fear marked in the rubric pane; then none marked: the first rubric shown.
            Dim i As Integer = Array.FindIndex(recSymptom, Function(r) r.strRubric = "Fear")
            recSymptom(i).bHighlight = (s = "Fear")
            fDRAVIRIO.MnuPolarity.PerformClick()
            recSymptom(i).bHighlight = False
            Dim fp As FrmPolarity = Application.OpenForms.OfType(Of FrmPolarity)().Last()
            Assert.Equal(s, fp.Symp.strRubric)
            ' Each remedy drawn in the colour of its grade (Apis-c grade 3, Calx-v grade 3). The text is
            ' anti-aliased (libgdiplus ignores the rendering hint): a pixel of it is the grade's colour
            ' laid over the white background, at least half covered.
            Using bm As New Drawing.Bitmap(fp.Panel3.Width, fp.Panel3.Height)
                Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bm)
                    g.Clear(Drawing.Color.White)
                    fp.Drawremedies(fp.Panel3, New PaintEventArgs(g, fp.Panel3.ClientRectangle), 0, 0, 0, 0, 0)
                End Using
                Dim colours As New HashSet(Of Drawing.Color)
                For x As Integer = 0 To bm.Width - 1
                    For y As Integer = 0 To bm.Height - 1
                        colours.Add(bm.GetPixel(x, y))
                    Next
                Next
                Dim over = Function(p As Drawing.Color, c As Drawing.Color) As Boolean
                               Dim a As Double = (765 - (CInt(p.R) + p.G + p.B)) / Math.Max(1, 765 - (CInt(c.R) + c.G + c.B))
                               Return a >= 0.5 AndAlso {p.R - (255 - a * (255 - c.R)), p.G - (255 - a * (255 - c.G)), p.B - (255 - a * (255 - c.B))}.All(Function(d) Math.Abs(d) <= 12)
                           End Function
                For Each g As Integer In SampleGrades(901, s).Values.Distinct()
                    Assert.True(colours.Any(Function(p) over(p, fntCol(g - 1))), s & ": no remedy in the colour of grade " & g)
                Next
            End Using
            fp.Button1.PerformClick()
            Assert.True(fp.IsDisposed)
        Next
    End Sub

    <Fact>
    Public Sub InsightsJob_ListsTheRemediesOfTheFamilyAndState_AndOpensTheirMateriaMedica()
        Program()
        fDRAVIRIO.MnuInsight.PerformClick()
        Dim fi As FrmInsight = Application.OpenForms.OfType(Of FrmInsight)().Last()
        Assert.Equal({"Lilies", "Roses", "Insects"}, fi.Lstfamily.Items.Cast(Of String))
        Dim remedies = Function(list As ListBox, item As String) As String
                           list.SelectedItem = item
                           Dim t0 As Date = Date.Now
                           Do While fi.TmrAnim.Enabled AndAlso (Date.Now - t0).TotalSeconds < 30
                               Application.DoEvents()
                               Threading.Thread.Sleep(5)
                           Loop
                           Return String.Join(", ", fi.LstRemedy.Items.Cast(Of String))
                       End Function
        Assert.Equal("Ros-a, Ros-m", remedies(fi.Lstfamily, "Roses"))
        Assert.Equal("Ros-m", remedies(fi.LstState, "Acute"))
        ' A double click with no remedy selected does nothing; on Ros-m it shows its materia medica.
        fi.LstRemedy.SelectedIndex = -1
        ProgramCopy.Invoke(fi, "LstRemedy_DoubleClick", fi.LstRemedy, EventArgs.Empty)
        Assert.True(fi.Visible)
        fi.LstRemedy.SelectedIndex = 0
        ProgramCopy.Invoke(fi, "LstRemedy_DoubleClick", fi.LstRemedy, EventArgs.Empty)
        Assert.False(fi.Visible)
        Assert.Equal(6, nTabCtlIndex)
        Assert.Equal("Ros-m", sRemed)
        fi.Close()
        fDRAVIRIO.TabControl2.SelectedIndex = 0
    End Sub

    ' Resting on a remedy of the insights pops up its vital sensation.
    <Fact>
    Public Sub Insights_RemedyTooltip_ShowsItsSensation()
        Program()
        fDRAVIRIO.MnuInsight.PerformClick()
        Dim fi As FrmInsight = Application.OpenForms.OfType(Of FrmInsight)().Last()
        fi.Lstfamily.SelectedItem = "Roses"
        Dim t0 As Date = Date.Now
        Do While fi.TmrAnim.Enabled AndAlso (Date.Now - t0).TotalSeconds < 30
            Application.DoEvents()
        Loop
        ProgramCopy.Invoke(fi, "LstRemedy_MouseMove", fi.LstRemedy, New MouseEventArgs(MouseButtons.None, 0, 5, 2, 0))
        Assert.True(fi.PicTooltip.Visible)
        Assert.EndsWith("Ros-a Vital Sensation" & vbCrLf & " - - - - - - - - - - - - - " & vbCrLf & "Trampled in the open", CStr(ProgramCopy.GetField(fi, "sTooltip")))
        fi.Close()
    End Sub
End Class
