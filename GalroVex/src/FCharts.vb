' Builds and shows charts of a list of remedy entries (aChData) in a form that registers itself in
' the shared cChartForm collection under a unique key and removes itself again when it closes. On
' load the form restores its plot background colour from settings and sets the range of the
' entry-count selector. It then calls Loaddata, which picks a chart type from nMode, the caption
' and Plot1.Tag, and lets a loader assign a colour to each entry. MouseDownEventHitTestResult then
' turns the entries into an OxyPlot model. Option Compare Text makes the "=" and Select Case
' string tests below case-insensitive, but not String.Contains.
Option Compare Text
Imports OxyPlot
Imports OxyPlot.Axes
Imports OxyPlot.Legends
Imports OxyPlot.Series
Imports OxyPlot.WindowsForms

Partial Public Class FChart
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closes this form and then keeps closing the first entry of cChartForm (a 1-based collection)
    ''' until it is empty; the loop ends only because each form's Closed handler removes its own
    ''' key.
    ''' </summary>
    Private Sub CmdCloseAllCharts_Click(sender As Object, e As EventArgs) Handles CmdCloseAllCharts.Click
        Me.Close()
        Do While cChartForm.Count > 0
            cChartForm.Item(1).close()
        Loop
    End Sub
    Private Sub FrmChart_KeyDown(eventSender As Object, eventArgs As KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.Escape
                Me.Close()
            Case System.Windows.Forms.Keys.F1
                Dim ret As Double
                ' Chr(34) wraps the help file path in quotes so a path containing spaces reaches
                ' hh.exe as one argument.
                ret = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
        End Select
    End Sub

    Private Sub FrmChart_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Try
            SetLocalText(Me)

            Dim nDefault As Integer
            Try
                ' The colour is stored as "A:R:G:B" strings that FromArgb converts implicitly, so
                ' "255:200:200:200" gives an opaque light grey; a value with fewer than four parts
                ' or a non-number throws and falls back to 196 in every channel.
                Dim sDef As String() = GetStringValue("Chart", "Back colour", "196:196:196:196").Split(":")
                cBackColour = OxyPlot.OxyColor.FromArgb(sDef(0), sDef(1), sDef(2), sDef(3))
            Catch
                cBackColour = OxyPlot.OxyColor.FromArgb(196, 196, 196, 196)
            End Try

            Plot1.Dock = DockStyle.Fill
            PnlWidget.Controls.Add(Plot1)
            Plot1.HideTracker()

            ' The selector runs from 1 to the entry count, and the stored default (7 if none) is
            ' capped at it: with 12 entries it shows 7, with 5 entries it shows 5.
            NumericUpDown1.Minimum = 1
            NumericUpDown1.Maximum = aChData.Count
            nDefault = GetDefaultLng("Chart", "Number of entries", 7)
            If nDefault < aChData.Count Then
                NumericUpDown1.Value = nDefault
            Else
                NumericUpDown1.Value = NumericUpDown1.Maximum
            End If

            ' A GUID key lets any number of chart forms sit in cChartForm at once; the Closed
            ' handler removes the form by this same key.
            ccIndex = $"Chart {Guid.NewGuid()}"
            cChartForm.Add(Me, ccIndex)

            ' Must come after the selector setup, because the chart builder reads
            ' NumericUpDown1.Value as its item limit.
            Loaddata()

            If nMode = 1 Then
                Label1.Visible = False
                NumericUpDown1.Visible = False
            End If

            ' Leaves an 8% margin and takes 85% of the desktop: on 1920x1080 the form is placed at
            ' about (154, 86) and sized 1632x918.
            Me.SetBounds(DeskTopRct.Width * 0.08, DeskTopRct.Height * 0.08, DeskTopRct.Width * 0.85, DeskTopRct.Height * 0.85)

        Catch ex As Exception
            MsgBox(ex.Message, , "Chart load")
        Finally
            ' Set even when loading failed, so code that checks bLoaded sees the form as loaded
            ' either way.
            bLoaded = True
        End Try

    End Sub

    ''' <summary>
    ''' Returns a new PlotModel whose layout nInt selects: 0 histogram, 1 bubble scatter, 2 pie, 3
    ''' horizontal bar. The item limit comes from the selector, except that a title containing
    ''' "Miasmatic" uses every entry and locks the selector.
    ''' </summary>
    Public Function MouseDownEventHitTestResult(nInt As Integer, aData As List(Of RCRemedy)) As Model
        Dim model1 As New PlotModel With {.Title = sTitle, .Subtitle = ""}
        Dim barSeries1 As Object
        Dim linearAxis1, horizontalAxis As Axes.CategoryAxis
        Dim sRemedy As RCRemedy
        Dim Item1 As HistogramItem
        Dim nPoint As Double

        Dim nLim As Integer = NumericUpDown1.Value
        If sTitle.Contains("Miasmatic") Then
            nLim = aData.Count
            NumericUpDown1.Enabled = False
        Else
            NumericUpDown1.Enabled = True
        End If
        model1.Series.Clear()

        Select Case nInt
            Case 0 ' Hist
                barSeries1 = New HistogramSeries With {.Title = "Histogram"}
                ' Maximum caps the visible categories at nLim, while every entry is still added as
                ' an item.
                linearAxis1 = New CategoryAxis With {.Key = "Remedy Axis", .Position = AxisPosition.Bottom, .Maximum = (nLim), .Angle = 0}
                ' Need to load values into the bar series
                For Each sRemedy In aData
                    ' Each bar is centred on its index and spans 0.8 wide; OxyPlot draws height as
                    ' area divided by width, so an area of Count*0.8 gives a bar as tall as Count
                    ' (Count 5: area 4, width 0.8, height 5).
                    Item1 = New HistogramItem(nPoint - 0.4, nPoint + 0.4, sRemedy.Count * 0.8, 100) With {.Color = OxyColor.FromArgb(sRemedy.Colour.A, sRemedy.Colour.R, sRemedy.Colour.G, sRemedy.Colour.B)}
                    ' Odd-numbered labels are pushed down a line so neighbouring names do not
                    ' overlap.
                    If nPoint Mod 2 = 0 Then
                        linearAxis1.Labels.Add(sRemedy.SRem)
                    Else
                        linearAxis1.Labels.Add($"{Environment.NewLine}{sRemedy.SRem}")
                    End If
                    barSeries1.Items.Add(Item1)
                    nPoint += 1
                Next

                model1.Series.Add(barSeries1)
                model1.Axes.Add(linearAxis1)
                ' Add Y
                Dim linearAxisY As New Axes.LinearAxis With {.Position = AxisPosition.Left, .Minimum = 0, .Title = "Count"}
                model1.Axes.Add(linearAxisY)

            Case 1 ' Top levels
                ' Define a background area that will not be plotted over
                model1.PlotAreaBackground = cBackColour

                ' Set up X axis 
                horizontalAxis = New CategoryAxis With {.Key = "Remedy Axis", .Position = AxisPosition.Bottom, .Minimum = 0, .Maximum = nLim, .MinorTickSize = 0}
                ' Set up Y axis 
                Dim yAxis As New LinearAxis With {.Position = AxisPosition.Left, .Minimum = 0, .MinorTickSize = 0}
                Dim rngRecord As New Random(314) ' gives us a random start
                Dim nMin As Integer = -1
                Dim nMax As Single = 0
                Dim nY As Integer = 0
                Dim nMult As Single = 1
                Dim nTop As Integer
                ' Scales bubble sizes against the first entry's count: if that count is 20, nMult
                ' is 0.5, and an entry of Size 3 gets marker size 3*4*0.5 = 6.
                If aData.Count > 0 AndAlso aData(0).Count > 1 Then nMult = 10 / aData(0).Count
                For Each sRemedy In aData
                    Dim series1 As New ScatterSeries With {.MarkerType = MarkerType.Circle}
                    With series1
                        .MarkerFill = OxyColor.FromArgb(sRemedy.Colour.A, sRemedy.Colour.R, sRemedy.Colour.G, sRemedy.Colour.B)
                    End With
                    series1.TextColor = OxyColor.FromArgb(255, 255, 255, 255)
                    series1.FontWeight = FontWeights.Normal
                    series1.Title = sRemedy.SRem & " " & sRemedy.Size
                    ' X is the entry's position, Y its Count, and the third argument the bubble
                    ' size; each entry gets its own series so it has its own legend line and
                    ' colour.
                    Dim Point0 As New ScatterPoint(nY, sRemedy.Count, sRemedy.Size * 4 * nMult)
                    ' nMax ends as the largest Count/4 and becomes headroom above the tallest
                    ' bubble.
                    If nMax < sRemedy.Count / 4 Then nMax = sRemedy.Count / 4
                    series1.Points.Add(Point0)
                    model1.Series.Add(series1)
                    If nTop < sRemedy.Count Then nTop = sRemedy.Count
                    If nMin = -1 Or nMin > sRemedy.Count Then nMin = sRemedy.Count
                    nY += 1
                    ' nY starts at 0 and the loop exits only once it passes nLim, so nLim+1
                    ' entries are plotted (positions 0 to 5 when nLim is 5).
                    If nY > nLim Then Exit For
                Next

                ' With counts 12, 8 and 4 the Y axis spans 2 to 15 (nMin-2 to nTop+nMax), so
                ' bubbles are not clipped at either edge.
                yAxis.Maximum = nTop + nMax
                yAxis.Minimum = nMin - 2

                ' Starting at -1 leaves room for the first bubble, which sits at X 0.
                horizontalAxis.Minimum = -1

                ' A second series of marker-less points at Y 0, one per category and kept out of
                ' the legend, uses the same nLim+1 cut-off as the bubbles above.
                Dim series2 As New ScatterSeries With {.MarkerType = MarkerType.None}
                With series2
                    .MarkerFill = OxyColor.FromArgb(255, 255, 255, 25)
                End With
                series2.TextColor = OxyColor.FromArgb(255, 255, 255, 255)
                series2.RenderInLegend = False
                series2.Title = ""
                Dim nX As Integer = 0
                For Each sRemedy In aData
                    Dim Point1 As New ScatterPoint(nX, 0, 0, 100)
                    If nX Mod 2 = 0 Then
                        horizontalAxis.Labels.Add(sRemedy.SRem)
                    Else
                        horizontalAxis.Labels.Add($"{Environment.NewLine}{sRemedy.SRem}")
                    End If
                    series2.Points.Add(Point1)
                    nX += 1
                    If nX > nLim Then Exit For
                Next
                model1.Series.Add(series2)

                model1.Axes.Add(horizontalAxis)
                model1.Axes.Add(yAxis)

                model1.Legends.Add(New Legend With {.LegendTitle = "Legend", .LegendPosition = LegendPosition.RightTop, .LegendBorder = OxyColor.FromRgb(0, 0, 0)})

            Case 2
                ' Slices are sized by Count and cover a full circle starting at angle 0; no axes
                ' are added in this case.
                Dim pieSeries As Object = New PieSeries With {.StrokeThickness = 2.0, .InsideLabelPosition = 0.8, .AngleSpan = 360, .StartAngle = 0, .Title = "Pie"}
                For Each sRemedy In aData
                    Dim pieSlice1 As New PieSlice(sRemedy.SRem, sRemedy.Count)
                    With pieSlice1
                        .Fill = OxyColor.FromArgb(sRemedy.Colour.A, sRemedy.Colour.R, sRemedy.Colour.G, sRemedy.Colour.B)
                        .IsExploded = False
                    End With
                    pieSeries.Slices.Add(pieSlice1)

                Next
                model1.Series.Add(pieSeries)

            Case 3
                Dim barSeries2 As Object = New BarSeries With {.Title = "Bar"}
                horizontalAxis = New CategoryAxis With {.Key = "Remedy Axis", .Maximum = (nLim), .Position = AxisPosition.Left}
                Dim barItem1 As BarItem
                ' Need to load values into the bar series
                Dim nScale As Short
                For Each sRemedy In aData
                    ' CategoryIndex -1 makes OxyPlot place each bar by its order in Items, which
                    ' matches the order in which labels are added to the left axis.
                    barItem1 = New BarItem With {.Value = sRemedy.Count, .CategoryIndex = -1}
                    With barItem1
                        .Color = OxyColor.FromArgb(sRemedy.Colour.A, sRemedy.Colour.R, sRemedy.Colour.G, sRemedy.Colour.B)
                    End With
                    horizontalAxis.Labels.Add(sRemedy.SRem)
                    barSeries2.Items.Add(barItem1)
                    nScale += 1
                Next

                model1.Series.Add(barSeries2)
                model1.Axes.Add(horizontalAxis)

        End Select
        Return model1
    End Function

    ''' <summary>
    ''' Only stores the title that MouseDownEventHitTestResult reads; because nlim is ByRef, a -1
    ''' passed in is replaced with the last index and the caller sees that change.
    ''' </summary>
    Sub DrawGraph(ByRef data As List(Of RCRemedy), ByRef Index As Short, ByRef nlim As Integer, ByRef sChartTitle As String)
        Try
            If nlim = -1 Then nlim = data.Count - 1

            sTitle = sChartTitle

        Catch exc As Exception
            MsgBox(exc.Message, , "Drawgraph")
        End Try
    End Sub
    Sub ShowGraph(ByRef frmdrill As FChart)

        Try
            With frmdrill

                ' Centres a 1000x700 form when the desktop is larger than that, otherwise an
                ' 800x560 form; on a 1280x1024 desktop the first branch places it at (140, 162).
                If DeskTopRct.Width - 1000 > 0 And DeskTopRct.Height - 700 > 0 Then
                    .SetBounds((DeskTopRct.Width - 1000) / 2, (DeskTopRct.Height - 700) / 2, 1000, 700)
                Else
                    .SetBounds((DeskTopRct.Width - 800) / 2, (DeskTopRct.Height - 560) / 2, 800, 560)
                End If

                ' The caption is extended before Show fires Load, so Loaddata's caption tests
                ' already see the search text.
                .Text = .Text & " - " & .sDDSearch
                ' Resets the calling form's cursor, not the cursor of the form being shown.
                Me.Cursor = System.Windows.Forms.Cursors.Default
                .Show()
            End With
        Catch exc As Exception
            MsgBox(exc.Message, , "Showgraph")
        End Try

    End Sub

    Private Sub FrmChart_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Try
            ' Writes the colour in the same "A:R:G:B" form that Load parses, then drops this
            ' form's key; any error is ignored so closing never fails.
            WriteSettingsFile("Chart", "Back colour", $"{cBackColour.A}:{cBackColour.R}:{cBackColour.G}:{cBackColour.B}")
            cChartForm.Remove(ccIndex)
        Catch exp As Exception

        End Try
    End Sub

    Private Function GetRandomColour() As Color
        ' Next(256) yields 0 to 255 for each channel, and the three-argument FromArgb gives a
        ' fully opaque colour.
        Return Color.FromArgb(rand.Next(256), rand.Next(256), rand.Next(256))
    End Function

    ''' <summary>
    ''' Earlier branches take priority: nMode and localized caption words are tested first, then
    ''' Plot1.Tag. nType 2 gives the pie and 1 the bubble layout, and every other branch sets 0,
    ''' which MouseDownEventHitTestResult draws as a histogram. Each branch also sets the hint text
    ''' in Label2.
    ''' </summary>
    Private Sub Loaddata()
        Dim frmDrill As FChart = Me

        Dim sExtraInfo As String = ""
        ' Contains is an ordinal, case-sensitive test that Option Compare Text does not affect,
        ' whereas the "=" against "Families" on the next condition ignores case.
        If nMode = 1 OrElse frmDrill.Text.Contains(GetLocalString("Kingdoms")) Then
            LoadPieChart(nChartCategory, aChData, Plot1)
            Label2.Text = sRightClick & vbCrLf & sDoubleClick
            nType = 2
        ElseIf nMode = 2 OrElse frmDrill.Text = GetLocalString("Families") OrElse frmDrill.Text.Contains(GetLocalString("Materia Medica")) OrElse frmDrill.Text.Contains(GetLocalString("Repertory")) Then
            LoadBarChart(nChartCategory, aChData, Plot1, True)
            Label2.Text = sRightClick & vbCrLf & sDoubleClick
            nType = 0
        ElseIf frmDrill.Text.Contains(GetLocalString("Visionary")) Then
            ' The bubble count is capped by the "Bubble chart counter" setting (16 by default):
            ' with 30 entries the selector shows 16, with 10 it shows 10.
            Dim nLimit As Integer = GetSngValue("Settings", "Bubble chart counter", "16")
            If aChData.Count > nLimit Then
                NumericUpDown1.Value = nLimit
            Else
                NumericUpDown1.Value = aChData.Count
            End If
            LoadBubbleChart(nChartCategory, aChData, Plot1, False)
            Label2.Text = sRightClick & vbCrLf & sDoubleClick
            nType = 1
        ElseIf nMode = 3 AndAlso Plot1.Tag = 9 Then
            LoadBarChart(nChartCategory, aChData, Plot1, False)
            Label2.Text = sDoubleClickRem
            nType = 0
        ElseIf nMode = 3 OrElse Plot1.Tag = 10 Then
            LoadBarChart(nChartCategory, aChData, Plot1, False)
            Label2.Text = sDoubleClickRem
            nType = 0
        ElseIf nMode = 3 OrElse Plot1.Tag = 7 Then
            LoadBarChart(nChartCategory, aChData, Plot1, False)
            ' The right-click hint is shown only when a Families folder exists under sAppPath.
            If IO.Directory.Exists(sAppPath & "Families") Then sExtraInfo = sRightClick & vbCrLf
            Label2.Text = sExtraInfo & sDoubleClick
            nType = 0
        ElseIf Plot1.Tag = 104 Then
            LoadBarChart(nChartCategory, aChData, Plot1, False)
            If IO.Directory.Exists(sAppPath & "Families") Then sExtraInfo = sRightClick & vbCrLf
            Label2.Text = sExtraInfo & sDoubleClick
            nType = 0
        ElseIf Plot1.Tag = 200 Then
            LoadBarChart(nChartCategory, aChData, Plot1, False)
            Label2.Text = sExtraInfo
            nType = 0
        Else
            LoadBarChart(nChartCategory, aChData, Plot1, False)
            Label2.Text = sRightClick & vbCrLf & sDoubleClick
            nType = 0
        End If
        ' Runs after the loader so the colours it wrote onto the entries are used for the markers,
        ' slices and bars.
        Plot1.Model = MouseDownEventHitTestResult(nType, aChData)
        Plot1.Refresh()
    End Sub

    ''' <summary>
    ''' Looks up each entry's top-level classification (column 0 of the query) and colours it by
    ''' kingdom; names with no match, and kingdoms without a fixed colour, get a random colour.
    ''' </summary>
    Private Sub LoadPieChart(nChartCategory As Integer, aChData As List(Of RCRemedy), dp As PlotView)
        ' Seven of the eight slots are filled, and only the first four are matched to fixed
        ' colours below.
        Dim Kdoms(7) As String, nRow As Integer

        Dim sField As String = ""
        Dim sTableSQL As String = ""
        Dim sRTemp As String = ""

        Select Case nChartCategory
            Case 0 ' classification - the table only no subtable needed
                sTableSQL = $"SELECT [{sClassText}] FROM Classifications" ' for the filter
                sField = $"[{sClassText}]" ' Data field
            Case 1 ' consider sub class 1
                sTableSQL = $"SELECT [{sClassText}], [{sSubClass1Name}] FROM Classifications INNER JOIN [Sub Class 1] ON Classifications.[Class Code]=[Sub Class 1].[Class Ref]"
                sField = $"[{sSubClass1Name}]"
            Case 2 ' consider sub class 2
                sTableSQL = $"SELECT [{sClassText}], [{sSubClass2Name}] FROM (Classifications INNER JOIN [Sub Class 1] ON Classifications.[Class Code] = [Sub Class 1].[Class Ref]) INNER JOIN [Sub Class 2] ON [Sub Class 1].[Sub Class 1 Ref] = [Sub Class 2].[Sub-Class 1 Ref]"
                sField = $"[{sSubClass2Name}]"
            Case 3
                sTableSQL = $"SELECT [{sClassText}], Abbreviation FROM Remedies INNER JOIN Classifications ON Remedies.Classification = Classifications.[Class Code]"
                sField = "Abbreviation"
            Case 4
                sTableSQL = $"SELECT [{sClassText}] FROM Classifications" ' for the filter
                sField = $"[{sClassText}]" ' Data field
        End Select

        Dim sHName As String
        Dim datColour As Color

        Dim ds As New DataTable
        'create a new Data Adapter object and pass the constructor the select statement
        OledbCommand1 = New OleDb.OleDbCommand(sTableSQL, OledbConnection1)
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        ' The data adapter opens the connection for the fill if it is closed and returns it to
        ' that state afterwards.
        OledbDataAdapter1.Fill(ds)

        Dim dv As New DataView(ds)
        ' DataView.Find searches the sort column, so sorting on sField lets the lookups below
        ' match an entry's name in that column.
        dv.Sort = sField

        Kdoms(0) = GetLocalString("PLANTS").ToUpper
        Kdoms(1) = GetLocalString("MINERALS").ToUpper
        Kdoms(2) = GetLocalString("ANIMALS").ToUpper
        Kdoms(3) = GetLocalString("OTHER ENERGIES").ToUpper
        Kdoms(4) = GetLocalString("BACTERIA").ToUpper
        Kdoms(5) = GetLocalString("FUNGI").ToUpper
        Kdoms(6) = GetLocalString("VIRUSES").ToUpper

        Dim n As Integer
        For n = 0 To aChData.Count - 1
            sHName = aChData(n).SRem
            Select Case nChartCategory
                Case 0
                    sRTemp = sHName.ToUpper
                Case 1 ' consider sub class 1
                    ' Find returns -1 when the name is not in the column, and the entry's own name
                    ' is then compared against the kingdom names instead.
                    nRow = dv.Find(sHName)
                    If nRow > -1 Then
                        sRTemp = dv(nRow).Item(0).ToString.ToUpper
                    Else
                        sRTemp = sHName.ToUpper
                    End If
                Case 2 ' consider sub class 2
                    nRow = dv.Find(sHName)
                    If nRow > -1 Then
                        sRTemp = dv(nRow).Item(0).ToString.ToUpper
                    Else
                        sRTemp = sHName.ToUpper
                    End If
                Case 3
                    nRow = dv.Find(sHName)
                    If nRow > -1 Then
                        sRTemp = dv(nRow).Item(0).ToString.ToUpper
                    Else
                        sRTemp = sHName.ToUpper
                    End If
                Case 4
                    sRTemp = sHName.ToUpper
            End Select


            ' Both sides are already upper-case, and Option Compare Text would ignore case here
            ' anyway.
            Select Case sRTemp
                Case Kdoms(0)
                    datColour = Color.FromName(colChartColour("Plants"))
                Case Kdoms(1)
                    datColour = Color.FromName(colChartColour("Minerals"))
                Case Kdoms(2)
                    datColour = Color.FromName(colChartColour("Animals"))
                Case Kdoms(3)
                    datColour = Color.FromName(colChartColour("Other Energies"))
                Case Else
                    datColour = GetRandomColour()

            End Select

            ' The colour is written onto the shared entry object, and the chart builder reads it
            ' from there when it draws.
            aChData(n).Colour = datColour
        Next n

    End Sub

End Class
