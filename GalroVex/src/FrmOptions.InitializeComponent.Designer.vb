Partial Friend Class FrmOptions
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.CmdRestore = New System.Windows.Forms.Button
		Me.PicOptions8 = New System.Windows.Forms.Panel
		Me.ChkNoApplyNoise = New System.Windows.Forms.CheckBox
		Me.Command21 = New System.Windows.Forms.Button
		Me.Command20 = New System.Windows.Forms.Button
		Me.Text1 = New System.Windows.Forms.TextBox
		Me.LstNoise = New System.Windows.Forms.ListBox
		Me.PicOptions3 = New System.Windows.Forms.Panel
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.TextBox1 = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.Command11 = New System.Windows.Forms.Button
		Me.Command10 = New System.Windows.Forms.Button
		Me.List2 = New System.Windows.Forms.ListView
		Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
		Me.List1 = New System.Windows.Forms.ListView
		Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
		Me.PicOptions5 = New System.Windows.Forms.Panel
		Me.FraExpert = New System.Windows.Forms.GroupBox
		Me.NumEUD31 = New System.Windows.Forms.NumericUpDown
		Me.NumEUD6 = New System.Windows.Forms.NumericUpDown
		Me.NumEUD5 = New System.Windows.Forms.NumericUpDown
		Me.NumEUD4 = New System.Windows.Forms.NumericUpDown
		Me.NumEUD3 = New System.Windows.Forms.NumericUpDown
		Me.NumEUD2 = New System.Windows.Forms.NumericUpDown
		Me.NumEUD1 = New System.Windows.Forms.NumericUpDown
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.NumUD6 = New System.Windows.Forms.NumericUpDown
		Me.NumUD5 = New System.Windows.Forms.NumericUpDown
		Me.NumUD4 = New System.Windows.Forms.NumericUpDown
		Me.NumUD3 = New System.Windows.Forms.NumericUpDown
		Me.NumUD2 = New System.Windows.Forms.NumericUpDown
		Me.NumUD1 = New System.Windows.Forms.NumericUpDown
		Me.CmdDef = New System.Windows.Forms.Button
		Me.LblExpD = New System.Windows.Forms.Label
		Me.PicOptions4 = New System.Windows.Forms.Panel
		Me.ChkSrchProgress = New System.Windows.Forms.CheckBox
		Me.ChkColour = New System.Windows.Forms.CheckBox
		Me.BtnHighLight = New System.Windows.Forms.Button
		Me.ChkShowRxPopUp = New System.Windows.Forms.CheckBox
		Me.Button15 = New System.Windows.Forms.Button
		Me.Button14 = New System.Windows.Forms.Button
		Me.PnlWindow = New System.Windows.Forms.Panel
		Me.Button13 = New System.Windows.Forms.Button
		Me.ChkShowUnclassed = New System.Windows.Forms.CheckBox
		Me.ChkShowGrades = New System.Windows.Forms.CheckBox
		Me.ChkRemember = New System.Windows.Forms.CheckBox
		Me.CmdSelectLanguage = New System.Windows.Forms.Button
		Me.BtnReset = New System.Windows.Forms.Button
		Me.Button16 = New System.Windows.Forms.Button
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.RadioButton5 = New System.Windows.Forms.RadioButton
		Me.RadioButton4 = New System.Windows.Forms.RadioButton
		Me.CmdOK = New System.Windows.Forms.Button
		Me.PicOptions1 = New System.Windows.Forms.Panel
		Me.FraSample2 = New System.Windows.Forms.GroupBox
		Me.TabOrder = New System.Windows.Forms.TabControl
		Me.TabPage10 = New System.Windows.Forms.TabPage
		Me.BtnRBottom = New System.Windows.Forms.Button
		Me.BtnRTop = New System.Windows.Forms.Button
		Me.CmdRem = New System.Windows.Forms.Button
		Me.CmdAddAll = New System.Windows.Forms.Button
		Me.CmdRemAll = New System.Windows.Forms.Button
		Me.CmdAdd = New System.Windows.Forms.Button
		Me.PicLabel = New System.Windows.Forms.PictureBox
		Me.CmdDn = New System.Windows.Forms.Button
		Me.CmdUp = New System.Windows.Forms.Button
		Me.ChkUseOriginalOrder = New System.Windows.Forms.CheckBox
		Me.LstBook = New System.Windows.Forms.ListBox
		Me.LstExclude = New System.Windows.Forms.ListBox
		Me.TabPage11 = New System.Windows.Forms.TabPage
		Me.BtnMMBBottom = New System.Windows.Forms.Button
		Me.BtnMMBTop = New System.Windows.Forms.Button
		Me.Button1 = New System.Windows.Forms.Button
		Me.Button2 = New System.Windows.Forms.Button
		Me.Button3 = New System.Windows.Forms.Button
		Me.Button4 = New System.Windows.Forms.Button
		Me.Button5 = New System.Windows.Forms.Button
		Me.Button6 = New System.Windows.Forms.Button
		Me.ChkMMBrOrder = New System.Windows.Forms.CheckBox
		Me.ListBox1 = New System.Windows.Forms.ListBox
		Me.ListBox2 = New System.Windows.Forms.ListBox
		Me.TabPage12 = New System.Windows.Forms.TabPage
		Me.BtnMMSBottom = New System.Windows.Forms.Button
		Me.BtnMMSTop = New System.Windows.Forms.Button
		Me.Button7 = New System.Windows.Forms.Button
		Me.Button8 = New System.Windows.Forms.Button
		Me.Button9 = New System.Windows.Forms.Button
		Me.Button10 = New System.Windows.Forms.Button
		Me.Button11 = New System.Windows.Forms.Button
		Me.Button12 = New System.Windows.Forms.Button
		Me.ChkMMSrchOrder = New System.Windows.Forms.CheckBox
		Me.ListBox3 = New System.Windows.Forms.ListBox
		Me.ListBox4 = New System.Windows.Forms.ListBox
		Me.TxtDrag = New System.Windows.Forms.TextBox
		Me.TbsOptions = New System.Windows.Forms.TabControl
		Me.TabPage5 = New System.Windows.Forms.TabPage
		Me.TabPage1 = New System.Windows.Forms.TabPage
		Me.PicOptions0 = New System.Windows.Forms.Panel
		Me.FraSample1 = New System.Windows.Forms.GroupBox
		Me.SsWiz0 = New System.Windows.Forms.Button
		Me.SsWiz1 = New System.Windows.Forms.Button
		Me.SsWiz2 = New System.Windows.Forms.Button
		Me.SsWiz3 = New System.Windows.Forms.Button
		Me.LstSelect = New System.Windows.Forms.ListBox
		Me.SsBCK0 = New System.Windows.Forms.Button
		Me.SsFont15 = New System.Windows.Forms.Button
		Me.SsFont16 = New System.Windows.Forms.Button
		Me.SsFont17 = New System.Windows.Forms.Button
		Me.SsFont18 = New System.Windows.Forms.Button
		Me.SsFont19 = New System.Windows.Forms.Button
		Me.SsBCK5 = New System.Windows.Forms.Button
		Me.TabPage2 = New System.Windows.Forms.TabPage
		Me.TabPage4 = New System.Windows.Forms.TabPage
		Me.TabPage6 = New System.Windows.Forms.TabPage
		Me.TabPage9 = New System.Windows.Forms.TabPage
		Me.CmdApply = New System.Windows.Forms.Button
		Me.CmdCancel = New System.Windows.Forms.Button
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.PicOptions8.SuspendLayout()
		Me.PicOptions3.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.PicOptions5.SuspendLayout()
		Me.FraExpert.SuspendLayout()
		CType(Me.NumEUD31, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NumEUD6, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NumEUD5, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NumEUD4, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NumEUD3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NumEUD2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NumEUD1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NumUD6, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NumUD5, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NumUD4, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NumUD3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NumUD2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NumUD1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.PicOptions4.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.PicOptions1.SuspendLayout()
		Me.FraSample2.SuspendLayout()
		Me.TabOrder.SuspendLayout()
		Me.TabPage10.SuspendLayout()
		CType(Me.PicLabel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TabPage11.SuspendLayout()
		Me.TabPage12.SuspendLayout()
		Me.TbsOptions.SuspendLayout()
		Me.TabPage5.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		Me.PicOptions0.SuspendLayout()
		Me.FraSample1.SuspendLayout()
		Me.TabPage2.SuspendLayout()
		Me.TabPage4.SuspendLayout()
		Me.TabPage6.SuspendLayout()
		Me.TabPage9.SuspendLayout()
		Me.SuspendLayout()
		'
		'CmdRestore
		'
		Me.CmdRestore.BackColor = System.Drawing.SystemColors.Control
		Me.CmdRestore.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdRestore.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdRestore.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdRestore.Location = New System.Drawing.Point(185, 532)
		Me.CmdRestore.Name = "CmdRestore"
		Me.CmdRestore.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdRestore.Size = New System.Drawing.Size(115, 34)
		Me.CmdRestore.TabIndex = 139
		Me.CmdRestore.Text = "&Restore"
		Me.CmdRestore.UseVisualStyleBackColor = False
		'
		'PicOptions8
		'
		Me.PicOptions8.BackColor = System.Drawing.SystemColors.Control
		Me.PicOptions8.Controls.Add(Me.ChkNoApplyNoise)
		Me.PicOptions8.Controls.Add(Me.Command21)
		Me.PicOptions8.Controls.Add(Me.Command20)
		Me.PicOptions8.Controls.Add(Me.Text1)
		Me.PicOptions8.Controls.Add(Me.LstNoise)
		Me.PicOptions8.Cursor = System.Windows.Forms.Cursors.Default
		Me.PicOptions8.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PicOptions8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PicOptions8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PicOptions8.Location = New System.Drawing.Point(0, 0)
		Me.PicOptions8.Name = "PicOptions8"
		Me.PicOptions8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PicOptions8.Size = New System.Drawing.Size(628, 485)
		Me.PicOptions8.TabIndex = 133
		Me.PicOptions8.TabStop = True
		'
		'ChkNoApplyNoise
		'
		Me.ChkNoApplyNoise.Location = New System.Drawing.Point(10, 450)
		Me.ChkNoApplyNoise.Name = "ChkNoApplyNoise"
		Me.ChkNoApplyNoise.Size = New System.Drawing.Size(480, 20)
		Me.ChkNoApplyNoise.TabIndex = 138
		Me.ChkNoApplyNoise.Text = "Do not apply noise word filter when searching"
		'
		'Command21
		'
		Me.Command21.BackColor = System.Drawing.SystemColors.Control
		Me.Command21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command21.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Command21.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command21.Location = New System.Drawing.Point(384, 421)
		Me.Command21.Name = "Command21"
		Me.Command21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command21.Size = New System.Drawing.Size(96, 26)
		Me.Command21.TabIndex = 137
		Me.Command21.Text = "&Delete"
		Me.Command21.UseVisualStyleBackColor = False
		'
		'Command20
		'
		Me.Command20.BackColor = System.Drawing.SystemColors.Control
		Me.Command20.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command20.Enabled = False
		Me.Command20.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Command20.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command20.Location = New System.Drawing.Point(278, 421)
		Me.Command20.Name = "Command20"
		Me.Command20.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command20.Size = New System.Drawing.Size(96, 26)
		Me.Command20.TabIndex = 136
		Me.Command20.Text = "&Add"
		Me.Command20.UseVisualStyleBackColor = False
		'
		'Text1
		'
		Me.Text1.AcceptsReturn = True
		Me.Text1.BackColor = System.Drawing.SystemColors.Window
		Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Text1.Location = New System.Drawing.Point(10, 421)
		Me.Text1.MaxLength = 0
		Me.Text1.Name = "Text1"
		Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text1.Size = New System.Drawing.Size(241, 23)
		Me.Text1.TabIndex = 135
		'
		'LstNoise
		'
		Me.LstNoise.BackColor = System.Drawing.SystemColors.Window
		Me.LstNoise.ColumnWidth = 129
		Me.LstNoise.Cursor = System.Windows.Forms.Cursors.Default
		Me.LstNoise.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LstNoise.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LstNoise.ItemHeight = 16
		Me.LstNoise.Location = New System.Drawing.Point(10, 10)
		Me.LstNoise.MultiColumn = True
		Me.LstNoise.Name = "LstNoise"
		Me.LstNoise.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LstNoise.Size = New System.Drawing.Size(604, 388)
		Me.LstNoise.Sorted = True
		Me.LstNoise.TabIndex = 134
		'
		'PicOptions3
		'
		Me.PicOptions3.BackColor = System.Drawing.SystemColors.Control
		Me.PicOptions3.Controls.Add(Me.Frame1)
		Me.PicOptions3.Cursor = System.Windows.Forms.Cursors.Default
		Me.PicOptions3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PicOptions3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PicOptions3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PicOptions3.Location = New System.Drawing.Point(0, 0)
		Me.PicOptions3.Name = "PicOptions3"
		Me.PicOptions3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PicOptions3.Size = New System.Drawing.Size(628, 485)
		Me.PicOptions3.TabIndex = 35
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.TextBox1)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.Controls.Add(Me.Command11)
		Me.Frame1.Controls.Add(Me.Command10)
		Me.Frame1.Controls.Add(Me.List2)
		Me.Frame1.Controls.Add(Me.List1)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(10, 10)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(600, 468)
		Me.Frame1.TabIndex = 36
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Select Authors"
		'
		'TextBox1
		'
		Me.TextBox1.Location = New System.Drawing.Point(106, 15)
		Me.TextBox1.Name = "TextBox1"
		Me.TextBox1.Size = New System.Drawing.Size(172, 23)
		Me.TextBox1.TabIndex = 42
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(10, 20)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(86, 19)
		Me.Label1.TabIndex = 41
		Me.Label1.Text = "Search"
		'
		'Command11
		'
		Me.Command11.BackColor = System.Drawing.SystemColors.Control
		Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command11.Location = New System.Drawing.Point(288, 148)
		Me.Command11.Name = "Command11"
		Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command11.Size = New System.Drawing.Size(24, 30)
		Me.Command11.TabIndex = 40
		Me.Command11.Text = "<"
		Me.Command11.UseVisualStyleBackColor = False
		'
		'Command10
		'
		Me.Command10.BackColor = System.Drawing.SystemColors.Control
		Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command10.Location = New System.Drawing.Point(288, 89)
		Me.Command10.Name = "Command10"
		Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command10.Size = New System.Drawing.Size(24, 30)
		Me.Command10.TabIndex = 39
		Me.Command10.Text = ">"
		Me.Command10.UseVisualStyleBackColor = False
		'
		'List2
		'
		Me.List2.BackColor = System.Drawing.SystemColors.Window
		Me.List2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
		Me.List2.Cursor = System.Windows.Forms.Cursors.Default
		Me.List2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.List2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.List2.FullRowSelect = True
		Me.List2.HideSelection = False
		Me.List2.Location = New System.Drawing.Point(322, 39)
		Me.List2.Name = "List2"
		Me.List2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.List2.Size = New System.Drawing.Size(268, 421)
		Me.List2.TabIndex = 38
		Me.List2.Tag = "2"
		Me.ToolTip1.SetToolTip(Me.List2, "Excluded authors")
		Me.List2.UseCompatibleStateImageBehavior = False
		Me.List2.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader3
		'
		Me.ColumnHeader3.Text = "Number"
		Me.ColumnHeader3.Width = 49
		'
		'ColumnHeader4
		'
		Me.ColumnHeader4.Text = "Author"
		Me.ColumnHeader4.Width = 170
		'
		'List1
		'
		Me.List1.BackColor = System.Drawing.SystemColors.Window
		Me.List1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
		Me.List1.Cursor = System.Windows.Forms.Cursors.Default
		Me.List1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.List1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.List1.FullRowSelect = True
		Me.List1.HideSelection = False
		Me.List1.Location = New System.Drawing.Point(10, 39)
		Me.List1.Name = "List1"
		Me.List1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.List1.Size = New System.Drawing.Size(268, 421)
		Me.List1.TabIndex = 37
		Me.List1.Tag = "1"
		Me.ToolTip1.SetToolTip(Me.List1, """Authors""")
		Me.List1.UseCompatibleStateImageBehavior = False
		Me.List1.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader1
		'
		Me.ColumnHeader1.Text = "Number"
		Me.ColumnHeader1.Width = 49
		'
		'ColumnHeader2
		'
		Me.ColumnHeader2.Text = "Author"
		Me.ColumnHeader2.Width = 170
		'
		'PicOptions5
		'
		Me.PicOptions5.BackColor = System.Drawing.SystemColors.Control
		Me.PicOptions5.Controls.Add(Me.FraExpert)
		Me.PicOptions5.Cursor = System.Windows.Forms.Cursors.Default
		Me.PicOptions5.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PicOptions5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PicOptions5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.PicOptions5.Location = New System.Drawing.Point(0, 0)
		Me.PicOptions5.Name = "PicOptions5"
		Me.PicOptions5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PicOptions5.Size = New System.Drawing.Size(628, 485)
		Me.PicOptions5.TabIndex = 59
		Me.PicOptions5.TabStop = True
		'
		'FraExpert
		'
		Me.FraExpert.BackColor = System.Drawing.SystemColors.Control
		Me.FraExpert.Controls.Add(Me.NumEUD31)
		Me.FraExpert.Controls.Add(Me.NumEUD6)
		Me.FraExpert.Controls.Add(Me.NumEUD5)
		Me.FraExpert.Controls.Add(Me.NumEUD4)
		Me.FraExpert.Controls.Add(Me.NumEUD3)
		Me.FraExpert.Controls.Add(Me.NumEUD2)
		Me.FraExpert.Controls.Add(Me.NumEUD1)
		Me.FraExpert.Controls.Add(Me.Panel1)
		Me.FraExpert.Controls.Add(Me.NumUD6)
		Me.FraExpert.Controls.Add(Me.NumUD5)
		Me.FraExpert.Controls.Add(Me.NumUD4)
		Me.FraExpert.Controls.Add(Me.NumUD3)
		Me.FraExpert.Controls.Add(Me.NumUD2)
		Me.FraExpert.Controls.Add(Me.NumUD1)
		Me.FraExpert.Controls.Add(Me.CmdDef)
		Me.FraExpert.Controls.Add(Me.LblExpD)
		Me.FraExpert.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FraExpert.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FraExpert.Location = New System.Drawing.Point(10, 10)
		Me.FraExpert.Name = "FraExpert"
		Me.FraExpert.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FraExpert.Size = New System.Drawing.Size(600, 280)
		Me.FraExpert.TabIndex = 60
		Me.FraExpert.TabStop = False
		Me.FraExpert.Text = "Expert"
		'
		'NumEUD31
		'
		Me.NumEUD31.DecimalPlaces = 2
		Me.NumEUD31.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
		Me.NumEUD31.Location = New System.Drawing.Point(288, 118)
		Me.NumEUD31.Maximum = New Decimal(New Integer() {500, 0, 0, 131072})
		Me.NumEUD31.Name = "NumEUD31"
		Me.NumEUD31.Size = New System.Drawing.Size(106, 23)
		Me.NumEUD31.TabIndex = 103
		Me.NumEUD31.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.NumEUD31.Visible = False
		'
		'NumEUD6
		'
		Me.NumEUD6.DecimalPlaces = 2
		Me.NumEUD6.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
		Me.NumEUD6.Location = New System.Drawing.Point(288, 207)
		Me.NumEUD6.Maximum = New Decimal(New Integer() {500, 0, 0, 131072})
		Me.NumEUD6.Name = "NumEUD6"
		Me.NumEUD6.Size = New System.Drawing.Size(106, 23)
		Me.NumEUD6.TabIndex = 102
		Me.NumEUD6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.NumEUD6.Visible = False
		'
		'NumEUD5
		'
		Me.NumEUD5.DecimalPlaces = 2
		Me.NumEUD5.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
		Me.NumEUD5.Location = New System.Drawing.Point(288, 177)
		Me.NumEUD5.Maximum = New Decimal(New Integer() {500, 0, 0, 131072})
		Me.NumEUD5.Name = "NumEUD5"
		Me.NumEUD5.Size = New System.Drawing.Size(106, 23)
		Me.NumEUD5.TabIndex = 101
		Me.NumEUD5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.NumEUD5.Visible = False
		'
		'NumEUD4
		'
		Me.NumEUD4.DecimalPlaces = 2
		Me.NumEUD4.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
		Me.NumEUD4.Location = New System.Drawing.Point(288, 148)
		Me.NumEUD4.Maximum = New Decimal(New Integer() {500, 0, 0, 131072})
		Me.NumEUD4.Name = "NumEUD4"
		Me.NumEUD4.Size = New System.Drawing.Size(106, 23)
		Me.NumEUD4.TabIndex = 100
		Me.NumEUD4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.NumEUD4.Visible = False
		'
		'NumEUD3
		'
		Me.NumEUD3.DecimalPlaces = 2
		Me.NumEUD3.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
		Me.NumEUD3.Location = New System.Drawing.Point(288, 89)
		Me.NumEUD3.Maximum = New Decimal(New Integer() {500, 0, 0, 131072})
		Me.NumEUD3.Name = "NumEUD3"
		Me.NumEUD3.Size = New System.Drawing.Size(106, 23)
		Me.NumEUD3.TabIndex = 99
		Me.NumEUD3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.NumEUD3.Visible = False
		'
		'NumEUD2
		'
		Me.NumEUD2.DecimalPlaces = 2
		Me.NumEUD2.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
		Me.NumEUD2.Location = New System.Drawing.Point(288, 59)
		Me.NumEUD2.Maximum = New Decimal(New Integer() {500, 0, 0, 131072})
		Me.NumEUD2.Name = "NumEUD2"
		Me.NumEUD2.Size = New System.Drawing.Size(106, 23)
		Me.NumEUD2.TabIndex = 98
		Me.NumEUD2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.NumEUD2.Visible = False
		'
		'NumEUD1
		'
		Me.NumEUD1.DecimalPlaces = 2
		Me.NumEUD1.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
		Me.NumEUD1.Location = New System.Drawing.Point(288, 30)
		Me.NumEUD1.Maximum = New Decimal(New Integer() {500, 0, 0, 131072})
		Me.NumEUD1.Name = "NumEUD1"
		Me.NumEUD1.Size = New System.Drawing.Size(106, 23)
		Me.NumEUD1.TabIndex = 97
		Me.NumEUD1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.NumEUD1.Visible = False
		'
		'Panel1
		'
		Me.Panel1.Location = New System.Drawing.Point(134, 30)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(453, 196)
		Me.Panel1.TabIndex = 96
		'
		'NumUD6
		'
		Me.NumUD6.DecimalPlaces = 2
		Me.NumUD6.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
		Me.NumUD6.Location = New System.Drawing.Point(29, 177)
		Me.NumUD6.Maximum = New Decimal(New Integer() {500, 0, 0, 131072})
		Me.NumUD6.Name = "NumUD6"
		Me.NumUD6.Size = New System.Drawing.Size(105, 23)
		Me.NumUD6.TabIndex = 95
		Me.NumUD6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'NumUD5
		'
		Me.NumUD5.DecimalPlaces = 2
		Me.NumUD5.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
		Me.NumUD5.Location = New System.Drawing.Point(29, 148)
		Me.NumUD5.Maximum = New Decimal(New Integer() {500, 0, 0, 131072})
		Me.NumUD5.Name = "NumUD5"
		Me.NumUD5.Size = New System.Drawing.Size(105, 23)
		Me.NumUD5.TabIndex = 94
		Me.NumUD5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'NumUD4
		'
		Me.NumUD4.DecimalPlaces = 2
		Me.NumUD4.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
		Me.NumUD4.Location = New System.Drawing.Point(29, 118)
		Me.NumUD4.Maximum = New Decimal(New Integer() {500, 0, 0, 131072})
		Me.NumUD4.Name = "NumUD4"
		Me.NumUD4.Size = New System.Drawing.Size(105, 23)
		Me.NumUD4.TabIndex = 93
		Me.NumUD4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'NumUD3
		'
		Me.NumUD3.DecimalPlaces = 2
		Me.NumUD3.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
		Me.NumUD3.Location = New System.Drawing.Point(29, 89)
		Me.NumUD3.Maximum = New Decimal(New Integer() {500, 0, 0, 131072})
		Me.NumUD3.Name = "NumUD3"
		Me.NumUD3.Size = New System.Drawing.Size(105, 23)
		Me.NumUD3.TabIndex = 92
		Me.NumUD3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'NumUD2
		'
		Me.NumUD2.DecimalPlaces = 2
		Me.NumUD2.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
		Me.NumUD2.Location = New System.Drawing.Point(29, 59)
		Me.NumUD2.Maximum = New Decimal(New Integer() {500, 0, 0, 131072})
		Me.NumUD2.Name = "NumUD2"
		Me.NumUD2.Size = New System.Drawing.Size(105, 23)
		Me.NumUD2.TabIndex = 91
		Me.NumUD2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'NumUD1
		'
		Me.NumUD1.DecimalPlaces = 2
		Me.NumUD1.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
		Me.NumUD1.Location = New System.Drawing.Point(29, 30)
		Me.NumUD1.Maximum = New Decimal(New Integer() {500, 0, 0, 131072})
		Me.NumUD1.Name = "NumUD1"
		Me.NumUD1.Size = New System.Drawing.Size(105, 23)
		Me.NumUD1.TabIndex = 90
		Me.NumUD1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'CmdDef
		'
		Me.CmdDef.BackColor = System.Drawing.SystemColors.Control
		Me.CmdDef.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdDef.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdDef.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdDef.Location = New System.Drawing.Point(451, 241)
		Me.CmdDef.Name = "CmdDef"
		Me.CmdDef.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdDef.Size = New System.Drawing.Size(136, 31)
		Me.CmdDef.TabIndex = 61
		Me.CmdDef.Text = "&Restore Defaults"
		Me.CmdDef.UseVisualStyleBackColor = False
		Me.CmdDef.Visible = False
		'
		'LblExpD
		'
		Me.LblExpD.BackColor = System.Drawing.SystemColors.Control
		Me.LblExpD.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblExpD.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblExpD.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LblExpD.Location = New System.Drawing.Point(240, 30)
		Me.LblExpD.Name = "LblExpD"
		Me.LblExpD.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblExpD.Size = New System.Drawing.Size(48, 198)
		Me.LblExpD.TabIndex = 89
		Me.LblExpD.Text = "ExpD"
		Me.LblExpD.Visible = False
		'
		'PicOptions4
		'
		Me.PicOptions4.BackColor = System.Drawing.SystemColors.Control
		Me.PicOptions4.Controls.Add(Me.ChkSrchProgress)
		Me.PicOptions4.Controls.Add(Me.ChkColour)
		Me.PicOptions4.Controls.Add(Me.BtnHighLight)
		Me.PicOptions4.Controls.Add(Me.ChkShowRxPopUp)
		Me.PicOptions4.Controls.Add(Me.Button15)
		Me.PicOptions4.Controls.Add(Me.Button14)
		Me.PicOptions4.Controls.Add(Me.PnlWindow)
		Me.PicOptions4.Controls.Add(Me.Button13)
		Me.PicOptions4.Controls.Add(Me.ChkShowUnclassed)
		Me.PicOptions4.Controls.Add(Me.ChkShowGrades)
		Me.PicOptions4.Controls.Add(Me.ChkRemember)
		Me.PicOptions4.Controls.Add(Me.CmdSelectLanguage)
		Me.PicOptions4.Controls.Add(Me.BtnReset)
		Me.PicOptions4.Controls.Add(Me.Button16)
		Me.PicOptions4.Controls.Add(Me.GroupBox2)
		Me.PicOptions4.Cursor = System.Windows.Forms.Cursors.Default
		Me.PicOptions4.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PicOptions4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PicOptions4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PicOptions4.Location = New System.Drawing.Point(0, 0)
		Me.PicOptions4.Name = "PicOptions4"
		Me.PicOptions4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PicOptions4.Size = New System.Drawing.Size(628, 485)
		Me.PicOptions4.TabIndex = 43
		'
		'ChkSrchProgress
		'
		Me.ChkSrchProgress.Location = New System.Drawing.Point(19, 315)
		Me.ChkSrchProgress.Name = "ChkSrchProgress"
		Me.ChkSrchProgress.Size = New System.Drawing.Size(394, 22)
		Me.ChkSrchProgress.TabIndex = 197
		Me.ChkSrchProgress.TabStop = False
		Me.ChkSrchProgress.Text = "Show progress bar for large searches on repertories"
		'
		'ChkColour
		'
		Me.ChkColour.Location = New System.Drawing.Point(19, 286)
		Me.ChkColour.Name = "ChkColour"
		Me.ChkColour.Size = New System.Drawing.Size(394, 22)
		Me.ChkColour.TabIndex = 196
		Me.ChkColour.TabStop = False
		Me.ChkColour.Text = "Always print in colour"
		'
		'BtnHighLight
		'
		Me.BtnHighLight.Location = New System.Drawing.Point(221, 30)
		Me.BtnHighLight.Name = "BtnHighLight"
		Me.BtnHighLight.Size = New System.Drawing.Size(180, 39)
		Me.BtnHighLight.TabIndex = 194
		Me.BtnHighLight.Text = "Clipboard selected"
		'
		'ChkShowRxPopUp
		'
		Me.ChkShowRxPopUp.Location = New System.Drawing.Point(19, 256)
		Me.ChkShowRxPopUp.Name = "ChkShowRxPopUp"
		Me.ChkShowRxPopUp.Size = New System.Drawing.Size(394, 22)
		Me.ChkShowRxPopUp.TabIndex = 193
		Me.ChkShowRxPopUp.TabStop = False
		Me.ChkShowRxPopUp.Text = "Show remedy source on mouseover"
		'
		'Button15
		'
		Me.Button15.Location = New System.Drawing.Point(109, 30)
		Me.Button15.Name = "Button15"
		Me.Button15.Size = New System.Drawing.Size(90, 19)
		Me.Button15.TabIndex = 130
		'
		'Button14
		'
		Me.Button14.Location = New System.Drawing.Point(19, 108)
		Me.Button14.Name = "Button14"
		Me.Button14.Size = New System.Drawing.Size(90, 20)
		Me.Button14.TabIndex = 129
		'
		'PnlWindow
		'
		Me.PnlWindow.Location = New System.Drawing.Point(19, 49)
		Me.PnlWindow.Name = "PnlWindow"
		Me.PnlWindow.Size = New System.Drawing.Size(180, 59)
		Me.PnlWindow.TabIndex = 127
		'
		'Button13
		'
		Me.Button13.Location = New System.Drawing.Point(19, 30)
		Me.Button13.Name = "Button13"
		Me.Button13.Size = New System.Drawing.Size(90, 19)
		Me.Button13.TabIndex = 128
		'
		'ChkShowUnclassed
		'
		Me.ChkShowUnclassed.BackColor = System.Drawing.SystemColors.Control
		Me.ChkShowUnclassed.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkShowUnclassed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ChkShowUnclassed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkShowUnclassed.Location = New System.Drawing.Point(19, 197)
		Me.ChkShowUnclassed.Name = "ChkShowUnclassed"
		Me.ChkShowUnclassed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkShowUnclassed.Size = New System.Drawing.Size(394, 22)
		Me.ChkShowUnclassed.TabIndex = 126
		Me.ChkShowUnclassed.Text = "Do not remove unclassified remedies in General filter"
		Me.ChkShowUnclassed.UseVisualStyleBackColor = False
		'
		'ChkShowGrades
		'
		Me.ChkShowGrades.BackColor = System.Drawing.SystemColors.Control
		Me.ChkShowGrades.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkShowGrades.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ChkShowGrades.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkShowGrades.Location = New System.Drawing.Point(19, 167)
		Me.ChkShowGrades.Name = "ChkShowGrades"
		Me.ChkShowGrades.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkShowGrades.Size = New System.Drawing.Size(394, 23)
		Me.ChkShowGrades.TabIndex = 125
		Me.ChkShowGrades.Text = "&Show grades on Windows clipboard"
		Me.ChkShowGrades.UseVisualStyleBackColor = False
		'
		'ChkRemember
		'
		Me.ChkRemember.BackColor = System.Drawing.SystemColors.Control
		Me.ChkRemember.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkRemember.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ChkRemember.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkRemember.Location = New System.Drawing.Point(19, 226)
		Me.ChkRemember.Name = "ChkRemember"
		Me.ChkRemember.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkRemember.Size = New System.Drawing.Size(394, 23)
		Me.ChkRemember.TabIndex = 143
		Me.ChkRemember.Text = "&Remember last position in repertories"
		Me.ChkRemember.UseVisualStyleBackColor = False
		'
		'CmdSelectLanguage
		'
		Me.CmdSelectLanguage.BackColor = System.Drawing.SystemColors.Control
		Me.CmdSelectLanguage.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdSelectLanguage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdSelectLanguage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdSelectLanguage.Location = New System.Drawing.Point(422, 10)
		Me.CmdSelectLanguage.Name = "CmdSelectLanguage"
		Me.CmdSelectLanguage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdSelectLanguage.Size = New System.Drawing.Size(180, 31)
		Me.CmdSelectLanguage.TabIndex = 141
		Me.CmdSelectLanguage.Text = "&Select Language"
		Me.CmdSelectLanguage.UseVisualStyleBackColor = False
		'
		'BtnReset
		'
		Me.BtnReset.Location = New System.Drawing.Point(19, 138)
		Me.BtnReset.Name = "BtnReset"
		Me.BtnReset.Size = New System.Drawing.Size(180, 22)
		Me.BtnReset.TabIndex = 132
		Me.BtnReset.Text = "Reset"
		'
		'Button16
		'
		Me.Button16.Location = New System.Drawing.Point(109, 108)
		Me.Button16.Name = "Button16"
		Me.Button16.Size = New System.Drawing.Size(90, 20)
		Me.Button16.TabIndex = 131
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.RadioButton5)
		Me.GroupBox2.Controls.Add(Me.RadioButton4)
		Me.GroupBox2.Location = New System.Drawing.Point(422, 71)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(183, 148)
		Me.GroupBox2.TabIndex = 195
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Keynotes"
		'
		'RadioButton5
		'
		Me.RadioButton5.Location = New System.Drawing.Point(10, 59)
		Me.RadioButton5.Name = "RadioButton5"
		Me.RadioButton5.Size = New System.Drawing.Size(153, 79)
		Me.RadioButton5.TabIndex = 1
		Me.RadioButton5.Text = "Deutsche MM Blackwood (Klinische, charakteristische Symptome und Indikationen) " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		'
		'RadioButton4
		'
		Me.RadioButton4.Location = New System.Drawing.Point(10, 20)
		Me.RadioButton4.Name = "RadioButton4"
		Me.RadioButton4.Size = New System.Drawing.Size(153, 34)
		Me.RadioButton4.TabIndex = 0
		Me.RadioButton4.Text = "Witko and Jain keynotes English"
		'
		'CmdOK
		'
		Me.CmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.CmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdOK.Location = New System.Drawing.Point(300, 532)
		Me.CmdOK.Name = "CmdOK"
		Me.CmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdOK.Size = New System.Drawing.Size(115, 34)
		Me.CmdOK.TabIndex = 52
		Me.CmdOK.Text = "OK"
		Me.CmdOK.UseVisualStyleBackColor = False
		'
		'PicOptions1
		'
		Me.PicOptions1.BackColor = System.Drawing.SystemColors.Control
		Me.PicOptions1.Controls.Add(Me.FraSample2)
		Me.PicOptions1.Cursor = System.Windows.Forms.Cursors.Default
		Me.PicOptions1.Dock = System.Windows.Forms.DockStyle.Left
		Me.PicOptions1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PicOptions1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PicOptions1.Location = New System.Drawing.Point(0, 0)
		Me.PicOptions1.Name = "PicOptions1"
		Me.PicOptions1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PicOptions1.Size = New System.Drawing.Size(629, 485)
		Me.PicOptions1.TabIndex = 4
		'
		'FraSample2
		'
		Me.FraSample2.Controls.Add(Me.TabOrder)
		Me.FraSample2.Location = New System.Drawing.Point(10, 10)
		Me.FraSample2.Name = "FraSample2"
		Me.FraSample2.Size = New System.Drawing.Size(600, 455)
		Me.FraSample2.TabIndex = 0
		Me.FraSample2.TabStop = False
		Me.FraSample2.Text = "Book order"
		'
		'TabOrder
		'
		Me.TabOrder.Controls.Add(Me.TabPage10)
		Me.TabOrder.Controls.Add(Me.TabPage11)
		Me.TabOrder.Controls.Add(Me.TabPage12)
		Me.TabOrder.Location = New System.Drawing.Point(10, 20)
		Me.TabOrder.Name = "TabOrder"
		Me.TabOrder.SelectedIndex = 0
		Me.TabOrder.Size = New System.Drawing.Size(580, 428)
		Me.TabOrder.TabIndex = 0
		'
		'TabPage10
		'
		Me.TabPage10.Controls.Add(Me.BtnRBottom)
		Me.TabPage10.Controls.Add(Me.BtnRTop)
		Me.TabPage10.Controls.Add(Me.CmdRem)
		Me.TabPage10.Controls.Add(Me.CmdAddAll)
		Me.TabPage10.Controls.Add(Me.CmdRemAll)
		Me.TabPage10.Controls.Add(Me.CmdAdd)
		Me.TabPage10.Controls.Add(Me.PicLabel)
		Me.TabPage10.Controls.Add(Me.CmdDn)
		Me.TabPage10.Controls.Add(Me.CmdUp)
		Me.TabPage10.Controls.Add(Me.ChkUseOriginalOrder)
		Me.TabPage10.Controls.Add(Me.LstBook)
		Me.TabPage10.Controls.Add(Me.LstExclude)
		Me.TabPage10.Location = New System.Drawing.Point(4, 25)
		Me.TabPage10.Name = "TabPage10"
		Me.TabPage10.Size = New System.Drawing.Size(572, 399)
		Me.TabPage10.TabIndex = 0
		Me.TabPage10.Text = "Repertories"
		'
		'BtnRBottom
		'
		Me.BtnRBottom.Location = New System.Drawing.Point(259, 337)
		Me.BtnRBottom.Name = "BtnRBottom"
		Me.BtnRBottom.Size = New System.Drawing.Size(24, 25)
		Me.BtnRBottom.TabIndex = 11
		Me.BtnRBottom.Text = "Bottom"
		'
		'BtnRTop
		'
		Me.BtnRTop.Location = New System.Drawing.Point(257, 31)
		Me.BtnRTop.Name = "BtnRTop"
		Me.BtnRTop.Size = New System.Drawing.Size(24, 24)
		Me.BtnRTop.TabIndex = 10
		Me.BtnRTop.Text = "Top"
		'
		'CmdRem
		'
		Me.CmdRem.Location = New System.Drawing.Point(278, 196)
		Me.CmdRem.Name = "CmdRem"
		Me.CmdRem.Size = New System.Drawing.Size(34, 24)
		Me.CmdRem.TabIndex = 9
		Me.CmdRem.Text = "<"
		'
		'CmdAddAll
		'
		Me.CmdAddAll.Location = New System.Drawing.Point(278, 165)
		Me.CmdAddAll.Name = "CmdAddAll"
		Me.CmdAddAll.Size = New System.Drawing.Size(34, 25)
		Me.CmdAddAll.TabIndex = 8
		Me.CmdAddAll.Text = ">>"
		'
		'CmdRemAll
		'
		Me.CmdRemAll.Location = New System.Drawing.Point(278, 226)
		Me.CmdRemAll.Name = "CmdRemAll"
		Me.CmdRemAll.Size = New System.Drawing.Size(34, 25)
		Me.CmdRemAll.TabIndex = 7
		Me.CmdRemAll.Text = "<<"
		'
		'CmdAdd
		'
		Me.CmdAdd.Location = New System.Drawing.Point(278, 134)
		Me.CmdAdd.Name = "CmdAdd"
		Me.CmdAdd.Size = New System.Drawing.Size(34, 25)
		Me.CmdAdd.TabIndex = 6
		Me.CmdAdd.Text = ">"
		'
		'PicLabel
		'
		Me.PicLabel.Location = New System.Drawing.Point(10, 10)
		Me.PicLabel.Name = "PicLabel"
		Me.PicLabel.Size = New System.Drawing.Size(384, 0)
		Me.PicLabel.TabIndex = 5
		Me.PicLabel.TabStop = False
		'
		'CmdDn
		'
		Me.CmdDn.Location = New System.Drawing.Point(259, 305)
		Me.CmdDn.Name = "CmdDn"
		Me.CmdDn.Size = New System.Drawing.Size(24, 25)
		Me.CmdDn.TabIndex = 4
		Me.CmdDn.Text = "-"
		'
		'CmdUp
		'
		Me.CmdUp.Location = New System.Drawing.Point(257, 63)
		Me.CmdUp.Name = "CmdUp"
		Me.CmdUp.Size = New System.Drawing.Size(24, 24)
		Me.CmdUp.TabIndex = 3
		Me.CmdUp.Text = "+"
		'
		'ChkUseOriginalOrder
		'
		Me.ChkUseOriginalOrder.Location = New System.Drawing.Point(211, 372)
		Me.ChkUseOriginalOrder.Name = "ChkUseOriginalOrder"
		Me.ChkUseOriginalOrder.Size = New System.Drawing.Size(183, 19)
		Me.ChkUseOriginalOrder.TabIndex = 2
		Me.ChkUseOriginalOrder.Text = "Use Original Order"
		'
		'LstBook
		'
		Me.LstBook.AllowDrop = True
		Me.LstBook.ItemHeight = 16
		Me.LstBook.Location = New System.Drawing.Point(10, 30)
		Me.LstBook.Name = "LstBook"
		Me.LstBook.Size = New System.Drawing.Size(242, 308)
		Me.LstBook.TabIndex = 1
		'
		'LstExclude
		'
		Me.LstExclude.ItemHeight = 16
		Me.LstExclude.Location = New System.Drawing.Point(319, 30)
		Me.LstExclude.Name = "LstExclude"
		Me.LstExclude.Size = New System.Drawing.Size(243, 308)
		Me.LstExclude.TabIndex = 0
		'
		'TabPage11
		'
		Me.TabPage11.Controls.Add(Me.BtnMMBBottom)
		Me.TabPage11.Controls.Add(Me.BtnMMBTop)
		Me.TabPage11.Controls.Add(Me.Button1)
		Me.TabPage11.Controls.Add(Me.Button2)
		Me.TabPage11.Controls.Add(Me.Button3)
		Me.TabPage11.Controls.Add(Me.Button4)
		Me.TabPage11.Controls.Add(Me.Button5)
		Me.TabPage11.Controls.Add(Me.Button6)
		Me.TabPage11.Controls.Add(Me.ChkMMBrOrder)
		Me.TabPage11.Controls.Add(Me.ListBox1)
		Me.TabPage11.Controls.Add(Me.ListBox2)
		Me.TabPage11.Location = New System.Drawing.Point(4, 25)
		Me.TabPage11.Name = "TabPage11"
		Me.TabPage11.Size = New System.Drawing.Size(572, 399)
		Me.TabPage11.TabIndex = 1
		Me.TabPage11.Text = "Materia Medica (Browse)"
		'
		'BtnMMBBottom
		'
		Me.BtnMMBBottom.Location = New System.Drawing.Point(259, 337)
		Me.BtnMMBBottom.Name = "BtnMMBBottom"
		Me.BtnMMBBottom.Size = New System.Drawing.Size(24, 25)
		Me.BtnMMBBottom.TabIndex = 20
		Me.BtnMMBBottom.Text = "Bottom"
		'
		'BtnMMBTop
		'
		Me.BtnMMBTop.Location = New System.Drawing.Point(259, 30)
		Me.BtnMMBTop.Name = "BtnMMBTop"
		Me.BtnMMBTop.Size = New System.Drawing.Size(24, 24)
		Me.BtnMMBTop.TabIndex = 19
		Me.BtnMMBTop.Text = "Top"
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(278, 196)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(34, 24)
		Me.Button1.TabIndex = 18
		Me.Button1.Text = "<"
		'
		'Button2
		'
		Me.Button2.Location = New System.Drawing.Point(278, 166)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(34, 25)
		Me.Button2.TabIndex = 17
		Me.Button2.Text = ">>"
		'
		'Button3
		'
		Me.Button3.Location = New System.Drawing.Point(278, 215)
		Me.Button3.Name = "Button3"
		Me.Button3.Size = New System.Drawing.Size(34, 25)
		Me.Button3.TabIndex = 16
		Me.Button3.Text = "<<"
		'
		'Button4
		'
		Me.Button4.Location = New System.Drawing.Point(278, 146)
		Me.Button4.Name = "Button4"
		Me.Button4.Size = New System.Drawing.Size(34, 25)
		Me.Button4.TabIndex = 15
		Me.Button4.Text = ">"
		'
		'Button5
		'
		Me.Button5.Location = New System.Drawing.Point(259, 311)
		Me.Button5.Name = "Button5"
		Me.Button5.Size = New System.Drawing.Size(24, 25)
		Me.Button5.TabIndex = 14
		Me.Button5.Text = "-"
		'
		'Button6
		'
		Me.Button6.Location = New System.Drawing.Point(259, 57)
		Me.Button6.Name = "Button6"
		Me.Button6.Size = New System.Drawing.Size(24, 24)
		Me.Button6.TabIndex = 13
		Me.Button6.Text = "+"
		'
		'ChkMMBrOrder
		'
		Me.ChkMMBrOrder.Location = New System.Drawing.Point(211, 372)
		Me.ChkMMBrOrder.Name = "ChkMMBrOrder"
		Me.ChkMMBrOrder.Size = New System.Drawing.Size(183, 19)
		Me.ChkMMBrOrder.TabIndex = 12
		Me.ChkMMBrOrder.Text = "Use Original Order"
		'
		'ListBox1
		'
		Me.ListBox1.AllowDrop = True
		Me.ListBox1.ItemHeight = 16
		Me.ListBox1.Location = New System.Drawing.Point(10, 30)
		Me.ListBox1.Name = "ListBox1"
		Me.ListBox1.Size = New System.Drawing.Size(242, 308)
		Me.ListBox1.TabIndex = 11
		'
		'ListBox2
		'
		Me.ListBox2.ItemHeight = 16
		Me.ListBox2.Location = New System.Drawing.Point(319, 30)
		Me.ListBox2.Name = "ListBox2"
		Me.ListBox2.Size = New System.Drawing.Size(243, 308)
		Me.ListBox2.TabIndex = 10
		'
		'TabPage12
		'
		Me.TabPage12.Controls.Add(Me.BtnMMSBottom)
		Me.TabPage12.Controls.Add(Me.BtnMMSTop)
		Me.TabPage12.Controls.Add(Me.Button7)
		Me.TabPage12.Controls.Add(Me.Button8)
		Me.TabPage12.Controls.Add(Me.Button9)
		Me.TabPage12.Controls.Add(Me.Button10)
		Me.TabPage12.Controls.Add(Me.Button11)
		Me.TabPage12.Controls.Add(Me.Button12)
		Me.TabPage12.Controls.Add(Me.ChkMMSrchOrder)
		Me.TabPage12.Controls.Add(Me.ListBox3)
		Me.TabPage12.Controls.Add(Me.ListBox4)
		Me.TabPage12.Location = New System.Drawing.Point(4, 25)
		Me.TabPage12.Name = "TabPage12"
		Me.TabPage12.Size = New System.Drawing.Size(572, 399)
		Me.TabPage12.TabIndex = 2
		Me.TabPage12.Text = "Materia Medica (Search)"
		'
		'BtnMMSBottom
		'
		Me.BtnMMSBottom.Location = New System.Drawing.Point(259, 337)
		Me.BtnMMSBottom.Name = "BtnMMSBottom"
		Me.BtnMMSBottom.Size = New System.Drawing.Size(24, 25)
		Me.BtnMMSBottom.TabIndex = 22
		Me.BtnMMSBottom.Text = "Bottom"
		'
		'BtnMMSTop
		'
		Me.BtnMMSTop.Location = New System.Drawing.Point(259, 30)
		Me.BtnMMSTop.Name = "BtnMMSTop"
		Me.BtnMMSTop.Size = New System.Drawing.Size(24, 24)
		Me.BtnMMSTop.TabIndex = 21
		Me.BtnMMSTop.Text = "Top"
		'
		'Button7
		'
		Me.Button7.Location = New System.Drawing.Point(278, 201)
		Me.Button7.Name = "Button7"
		Me.Button7.Size = New System.Drawing.Size(34, 24)
		Me.Button7.TabIndex = 18
		Me.Button7.Text = "<"
		'
		'Button8
		'
		Me.Button8.Location = New System.Drawing.Point(278, 174)
		Me.Button8.Name = "Button8"
		Me.Button8.Size = New System.Drawing.Size(34, 24)
		Me.Button8.TabIndex = 17
		Me.Button8.Text = ">>"
		'
		'Button9
		'
		Me.Button9.Location = New System.Drawing.Point(278, 228)
		Me.Button9.Name = "Button9"
		Me.Button9.Size = New System.Drawing.Size(34, 24)
		Me.Button9.TabIndex = 16
		Me.Button9.Text = "<<"
		'
		'Button10
		'
		Me.Button10.Location = New System.Drawing.Point(278, 146)
		Me.Button10.Name = "Button10"
		Me.Button10.Size = New System.Drawing.Size(34, 25)
		Me.Button10.TabIndex = 15
		Me.Button10.Text = ">"
		'
		'Button11
		'
		Me.Button11.Location = New System.Drawing.Point(259, 305)
		Me.Button11.Name = "Button11"
		Me.Button11.Size = New System.Drawing.Size(24, 25)
		Me.Button11.TabIndex = 14
		Me.Button11.Text = "-"
		'
		'Button12
		'
		Me.Button12.Location = New System.Drawing.Point(259, 62)
		Me.Button12.Name = "Button12"
		Me.Button12.Size = New System.Drawing.Size(24, 24)
		Me.Button12.TabIndex = 13
		Me.Button12.Text = "+"
		'
		'ChkMMSrchOrder
		'
		Me.ChkMMSrchOrder.Location = New System.Drawing.Point(211, 372)
		Me.ChkMMSrchOrder.Name = "ChkMMSrchOrder"
		Me.ChkMMSrchOrder.Size = New System.Drawing.Size(183, 19)
		Me.ChkMMSrchOrder.TabIndex = 12
		Me.ChkMMSrchOrder.Text = "Use Original Order"
		'
		'ListBox3
		'
		Me.ListBox3.AllowDrop = True
		Me.ListBox3.ItemHeight = 16
		Me.ListBox3.Location = New System.Drawing.Point(10, 30)
		Me.ListBox3.Name = "ListBox3"
		Me.ListBox3.Size = New System.Drawing.Size(242, 308)
		Me.ListBox3.TabIndex = 11
		'
		'ListBox4
		'
		Me.ListBox4.ItemHeight = 16
		Me.ListBox4.Location = New System.Drawing.Point(319, 30)
		Me.ListBox4.Name = "ListBox4"
		Me.ListBox4.Size = New System.Drawing.Size(243, 308)
		Me.ListBox4.TabIndex = 10
		'
		'TxtDrag
		'
		Me.TxtDrag.AcceptsReturn = True
		Me.TxtDrag.BackColor = System.Drawing.SystemColors.Window
		Me.TxtDrag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.TxtDrag.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtDrag.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxtDrag.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtDrag.Location = New System.Drawing.Point(280, 0)
		Me.TxtDrag.MaxLength = 0
		Me.TxtDrag.Name = "TxtDrag"
		Me.TxtDrag.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtDrag.Size = New System.Drawing.Size(153, 23)
		Me.TxtDrag.TabIndex = 105
		Me.TxtDrag.Visible = False
		'
		'TbsOptions
		'
		Me.TbsOptions.Controls.Add(Me.TabPage5)
		Me.TbsOptions.Controls.Add(Me.TabPage1)
		Me.TbsOptions.Controls.Add(Me.TabPage2)
		Me.TbsOptions.Controls.Add(Me.TabPage4)
		Me.TbsOptions.Controls.Add(Me.TabPage6)
		Me.TbsOptions.Controls.Add(Me.TabPage9)
		Me.TbsOptions.Location = New System.Drawing.Point(10, 10)
		Me.TbsOptions.Name = "TbsOptions"
		Me.TbsOptions.SelectedIndex = 0
		Me.TbsOptions.Size = New System.Drawing.Size(636, 514)
		Me.TbsOptions.TabIndex = 140
		'
		'TabPage5
		'
		Me.TabPage5.Controls.Add(Me.PicOptions4)
		Me.TabPage5.Location = New System.Drawing.Point(4, 25)
		Me.TabPage5.Name = "TabPage5"
		Me.TabPage5.Size = New System.Drawing.Size(628, 485)
		Me.TabPage5.TabIndex = 4
		Me.TabPage5.Text = "Display"
		'
		'TabPage1
		'
		Me.TabPage1.Controls.Add(Me.PicOptions0)
		Me.TabPage1.Location = New System.Drawing.Point(4, 25)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Size = New System.Drawing.Size(628, 485)
		Me.TabPage1.TabIndex = 0
		Me.TabPage1.Text = "Font"
		'
		'PicOptions0
		'
		Me.PicOptions0.BackColor = System.Drawing.SystemColors.Control
		Me.PicOptions0.Controls.Add(Me.FraSample1)
		Me.PicOptions0.Cursor = System.Windows.Forms.Cursors.Default
		Me.PicOptions0.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PicOptions0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PicOptions0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PicOptions0.Location = New System.Drawing.Point(0, 0)
		Me.PicOptions0.Name = "PicOptions0"
		Me.PicOptions0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PicOptions0.Size = New System.Drawing.Size(628, 485)
		Me.PicOptions0.TabIndex = 2
		'
		'FraSample1
		'
		Me.FraSample1.BackColor = System.Drawing.SystemColors.Control
		Me.FraSample1.Controls.Add(Me.SsWiz0)
		Me.FraSample1.Controls.Add(Me.SsWiz1)
		Me.FraSample1.Controls.Add(Me.SsWiz2)
		Me.FraSample1.Controls.Add(Me.SsWiz3)
		Me.FraSample1.Controls.Add(Me.LstSelect)
		Me.FraSample1.Controls.Add(Me.SsBCK0)
		Me.FraSample1.Controls.Add(Me.SsFont15)
		Me.FraSample1.Controls.Add(Me.SsFont16)
		Me.FraSample1.Controls.Add(Me.SsFont17)
		Me.FraSample1.Controls.Add(Me.SsFont18)
		Me.FraSample1.Controls.Add(Me.SsFont19)
		Me.FraSample1.Controls.Add(Me.SsBCK5)
		Me.FraSample1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FraSample1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FraSample1.Location = New System.Drawing.Point(10, 15)
		Me.FraSample1.Name = "FraSample1"
		Me.FraSample1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FraSample1.Size = New System.Drawing.Size(600, 280)
		Me.FraSample1.TabIndex = 3
		Me.FraSample1.TabStop = False
		Me.FraSample1.Text = "Select Font and Colour"
		'
		'SsWiz0
		'
		Me.SsWiz0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.SsWiz0.Location = New System.Drawing.Point(173, 39)
		Me.SsWiz0.Name = "SsWiz0"
		Me.SsWiz0.Size = New System.Drawing.Size(144, 40)
		Me.SsWiz0.TabIndex = 151
		Me.SsWiz0.Text = "Background"
		'
		'SsWiz1
		'
		Me.SsWiz1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.SsWiz1.Location = New System.Drawing.Point(173, 79)
		Me.SsWiz1.Name = "SsWiz1"
		Me.SsWiz1.Size = New System.Drawing.Size(144, 39)
		Me.SsWiz1.TabIndex = 150
		Me.SsWiz1.Text = "Text"
		'
		'SsWiz2
		'
		Me.SsWiz2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.SsWiz2.Location = New System.Drawing.Point(173, 118)
		Me.SsWiz2.Name = "SsWiz2"
		Me.SsWiz2.Size = New System.Drawing.Size(144, 40)
		Me.SsWiz2.TabIndex = 152
		Me.SsWiz2.Text = "Highlight"
		'
		'SsWiz3
		'
		Me.SsWiz3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.SsWiz3.Location = New System.Drawing.Point(173, 158)
		Me.SsWiz3.Name = "SsWiz3"
		Me.SsWiz3.Size = New System.Drawing.Size(144, 39)
		Me.SsWiz3.TabIndex = 153
		Me.SsWiz3.Text = "Section"
		'
		'LstSelect
		'
		Me.LstSelect.BackColor = System.Drawing.SystemColors.Window
		Me.LstSelect.Cursor = System.Windows.Forms.Cursors.Default
		Me.LstSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LstSelect.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LstSelect.ItemHeight = 16
		Me.LstSelect.Location = New System.Drawing.Point(19, 30)
		Me.LstSelect.Name = "LstSelect"
		Me.LstSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LstSelect.Size = New System.Drawing.Size(136, 196)
		Me.LstSelect.TabIndex = 17
		'
		'SsBCK0
		'
		Me.SsBCK0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.SsBCK0.Location = New System.Drawing.Point(317, 39)
		Me.SsBCK0.Name = "SsBCK0"
		Me.SsBCK0.Size = New System.Drawing.Size(144, 40)
		Me.SsBCK0.TabIndex = 15
		Me.SsBCK0.Text = "Background"
		Me.SsBCK0.Visible = False
		'
		'SsFont15
		'
		Me.SsFont15.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.SsFont15.Location = New System.Drawing.Point(173, 39)
		Me.SsFont15.Name = "SsFont15"
		Me.SsFont15.Size = New System.Drawing.Size(144, 40)
		Me.SsFont15.TabIndex = 145
		Me.SsFont15.Visible = False
		'
		'SsFont16
		'
		Me.SsFont16.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.SsFont16.Location = New System.Drawing.Point(173, 79)
		Me.SsFont16.Name = "SsFont16"
		Me.SsFont16.Size = New System.Drawing.Size(144, 39)
		Me.SsFont16.TabIndex = 146
		Me.SsFont16.Visible = False
		'
		'SsFont17
		'
		Me.SsFont17.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.SsFont17.Location = New System.Drawing.Point(173, 118)
		Me.SsFont17.Name = "SsFont17"
		Me.SsFont17.Size = New System.Drawing.Size(144, 40)
		Me.SsFont17.TabIndex = 147
		Me.SsFont17.Visible = False
		'
		'SsFont18
		'
		Me.SsFont18.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.SsFont18.Location = New System.Drawing.Point(173, 158)
		Me.SsFont18.Name = "SsFont18"
		Me.SsFont18.Size = New System.Drawing.Size(144, 39)
		Me.SsFont18.TabIndex = 148
		Me.SsFont18.Visible = False
		'
		'SsFont19
		'
		Me.SsFont19.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.SsFont19.Location = New System.Drawing.Point(173, 197)
		Me.SsFont19.Name = "SsFont19"
		Me.SsFont19.Size = New System.Drawing.Size(144, 39)
		Me.SsFont19.TabIndex = 149
		Me.SsFont19.Visible = False
		'
		'SsBCK5
		'
		Me.SsBCK5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.SsBCK5.Location = New System.Drawing.Point(317, 79)
		Me.SsBCK5.Name = "SsBCK5"
		Me.SsBCK5.Size = New System.Drawing.Size(144, 39)
		Me.SsBCK5.TabIndex = 131
		Me.SsBCK5.Text = "Background"
		Me.SsBCK5.Visible = False
		'
		'TabPage2
		'
		Me.TabPage2.Controls.Add(Me.PicOptions1)
		Me.TabPage2.Location = New System.Drawing.Point(4, 25)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Size = New System.Drawing.Size(628, 485)
		Me.TabPage2.TabIndex = 1
		Me.TabPage2.Text = "Book Order"
		'
		'TabPage4
		'
		Me.TabPage4.Controls.Add(Me.PicOptions3)
		Me.TabPage4.Location = New System.Drawing.Point(4, 25)
		Me.TabPage4.Name = "TabPage4"
		Me.TabPage4.Size = New System.Drawing.Size(628, 485)
		Me.TabPage4.TabIndex = 3
		Me.TabPage4.Text = "Authors"
		'
		'TabPage6
		'
		Me.TabPage6.Controls.Add(Me.PicOptions5)
		Me.TabPage6.Location = New System.Drawing.Point(4, 25)
		Me.TabPage6.Name = "TabPage6"
		Me.TabPage6.Size = New System.Drawing.Size(628, 485)
		Me.TabPage6.TabIndex = 5
		Me.TabPage6.Text = "Expert"
		'
		'TabPage9
		'
		Me.TabPage9.Controls.Add(Me.PicOptions8)
		Me.TabPage9.Location = New System.Drawing.Point(4, 25)
		Me.TabPage9.Name = "TabPage9"
		Me.TabPage9.Size = New System.Drawing.Size(628, 485)
		Me.TabPage9.TabIndex = 0
		Me.TabPage9.Text = "Noise"
		'
		'CmdApply
		'
		Me.CmdApply.BackColor = System.Drawing.SystemColors.Control
		Me.CmdApply.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdApply.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdApply.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdApply.Location = New System.Drawing.Point(530, 532)
		Me.CmdApply.Name = "CmdApply"
		Me.CmdApply.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdApply.Size = New System.Drawing.Size(116, 34)
		Me.CmdApply.TabIndex = 1
		Me.CmdApply.Text = "&Apply"
		Me.CmdApply.UseVisualStyleBackColor = False
		'
		'CmdCancel
		'
		Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdCancel.Location = New System.Drawing.Point(415, 532)
		Me.CmdCancel.Name = "CmdCancel"
		Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdCancel.Size = New System.Drawing.Size(115, 34)
		Me.CmdCancel.TabIndex = 0
		Me.CmdCancel.Text = "Cancel"
		Me.CmdCancel.UseVisualStyleBackColor = False
		'
		'FrmOptions
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(658, 574)
		Me.Controls.Add(Me.TbsOptions)
		Me.Controls.Add(Me.CmdRestore)
		Me.Controls.Add(Me.CmdOK)
		Me.Controls.Add(Me.CmdApply)
		Me.Controls.Add(Me.CmdCancel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(171, 100)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmOptions"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Settings"
		Me.PicOptions8.ResumeLayout(False)
		Me.PicOptions8.PerformLayout()
		Me.PicOptions3.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.PicOptions5.ResumeLayout(False)
		Me.FraExpert.ResumeLayout(False)
		CType(Me.NumEUD31, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.NumEUD6, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.NumEUD5, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.NumEUD4, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.NumEUD3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.NumEUD2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.NumEUD1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.NumUD6, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.NumUD5, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.NumUD4, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.NumUD3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.NumUD2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.NumUD1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.PicOptions4.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.PicOptions1.ResumeLayout(False)
		Me.FraSample2.ResumeLayout(False)
		Me.TabOrder.ResumeLayout(False)
		Me.TabPage10.ResumeLayout(False)
		CType(Me.PicLabel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TabPage11.ResumeLayout(False)
		Me.TabPage12.ResumeLayout(False)
		Me.TbsOptions.ResumeLayout(False)
		Me.TabPage5.ResumeLayout(False)
		Me.TabPage1.ResumeLayout(False)
		Me.PicOptions0.ResumeLayout(False)
		Me.FraSample1.ResumeLayout(False)
		Me.TabPage2.ResumeLayout(False)
		Me.TabPage4.ResumeLayout(False)
		Me.TabPage6.ResumeLayout(False)
		Me.TabPage9.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
