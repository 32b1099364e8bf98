<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRemSrch
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.FraSource = New System.Windows.Forms.GroupBox
        Me.TreRemedy = New System.Windows.Forms.TreeView
        Me.TreSelect = New System.Windows.Forms.TreeView
        Me.TreRemSel = New System.Windows.Forms.TreeView
        Me.TreChSel = New System.Windows.Forms.TreeView
        Me.TreChapter = New System.Windows.Forms.TreeView
        Me.LstRxCompare = New System.Windows.Forms.ListBox
        Me.TxtRemedy = New System.Windows.Forms.TextBox
        Me.CboBook = New System.Windows.Forms.ComboBox
        Me.FraChapter = New System.Windows.Forms.GroupBox
        Me.OptAll = New System.Windows.Forms.RadioButton
        Me.OptMind = New System.Windows.Forms.RadioButton
        Me.OptSelect = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.LblType = New System.Windows.Forms.Label
        Me.LblSel2 = New System.Windows.Forms.Label
        Me.LblSel1 = New System.Windows.Forms.Label
        Me.LblDrag = New System.Windows.Forms.Label
        Me.TreRem = New System.Windows.Forms.TreeView
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.CmdClear = New System.Windows.Forms.Button
        Me.CmdComp = New System.Windows.Forms.Button
        Me.FraFilter = New System.Windows.Forms.GroupBox
        Me.ChkSort = New System.Windows.Forms.CheckBox
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.SldFilter = New System.Windows.Forms.TrackBar
        Me.Opt2 = New System.Windows.Forms.RadioButton
        Me.OptMost = New System.Windows.Forms.RadioButton
        Me.ChkGrade5 = New System.Windows.Forms.CheckBox
        Me.ChkGrade4 = New System.Windows.Forms.CheckBox
        Me.ChkGrade3 = New System.Windows.Forms.CheckBox
        Me.ChkGrade2 = New System.Windows.Forms.CheckBox
        Me.ChkGrade1 = New System.Windows.Forms.CheckBox
        Me.OptFull = New System.Windows.Forms.RadioButton
        Me.OptSim = New System.Windows.Forms.RadioButton
        Me.OptDiff = New System.Windows.Forms.RadioButton
        Me.Ss1 = New System.Windows.Forms.Button
        Me.SsSmall = New System.Windows.Forms.Button
        Me.SsRibMed = New System.Windows.Forms.Button
        Me.SsRibAll = New System.Windows.Forms.Button
        Me.FraKeyword = New System.Windows.Forms.GroupBox
        Me.ChkOR = New System.Windows.Forms.CheckBox
        Me.TxtExcl = New System.Windows.Forms.TextBox
        Me.TxtKey3 = New System.Windows.Forms.TextBox
        Me.TxtKey2 = New System.Windows.Forms.TextBox
        Me.TxtKey1 = New System.Windows.Forms.TextBox
        Me.LblExcl = New System.Windows.Forms.Label
        Me.FraSource.SuspendLayout()
        Me.FraChapter.SuspendLayout()
        Me.FraFilter.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SldFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraKeyword.SuspendLayout()
        Me.SuspendLayout()
        '
        'FraSource
        '
        Me.FraSource.BackColor = System.Drawing.SystemColors.Control
        Me.FraSource.Controls.Add(Me.TreRemedy)
        Me.FraSource.Controls.Add(Me.TreSelect)
        Me.FraSource.Controls.Add(Me.TreRemSel)
        Me.FraSource.Controls.Add(Me.TreChSel)
        Me.FraSource.Controls.Add(Me.TreChapter)
        Me.FraSource.Controls.Add(Me.LstRxCompare)
        Me.FraSource.Controls.Add(Me.TxtRemedy)
        Me.FraSource.Controls.Add(Me.CboBook)
        Me.FraSource.Controls.Add(Me.FraChapter)
        Me.FraSource.Controls.Add(Me.Label1)
        Me.FraSource.Controls.Add(Me.LblType)
        Me.FraSource.Controls.Add(Me.LblSel2)
        Me.FraSource.Controls.Add(Me.LblSel1)
        Me.FraSource.Controls.Add(Me.LblDrag)
        Me.FraSource.Controls.Add(Me.TreRem)
        Me.FraSource.Font = New System.Drawing.Font("Verdana", 9!)
        Me.FraSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraSource.Location = New System.Drawing.Point(4, 0)
        Me.FraSource.Name = "FraSource"
        Me.FraSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraSource.Size = New System.Drawing.Size(620, 296)
        Me.FraSource.TabIndex = 9
        Me.FraSource.TabStop = False
        Me.FraSource.Text = "Source"
        '
        'TreRemedy
        '
        Me.TreRemedy.AllowDrop = True
        Me.TreRemedy.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.TreRemedy.HideSelection = False
        Me.TreRemedy.Location = New System.Drawing.Point(288, 184)
        Me.TreRemedy.Name = "TreRemedy"
        Me.TreRemedy.Size = New System.Drawing.Size(192, 104)
        Me.TreRemedy.TabIndex = 50
        '
        'TreSelect
        '
        Me.TreSelect.AllowDrop = True
        Me.TreSelect.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.TreSelect.Location = New System.Drawing.Point(488, 16)
        Me.TreSelect.Name = "TreSelect"
        Me.TreSelect.ShowLines = False
        Me.TreSelect.ShowPlusMinus = False
        Me.TreSelect.ShowRootLines = False
        Me.TreSelect.Size = New System.Drawing.Size(120, 128)
        Me.TreSelect.TabIndex = 49
        '
        'TreRemSel
        '
        Me.TreRemSel.AllowDrop = True
        Me.TreRemSel.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.TreRemSel.Location = New System.Drawing.Point(488, 184)
        Me.TreRemSel.Name = "TreRemSel"
        Me.TreRemSel.ShowLines = False
        Me.TreRemSel.ShowPlusMinus = False
        Me.TreRemSel.ShowRootLines = False
        Me.TreRemSel.Size = New System.Drawing.Size(120, 102)
        Me.TreRemSel.Sorted = True
        Me.TreRemSel.TabIndex = 48
        '
        'TreChSel
        '
        Me.TreChSel.AllowDrop = True
        Me.TreChSel.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.TreChSel.Location = New System.Drawing.Point(147, 136)
        Me.TreChSel.Name = "TreChSel"
        Me.TreChSel.ShowLines = False
        Me.TreChSel.ShowPlusMinus = False
        Me.TreChSel.ShowRootLines = False
        Me.TreChSel.Size = New System.Drawing.Size(133, 152)
        Me.TreChSel.TabIndex = 47
        '
        'TreChapter
        '
        Me.TreChapter.AllowDrop = True
        Me.TreChapter.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.TreChapter.Location = New System.Drawing.Point(8, 136)
        Me.TreChapter.Name = "TreChapter"
        Me.TreChapter.ShowLines = False
        Me.TreChapter.ShowPlusMinus = False
        Me.TreChapter.ShowRootLines = False
        Me.TreChapter.Size = New System.Drawing.Size(136, 152)
        Me.TreChapter.TabIndex = 46
        '
        'LstRxCompare
        '
        Me.LstRxCompare.BackColor = System.Drawing.SystemColors.Window
        Me.LstRxCompare.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstRxCompare.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.LstRxCompare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstRxCompare.ItemHeight = 14
        Me.LstRxCompare.Location = New System.Drawing.Point(147, 16)
        Me.LstRxCompare.Name = "LstRxCompare"
        Me.LstRxCompare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstRxCompare.Size = New System.Drawing.Size(134, 88)
        Me.LstRxCompare.TabIndex = 42
        '
        'TxtRemedy
        '
        Me.TxtRemedy.AcceptsReturn = True
        Me.TxtRemedy.BackColor = System.Drawing.SystemColors.Window
        Me.TxtRemedy.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtRemedy.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.TxtRemedy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtRemedy.Location = New System.Drawing.Point(288, 160)
        Me.TxtRemedy.MaxLength = 0
        Me.TxtRemedy.Name = "TxtRemedy"
        Me.TxtRemedy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtRemedy.Size = New System.Drawing.Size(192, 22)
        Me.TxtRemedy.TabIndex = 21
        '
        'CboBook
        '
        Me.CboBook.BackColor = System.Drawing.SystemColors.Window
        Me.CboBook.Cursor = System.Windows.Forms.Cursors.Default
        Me.CboBook.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.CboBook.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboBook.Location = New System.Drawing.Point(8, 16)
        Me.CboBook.Name = "CboBook"
        Me.CboBook.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CboBook.Size = New System.Drawing.Size(134, 22)
        Me.CboBook.TabIndex = 18
        '
        'FraChapter
        '
        Me.FraChapter.BackColor = System.Drawing.SystemColors.Control
        Me.FraChapter.Controls.Add(Me.OptAll)
        Me.FraChapter.Controls.Add(Me.OptMind)
        Me.FraChapter.Controls.Add(Me.OptSelect)
        Me.FraChapter.Font = New System.Drawing.Font("Verdana", 9.75!)
        Me.FraChapter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraChapter.Location = New System.Drawing.Point(8, 40)
        Me.FraChapter.Name = "FraChapter"
        Me.FraChapter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraChapter.Size = New System.Drawing.Size(134, 71)
        Me.FraChapter.TabIndex = 13
        Me.FraChapter.TabStop = False
        '
        'OptAll
        '
        Me.OptAll.BackColor = System.Drawing.SystemColors.Control
        Me.OptAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAll.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.OptAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAll.Location = New System.Drawing.Point(8, 12)
        Me.OptAll.Name = "OptAll"
        Me.OptAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAll.Size = New System.Drawing.Size(120, 17)
        Me.OptAll.TabIndex = 16
        Me.OptAll.TabStop = True
        Me.OptAll.Text = "&All Chapters"
        Me.OptAll.UseVisualStyleBackColor = False
        '
        'OptMind
        '
        Me.OptMind.BackColor = System.Drawing.SystemColors.Control
        Me.OptMind.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptMind.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.OptMind.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptMind.Location = New System.Drawing.Point(8, 30)
        Me.OptMind.Name = "OptMind"
        Me.OptMind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptMind.Size = New System.Drawing.Size(120, 17)
        Me.OptMind.TabIndex = 15
        Me.OptMind.TabStop = True
        Me.OptMind.Text = "&Mind"
        Me.OptMind.UseVisualStyleBackColor = False
        '
        'OptSelect
        '
        Me.OptSelect.BackColor = System.Drawing.SystemColors.Control
        Me.OptSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSelect.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.OptSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSelect.Location = New System.Drawing.Point(8, 48)
        Me.OptSelect.Name = "OptSelect"
        Me.OptSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSelect.Size = New System.Drawing.Size(120, 17)
        Me.OptSelect.TabIndex = 14
        Me.OptSelect.TabStop = True
        Me.OptSelect.Text = "&Selected Chapters"
        Me.OptSelect.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(152, -6)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(147, 14)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "Previous Comparisons"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'LblType
        '
        Me.LblType.BackColor = System.Drawing.SystemColors.Control
        Me.LblType.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblType.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.LblType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblType.Location = New System.Drawing.Point(288, 144)
        Me.LblType.Name = "LblType"
        Me.LblType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblType.Size = New System.Drawing.Size(112, 17)
        Me.LblType.TabIndex = 27
        Me.LblType.Text = "Type remedy here"
        Me.LblType.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LblSel2
        '
        Me.LblSel2.BackColor = System.Drawing.SystemColors.Control
        Me.LblSel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblSel2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.LblSel2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblSel2.Location = New System.Drawing.Point(488, 147)
        Me.LblSel2.Name = "LblSel2"
        Me.LblSel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblSel2.Size = New System.Drawing.Size(120, 37)
        Me.LblSel2.TabIndex = 26
        Me.LblSel2.Text = "Selected remedies"
        Me.LblSel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblSel1
        '
        Me.LblSel1.BackColor = System.Drawing.SystemColors.Control
        Me.LblSel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblSel1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.LblSel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblSel1.Location = New System.Drawing.Point(147, 112)
        Me.LblSel1.Name = "LblSel1"
        Me.LblSel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblSel1.Size = New System.Drawing.Size(133, 17)
        Me.LblSel1.TabIndex = 25
        Me.LblSel1.Text = "Selected chapter(s)"
        Me.LblSel1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'LblDrag
        '
        Me.LblDrag.BackColor = System.Drawing.SystemColors.Window
        Me.LblDrag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblDrag.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblDrag.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.LblDrag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblDrag.Location = New System.Drawing.Point(88, 0)
        Me.LblDrag.Name = "LblDrag"
        Me.LblDrag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblDrag.Size = New System.Drawing.Size(129, 17)
        Me.LblDrag.TabIndex = 20
        Me.LblDrag.Text = "Drag"
        Me.LblDrag.Visible = False
        '
        'TreRem
        '
        Me.TreRem.AllowDrop = True
        Me.TreRem.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.TreRem.Location = New System.Drawing.Point(288, 16)
        Me.TreRem.Name = "TreRem"
        Me.TreRem.Size = New System.Drawing.Size(192, 128)
        Me.TreRem.TabIndex = 44
        '
        'CmdCancel
        '
        Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCancel.Location = New System.Drawing.Point(544, 408)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCancel.Size = New System.Drawing.Size(80, 25)
        Me.CmdCancel.TabIndex = 4
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'CmdClear
        '
        Me.CmdClear.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClear.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.CmdClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClear.Location = New System.Drawing.Point(544, 336)
        Me.CmdClear.Name = "CmdClear"
        Me.CmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClear.Size = New System.Drawing.Size(80, 25)
        Me.CmdClear.TabIndex = 3
        Me.CmdClear.Text = "Clear"
        Me.CmdClear.UseVisualStyleBackColor = False
        '
        'CmdComp
        '
        Me.CmdComp.BackColor = System.Drawing.SystemColors.Control
        Me.CmdComp.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdComp.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.CmdComp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdComp.Location = New System.Drawing.Point(544, 304)
        Me.CmdComp.Name = "CmdComp"
        Me.CmdComp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdComp.Size = New System.Drawing.Size(80, 25)
        Me.CmdComp.TabIndex = 2
        Me.CmdComp.Text = "&Compare"
        Me.CmdComp.UseVisualStyleBackColor = False
        '
        'FraFilter
        '
        Me.FraFilter.BackColor = System.Drawing.SystemColors.Control
        Me.FraFilter.Controls.Add(Me.ChkSort)
        Me.FraFilter.Controls.Add(Me.NumericUpDown1)
        Me.FraFilter.Controls.Add(Me.SldFilter)
        Me.FraFilter.Controls.Add(Me.Opt2)
        Me.FraFilter.Controls.Add(Me.OptMost)
        Me.FraFilter.Controls.Add(Me.ChkGrade5)
        Me.FraFilter.Controls.Add(Me.ChkGrade4)
        Me.FraFilter.Controls.Add(Me.ChkGrade3)
        Me.FraFilter.Controls.Add(Me.ChkGrade2)
        Me.FraFilter.Controls.Add(Me.ChkGrade1)
        Me.FraFilter.Controls.Add(Me.OptFull)
        Me.FraFilter.Controls.Add(Me.OptSim)
        Me.FraFilter.Controls.Add(Me.OptDiff)
        Me.FraFilter.Controls.Add(Me.Ss1)
        Me.FraFilter.Controls.Add(Me.SsSmall)
        Me.FraFilter.Controls.Add(Me.SsRibMed)
        Me.FraFilter.Controls.Add(Me.SsRibAll)
        Me.FraFilter.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.FraFilter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraFilter.Location = New System.Drawing.Point(160, 296)
        Me.FraFilter.Name = "FraFilter"
        Me.FraFilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraFilter.Size = New System.Drawing.Size(368, 144)
        Me.FraFilter.TabIndex = 1
        Me.FraFilter.TabStop = False
        Me.FraFilter.Text = "Filters"
        '
        'ChkSort
        '
        Me.ChkSort.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ChkSort.Location = New System.Drawing.Point(10, 122)
        Me.ChkSort.Name = "ChkSort"
        Me.ChkSort.Size = New System.Drawing.Size(296, 16)
        Me.ChkSort.TabIndex = 44
        Me.ChkSort.Text = "Sort rubrics by number of remedy matches"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(216, 96)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(40, 22)
        Me.NumericUpDown1.TabIndex = 43
        Me.NumericUpDown1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown1.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'SldFilter
        '
        Me.SldFilter.Location = New System.Drawing.Point(60, 16)
        Me.SldFilter.Maximum = -1
        Me.SldFilter.Minimum = -50
        Me.SldFilter.Name = "SldFilter"
        Me.SldFilter.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.SldFilter.Size = New System.Drawing.Size(45, 104)
        Me.SldFilter.TabIndex = 42
        Me.SldFilter.TickFrequency = 5
        Me.SldFilter.Value = -50
        '
        'Opt2
        '
        Me.Opt2.BackColor = System.Drawing.SystemColors.Control
        Me.Opt2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Opt2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Opt2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Opt2.Location = New System.Drawing.Point(121, 96)
        Me.Opt2.Name = "Opt2"
        Me.Opt2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Opt2.Size = New System.Drawing.Size(100, 17)
        Me.Opt2.TabIndex = 41
        Me.Opt2.TabStop = True
        Me.Opt2.Text = "&At least"
        Me.Opt2.UseVisualStyleBackColor = False
        '
        'OptMost
        '
        Me.OptMost.BackColor = System.Drawing.SystemColors.Control
        Me.OptMost.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptMost.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.OptMost.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptMost.Location = New System.Drawing.Point(121, 76)
        Me.OptMost.Name = "OptMost"
        Me.OptMost.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptMost.Size = New System.Drawing.Size(100, 17)
        Me.OptMost.TabIndex = 40
        Me.OptMost.TabStop = True
        Me.OptMost.Text = "&Most"
        Me.OptMost.UseVisualStyleBackColor = False
        '
        'ChkGrade5
        '
        Me.ChkGrade5.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGrade5.Checked = True
        Me.ChkGrade5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGrade5.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkGrade5.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ChkGrade5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkGrade5.Location = New System.Drawing.Point(272, 96)
        Me.ChkGrade5.Name = "ChkGrade5"
        Me.ChkGrade5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkGrade5.Size = New System.Drawing.Size(84, 17)
        Me.ChkGrade5.TabIndex = 39
        Me.ChkGrade5.Text = "Grade &5"
        Me.ChkGrade5.UseVisualStyleBackColor = False
        '
        'ChkGrade4
        '
        Me.ChkGrade4.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGrade4.Checked = True
        Me.ChkGrade4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGrade4.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkGrade4.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ChkGrade4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkGrade4.Location = New System.Drawing.Point(272, 76)
        Me.ChkGrade4.Name = "ChkGrade4"
        Me.ChkGrade4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkGrade4.Size = New System.Drawing.Size(84, 17)
        Me.ChkGrade4.TabIndex = 38
        Me.ChkGrade4.Text = "Grade &4"
        Me.ChkGrade4.UseVisualStyleBackColor = False
        '
        'ChkGrade3
        '
        Me.ChkGrade3.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGrade3.Checked = True
        Me.ChkGrade3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGrade3.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkGrade3.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ChkGrade3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkGrade3.Location = New System.Drawing.Point(272, 56)
        Me.ChkGrade3.Name = "ChkGrade3"
        Me.ChkGrade3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkGrade3.Size = New System.Drawing.Size(84, 17)
        Me.ChkGrade3.TabIndex = 33
        Me.ChkGrade3.Text = "Grade &3"
        Me.ChkGrade3.UseVisualStyleBackColor = False
        '
        'ChkGrade2
        '
        Me.ChkGrade2.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGrade2.Checked = True
        Me.ChkGrade2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGrade2.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkGrade2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ChkGrade2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkGrade2.Location = New System.Drawing.Point(272, 36)
        Me.ChkGrade2.Name = "ChkGrade2"
        Me.ChkGrade2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkGrade2.Size = New System.Drawing.Size(84, 17)
        Me.ChkGrade2.TabIndex = 32
        Me.ChkGrade2.Text = "Grade &2"
        Me.ChkGrade2.UseVisualStyleBackColor = False
        '
        'ChkGrade1
        '
        Me.ChkGrade1.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGrade1.Checked = True
        Me.ChkGrade1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGrade1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkGrade1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ChkGrade1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkGrade1.Location = New System.Drawing.Point(272, 16)
        Me.ChkGrade1.Name = "ChkGrade1"
        Me.ChkGrade1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkGrade1.Size = New System.Drawing.Size(84, 17)
        Me.ChkGrade1.TabIndex = 31
        Me.ChkGrade1.Text = "Grade &1"
        Me.ChkGrade1.UseVisualStyleBackColor = False
        '
        'OptFull
        '
        Me.OptFull.BackColor = System.Drawing.SystemColors.Control
        Me.OptFull.Checked = True
        Me.OptFull.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptFull.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.OptFull.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptFull.Location = New System.Drawing.Point(121, 56)
        Me.OptFull.Name = "OptFull"
        Me.OptFull.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFull.Size = New System.Drawing.Size(100, 17)
        Me.OptFull.TabIndex = 30
        Me.OptFull.TabStop = True
        Me.OptFull.Text = "&Full"
        Me.OptFull.UseVisualStyleBackColor = False
        '
        'OptSim
        '
        Me.OptSim.BackColor = System.Drawing.SystemColors.Control
        Me.OptSim.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSim.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.OptSim.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSim.Location = New System.Drawing.Point(121, 36)
        Me.OptSim.Name = "OptSim"
        Me.OptSim.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSim.Size = New System.Drawing.Size(100, 17)
        Me.OptSim.TabIndex = 29
        Me.OptSim.TabStop = True
        Me.OptSim.Text = "&Similar"
        Me.OptSim.UseVisualStyleBackColor = False
        '
        'OptDiff
        '
        Me.OptDiff.BackColor = System.Drawing.SystemColors.Control
        Me.OptDiff.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDiff.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.OptDiff.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDiff.Location = New System.Drawing.Point(121, 16)
        Me.OptDiff.Name = "OptDiff"
        Me.OptDiff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDiff.Size = New System.Drawing.Size(100, 17)
        Me.OptDiff.TabIndex = 28
        Me.OptDiff.TabStop = True
        Me.OptDiff.Text = "&Differential"
        Me.OptDiff.UseVisualStyleBackColor = False
        '
        'Ss1
        '
        Me.Ss1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Ss1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Ss1.Location = New System.Drawing.Point(8, 15)
        Me.Ss1.Name = "Ss1"
        Me.Ss1.Size = New System.Drawing.Size(48, 26)
        Me.Ss1.TabIndex = 37
        Me.Ss1.Text = "1"
        '
        'SsSmall
        '
        Me.SsSmall.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsSmall.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.SsSmall.Location = New System.Drawing.Point(8, 41)
        Me.SsSmall.Name = "SsSmall"
        Me.SsSmall.Size = New System.Drawing.Size(48, 26)
        Me.SsSmall.TabIndex = 36
        Me.SsSmall.Text = "Small"
        '
        'SsRibMed
        '
        Me.SsRibMed.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsRibMed.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.SsRibMed.Location = New System.Drawing.Point(8, 67)
        Me.SsRibMed.Name = "SsRibMed"
        Me.SsRibMed.Size = New System.Drawing.Size(48, 26)
        Me.SsRibMed.TabIndex = 35
        Me.SsRibMed.Text = "Med"
        '
        'SsRibAll
        '
        Me.SsRibAll.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsRibAll.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.SsRibAll.Location = New System.Drawing.Point(8, 93)
        Me.SsRibAll.Name = "SsRibAll"
        Me.SsRibAll.Size = New System.Drawing.Size(48, 26)
        Me.SsRibAll.TabIndex = 34
        Me.SsRibAll.Text = "All"
        '
        'FraKeyword
        '
        Me.FraKeyword.BackColor = System.Drawing.SystemColors.Control
        Me.FraKeyword.Controls.Add(Me.ChkOR)
        Me.FraKeyword.Controls.Add(Me.TxtExcl)
        Me.FraKeyword.Controls.Add(Me.TxtKey3)
        Me.FraKeyword.Controls.Add(Me.TxtKey2)
        Me.FraKeyword.Controls.Add(Me.TxtKey1)
        Me.FraKeyword.Controls.Add(Me.LblExcl)
        Me.FraKeyword.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.FraKeyword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraKeyword.Location = New System.Drawing.Point(16, 296)
        Me.FraKeyword.Name = "FraKeyword"
        Me.FraKeyword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraKeyword.Size = New System.Drawing.Size(137, 144)
        Me.FraKeyword.TabIndex = 0
        Me.FraKeyword.TabStop = False
        Me.FraKeyword.Text = "Keywords"
        '
        'ChkOR
        '
        Me.ChkOR.Location = New System.Drawing.Point(8, 86)
        Me.ChkOR.Name = "ChkOR"
        Me.ChkOR.Size = New System.Drawing.Size(120, 18)
        Me.ChkOR.TabIndex = 23
        Me.ChkOR.Text = "Use 'OR'"
        '
        'TxtExcl
        '
        Me.TxtExcl.AcceptsReturn = True
        Me.TxtExcl.BackColor = System.Drawing.SystemColors.Window
        Me.TxtExcl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtExcl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtExcl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtExcl.Location = New System.Drawing.Point(8, 120)
        Me.TxtExcl.MaxLength = 0
        Me.TxtExcl.Name = "TxtExcl"
        Me.TxtExcl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtExcl.Size = New System.Drawing.Size(121, 20)
        Me.TxtExcl.TabIndex = 8
        '
        'TxtKey3
        '
        Me.TxtKey3.AcceptsReturn = True
        Me.TxtKey3.BackColor = System.Drawing.SystemColors.Window
        Me.TxtKey3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtKey3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtKey3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtKey3.Location = New System.Drawing.Point(8, 64)
        Me.TxtKey3.MaxLength = 0
        Me.TxtKey3.Name = "TxtKey3"
        Me.TxtKey3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtKey3.Size = New System.Drawing.Size(121, 20)
        Me.TxtKey3.TabIndex = 7
        '
        'TxtKey2
        '
        Me.TxtKey2.AcceptsReturn = True
        Me.TxtKey2.BackColor = System.Drawing.SystemColors.Window
        Me.TxtKey2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtKey2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtKey2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtKey2.Location = New System.Drawing.Point(8, 40)
        Me.TxtKey2.MaxLength = 0
        Me.TxtKey2.Name = "TxtKey2"
        Me.TxtKey2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtKey2.Size = New System.Drawing.Size(121, 20)
        Me.TxtKey2.TabIndex = 6
        '
        'TxtKey1
        '
        Me.TxtKey1.AcceptsReturn = True
        Me.TxtKey1.BackColor = System.Drawing.SystemColors.Window
        Me.TxtKey1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtKey1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtKey1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtKey1.Location = New System.Drawing.Point(8, 16)
        Me.TxtKey1.MaxLength = 0
        Me.TxtKey1.Name = "TxtKey1"
        Me.TxtKey1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtKey1.Size = New System.Drawing.Size(121, 20)
        Me.TxtKey1.TabIndex = 5
        '
        'LblExcl
        '
        Me.LblExcl.BackColor = System.Drawing.SystemColors.Control
        Me.LblExcl.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblExcl.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.LblExcl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblExcl.Location = New System.Drawing.Point(8, 104)
        Me.LblExcl.Name = "LblExcl"
        Me.LblExcl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblExcl.Size = New System.Drawing.Size(81, 17)
        Me.LblExcl.TabIndex = 22
        Me.LblExcl.Text = "Excluding"
        '
        'FrmRemSrch
        '
        Me.AcceptButton = Me.CmdComp
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 15)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(634, 448)
        Me.Controls.Add(Me.FraSource)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdClear)
        Me.Controls.Add(Me.CmdComp)
        Me.Controls.Add(Me.FraFilter)
        Me.Controls.Add(Me.FraKeyword)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRemSrch"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Remedy Compare"
        Me.FraSource.ResumeLayout(False)
        Me.FraSource.PerformLayout()
        Me.FraChapter.ResumeLayout(False)
        Me.FraFilter.ResumeLayout(False)
        Me.FraFilter.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SldFilter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraKeyword.ResumeLayout(False)
        Me.FraKeyword.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents LstRxCompare As System.Windows.Forms.ListBox
    Public WithEvents TxtRemedy As System.Windows.Forms.TextBox
    Public WithEvents CboBook As System.Windows.Forms.ComboBox
    Public WithEvents OptAll As System.Windows.Forms.RadioButton
    Public WithEvents OptMind As System.Windows.Forms.RadioButton
    Public WithEvents OptSelect As System.Windows.Forms.RadioButton
    Public WithEvents FraChapter As System.Windows.Forms.GroupBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents LblType As System.Windows.Forms.Label
    Public WithEvents LblSel2 As System.Windows.Forms.Label
    Public WithEvents LblSel1 As System.Windows.Forms.Label
    Public WithEvents LblDrag As System.Windows.Forms.Label
    Public WithEvents FraSource As System.Windows.Forms.GroupBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdClear As System.Windows.Forms.Button
    Public WithEvents CmdComp As System.Windows.Forms.Button
    Public WithEvents Opt2 As System.Windows.Forms.RadioButton
    Public WithEvents OptMost As System.Windows.Forms.RadioButton
    Public WithEvents ChkGrade5 As System.Windows.Forms.CheckBox
    Public WithEvents ChkGrade4 As System.Windows.Forms.CheckBox
    Public WithEvents ChkGrade3 As System.Windows.Forms.CheckBox
    Public WithEvents ChkGrade2 As System.Windows.Forms.CheckBox
    Public WithEvents ChkGrade1 As System.Windows.Forms.CheckBox
    Public WithEvents OptFull As System.Windows.Forms.RadioButton
    Public WithEvents OptSim As System.Windows.Forms.RadioButton
    Public WithEvents OptDiff As System.Windows.Forms.RadioButton
    Public WithEvents Ss1 As System.Windows.Forms.Button
    Public WithEvents SsSmall As System.Windows.Forms.Button
    Public WithEvents SsRibMed As System.Windows.Forms.Button
    Public WithEvents SsRibAll As System.Windows.Forms.Button
    Public WithEvents FraFilter As System.Windows.Forms.GroupBox
    Public WithEvents TxtExcl As System.Windows.Forms.TextBox
    Public WithEvents TxtKey3 As System.Windows.Forms.TextBox
    Public WithEvents TxtKey2 As System.Windows.Forms.TextBox
    Public WithEvents TxtKey1 As System.Windows.Forms.TextBox
    Public WithEvents LblExcl As System.Windows.Forms.Label
    Public WithEvents FraKeyword As System.Windows.Forms.GroupBox
    Friend WithEvents SldFilter As System.Windows.Forms.TrackBar
    Friend WithEvents TreRem As System.Windows.Forms.TreeView
    Friend WithEvents TreChapter As System.Windows.Forms.TreeView
    Friend WithEvents TreChSel As System.Windows.Forms.TreeView
    Friend WithEvents TreRemSel As System.Windows.Forms.TreeView
    Friend WithEvents TreSelect As System.Windows.Forms.TreeView
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ChkSort As System.Windows.Forms.CheckBox
    Friend WithEvents TreRemedy As System.Windows.Forms.TreeView
    Friend WithEvents ChkOR As System.Windows.Forms.CheckBox
#End Region
End Class
