Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports OxyPlot
Imports OxyPlot.Axes
Imports OxyPlot.Series

''' <summary>
''' Charts of an analysis (FChart) as the user makes them behind the licence, on the sample data:
''' from a repertorised clipboard (FrmRepert's chart list) and from a remedy comparison (FrmRSDisp's
''' chart buttons); then the rules they rest on: which item a click on the chart means, and the
''' kingdom colours of a chart of remedies.
''' </summary>
Public Class ChartJobTests
    Implements IDisposable

    ' Anxiety, Fear and Irritability of the Combined repertory's Mind: all eight remedies.
    Private Shared ReadOnly AllRemedies As Integer() = {0, 4, 6}

    <Fact>
    Public Sub KingdomChart_DrillsDownToARemedy_AndTheFamilyChartShowsAFamilysSheet()
        Using answers As New DialogAnswers
            Dim rep As FrmRepert = Repertorised(AllRemedies)
            Dim kingdoms As FChart = Opened(Sub() rep.Combo4.SelectedIndex = 2)
            Assert.Equal(0, rep.Combo4.SelectedIndex)
            Assert.Equal({"ANIMALS=3", "PLANTS=3", "MINERALS=2"}, Items(kingdoms))
            Assert.IsType(Of PieSeries)(kingdoms.Plot1.Model.Series.Single())

            ' A double click on Plants, then on each first item, down to the remedies and the
            ' materia medica of the first.
            Dim plants As FChart = Opened(Sub() DoubleClickAt(kingdoms, ItemPoint(kingdoms, 1)))
            Assert.Equal({"FLOWERING PLANTS=3"}, Items(plants))
            ' The windows show the slices and the bars in their colours.
            Assert.Equal(CType(kingdoms.Plot1.Model.Series(0), PieSeries).Slices.Select(Function(s) s.ActualFillColor), {0, 1, 2}.Select(Function(k) PaintedAt(kingdoms, k)))
            Assert.Equal(CType(plants.Plot1.Model.Series(0), HistogramSeries).Items(0).Color, PaintedAt(plants, 0))
            Dim groups As FChart = Opened(Sub() DoubleClickAt(plants, ItemPoint(plants, 0)))
            Assert.Equal({"Dicots=2", "Monocots=1"}, Items(groups))
            Dim remedies As FChart = Opened(Sub() DoubleClickAt(groups, ItemPoint(groups, 0)))
            Assert.Equal("PLANTS,FLOWERING PLANTS,Dicots", remedies.sDDSearch)
            Assert.Equal({"Ros-a=1", "Ros-m=1"}, Items(remedies))
            Assert.Null(Opened(Sub() DoubleClickAt(remedies, ItemPoint(remedies, 1))))
            Assert.Equal("Ros-m", sRemed)
            Assert.Equal(6, nTabCtlIndex)
            Assert.Contains("Sample Provings", fDRAVIRIO.TreeView6.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            ' A double click beside the items opens nothing.
            Assert.Null(Opened(Sub() DoubleClickAt(kingdoms, New ScreenPoint(2, 2))))

            ' Ctrl+right click on an item: its information sheet, or a note that it has none.
            Dim families As FChart = Opened(Sub() rep.Combo4.SelectedIndex = 1)
            Assert.Equal({"METALS=2", "ROSES=2", "INSECTS=1", "LILIES=1", "MILKS=1", "MOLLUSCS=1"}, Items(families))
            MenuAt(families, 3, families.ShowInformationToolStripMenuItem)
            Dim sheet As FrmTxtView = Application.OpenForms.OfType(Of FrmTxtView)().Single()
            Assert.EndsWith("Families\Lilies.rtf", sheet.sFilename)
            Assert.Contains("Lilies", sheet.RichTextBox1.Text)
            MenuAt(families, 0, families.ShowInformationToolStripMenuItem)
            Assert.Equal("No further information is available for your selection", Application.OpenForms.OfType(Of FrmFadeMsg)().Single().Label1.Text)
            Dim metals As FChart = Opened(Sub() MenuAt(families, 0, families.DrillDownIntoRemediesToolStripMenuItem))
            Assert.Equal({"FERR-R=2", "CALX-V=1"}, Items(metals))
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ''' <summary>J11: the kingdoms' pie draws each kingdom in its chart colour ([Charts]: Animals red, Plants green, Minerals blue).</summary>
    <Fact>
    Public Sub KingdomChart_DrawsEachKingdomInItsChartColour()
        Dim rep As FrmRepert = Repertorised(AllRemedies)
        Dim kingdoms As FChart = Opened(Sub() rep.Combo4.SelectedIndex = 2)
        Assert.Equal({OxyColors.Red, OxyColors.Green, OxyColors.Blue}, CType(kingdoms.Plot1.Model.Series(0), PieSeries).Slices.Select(Function(s) s.ActualFillColor))
    End Sub

    <Fact>
    Public Sub RemedyComparisonCharts_AreSavedCopiedPagedAndClosedTogether()
        Using answers As New DialogAnswers
            TestApp.LoadProgram()
            Dim compare As FrmRSDisp = Compared("Ros-m", "Lil-n", "Ferr-r")
            Dim remedies As FChart = Opened(Sub() compare.TsbChart.PerformClick())
            Assert.Equal({"LIL-N=6", "ROS-M=6", "APIS-C=4", "CALX-V=4", "FERR-R=4", "SEP-AL=4", "LAC-V=3", "ROS-A=2"}, Items(remedies))
            ' The chapter distribution is of a comparison of one remedy.
            Assert.False(compare.TsbRxInst.Enabled)
            Dim one As FrmRSDisp = Compared("Ros-m")
            Assert.True(one.TsbRxInst.Enabled)
            Dim chapters As FChart = Opened(Sub() one.TsbRxInst.PerformClick())
            Assert.Equal({"Mind=3", "Sleep=2", "Head=1"}, Items(chapters))
            ' A chart closed before the last, then another opened.
            remedies.Close()
            remedies = Opened(Sub() compare.TsbChart.PerformClick())
            Assert.Equal(2, cChartForm.Count)

            remedies.NumericUpDown1.Value = 3
            Assert.Equal(3, remedies.Plot1.Model.Axes.OfType(Of CategoryAxis)().Single().Maximum)
            Dim sPng As String = Path.Combine(sAppPath.TrimEnd("\"c), "remedies.png")
            answers.FilePath = sPng
            remedies.BSave.PerformClick()
            Assert.Equal({&H89, &H50, &H4E, &H47}, File.ReadAllBytes(sPng).Take(4).Select(Function(b) CInt(b)))
            answers.FilePath = Path.ChangeExtension(sPng, ".pdf")
            remedies.BExport.PerformClick()
            Assert.StartsWith("%PDF", File.ReadAllText(answers.FilePath))
            remedies.BCopy.PerformClick()
            Assert.True(Clipboard.ContainsImage())
            Assert.Equal({"Copied to clipboard"}, answers.Messages)
            remedies.BtnColour.PerformClick()
            Assert.Equal({"Copied to clipboard", "Color"}, answers.Messages)

            remedies.CmdCloseAllCharts.PerformClick()
            Assert.Equal(0, cChartForm.Count)
            Assert.Empty(Application.OpenForms.OfType(Of FChart)())
        End Using
    End Sub

    ''' <summary>
    ''' A double click on any item of a histogram or a bubble chart drills into that item (the
    ''' kingdoms' pie is drilled in the first test); a bubble chart has one series per item.
    ''' </summary>
    <Theory>
    <InlineData(1, "Families")>
    <InlineData(3, "Visionary")>
    Public Sub DoubleClickOnAnItem_DrillsIntoThatItem(ByVal nChart As Integer, ByVal sTitle As String)
        Using answers As New DialogAnswers
            Dim rep As FrmRepert = Repertorised(AllRemedies)
            Dim chart As FChart = Opened(Sub() rep.Combo4.SelectedIndex = nChart)
            Assert.EndsWith(sTitle, chart.Text)
            For k As Integer = 0 To chart.aChData.Count - 1
                Dim drilled As FChart = Opened(Sub() DoubleClickAt(chart, ItemPoint(chart, k)))
                Assert.Equal(chart.aChData(k).SRem, drilled.sDDSearch)
                drilled.Close()
            Next
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' A chart of remedies (chart category 3: the remedy comparison's charts) colours each remedy
    ''' in its kingdom's chart colour, found by its abbreviation, as bars, bubbles or a pie.
    ''' </summary>
    <Theory>
    <InlineData("Chart", 0)>
    <InlineData("Chart - Visionary", 0)>
    <InlineData("Chart", 1)>
    Public Sub RemedyChart_ColoursEachRemedyInItsKingdomsColour(ByVal sText As String, ByVal nMode As Integer)
        Using answers As New DialogAnswers
            ProgramCopy.OpenReference("INSERT INTO Classifications ([Class Code], [Class Text]) VALUES (1, 'Plants')",
                "INSERT INTO Classifications ([Class Code], [Class Text]) VALUES (2, 'Minerals')",
                "INSERT INTO Classifications ([Class Code], [Class Text]) VALUES (3, 'Animals')",
                "INSERT INTO Remedies ([Remedy_Number], [Abbreviation], [Classification]) VALUES (1, 'Bell.', 1)",
                "INSERT INTO Remedies ([Remedy_Number], [Abbreviation], [Classification]) VALUES (2, 'Calc.', 2)",
                "INSERT INTO Remedies ([Remedy_Number], [Abbreviation], [Classification]) VALUES (3, 'Lach.', 3)")
            StandInTests.NewSettingsDatabase()
            LoadChartColours()
            Dim items As New List(Of RCRemedy) From {New RCRemedy With {.SRem = "LACH.", .Count = 5, .Size = 2}, New RCRemedy With {.SRem = "BELL.", .Count = 3, .Size = 1}, New RCRemedy With {.SRem = "CALC.", .Count = 2, .Size = 1}}
            Using f As New FChart With {.aChData = items, .nChartCategory = 3, .nMode = nMode, .Text = sText}
                f.Show()
                Assert.Equal({Color.Red, Color.Green, Color.Blue}.Select(Function(c) c.ToArgb()), items.Select(Function(r) r.Colour.ToArgb()))
                f.Close()
            End Using
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ''' <summary>The program behind the licence with the given rubrics of Mind in its clipboard, repertorised.</summary>
    Private Shared Function Repertorised(ByVal rubrics As Integer()) As FrmRepert
        TestApp.LoadProgram()
        fDRAVIRIO.Newcase(False, True)
        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(0).Nodes(0)
        For Each n As Integer In rubrics
            fDRAVIRIO.CopyRubric(recSymptom, n)
        Next
        fDRAVIRIO.MnuRepertorise.PerformClick()
        Return Application.OpenForms.OfType(Of FrmRepert)().Single(Function(f) f.Visible)
    End Function

    ''' <summary>The remedies compared in the remedy search (FrmRemSrch's Compare button).</summary>
    Private Shared Function Compared(ParamArray remedies As String()) As FrmRSDisp
        fDRAVIRIO.MnuRemSrch.PerformClick()
        fRmSrch.CmdClear.PerformClick()
        For Each sRem As String In remedies
            fRmSrch.TreRemedy.SelectedNode = fRmSrch.TreRemedy.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = sRem)
            ProgramCopy.Invoke(fRmSrch, "TreRemedy_DblClick", fRmSrch.TreRemedy, EventArgs.Empty)
        Next
        Return Opened(Of FrmRSDisp)(Sub() fRmSrch.CmdComp.PerformClick())
    End Function

    ''' <summary>The window (a chart unless named) that the action opens, or Nothing.</summary>
    Private Shared Function Opened(ByVal action As Action) As FChart
        Return Opened(Of FChart)(action)
    End Function

    Private Shared Function Opened(Of T As Form)(ByVal action As Action) As T
        Dim before As List(Of T) = Application.OpenForms.OfType(Of T)().ToList()
        action()
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().Except(before).SingleOrDefault()
    End Function

    Private Shared Function Items(ByVal f As FChart) As String()
        Return f.aChData.Select(Function(r) r.SRem & "=" & r.Count).ToArray()
    End Function

    ''' <summary>Where item k is drawn: the middle of its bar, its bubble, or half way out in its slice.</summary>
    Private Shared Function ItemPoint(ByVal f As FChart, ByVal k As Integer) As ScreenPoint
        Dim model As PlotModel = f.Plot1.Model
        Select Case True
            Case TypeOf model.Series(0) Is HistogramSeries
                Dim bars As HistogramSeries = CType(model.Series(0), HistogramSeries)
                Return bars.Transform(New DataPoint(k, bars.Items(k).Height / 2))
            Case TypeOf model.Series(0) Is ScatterSeries
                Dim bubble As ScatterSeries = CType(model.Series(k), ScatterSeries)
                Return bubble.Transform(New DataPoint(bubble.Points(0).X, bubble.Points(0).Y))
            Case Else
                Dim pie As PieSeries = CType(model.Series(0), PieSeries)
                Dim before As Double = pie.Slices.Take(k).Sum(Function(s) s.Value)
                Dim angle As Double = (pie.StartAngle + (before + pie.Slices(k).Value / 2) / pie.Slices.Sum(Function(s) s.Value) * pie.AngleSpan) * Math.PI / 180
                Dim r As Double = Math.Min(model.PlotArea.Width, model.PlotArea.Height) / 4
                Return New ScreenPoint(model.PlotArea.Center.X + r * Math.Cos(angle), model.PlotArea.Center.Y + r * Math.Sin(angle))
        End Select
    End Function

    ''' <summary>The colour that the chart window paints where item k is drawn.</summary>
    Private Shared Function PaintedAt(ByVal f As FChart, ByVal k As Integer) As OxyColor
        Dim p As ScreenPoint = ItemPoint(f, k)
        Using b As New Bitmap(f.Plot1.Width, f.Plot1.Height)
            f.Plot1.DrawToBitmap(b, New Rectangle(0, 0, b.Width, b.Height))
            Dim c As Color = b.GetPixel(CInt(p.X), CInt(p.Y))
            Return OxyColor.FromArgb(c.A, c.R, c.G, c.B)
        End Using
    End Function

    ''' <summary>The pointer moved to p on the chart, then a double click (Plot1's MouseMove and DoubleClick).</summary>
    Private Shared Sub DoubleClickAt(ByVal f As FChart, ByVal p As ScreenPoint)
        Raise(f.Plot1, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, CInt(p.X), CInt(p.Y), 0))
        Raise(f.Plot1, "OnDoubleClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' An item of the menu that a Ctrl+right click on item k opens: Plot1_Click keeps the point in
    ''' the menu's Tag (the Ctrl key can't be held here).
    ''' </summary>
    Private Shared Sub MenuAt(ByVal f As FChart, ByVal k As Integer, ByVal item As ToolStripMenuItem)
        Dim p As ScreenPoint = ItemPoint(f, k)
        f.ContextMenuStrip1.Tag = New Point(CInt(p.X), CInt(p.Y))
        item.PerformClick()
    End Sub

    Private Shared Sub Raise(ByVal c As Control, ByVal sMethod As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(sMethod, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {e})
    End Sub

    ''' <summary>
    ''' Leaves the process as a program starts for the next test: the windows the test opened
    ''' closed (the analysis, remedy search and progress windows, which only hide when closed, let
    ''' go) and the main window back from the materia medica to the repertory (nTabCtlIndex).
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If fDRAVIRIO IsNot Nothing Then fDRAVIRIO.TabControl2.SelectedIndex = 0
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) TypeOf x Is FChart OrElse TypeOf x Is FrmTxtView OrElse TypeOf x Is FrmFadeMsg OrElse TypeOf x Is FrmRSDisp).ToList()
            f.Close()
        Next
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) TypeOf x Is FrmRepert OrElse TypeOf x Is FrmRemSrch OrElse TypeOf x Is FrmProgress).ToList()
            f.Dispose()
        Next
        Do While cRepertForm.Count > 0 : cRepertForm.Remove(1) : Loop
        fRmSrch = Nothing
        fPr = Nothing
        Application.DoEvents()
    End Sub
End Class
