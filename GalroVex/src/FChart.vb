' Lays out a chart window and holds its state. A 64-pixel toolbar is docked at the top, with four
' image buttons on the left, a close-all button and an items-per-page spinner on the right, and a
' centred label filling the gap. An OxyPlot view fills the rest of the window. Friend fields let
' the opening code hand in the data, title and display mode. A helper finds a remedy abbreviation
' in a sorter array.
Imports OxyPlot
Imports OxyPlot.Series
Imports OxyPlot.Annotations
Imports GalroVex.FrmRepert
Imports OxyPlot.WindowsForms
Imports OxyPlot.Axes

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FChart
    Inherits System.Windows.Forms.Form

    Friend nChartMax As Integer
    Friend clipindex As Short
    Friend ccIndex As String
    Friend sDDSearch As String = ""
    Friend sTitle As String = ""
    Friend aChData As List(Of RCRemedy)
    Friend nChartCategory As Integer
    Friend nMode As Integer
    ''' <summary>The kinds of nMode that a caller picks: 2 horizontal bars, 3 columns.</summary>
    Friend Enum eMode
        Bars = 2
        Columns = 3
    End Enum
    Private bLoaded As Boolean
    Friend fRSD As FrmRSDisp

    ''' <summary>
    ''' Field initialisers run in the constructor before InitializeComponent, so each form looks
    ''' these hint texts up once through GetLocalString.
    ''' </summary>
    Private ReadOnly sRightClick As String = GetLocalString("Press and hold the Ctrl key and right click an item to view any information available")
    Private ReadOnly sDoubleClick As String = GetLocalString("Double click on any item to explore deeper")
    Private ReadOnly sDoubleClickRem As String = GetLocalString("Double click to view materia medica of a remedy")
    Private ReadOnly rand As New Random

    Friend myPlot As PlotModel
    Private cBackColour As OxyColor
    Private plotlocation As Point
    Private nType As Integer

    ''' <summary>
    ''' Initlicence runs before InitializeComponent, so no designer controls exist yet while it
    ''' runs.
    ''' </summary>
    Sub New()
        Initlicence()
        InitializeComponent()
    End Sub
    Sub Initlicence()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form dispose even when disposing the component
        ' container throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FChart))
        Me.CmdCloseAllCharts = New System.Windows.Forms.Button()
        Me.PnlWidget = New System.Windows.Forms.Panel()
        Me.Plot1 = New OxyPlot.WindowsForms.PlotView()
        Me.PnlToolbar = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnColour = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.BCopy = New System.Windows.Forms.Button()
        Me.BSave = New System.Windows.Forms.Button()
        Me.BExport = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DrillDownIntoRemediesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToPdfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PnlWidget.SuspendLayout()
        Me.PnlToolbar.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdCloseAllCharts
        '
        Me.CmdCloseAllCharts.Dock = System.Windows.Forms.DockStyle.Right
        Me.CmdCloseAllCharts.Image = CType(resources.GetObject("CmdCloseAllCharts.Image"), System.Drawing.Image)
        Me.CmdCloseAllCharts.Location = New System.Drawing.Point(1044, 0)
        Me.CmdCloseAllCharts.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdCloseAllCharts.Name = "CmdCloseAllCharts"
        Me.CmdCloseAllCharts.Size = New System.Drawing.Size(64, 64)
        Me.CmdCloseAllCharts.TabIndex = 0
        Me.CmdCloseAllCharts.Text = "Close all"
        Me.CmdCloseAllCharts.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdCloseAllCharts.UseVisualStyleBackColor = True
        '
        'PnlWidget
        '
        Me.PnlWidget.Controls.Add(Me.Plot1)
        Me.PnlWidget.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlWidget.Location = New System.Drawing.Point(0, 64)
        Me.PnlWidget.Margin = New System.Windows.Forms.Padding(4)
        Me.PnlWidget.Name = "PnlWidget"
        Me.PnlWidget.Size = New System.Drawing.Size(1108, 626)
        Me.PnlWidget.TabIndex = 7
        '
        'Plot1
        '
        Me.Plot1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Plot1.Location = New System.Drawing.Point(0, 0)
        Me.Plot1.Name = "Plot1"
        Me.Plot1.PanCursor = System.Windows.Forms.Cursors.Hand
        Me.Plot1.Size = New System.Drawing.Size(1108, 626)
        Me.Plot1.TabIndex = 0
        Me.Plot1.Text = "PlotView1"
        Me.Plot1.ZoomHorizontalCursor = System.Windows.Forms.Cursors.SizeWE
        Me.Plot1.ZoomRectangleCursor = System.Windows.Forms.Cursors.SizeNWSE
        Me.Plot1.ZoomVerticalCursor = System.Windows.Forms.Cursors.SizeNS
        '
        'PnlToolbar
        '
        Me.PnlToolbar.Controls.Add(Me.Label2)
        Me.PnlToolbar.Controls.Add(Me.BtnColour)
        Me.PnlToolbar.Controls.Add(Me.Label1)
        Me.PnlToolbar.Controls.Add(Me.Panel1)
        Me.PnlToolbar.Controls.Add(Me.BCopy)
        Me.PnlToolbar.Controls.Add(Me.CmdCloseAllCharts)
        Me.PnlToolbar.Controls.Add(Me.BSave)
        Me.PnlToolbar.Controls.Add(Me.BExport)
        Me.PnlToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlToolbar.Location = New System.Drawing.Point(0, 0)
        Me.PnlToolbar.Margin = New System.Windows.Forms.Padding(4)
        Me.PnlToolbar.Name = "PnlToolbar"
        Me.PnlToolbar.Size = New System.Drawing.Size(1108, 64)
        Me.PnlToolbar.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(256, 0)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(661, 64)
        Me.Label2.TabIndex = 7
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnColour
        '
        Me.BtnColour.Dock = System.Windows.Forms.DockStyle.Left
        Me.BtnColour.Image = My.Resources.Resources.icons8_chartBG_100
        Me.BtnColour.Location = New System.Drawing.Point(192, 0)
        Me.BtnColour.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnColour.Name = "BtnColour"
        Me.BtnColour.Size = New System.Drawing.Size(64, 64)
        Me.BtnColour.TabIndex = 8
        Me.BtnColour.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label1.Location = New System.Drawing.Point(917, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 64)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Items per page"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.NumericUpDown1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(964, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(80, 64)
        Me.Panel1.TabIndex = 6
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown1.Location = New System.Drawing.Point(0, 15)
        Me.NumericUpDown1.Margin = New System.Windows.Forms.Padding(4)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(80, 34)
        Me.NumericUpDown1.TabIndex = 6
        Me.NumericUpDown1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BCopy
        '
        Me.BCopy.Dock = System.Windows.Forms.DockStyle.Left
        Me.BCopy.Image = CType(resources.GetObject("BCopy.Image"), System.Drawing.Image)
        Me.BCopy.Location = New System.Drawing.Point(128, 0)
        Me.BCopy.Margin = New System.Windows.Forms.Padding(4)
        Me.BCopy.Name = "BCopy"
        Me.BCopy.Size = New System.Drawing.Size(64, 64)
        Me.BCopy.TabIndex = 0
        Me.BCopy.UseVisualStyleBackColor = True
        '
        'BSave
        '
        Me.BSave.Dock = System.Windows.Forms.DockStyle.Left
        Me.BSave.Image = CType(resources.GetObject("BSave.Image"), System.Drawing.Image)
        Me.BSave.Location = New System.Drawing.Point(64, 0)
        Me.BSave.Margin = New System.Windows.Forms.Padding(4)
        Me.BSave.Name = "BSave"
        Me.BSave.Size = New System.Drawing.Size(64, 64)
        Me.BSave.TabIndex = 2
        Me.BSave.UseVisualStyleBackColor = True
        '
        'BExport
        '
        Me.BExport.Dock = System.Windows.Forms.DockStyle.Left
        Me.BExport.Image = CType(resources.GetObject("BExport.Image"), System.Drawing.Image)
        Me.BExport.Location = New System.Drawing.Point(0, 0)
        Me.BExport.Margin = New System.Windows.Forms.Padding(4)
        Me.BExport.Name = "BExport"
        Me.BExport.Size = New System.Drawing.Size(64, 64)
        Me.BExport.TabIndex = 1
        Me.BExport.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowInformationToolStripMenuItem, Me.DrillDownIntoRemediesToolStripMenuItem, Me.SaveAsImageToolStripMenuItem, Me.CopyToClipboardToolStripMenuItem, Me.ExportToPdfToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(243, 124)
        '
        'ShowInformationToolStripMenuItem
        '
        Me.ShowInformationToolStripMenuItem.Name = "ShowInformationToolStripMenuItem"
        Me.ShowInformationToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.ShowInformationToolStripMenuItem.Text = "Show information"
        '
        'DrillDownIntoRemediesToolStripMenuItem
        '
        Me.DrillDownIntoRemediesToolStripMenuItem.Name = "DrillDownIntoRemediesToolStripMenuItem"
        Me.DrillDownIntoRemediesToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.DrillDownIntoRemediesToolStripMenuItem.Text = "Drill down into remedies"
        '
        'SaveAsImageToolStripMenuItem
        '
        Me.SaveAsImageToolStripMenuItem.Name = "SaveAsImageToolStripMenuItem"
        Me.SaveAsImageToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.SaveAsImageToolStripMenuItem.Text = "Save as image"
        '
        'CopyToClipboardToolStripMenuItem
        '
        Me.CopyToClipboardToolStripMenuItem.Name = "CopyToClipboardToolStripMenuItem"
        Me.CopyToClipboardToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.CopyToClipboardToolStripMenuItem.Text = "Copy to clipboard"
        '
        'ExportToPdfToolStripMenuItem
        '
        Me.ExportToPdfToolStripMenuItem.Name = "ExportToPdfToolStripMenuItem"
        Me.ExportToPdfToolStripMenuItem.Size = New System.Drawing.Size(242, 24)
        Me.ExportToPdfToolStripMenuItem.Text = "Export to pdf"
        '
        'FChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1108, 690)
        Me.Controls.Add(Me.PnlWidget)
        Me.Controls.Add(Me.PnlToolbar)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FChart"
        Me.Text = "Chart"
        Me.PnlWidget.ResumeLayout(False)
        Me.PnlToolbar.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents CmdCloseAllCharts As System.Windows.Forms.Button
    Friend WithEvents PnlWidget As System.Windows.Forms.Panel
    Friend WithEvents PnlToolbar As System.Windows.Forms.Panel
    Friend WithEvents BCopy As System.Windows.Forms.Button
    Friend WithEvents BSave As System.Windows.Forms.Button
    Friend WithEvents BExport As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Plot1 As OxyPlot.WindowsForms.PlotView
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShowInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DrillDownIntoRemediesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsImageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToPdfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtnColour As System.Windows.Forms.Button

    ''' <summary>
    ''' Scans the array from index 0 and returns the first entry whose sAbb equals sRem ignoring
    ''' case, or -1 if none does. For entries "Abc" and "abc" and sRem "ABC", it returns 0. An empty
    ''' array has upper bound -1, so the loop is skipped and -1 comes back.
    ''' </summary>
    Private Function GetASSortIndex(assort() As FrmRepert.ArraySorter, sRem As String) As Integer
        Dim i As Integer
        For i = 0 To assort.GetUpperBound(0)
            ' With ignoreCase True, the comparison follows the current culture's case rules.
            If String.Compare(assort(i).sAbb, sRem, True) = 0 Then Return i
        Next
        Return -1
    End Function

End Class
