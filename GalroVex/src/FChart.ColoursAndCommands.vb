' Handles the chart form's bar and bubble colouring, pointer interaction and output. The two
' loaders read the Classifications tables once and find each item's kingdom, going through the
' sub-class or abbreviation column where needed. Each item in the list then gets a colour from
' colChartColour, or a random colour when its kingdom is not one of the four with a configured
' colour. Mouse moves record the pointer in plotlocation, and a Ctrl+right-click stores its point
' in the context menu's Tag; ChartItemAt turns either point into an index in aChData, used for
' drilling down or for showing a kingdom, family or state RTF file. The current plot model can be
' saved as PNG, exported as a 600 by 400 PDF or copied to the clipboard, and its background colour
' can be changed.
Option Compare Text

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.CallType
Imports System.Data.OleDb
Imports System.Math
Imports OxyPlot
Imports OxyPlot.Series
Imports OxyPlot.Axes
Imports OxyPlot.WindowsForms

Partial Public Class FChart
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the Colour of every item in achData from its kingdom. nChartCategory picks how the
    ''' item's SRem is read: 0 as a class name, 1 as a sub-class 1 name, 2 as a sub-class 2 name, 3
    ''' as a remedy abbreviation and 4 as a class name. It must be 0 to 4 so that a query is built.
    ''' </summary>
    Private Sub LoadBarChart(ByVal nChartCategory As Integer, ByVal achData As List(Of RCRemedy), ByVal dp As PlotView, Optional ByVal bHoriz As Boolean = False)
        Dim j As Integer
        Dim sOrderBy As String = ""
        Dim sSQL As String = ""
        Dim sTemp As String
        Dim sName As String = ""
        Dim nIndex As Integer
        Dim nColour As Color
        ' Upper-cased localised kingdom names; only the first four are matched below, so items of
        ' the last three kingdoms, like any unknown name, get a random colour.
        Dim sChartClassName() As String = {ModLocal.GetLocalString("PLANTS").ToUpper, ModLocal.GetLocalString("MINERALS").ToUpper, ModLocal.GetLocalString("ANIMALS").ToUpper, ModLocal.GetLocalString("OTHER ENERGIES").ToUpper, ModLocal.GetLocalString("BACTERIA").ToUpper, ModLocal.GetLocalString("FUNGI").ToUpper, ModLocal.GetLocalString("VIRUSES").ToUpper}

        'far faster!!!
        Select Case nChartCategory
            ' The first column of every query is the class text, which the lookup below reads as
            ' column 0; the second column, where present, is the sort key that DataView.Find
            ' searches.
            Case 0 'class
                sSQL = "SELECT [" & sClassText & "] FROM Classifications"
                sOrderBy = "[" & sClassText & "]"
            Case 1 'Sub Class 1
                sSQL = "SELECT [" & sClassText & "], [" & sSubClass1Name & "] FROM Classifications INNER JOIN [Sub Class 1] ON Classifications.[Class Code]=[Sub Class 1].[Class Ref]"
                sOrderBy = "[" & sSubClass1Name & "]"
            Case 2 'Sub Class 2
                sSQL = "SELECT [" & sClassText & "], [" & sSubClass2Name & "] FROM (Classifications INNER JOIN [Sub Class 1] ON Classifications.[Class Code] = [Sub Class 1].[Class Ref]) INNER JOIN [Sub Class 2] ON [Sub Class 1].[Sub Class 1 Ref] = [Sub Class 2].[Sub-Class 1 Ref]"
                sOrderBy = "[" & sSubClass2Name & "]"
            Case 3 'oil
                ' Joins remedies to their class so that an item's abbreviation can be resolved to
                ' the kingdom it belongs to.
                sSQL = "SELECT [" & sClassText & "], Abbreviation FROM Remedies INNER JOIN Classifications ON Remedies.Classification = Classifications.[Class Code]"
                sOrderBy = "Abbreviation"
            Case 4 'repertory
                sSQL = "SELECT [" & sClassText & "] FROM Classifications"
                sOrderBy = "[" & sClassText & "]"
        End Select

        ' The command and adapter are form fields and are replaced on each call; the whole table
        ' is read once, so each item is then looked up in memory rather than queried one by one.
        OledbCommand1 = New OleDbCommand(sSQL, OledbConnection1)
        Dim dt As DataTable = New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)

        Dim dv As DataView = New DataView(dt)
        ' Find searches the sort column only, so sorting on the sub-class or abbreviation column
        ' is what lets SRem be matched; where several rows share a key, Find returns one of them.
        dv.Sort = sOrderBy

        'Colour the bars in charts
        For j = 0 To achData.Count - 1 'names are enumerated twice in bar charts - catch names if not on list
            sTemp = achData.Item(j).SRem
            Select Case nChartCategory
                ' Class and repertory charts already label items by class, so the item's own name
                ' is used and the view is not consulted.
                Case 0 'class
                    sName = sTemp.ToUpper
                Case 1 'Sub Class 1
                    ' For example, if SRem names a sub-class 1 row whose class is Plants, Find
                    ' returns its row and column 0 gives the class, upper-cased to match
                    ' sChartClassName; a name not in the table falls back to itself.
                    nIndex = dv.Find(sTemp)
                    If nIndex > -1 Then
                        sName = dv.Item(nIndex)(0).ToString.ToUpper
                    Else
                        sName = sTemp.ToUpper
                    End If
                Case 2 'Sub Class 2
                    nIndex = dv.Find(sTemp)
                    If nIndex > -1 Then
                        sName = dv.Item(nIndex)(0).ToString.ToUpper
                    Else
                        sName = sTemp.ToUpper
                    End If
                Case 3 'oil
                    nIndex = dv.Find(sTemp)
                    If nIndex > -1 Then
                        sName = dv.Item(nIndex)(0).ToString.ToUpper
                    Else
                        sName = sTemp.ToUpper
                    End If
                Case 4 'repertory
                    sName = sTemp.ToUpper
            End Select

            'colour all bars
            Select Case sName
                Case sChartClassName(0)
                    nColour = Color.FromName(CType(colChartColour("Plants"), String))
                Case sChartClassName(1)
                    nColour = Color.FromName(CType(colChartColour("Minerals"), String))
                Case sChartClassName(2)
                    nColour = Color.FromName(CType(colChartColour("Animals"), String))
                Case sChartClassName(3)
                    nColour = Color.FromName(CType(colChartColour("Other Energies"), String))
                Case Else
                    nColour = GetRandomColour()
            End Select
            ' The colour is set on the list item itself, so the caller's list is changed in place.
            achData.Item(j).Colour = nColour
        Next
    End Sub

    ''' <summary>
    ''' Same lookup and colouring as LoadBarChart, applied to the items of a bubble chart; a change
    ''' to the queries or the kingdom mapping has to be made in both.
    ''' </summary>
    Private Sub LoadBubbleChart(ByVal nChartCategory As Integer, ByVal achData As List(Of RCRemedy), ByVal dp As PlotView, Optional ByVal bHoriz As Boolean = False)
        Dim j As Integer
        Dim sOrderBy As String = ""
        Dim sSQL As String = ""
        Dim sTemp As String
        Dim sName As String = ""
        Dim nIndex As Integer
        Dim nColour As Color
        Dim sChartClassName() As String = {ModLocal.GetLocalString("PLANTS").ToUpper, ModLocal.GetLocalString("MINERALS").ToUpper, ModLocal.GetLocalString("ANIMALS").ToUpper, ModLocal.GetLocalString("OTHER ENERGIES").ToUpper, ModLocal.GetLocalString("BACTERIA").ToUpper, ModLocal.GetLocalString("FUNGI").ToUpper, ModLocal.GetLocalString("VIRUSES").ToUpper}

        'far faster!!!
        Select Case nChartCategory
            Case 0 'class
                sSQL = "SELECT [" & sClassText & "] FROM Classifications"
                sOrderBy = "[" & sClassText & "]"
            Case 1 'Sub Class 1
                sSQL = "SELECT [" & sClassText & "], [" & sSubClass1Name & "] FROM Classifications INNER JOIN [Sub Class 1] ON Classifications.[Class Code]=[Sub Class 1].[Class Ref]"
                sOrderBy = "[" & sSubClass1Name & "]"
            Case 2 'Sub Class 2
                sSQL = "SELECT [" & sClassText & "], [" & sSubClass2Name & "] FROM (Classifications INNER JOIN [Sub Class 1] ON Classifications.[Class Code] = [Sub Class 1].[Class Ref]) INNER JOIN [Sub Class 2] ON [Sub Class 1].[Sub Class 1 Ref] = [Sub Class 2].[Sub-Class 1 Ref]"
                sOrderBy = "[" & sSubClass2Name & "]"
            Case 3 'oil
                sSQL = "SELECT [" & sClassText & "], Abbreviation FROM Remedies INNER JOIN Classifications ON Remedies.Classification = Classifications.[Class Code]"
                sOrderBy = "Abbreviation"
            Case 4 'repertory
                sSQL = "SELECT [" & sClassText & "] FROM Classifications"
                sOrderBy = "[" & sClassText & "]"
        End Select

        OledbCommand1 = New OleDbCommand(sSQL, OledbConnection1)
        Dim dt As DataTable = New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)

        Dim dv As DataView = New DataView(dt)
        dv.Sort = sOrderBy

        'Colour the bars in charts
        For j = 0 To achData.Count - 1 'names are enumerated twice in bar charts - catch names if not on list
            sTemp = achData.Item(j).SRem
            Select Case nChartCategory
                Case 0 'class
                    sName = sTemp.ToUpper
                Case 1 'Sub Class 1
                    nIndex = dv.Find(sTemp)
                    If nIndex > -1 Then
                        sName = dv.Item(nIndex)(0).ToString.ToUpper
                    Else
                        sName = sTemp.ToUpper
                    End If
                Case 2 'Sub Class 2
                    nIndex = dv.Find(sTemp)
                    If nIndex > -1 Then
                        sName = dv.Item(nIndex)(0).ToString.ToUpper
                    Else
                        sName = sTemp.ToUpper
                    End If
                Case 3 'oil
                    nIndex = dv.Find(sTemp)
                    If nIndex > -1 Then
                        sName = dv.Item(nIndex)(0).ToString.ToUpper
                    Else
                        sName = sTemp.ToUpper
                    End If
                Case 4 'repertory
                    sName = sTemp.ToUpper
            End Select

            'colour all bars
            Select Case sName
                Case sChartClassName(0)
                    nColour = Color.FromName(CType(colChartColour("Plants"), String))
                Case sChartClassName(1)
                    nColour = Color.FromName(CType(colChartColour("Minerals"), String))
                Case sChartClassName(2)
                    nColour = Color.FromName(CType(colChartColour("Animals"), String))
                Case sChartClassName(3)
                    nColour = Color.FromName(CType(colChartColour("Other Energies"), String))
                Case Else
                    nColour = GetRandomColour()
            End Select
            achData.Item(j).Colour = nColour
        Next
    End Sub

    Private Sub BCopy_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles BCopy.Click
        CopyToClipboard()
    End Sub

    Private Sub BExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BExport.Click
        Exporttopdf()
    End Sub

    Private Sub BSave_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles BSave.Click
        SavePNGFile()
    End Sub

    ''' <summary>
    ''' Rebuilds the plot model from aChData with nType whenever the counter changes; nothing
    ''' happens until bLoaded is set.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NumericUpDown1.ValueChanged
        If bLoaded Then
            If nMode = 2 OrElse Me.Text = ModLocal.GetLocalString("Families") OrElse Me.Text.Contains(ModLocal.GetLocalString("Materia Medica")) OrElse Me.Text.Contains(ModLocal.GetLocalString("Repertory")) Then
                Me.Plot1.Model = MouseDownEventHitTestResult(nType, aChData)
                Me.Plot1.Refresh()
            Else
                ' On the Visionary chart the counter value is also written to the settings file
                ' under Settings, "Bubble chart counter", and Label2 is reset to the right-click
                ' and double-click hints.
                If Me.Text.Contains(ModLocal.GetLocalString("Visionary")) Then
                    WriteSettingsFile("Settings", "Bubble chart counter", NumericUpDown1.Value.ToString)
                    Me.Plot1.Model = MouseDownEventHitTestResult(nType, aChData)
                    Me.Label2.Text = sRightClick & vbCrLf & sDoubleClick
                Else
                    Me.Plot1.Model = MouseDownEventHitTestResult(nType, aChData)
                    Me.Plot1.Refresh()
                End If
            End If
        End If
    End Sub

    Private Sub Plot1_Click(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Plot1.MouseDown
        ' The menu opens only for a right button press while Control is the sole modifier held;
        ' the press point is kept in the menu's Tag because the menu items are clicked later, when
        ' the pointer has moved.
        If e.Button = Windows.Forms.MouseButtons.Right And Control.ModifierKeys = Keys.Control Then
            ContextMenuStrip1.Tag = e.Location
            ContextMenuStrip1.Show(Me.Plot1, e.Location)
        End If
    End Sub

    ''' <summary>The index in aChData of the chart item at the point p of the plot, or -1.</summary>
    Private Function ChartItemAt(ByVal p As Point) As Integer
        If Me.Plot1.Model Is Nothing Then Return -1
        ' Hit-tests the model at the point with a 5 pixel tolerance and takes only the first hit;
        ' no hit returns -1.
        Dim hit As HitTestResult = Me.Plot1.Model.HitTest(New HitTestArguments(New ScreenPoint(p.X, p.Y), 5)).FirstOrDefault()
        If hit Is Nothing Then Return -1
        ' A bubble chart has a series of one point per item: the point's X is the item's place.
        Dim n As Double = If(TypeOf hit.Element Is ScatterSeries, CType(hit.Element, ScatterSeries).Points(CInt(hit.Index)).X, hit.Index)
        ' For other series the hit index is the item's place, so the third bar gives 2; a place
        ' outside aChData returns -1, and the rest is rounded to a whole index.
        If n < 0 OrElse n >= aChData.Count Then Return -1
        Return CInt(Math.Round(n))
    End Function

    ''' <summary>A double click drills down into the item under the pointer.</summary>
    Private Sub Plot1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles Plot1.DoubleClick
        ' DoubleClick carries no position, so the point last recorded by Plot1_MouseMove is used;
        ' a miss passes -1 to DrillDown.
        DrillDown(ChartItemAt(Me.plotlocation))
    End Sub

    Private Sub DrillDownIntoRemediesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DrillDownIntoRemediesToolStripMenuItem.Click
        ' Uses the point saved when the menu was opened, not the pointer's position when the menu
        ' item was clicked.
        DrillDown(ChartItemAt(CType(ContextMenuStrip1.Tag, Point)))
    End Sub

    Private Sub ShowInformationToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShowInformationToolStripMenuItem.Click
        Dim n As Integer = ChartItemAt(CType(ContextMenuStrip1.Tag, Point))
        ' Nothing is shown when no item lay under the saved point.
        If n > -1 Then ViewDDPlotInfo(aChData(n).SRem)
    End Sub

    Private Sub SaveAsImageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsImageToolStripMenuItem.Click
        SavePNGFile()
    End Sub

    ''' <summary>
    ''' Renders the plot at the model's current on-screen size into a memory stream before asking
    ''' for a file name, and writes those bytes only if the dialog is accepted.
    ''' </summary>
    Private Sub SavePNGFile()
        Dim ms = New MemoryStream

        Dim pngExporter As PngExporter = New PngExporter With {
            .Width = Me.Plot1.Model.Width,
            .Height = Me.Plot1.Model.Height
        }
        pngExporter.Export(Me.Plot1.Model, ms)

        Dim fd As SaveFileDialog = New SaveFileDialog
        With fd
            .Filter = "png files (*.png)|*.png"
            .FilterIndex = 0
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim fs As New FileStream(fd.FileName, FileMode.Create, FileAccess.Write)
                ms.WriteTo(fs)
                fs.Close()
                ms.Close()
            End If
        End With
    End Sub

    Private Sub CopyToClipboardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToClipboardToolStripMenuItem.Click
        CopyToClipboard()
    End Sub

    Private Sub CopyToClipboard()
        Dim pngExporter As PngExporter = New PngExporter With {
            .Width = Me.Plot1.Model.Width,
            .Height = Me.Plot1.Model.Height
        }
        ' ExportToBitmap renders in memory at the model's current size, so the clipboard gets the
        ' chart as sized on screen.
        Dim bitmap = pngExporter.ExportToBitmap(Me.Plot1.Model)
        Clipboard.SetImage(bitmap)
        MessageBox.Show(ModLocal.GetLocalString("Copied to clipboard"))
    End Sub

    Private Sub ExportToPdfToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToPdfToolStripMenuItem.Click
        Exporttopdf()
    End Sub

    ''' <summary>
    ''' Unlike the PNG export, the PDF page is always 600 by 400 whatever the window size; the Using
    ''' block closes the file even if the export throws.
    ''' </summary>
    Private Sub Exporttopdf()
        Dim fd As SaveFileDialog = New SaveFileDialog
        With fd
            .Filter = "pdf files (*.pdf)|*.pdf"
            .FilterIndex = 0
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Using stream = File.Create(fd.FileName)
                    Dim pdfExporter = New PdfExporter With {
                    .Width = 600,
                    .Height = 400
                }
                    pdfExporter.Export(Me.Plot1.Model, stream)
                End Using
            End If
        End With
    End Sub

    Private Sub BtnColour_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles BtnColour.Click
        ' The dialog starts on the current background colour, converted from the OxyColor
        ' components.
        Dim Dlg As New ColorDialog With {
            .AllowFullOpen = True,
            .AnyColor = True,
            .FullOpen = True,
            .Color = System.Drawing.Color.FromArgb(CInt(Me.cBackColour.A), CInt(Me.cBackColour.R), CInt(Me.cBackColour.G), CInt(Me.cBackColour.B))
        }
        With Dlg
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Alpha is forced to 255 so the chosen colour is opaque; InvalidatePlot(True)
                ' redraws the plot with the new area background.
                Me.cBackColour = OxyPlot.OxyColor.FromArgb(255, Dlg.Color.R, Dlg.Color.G, Dlg.Color.B)
                Me.Plot1.Model.PlotAreaBackground = OxyPlot.OxyColor.FromArgb(Me.cBackColour.A, Me.cBackColour.R, Me.cBackColour.G, Me.cBackColour.B)
                Me.Plot1.InvalidatePlot(True)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Opens the RTF description for a chart item. Plot1.Tag says which kind of chart is shown, and
    ''' so which folder under sAppPath holds the file; Tag must not be Nothing, or ToString throws.
    ''' </summary>
    Private Sub ViewDDPlotInfo(ByVal sTarget As String)
        ' A VB string compared with Nothing is equal for both Nothing and an empty string, so
        ' either one leaves early.
        If sTarget = Nothing Then
            Exit Sub
        End If

        '--to allow the single clicked point to be seen
        Me.Plot1.Model.InvalidatePlot(False)
        Dim aName(), sFile As String

        ' The file is first looked for under the item's shown, possibly localised, name, then
        ' under the English name that GetEnglishString gives for it from the named table; sTarget
        ' "Plants" on a chart tagged "4" tries Kingdoms\Plants.rtf first.
        Select Case Me.Plot1.Tag.ToString
            Case "4",
                "101" 'kingdom
                sFile = sAppPath & "Kingdoms\" & sTarget & ".rtf"
                If Not File.Exists(sFile) Then
                    sFile = sAppPath & "Kingdoms\" & ModLocal.GetEnglishString(sTarget, "Kingdoms") & ".rtf"
                End If
            Case "5",
                "102" ' sub-class 1
                sFile = sAppPath & "Kingdoms\" & sTarget & ".rtf"
                If Not File.Exists(sFile) Then
                    sFile = sAppPath & "Kingdoms\" & ModLocal.GetEnglishString(sTarget, "Sub Class 1") & ".rtf"
                End If
            Case "6",
                "103" ' sub-class 2
                aName = sDDSearch.Split(","c)
                sFile = sAppPath & "Kingdoms\" & sTarget & ".rtf"
                If Not File.Exists(sFile) Then
                    sFile = sAppPath & "Kingdoms\" & ModLocal.GetEnglishString(sTarget, "Sub Class 2") & ".rtf"
                End If
            Case "7",
                "104",
                "106" 'families
                sFile = sAppPath & "Families\" & sTarget & ".rtf"
                If Not File.Exists(sFile) Then
                    sFile = sAppPath & "Families\" & ModLocal.GetEnglishString(sTarget, "Families") & ".rtf"
                End If
            Case "105" ' states
                ' States charts return without showing anything when the States folder is missing.
                sFile = sAppPath & "States\" & sTarget & ".rtf"
                If Not Directory.Exists(Path.GetDirectoryName(sFile)) Then
                    Exit Sub
                End If
                If Not File.Exists(sFile) Then
                    sFile = sAppPath & "States\" & ModLocal.GetEnglishString(sTarget, "States") & ".rtf"
                End If
            ' Any other tag opens no file.
            Case Else
                sFile = ""
                Exit Sub
        End Select
        ' The path is passed on even if neither name matched an existing file.
        ShowFamKingInfo(sFile)
    End Sub

    Private Sub Plot1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Plot1.MouseMove
        ' Keeps the last pointer position for the double-click handler, whose event carries none.
        Me.plotlocation = e.Location
    End Sub
End Class
