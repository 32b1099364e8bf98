Option Strict Off
Option Explicit On
Partial Friend Class FrmSearch
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSearch))
        Me.Tmrsearch = New System.Windows.Forms.Timer(Me.components)
        Me.LstIndex = New System.Windows.Forms.Panel()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.Command13 = New System.Windows.Forms.Button()
        Me.Command12 = New System.Windows.Forms.Button()
        Me.Command11 = New System.Windows.Forms.Button()
        Me.Command10 = New System.Windows.Forms.Button()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.TabStrip = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.PicRep = New System.Windows.Forms.Panel()
        Me.FraSelect = New System.Windows.Forms.GroupBox()
        Me.OptConnections = New System.Windows.Forms.RadioButton()
        Me.OptThemes = New System.Windows.Forms.RadioButton()
        Me.OptKeywords = New System.Windows.Forms.RadioButton()
        Me.FraStemm = New System.Windows.Forms.GroupBox()
        Me.OptWhole = New System.Windows.Forms.RadioButton()
        Me.OptStemming = New System.Windows.Forms.RadioButton()
        Me.FraTheme = New System.Windows.Forms.GroupBox()
        Me.TvSelThemes = New System.Windows.Forms.TreeView()
        Me.TvThemes = New System.Windows.Forms.TreeView()
        Me.LblSelected = New System.Windows.Forms.Label()
        Me.LblAvailable = New System.Windows.Forms.Label()
        Me.CmdEdit = New System.Windows.Forms.Button()
        Me.FraUse = New System.Windows.Forms.GroupBox()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.ChkRem = New System.Windows.Forms.CheckBox()
        Me.ChkFamilies = New System.Windows.Forms.CheckBox()
        Me.ChkKingdoms = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadDispRepAll = New System.Windows.Forms.RadioButton()
        Me.RadDispRepBook = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TreRem = New System.Windows.Forms.TreeView()
        Me.LstSelect = New System.Windows.Forms.TreeView()
        Me.FraFilter = New System.Windows.Forms.GroupBox()
        Me.ChkChapter = New System.Windows.Forms.CheckBox()
        Me.ChkSynonym = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.PicMM = New System.Windows.Forms.Panel()
        Me.FraKingdom = New System.Windows.Forms.GroupBox()
        Me.TvKingdoms = New System.Windows.Forms.TreeView()
        Me.TreKing = New System.Windows.Forms.TreeView()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.LstMMSearch = New System.Windows.Forms.ListBox()
        Me.FraMMUse = New System.Windows.Forms.GroupBox()
        Me.OptMMSelect1 = New System.Windows.Forms.RadioButton()
        Me.OptMMSelect0 = New System.Windows.Forms.RadioButton()
        Me.ChkMMRemedy = New System.Windows.Forms.CheckBox()
        Me.ChkMMFamilies = New System.Windows.Forms.CheckBox()
        Me.ChkMMKing = New System.Windows.Forms.CheckBox()
        Me.LblMMSelect = New System.Windows.Forms.Label()
        Me.FraIxmelix = New System.Windows.Forms.GroupBox()
        Me.OptNeither = New System.Windows.Forms.RadioButton()
        Me.OptDescSize = New System.Windows.Forms.RadioButton()
        Me.OptAscSize = New System.Windows.Forms.RadioButton()
        Me.ChkMessages = New System.Windows.Forms.CheckBox()
        Me.FraStemMM = New System.Windows.Forms.GroupBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.RbExpression = New System.Windows.Forms.RadioButton()
        Me.RbSentence = New System.Windows.Forms.RadioButton()
        Me.RbParagraph = New System.Windows.Forms.RadioButton()
        Me.RbSection = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Option4 = New System.Windows.Forms.RadioButton()
        Me.Combo5 = New System.Windows.Forms.ComboBox()
        Me.Combo4 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.FraFiltMM = New System.Windows.Forms.GroupBox()
        Me.ChkMMStemming = New System.Windows.Forms.CheckBox()
        Me.ChkSymMM = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RbDisplayRemedy = New System.Windows.Forms.RadioButton()
        Me.RbDisplayBook = New System.Windows.Forms.RadioButton()
        Me.FraRemedy = New System.Windows.Forms.GroupBox()
        Me.TvRemSel = New System.Windows.Forms.TreeView()
        Me.TvRemedy = New System.Windows.Forms.TreeView()
        Me.TxtRemedy = New System.Windows.Forms.TextBox()
        Me.LblSel2 = New System.Windows.Forms.Label()
        Me.LblType = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ChkAutoCombine = New System.Windows.Forms.CheckBox()
        Me.FraDisplay = New System.Windows.Forms.GroupBox()
        Me.Option21 = New System.Windows.Forms.RadioButton()
        Me.Option22 = New System.Windows.Forms.RadioButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.PicRx = New System.Windows.Forms.Panel()
        Me.TvRxSelect = New System.Windows.Forms.TreeView()
        Me.TreRx = New System.Windows.Forms.TreeView()
        Me.FraRxUse = New System.Windows.Forms.GroupBox()
        Me.ChkRxState = New System.Windows.Forms.CheckBox()
        Me.ChkRxMiasm = New System.Windows.Forms.CheckBox()
        Me.ChkRxKingdoms = New System.Windows.Forms.CheckBox()
        Me.ChkRxFamilies = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.PicDict = New System.Windows.Forms.Panel()
        Me.ChkDictSynonyms = New System.Windows.Forms.CheckBox()
        Me.Option13 = New System.Windows.Forms.RadioButton()
        Me.SscmdIndex = New System.Windows.Forms.Button()
        Me.LblDrag = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PnlProgress = New System.Windows.Forms.Panel()
        Me.LblCompleted = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ChkSearchWords = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LstWords = New System.Windows.Forms.ListBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.LstIndex.SuspendLayout()
        Me.TabStrip.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.PicRep.SuspendLayout()
        Me.FraSelect.SuspendLayout()
        Me.FraStemm.SuspendLayout()
        Me.FraTheme.SuspendLayout()
        Me.FraUse.SuspendLayout()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.FraFilter.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.PicMM.SuspendLayout()
        Me.FraKingdom.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.FraMMUse.SuspendLayout()
        Me.FraIxmelix.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraFiltMM.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.FraRemedy.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.FraDisplay.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.PicRx.SuspendLayout()
        Me.FraRxUse.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.PicDict.SuspendLayout()
        Me.PnlProgress.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tmrsearch
        '
        Me.Tmrsearch.Enabled = True
        Me.Tmrsearch.Interval = 3000
        '
        'LstIndex
        '
        Me.LstIndex.BackColor = System.Drawing.SystemColors.Window
        Me.LstIndex.Controls.Add(Me.VScrollBar1)
        Me.LstIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstIndex.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstIndex.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstIndex.Location = New System.Drawing.Point(377, 39)
        Me.LstIndex.Name = "LstIndex"
        Me.LstIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstIndex.Size = New System.Drawing.Size(193, 40)
        Me.LstIndex.TabIndex = 80
        Me.LstIndex.Visible = False
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar1.Location = New System.Drawing.Point(174, 0)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(19, 40)
        Me.VScrollBar1.TabIndex = 0
        '
        'Command13
        '
        Me.Command13.BackColor = System.Drawing.SystemColors.Control
        Me.Command13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command13.Location = New System.Drawing.Point(560, 551)
        Me.Command13.Name = "Command13"
        Me.Command13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command13.Size = New System.Drawing.Size(96, 37)
        Me.Command13.TabIndex = 22
        Me.Command13.Tag = "3"
        Me.Command13.Text = "Help"
        Me.Command13.UseVisualStyleBackColor = False
        '
        'Command12
        '
        Me.Command12.BackColor = System.Drawing.SystemColors.Control
        Me.Command12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command12.Location = New System.Drawing.Point(272, 551)
        Me.Command12.Name = "Command12"
        Me.Command12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command12.Size = New System.Drawing.Size(96, 37)
        Me.Command12.TabIndex = 1
        Me.Command12.Tag = "2"
        Me.Command12.Text = "Search"
        Me.Command12.UseVisualStyleBackColor = False
        '
        'Command11
        '
        Me.Command11.BackColor = System.Drawing.SystemColors.Control
        Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command11.Location = New System.Drawing.Point(368, 551)
        Me.Command11.Name = "Command11"
        Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command11.Size = New System.Drawing.Size(96, 37)
        Me.Command11.TabIndex = 2
        Me.Command11.Tag = "1"
        Me.Command11.Text = "Clear"
        Me.Command11.UseVisualStyleBackColor = False
        '
        'Command10
        '
        Me.Command10.BackColor = System.Drawing.SystemColors.Control
        Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command10.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command10.Location = New System.Drawing.Point(464, 551)
        Me.Command10.Name = "Command10"
        Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command10.Size = New System.Drawing.Size(96, 37)
        Me.Command10.TabIndex = 4
        Me.Command10.Tag = "0"
        Me.Command10.Text = "Cancel"
        Me.Command10.UseVisualStyleBackColor = False
        '
        'Text2
        '
        Me.Text2.AcceptsReturn = True
        Me.Text2.BackColor = System.Drawing.SystemColors.Window
        Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text2.Location = New System.Drawing.Point(120, 49)
        Me.Text2.MaxLength = 0
        Me.Text2.Name = "Text2"
        Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text2.Size = New System.Drawing.Size(222, 23)
        Me.Text2.TabIndex = 2
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(120, 10)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(414, 30)
        Me.Text1.TabIndex = 0
        '
        'TabStrip
        '
        Me.TabStrip.Controls.Add(Me.TabPage1)
        Me.TabStrip.Controls.Add(Me.TabPage2)
        Me.TabStrip.Controls.Add(Me.TabPage3)
        Me.TabStrip.Controls.Add(Me.TabPage4)
        Me.TabStrip.Location = New System.Drawing.Point(10, 98)
        Me.TabStrip.Name = "TabStrip"
        Me.TabStrip.SelectedIndex = 0
        Me.TabStrip.Size = New System.Drawing.Size(644, 450)
        Me.TabStrip.TabIndex = 6
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PicRep)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(636, 421)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Repertories"
        '
        'PicRep
        '
        Me.PicRep.BackColor = System.Drawing.SystemColors.Control
        Me.PicRep.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicRep.Controls.Add(Me.FraSelect)
        Me.PicRep.Controls.Add(Me.FraStemm)
        Me.PicRep.Controls.Add(Me.FraTheme)
        Me.PicRep.Controls.Add(Me.CmdEdit)
        Me.PicRep.Controls.Add(Me.FraUse)
        Me.PicRep.Controls.Add(Me.GroupBox2)
        Me.PicRep.Controls.Add(Me.GroupBox3)
        Me.PicRep.Controls.Add(Me.FraFilter)
        Me.PicRep.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicRep.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicRep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicRep.Location = New System.Drawing.Point(5, 6)
        Me.PicRep.Name = "PicRep"
        Me.PicRep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicRep.Size = New System.Drawing.Size(625, 405)
        Me.PicRep.TabIndex = 8
        Me.PicRep.TabStop = True
        '
        'FraSelect
        '
        Me.FraSelect.BackColor = System.Drawing.SystemColors.Control
        Me.FraSelect.Controls.Add(Me.OptConnections)
        Me.FraSelect.Controls.Add(Me.OptThemes)
        Me.FraSelect.Controls.Add(Me.OptKeywords)
        Me.FraSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraSelect.Location = New System.Drawing.Point(5, 0)
        Me.FraSelect.Name = "FraSelect"
        Me.FraSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraSelect.Size = New System.Drawing.Size(209, 103)
        Me.FraSelect.TabIndex = 27
        Me.FraSelect.TabStop = False
        '
        'OptConnections
        '
        Me.OptConnections.BackColor = System.Drawing.SystemColors.Control
        Me.OptConnections.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptConnections.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptConnections.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptConnections.Location = New System.Drawing.Point(5, 74)
        Me.OptConnections.Name = "OptConnections"
        Me.OptConnections.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptConnections.Size = New System.Drawing.Size(187, 21)
        Me.OptConnections.TabIndex = 46
        Me.OptConnections.TabStop = True
        Me.OptConnections.Text = "For My Connections"
        Me.OptConnections.UseVisualStyleBackColor = False
        '
        'OptThemes
        '
        Me.OptThemes.BackColor = System.Drawing.SystemColors.Control
        Me.OptThemes.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptThemes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptThemes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptThemes.Location = New System.Drawing.Point(5, 46)
        Me.OptThemes.Name = "OptThemes"
        Me.OptThemes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptThemes.Size = New System.Drawing.Size(187, 20)
        Me.OptThemes.TabIndex = 45
        Me.OptThemes.TabStop = True
        Me.OptThemes.Text = "For Themes"
        Me.OptThemes.UseVisualStyleBackColor = False
        '
        'OptKeywords
        '
        Me.OptKeywords.BackColor = System.Drawing.SystemColors.Control
        Me.OptKeywords.Checked = True
        Me.OptKeywords.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptKeywords.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptKeywords.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptKeywords.Location = New System.Drawing.Point(5, 14)
        Me.OptKeywords.Name = "OptKeywords"
        Me.OptKeywords.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptKeywords.Size = New System.Drawing.Size(187, 29)
        Me.OptKeywords.TabIndex = 44
        Me.OptKeywords.TabStop = True
        Me.OptKeywords.Text = "For Keywords"
        Me.OptKeywords.UseVisualStyleBackColor = False
        '
        'FraStemm
        '
        Me.FraStemm.BackColor = System.Drawing.SystemColors.Control
        Me.FraStemm.Controls.Add(Me.OptWhole)
        Me.FraStemm.Controls.Add(Me.OptStemming)
        Me.FraStemm.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraStemm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraStemm.Location = New System.Drawing.Point(396, 187)
        Me.FraStemm.Name = "FraStemm"
        Me.FraStemm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraStemm.Size = New System.Drawing.Size(184, 74)
        Me.FraStemm.TabIndex = 41
        Me.FraStemm.TabStop = False
        Me.FraStemm.Visible = False
        '
        'OptWhole
        '
        Me.OptWhole.BackColor = System.Drawing.SystemColors.Control
        Me.OptWhole.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptWhole.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptWhole.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptWhole.Location = New System.Drawing.Point(5, 42)
        Me.OptWhole.Name = "OptWhole"
        Me.OptWhole.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptWhole.Size = New System.Drawing.Size(164, 29)
        Me.OptWhole.TabIndex = 43
        Me.OptWhole.TabStop = True
        Me.OptWhole.Text = "Find whole words only"
        Me.OptWhole.UseVisualStyleBackColor = False
        '
        'OptStemming
        '
        Me.OptStemming.BackColor = System.Drawing.SystemColors.Control
        Me.OptStemming.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptStemming.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptStemming.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptStemming.Location = New System.Drawing.Point(5, 18)
        Me.OptStemming.Name = "OptStemming"
        Me.OptStemming.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptStemming.Size = New System.Drawing.Size(164, 21)
        Me.OptStemming.TabIndex = 42
        Me.OptStemming.TabStop = True
        Me.OptStemming.Text = "Stemming"
        Me.OptStemming.UseVisualStyleBackColor = False
        '
        'FraTheme
        '
        Me.FraTheme.BackColor = System.Drawing.SystemColors.Control
        Me.FraTheme.Controls.Add(Me.TvSelThemes)
        Me.FraTheme.Controls.Add(Me.TvThemes)
        Me.FraTheme.Controls.Add(Me.LblSelected)
        Me.FraTheme.Controls.Add(Me.LblAvailable)
        Me.FraTheme.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraTheme.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraTheme.Location = New System.Drawing.Point(211, 0)
        Me.FraTheme.Name = "FraTheme"
        Me.FraTheme.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraTheme.Size = New System.Drawing.Size(366, 196)
        Me.FraTheme.TabIndex = 47
        Me.FraTheme.TabStop = False
        Me.FraTheme.Visible = False
        '
        'TvSelThemes
        '
        Me.TvSelThemes.BackColor = System.Drawing.SystemColors.Window
        Me.TvSelThemes.Cursor = System.Windows.Forms.Cursors.Default
        Me.TvSelThemes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TvSelThemes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TvSelThemes.ItemHeight = 14
        Me.TvSelThemes.Location = New System.Drawing.Point(185, 30)
        Me.TvSelThemes.Name = "TvSelThemes"
        Me.TvSelThemes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TvSelThemes.ShowLines = False
        Me.TvSelThemes.ShowPlusMinus = False
        Me.TvSelThemes.ShowRootLines = False
        Me.TvSelThemes.Size = New System.Drawing.Size(168, 157)
        Me.TvSelThemes.TabIndex = 49
        '
        'TvThemes
        '
        Me.TvThemes.BackColor = System.Drawing.SystemColors.Window
        Me.TvThemes.Cursor = System.Windows.Forms.Cursors.Default
        Me.TvThemes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TvThemes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TvThemes.ItemHeight = 14
        Me.TvThemes.Location = New System.Drawing.Point(7, 30)
        Me.TvThemes.Name = "TvThemes"
        Me.TvThemes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TvThemes.ShowLines = False
        Me.TvThemes.ShowPlusMinus = False
        Me.TvThemes.ShowRootLines = False
        Me.TvThemes.Size = New System.Drawing.Size(168, 157)
        Me.TvThemes.TabIndex = 48
        '
        'LblSelected
        '
        Me.LblSelected.BackColor = System.Drawing.SystemColors.Control
        Me.LblSelected.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblSelected.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSelected.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblSelected.Location = New System.Drawing.Point(250, 10)
        Me.LblSelected.Name = "LblSelected"
        Me.LblSelected.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblSelected.Size = New System.Drawing.Size(68, 21)
        Me.LblSelected.TabIndex = 51
        Me.LblSelected.Text = "Selected"
        Me.LblSelected.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblAvailable
        '
        Me.LblAvailable.BackColor = System.Drawing.SystemColors.Control
        Me.LblAvailable.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblAvailable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAvailable.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblAvailable.Location = New System.Drawing.Point(10, 10)
        Me.LblAvailable.Name = "LblAvailable"
        Me.LblAvailable.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblAvailable.Size = New System.Drawing.Size(78, 21)
        Me.LblAvailable.TabIndex = 50
        Me.LblAvailable.Text = "Available"
        '
        'CmdEdit
        '
        Me.CmdEdit.BackColor = System.Drawing.SystemColors.Control
        Me.CmdEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdEdit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdEdit.Location = New System.Drawing.Point(221, 207)
        Me.CmdEdit.Name = "CmdEdit"
        Me.CmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdEdit.Size = New System.Drawing.Size(158, 29)
        Me.CmdEdit.TabIndex = 23
        Me.CmdEdit.Text = "View/edit synonyms"
        Me.CmdEdit.UseVisualStyleBackColor = False
        '
        'FraUse
        '
        Me.FraUse.BackColor = System.Drawing.SystemColors.Control
        Me.FraUse.Controls.Add(Me.NumericUpDown2)
        Me.FraUse.Controls.Add(Me.ChkRem)
        Me.FraUse.Controls.Add(Me.ChkFamilies)
        Me.FraUse.Controls.Add(Me.ChkKingdoms)
        Me.FraUse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraUse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraUse.Location = New System.Drawing.Point(5, 256)
        Me.FraUse.Name = "FraUse"
        Me.FraUse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraUse.Size = New System.Drawing.Size(209, 140)
        Me.FraUse.TabIndex = 24
        Me.FraUse.TabStop = False
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.Enabled = False
        Me.NumericUpDown2.Location = New System.Drawing.Point(156, 101)
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.NumericUpDown2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(43, 23)
        Me.NumericUpDown2.TabIndex = 48
        Me.NumericUpDown2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown2.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'ChkRem
        '
        Me.ChkRem.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRem.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRem.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRem.Location = New System.Drawing.Point(5, 98)
        Me.ChkRem.Name = "ChkRem"
        Me.ChkRem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRem.Size = New System.Drawing.Size(161, 30)
        Me.ChkRem.TabIndex = 40
        Me.ChkRem.Text = "At least remedies"
        Me.ChkRem.UseVisualStyleBackColor = False
        '
        'ChkFamilies
        '
        Me.ChkFamilies.BackColor = System.Drawing.SystemColors.Control
        Me.ChkFamilies.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkFamilies.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkFamilies.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkFamilies.Location = New System.Drawing.Point(5, 59)
        Me.ChkFamilies.Name = "ChkFamilies"
        Me.ChkFamilies.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkFamilies.Size = New System.Drawing.Size(187, 30)
        Me.ChkFamilies.TabIndex = 26
        Me.ChkFamilies.Text = "Families"
        Me.ChkFamilies.UseVisualStyleBackColor = False
        '
        'ChkKingdoms
        '
        Me.ChkKingdoms.BackColor = System.Drawing.SystemColors.Control
        Me.ChkKingdoms.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkKingdoms.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkKingdoms.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkKingdoms.Location = New System.Drawing.Point(5, 20)
        Me.ChkKingdoms.Name = "ChkKingdoms"
        Me.ChkKingdoms.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkKingdoms.Size = New System.Drawing.Size(187, 29)
        Me.ChkKingdoms.TabIndex = 25
        Me.ChkKingdoms.Text = "Kingdoms"
        Me.ChkKingdoms.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadDispRepAll)
        Me.GroupBox2.Controls.Add(Me.RadDispRepBook)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 95)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(209, 69)
        Me.GroupBox2.TabIndex = 76
        Me.GroupBox2.TabStop = False
        '
        'RadDispRepAll
        '
        Me.RadDispRepAll.Location = New System.Drawing.Point(5, 37)
        Me.RadDispRepAll.Name = "RadDispRepAll"
        Me.RadDispRepAll.Size = New System.Drawing.Size(187, 25)
        Me.RadDispRepAll.TabIndex = 76
        Me.RadDispRepAll.Text = "Display all results"
        '
        'RadDispRepBook
        '
        Me.RadDispRepBook.Checked = True
        Me.RadDispRepBook.Location = New System.Drawing.Point(5, 12)
        Me.RadDispRepBook.Name = "RadDispRepBook"
        Me.RadDispRepBook.Size = New System.Drawing.Size(187, 25)
        Me.RadDispRepBook.TabIndex = 75
        Me.RadDispRepBook.TabStop = True
        Me.RadDispRepBook.Text = "Display results by book"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TreRem)
        Me.GroupBox3.Controls.Add(Me.LstSelect)
        Me.GroupBox3.Location = New System.Drawing.Point(211, 256)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(366, 140)
        Me.GroupBox3.TabIndex = 77
        Me.GroupBox3.TabStop = False
        '
        'TreRem
        '
        Me.TreRem.AllowDrop = True
        Me.TreRem.Location = New System.Drawing.Point(10, 20)
        Me.TreRem.Name = "TreRem"
        Me.TreRem.Size = New System.Drawing.Size(168, 113)
        Me.TreRem.TabIndex = 29
        '
        'LstSelect
        '
        Me.LstSelect.AllowDrop = True
        Me.LstSelect.BackColor = System.Drawing.SystemColors.Window
        Me.LstSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstSelect.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstSelect.ItemHeight = 14
        Me.LstSelect.Location = New System.Drawing.Point(182, 20)
        Me.LstSelect.Name = "LstSelect"
        Me.LstSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstSelect.ShowLines = False
        Me.LstSelect.ShowPlusMinus = False
        Me.LstSelect.ShowRootLines = False
        Me.LstSelect.Size = New System.Drawing.Size(168, 113)
        Me.LstSelect.TabIndex = 28
        '
        'FraFilter
        '
        Me.FraFilter.BackColor = System.Drawing.SystemColors.Control
        Me.FraFilter.Controls.Add(Me.ChkChapter)
        Me.FraFilter.Controls.Add(Me.ChkSynonym)
        Me.FraFilter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraFilter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraFilter.Location = New System.Drawing.Point(5, 155)
        Me.FraFilter.Name = "FraFilter"
        Me.FraFilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraFilter.Size = New System.Drawing.Size(209, 94)
        Me.FraFilter.TabIndex = 31
        Me.FraFilter.TabStop = False
        '
        'ChkChapter
        '
        Me.ChkChapter.BackColor = System.Drawing.SystemColors.Control
        Me.ChkChapter.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkChapter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkChapter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkChapter.Location = New System.Drawing.Point(5, 20)
        Me.ChkChapter.Name = "ChkChapter"
        Me.ChkChapter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkChapter.Size = New System.Drawing.Size(187, 29)
        Me.ChkChapter.TabIndex = 33
        Me.ChkChapter.Text = "My first word is a chapter"
        Me.ChkChapter.UseVisualStyleBackColor = False
        '
        'ChkSynonym
        '
        Me.ChkSynonym.BackColor = System.Drawing.SystemColors.Control
        Me.ChkSynonym.Checked = True
        Me.ChkSynonym.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkSynonym.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkSynonym.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkSynonym.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkSynonym.Location = New System.Drawing.Point(5, 58)
        Me.ChkSynonym.Name = "ChkSynonym"
        Me.ChkSynonym.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkSynonym.Size = New System.Drawing.Size(187, 29)
        Me.ChkSynonym.TabIndex = 32
        Me.ChkSynonym.Text = "Apply synonyms"
        Me.ChkSynonym.UseVisualStyleBackColor = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.PicMM)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(636, 421)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Materia medica"
        '
        'PicMM
        '
        Me.PicMM.BackColor = System.Drawing.SystemColors.Control
        Me.PicMM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicMM.Controls.Add(Me.FraKingdom)
        Me.PicMM.Controls.Add(Me.Frame2)
        Me.PicMM.Controls.Add(Me.FraMMUse)
        Me.PicMM.Controls.Add(Me.FraStemMM)
        Me.PicMM.Controls.Add(Me.Frame1)
        Me.PicMM.Controls.Add(Me.Combo5)
        Me.PicMM.Controls.Add(Me.Combo4)
        Me.PicMM.Controls.Add(Me.Label7)
        Me.PicMM.Controls.Add(Me.Label8)
        Me.PicMM.Controls.Add(Me.Label10)
        Me.PicMM.Controls.Add(Me.FraFiltMM)
        Me.PicMM.Controls.Add(Me.GroupBox1)
        Me.PicMM.Controls.Add(Me.FraRemedy)
        Me.PicMM.Controls.Add(Me.GroupBox4)
        Me.PicMM.Controls.Add(Me.FraDisplay)
        Me.PicMM.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicMM.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicMM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicMM.Location = New System.Drawing.Point(1, 6)
        Me.PicMM.Name = "PicMM"
        Me.PicMM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicMM.Size = New System.Drawing.Size(631, 405)
        Me.PicMM.TabIndex = 9
        Me.PicMM.TabStop = True
        '
        'FraKingdom
        '
        Me.FraKingdom.BackColor = System.Drawing.SystemColors.Control
        Me.FraKingdom.Controls.Add(Me.TvKingdoms)
        Me.FraKingdom.Controls.Add(Me.TreKing)
        Me.FraKingdom.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraKingdom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraKingdom.Location = New System.Drawing.Point(288, 10)
        Me.FraKingdom.Name = "FraKingdom"
        Me.FraKingdom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraKingdom.Size = New System.Drawing.Size(324, 210)
        Me.FraKingdom.TabIndex = 66
        Me.FraKingdom.TabStop = False
        '
        'TvKingdoms
        '
        Me.TvKingdoms.AllowDrop = True
        Me.TvKingdoms.Location = New System.Drawing.Point(182, 20)
        Me.TvKingdoms.Name = "TvKingdoms"
        Me.TvKingdoms.ShowLines = False
        Me.TvKingdoms.ShowPlusMinus = False
        Me.TvKingdoms.ShowRootLines = False
        Me.TvKingdoms.Size = New System.Drawing.Size(135, 177)
        Me.TvKingdoms.TabIndex = 74
        '
        'TreKing
        '
        Me.TreKing.Location = New System.Drawing.Point(10, 20)
        Me.TreKing.Name = "TreKing"
        Me.TreKing.Size = New System.Drawing.Size(168, 177)
        Me.TreKing.TabIndex = 73
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.LstMMSearch)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(122, 10)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(171, 210)
        Me.Frame2.TabIndex = 88
        Me.Frame2.TabStop = False
        '
        'LstMMSearch
        '
        Me.LstMMSearch.BackColor = System.Drawing.SystemColors.Window
        Me.LstMMSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstMMSearch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstMMSearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstMMSearch.ItemHeight = 16
        Me.LstMMSearch.Location = New System.Drawing.Point(5, 20)
        Me.LstMMSearch.Name = "LstMMSearch"
        Me.LstMMSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstMMSearch.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.LstMMSearch.Size = New System.Drawing.Size(158, 116)
        Me.LstMMSearch.Sorted = True
        Me.LstMMSearch.TabIndex = 89
        Me.LstMMSearch.Visible = False
        '
        'FraMMUse
        '
        Me.FraMMUse.BackColor = System.Drawing.SystemColors.Control
        Me.FraMMUse.Controls.Add(Me.OptMMSelect1)
        Me.FraMMUse.Controls.Add(Me.OptMMSelect0)
        Me.FraMMUse.Controls.Add(Me.ChkMMRemedy)
        Me.FraMMUse.Controls.Add(Me.ChkMMFamilies)
        Me.FraMMUse.Controls.Add(Me.ChkMMKing)
        Me.FraMMUse.Controls.Add(Me.LblMMSelect)
        Me.FraMMUse.Controls.Add(Me.FraIxmelix)
        Me.FraMMUse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraMMUse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraMMUse.Location = New System.Drawing.Point(5, 10)
        Me.FraMMUse.Name = "FraMMUse"
        Me.FraMMUse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraMMUse.Size = New System.Drawing.Size(120, 210)
        Me.FraMMUse.TabIndex = 68
        Me.FraMMUse.TabStop = False
        Me.FraMMUse.Text = "Use"
        '
        'OptMMSelect1
        '
        Me.OptMMSelect1.BackColor = System.Drawing.SystemColors.Control
        Me.OptMMSelect1.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptMMSelect1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptMMSelect1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptMMSelect1.Location = New System.Drawing.Point(5, 172)
        Me.OptMMSelect1.Name = "OptMMSelect1"
        Me.OptMMSelect1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptMMSelect1.Size = New System.Drawing.Size(107, 31)
        Me.OptMMSelect1.TabIndex = 86
        Me.OptMMSelect1.TabStop = True
        Me.OptMMSelect1.Tag = "1"
        Me.OptMMSelect1.Text = "Option3"
        Me.OptMMSelect1.UseVisualStyleBackColor = False
        '
        'OptMMSelect0
        '
        Me.OptMMSelect0.BackColor = System.Drawing.SystemColors.Control
        Me.OptMMSelect0.Checked = True
        Me.OptMMSelect0.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptMMSelect0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptMMSelect0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptMMSelect0.Location = New System.Drawing.Point(5, 143)
        Me.OptMMSelect0.Name = "OptMMSelect0"
        Me.OptMMSelect0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptMMSelect0.Size = New System.Drawing.Size(107, 31)
        Me.OptMMSelect0.TabIndex = 85
        Me.OptMMSelect0.TabStop = True
        Me.OptMMSelect0.Tag = "0"
        Me.OptMMSelect0.Text = "Option3"
        Me.OptMMSelect0.UseVisualStyleBackColor = False
        '
        'ChkMMRemedy
        '
        Me.ChkMMRemedy.BackColor = System.Drawing.SystemColors.Control
        Me.ChkMMRemedy.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkMMRemedy.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkMMRemedy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkMMRemedy.Location = New System.Drawing.Point(5, 84)
        Me.ChkMMRemedy.Name = "ChkMMRemedy"
        Me.ChkMMRemedy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkMMRemedy.Size = New System.Drawing.Size(108, 21)
        Me.ChkMMRemedy.TabIndex = 71
        Me.ChkMMRemedy.Text = "Remedy"
        Me.ChkMMRemedy.UseVisualStyleBackColor = False
        '
        'ChkMMFamilies
        '
        Me.ChkMMFamilies.BackColor = System.Drawing.SystemColors.Control
        Me.ChkMMFamilies.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkMMFamilies.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkMMFamilies.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkMMFamilies.Location = New System.Drawing.Point(5, 54)
        Me.ChkMMFamilies.Name = "ChkMMFamilies"
        Me.ChkMMFamilies.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkMMFamilies.Size = New System.Drawing.Size(108, 21)
        Me.ChkMMFamilies.TabIndex = 70
        Me.ChkMMFamilies.Text = "Families"
        Me.ChkMMFamilies.UseVisualStyleBackColor = False
        '
        'ChkMMKing
        '
        Me.ChkMMKing.BackColor = System.Drawing.SystemColors.Control
        Me.ChkMMKing.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkMMKing.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkMMKing.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkMMKing.Location = New System.Drawing.Point(5, 25)
        Me.ChkMMKing.Name = "ChkMMKing"
        Me.ChkMMKing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkMMKing.Size = New System.Drawing.Size(110, 21)
        Me.ChkMMKing.TabIndex = 69
        Me.ChkMMKing.Text = "Kingdom"
        Me.ChkMMKing.UseVisualStyleBackColor = False
        '
        'LblMMSelect
        '
        Me.LblMMSelect.AutoSize = True
        Me.LblMMSelect.BackColor = System.Drawing.SystemColors.Control
        Me.LblMMSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblMMSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMMSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblMMSelect.Location = New System.Drawing.Point(5, 123)
        Me.LblMMSelect.Name = "LblMMSelect"
        Me.LblMMSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblMMSelect.Size = New System.Drawing.Size(51, 16)
        Me.LblMMSelect.TabIndex = 87
        Me.LblMMSelect.Text = "Label3"
        '
        'FraIxmelix
        '
        Me.FraIxmelix.BackColor = System.Drawing.SystemColors.Control
        Me.FraIxmelix.Controls.Add(Me.OptNeither)
        Me.FraIxmelix.Controls.Add(Me.OptDescSize)
        Me.FraIxmelix.Controls.Add(Me.OptAscSize)
        Me.FraIxmelix.Controls.Add(Me.ChkMessages)
        Me.FraIxmelix.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraIxmelix.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraIxmelix.Location = New System.Drawing.Point(96, 108)
        Me.FraIxmelix.Name = "FraIxmelix"
        Me.FraIxmelix.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraIxmelix.Size = New System.Drawing.Size(126, 100)
        Me.FraIxmelix.TabIndex = 74
        Me.FraIxmelix.TabStop = False
        Me.FraIxmelix.Text = "Ixmelix"
        Me.FraIxmelix.Visible = False
        '
        'OptNeither
        '
        Me.OptNeither.BackColor = System.Drawing.SystemColors.Control
        Me.OptNeither.Checked = True
        Me.OptNeither.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptNeither.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptNeither.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptNeither.Location = New System.Drawing.Point(10, 49)
        Me.OptNeither.Name = "OptNeither"
        Me.OptNeither.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptNeither.Size = New System.Drawing.Size(97, 21)
        Me.OptNeither.TabIndex = 78
        Me.OptNeither.TabStop = True
        Me.OptNeither.Text = "Neither"
        Me.OptNeither.UseVisualStyleBackColor = False
        '
        'OptDescSize
        '
        Me.OptDescSize.BackColor = System.Drawing.SystemColors.Control
        Me.OptDescSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDescSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptDescSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDescSize.Location = New System.Drawing.Point(10, 30)
        Me.OptDescSize.Name = "OptDescSize"
        Me.OptDescSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDescSize.Size = New System.Drawing.Size(106, 20)
        Me.OptDescSize.TabIndex = 77
        Me.OptDescSize.TabStop = True
        Me.OptDescSize.Text = "Desc Size"
        Me.OptDescSize.UseVisualStyleBackColor = False
        '
        'OptAscSize
        '
        Me.OptAscSize.BackColor = System.Drawing.SystemColors.Control
        Me.OptAscSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAscSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptAscSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAscSize.Location = New System.Drawing.Point(10, 10)
        Me.OptAscSize.Name = "OptAscSize"
        Me.OptAscSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAscSize.Size = New System.Drawing.Size(106, 21)
        Me.OptAscSize.TabIndex = 76
        Me.OptAscSize.TabStop = True
        Me.OptAscSize.Text = "Asc Size"
        Me.OptAscSize.UseVisualStyleBackColor = False
        '
        'ChkMessages
        '
        Me.ChkMessages.BackColor = System.Drawing.SystemColors.Control
        Me.ChkMessages.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkMessages.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkMessages.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkMessages.Location = New System.Drawing.Point(10, 69)
        Me.ChkMessages.Name = "ChkMessages"
        Me.ChkMessages.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkMessages.Size = New System.Drawing.Size(106, 21)
        Me.ChkMessages.TabIndex = 75
        Me.ChkMessages.Text = "Messages"
        Me.ChkMessages.UseVisualStyleBackColor = False
        '
        'FraStemMM
        '
        Me.FraStemMM.BackColor = System.Drawing.SystemColors.Control
        Me.FraStemMM.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraStemMM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraStemMM.Location = New System.Drawing.Point(413, 138)
        Me.FraStemMM.Name = "FraStemMM"
        Me.FraStemMM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraStemMM.Size = New System.Drawing.Size(183, 79)
        Me.FraStemMM.TabIndex = 52
        Me.FraStemMM.TabStop = False
        Me.FraStemMM.Visible = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.RbExpression)
        Me.Frame1.Controls.Add(Me.RbSentence)
        Me.Frame1.Controls.Add(Me.RbParagraph)
        Me.Frame1.Controls.Add(Me.RbSection)
        Me.Frame1.Controls.Add(Me.NumericUpDown1)
        Me.Frame1.Controls.Add(Me.Option4)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(5, 212)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(403, 177)
        Me.Frame1.TabIndex = 17
        Me.Frame1.TabStop = False
        '
        'RbExpression
        '
        Me.RbExpression.Location = New System.Drawing.Point(10, 111)
        Me.RbExpression.Name = "RbExpression"
        Me.RbExpression.Size = New System.Drawing.Size(276, 19)
        Me.RbExpression.TabIndex = 22
        Me.RbExpression.Text = "As an expression"
        '
        'RbSentence
        '
        Me.RbSentence.Location = New System.Drawing.Point(10, 81)
        Me.RbSentence.Name = "RbSentence"
        Me.RbSentence.Size = New System.Drawing.Size(276, 20)
        Me.RbSentence.TabIndex = 21
        Me.RbSentence.Text = "All words must be in the same sentence"
        '
        'RbParagraph
        '
        Me.RbParagraph.BackColor = System.Drawing.SystemColors.Control
        Me.RbParagraph.Checked = True
        Me.RbParagraph.Cursor = System.Windows.Forms.Cursors.Default
        Me.RbParagraph.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RbParagraph.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RbParagraph.Location = New System.Drawing.Point(10, 52)
        Me.RbParagraph.Name = "RbParagraph"
        Me.RbParagraph.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RbParagraph.Size = New System.Drawing.Size(276, 19)
        Me.RbParagraph.TabIndex = 20
        Me.RbParagraph.TabStop = True
        Me.RbParagraph.Tag = "0"
        Me.RbParagraph.Text = "All words must be in the same paragraph"
        Me.RbParagraph.UseVisualStyleBackColor = False
        '
        'RbSection
        '
        Me.RbSection.BackColor = System.Drawing.SystemColors.Control
        Me.RbSection.Cursor = System.Windows.Forms.Cursors.Default
        Me.RbSection.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RbSection.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RbSection.Location = New System.Drawing.Point(10, 15)
        Me.RbSection.Name = "RbSection"
        Me.RbSection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RbSection.Size = New System.Drawing.Size(374, 29)
        Me.RbSection.TabIndex = 19
        Me.RbSection.TabStop = True
        Me.RbSection.Tag = "0"
        Me.RbSection.Text = "All words must be in the same section or body part"
        Me.RbSection.UseVisualStyleBackColor = False
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(350, 138)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(48, 23)
        Me.NumericUpDown1.TabIndex = 85
        '
        'Option4
        '
        Me.Option4.BackColor = System.Drawing.SystemColors.Control
        Me.Option4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option4.Location = New System.Drawing.Point(10, 140)
        Me.Option4.Name = "Option4"
        Me.Option4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option4.Size = New System.Drawing.Size(336, 20)
        Me.Option4.TabIndex = 18
        Me.Option4.TabStop = True
        Me.Option4.Text = "All words must be within"
        Me.Option4.UseVisualStyleBackColor = False
        '
        'Combo5
        '
        Me.Combo5.BackColor = System.Drawing.SystemColors.Window
        Me.Combo5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Combo5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo5.Location = New System.Drawing.Point(86, 98)
        Me.Combo5.Name = "Combo5"
        Me.Combo5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo5.Size = New System.Drawing.Size(136, 24)
        Me.Combo5.TabIndex = 9
        Me.Combo5.Visible = False
        '
        'Combo4
        '
        Me.Combo4.BackColor = System.Drawing.SystemColors.Window
        Me.Combo4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Combo4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo4.Location = New System.Drawing.Point(86, 59)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo4.Size = New System.Drawing.Size(136, 24)
        Me.Combo4.TabIndex = 10
        Me.Combo4.Visible = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(0, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(136, 21)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Remedy Families"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label7.Visible = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(0, 49)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(136, 21)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Remedy Classes"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label8.Visible = False
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(0, 89)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(136, 21)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "Single Remedy"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label10.Visible = False
        '
        'FraFiltMM
        '
        Me.FraFiltMM.BackColor = System.Drawing.SystemColors.Control
        Me.FraFiltMM.Controls.Add(Me.ChkMMStemming)
        Me.FraFiltMM.Controls.Add(Me.ChkSymMM)
        Me.FraFiltMM.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraFiltMM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraFiltMM.Location = New System.Drawing.Point(407, 212)
        Me.FraFiltMM.Name = "FraFiltMM"
        Me.FraFiltMM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraFiltMM.Size = New System.Drawing.Size(206, 76)
        Me.FraFiltMM.TabIndex = 55
        Me.FraFiltMM.TabStop = False
        '
        'ChkMMStemming
        '
        Me.ChkMMStemming.BackColor = System.Drawing.SystemColors.Control
        Me.ChkMMStemming.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkMMStemming.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkMMStemming.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkMMStemming.Location = New System.Drawing.Point(10, 44)
        Me.ChkMMStemming.Name = "ChkMMStemming"
        Me.ChkMMStemming.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkMMStemming.Size = New System.Drawing.Size(163, 30)
        Me.ChkMMStemming.TabIndex = 59
        Me.ChkMMStemming.Text = "Stemming"
        Me.ChkMMStemming.UseVisualStyleBackColor = False
        '
        'ChkSymMM
        '
        Me.ChkSymMM.BackColor = System.Drawing.SystemColors.Control
        Me.ChkSymMM.Checked = True
        Me.ChkSymMM.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkSymMM.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkSymMM.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkSymMM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkSymMM.Location = New System.Drawing.Point(10, 15)
        Me.ChkSymMM.Name = "ChkSymMM"
        Me.ChkSymMM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkSymMM.Size = New System.Drawing.Size(172, 29)
        Me.ChkSymMM.TabIndex = 56
        Me.ChkSymMM.Text = "Apply synonyms"
        Me.ChkSymMM.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RbDisplayRemedy)
        Me.GroupBox1.Controls.Add(Me.RbDisplayBook)
        Me.GroupBox1.Location = New System.Drawing.Point(407, 278)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(206, 79)
        Me.GroupBox1.TabIndex = 75
        Me.GroupBox1.TabStop = False
        '
        'RbDisplayRemedy
        '
        Me.RbDisplayRemedy.Location = New System.Drawing.Point(5, 44)
        Me.RbDisplayRemedy.Name = "RbDisplayRemedy"
        Me.RbDisplayRemedy.Size = New System.Drawing.Size(187, 30)
        Me.RbDisplayRemedy.TabIndex = 76
        Me.RbDisplayRemedy.Text = "Display results by Remedy"
        '
        'RbDisplayBook
        '
        Me.RbDisplayBook.Checked = True
        Me.RbDisplayBook.Location = New System.Drawing.Point(5, 15)
        Me.RbDisplayBook.Name = "RbDisplayBook"
        Me.RbDisplayBook.Size = New System.Drawing.Size(187, 29)
        Me.RbDisplayBook.TabIndex = 75
        Me.RbDisplayBook.TabStop = True
        Me.RbDisplayBook.Text = "Display results by Book"
        '
        'FraRemedy
        '
        Me.FraRemedy.BackColor = System.Drawing.SystemColors.Control
        Me.FraRemedy.Controls.Add(Me.TvRemSel)
        Me.FraRemedy.Controls.Add(Me.TvRemedy)
        Me.FraRemedy.Controls.Add(Me.TxtRemedy)
        Me.FraRemedy.Controls.Add(Me.LblSel2)
        Me.FraRemedy.Controls.Add(Me.LblType)
        Me.FraRemedy.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraRemedy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraRemedy.Location = New System.Drawing.Point(281, 10)
        Me.FraRemedy.Name = "FraRemedy"
        Me.FraRemedy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraRemedy.Size = New System.Drawing.Size(331, 212)
        Me.FraRemedy.TabIndex = 60
        Me.FraRemedy.TabStop = False
        Me.FraRemedy.Text = "Remedy"
        '
        'TvRemSel
        '
        Me.TvRemSel.AllowDrop = True
        Me.TvRemSel.Location = New System.Drawing.Point(182, 63)
        Me.TvRemSel.Name = "TvRemSel"
        Me.TvRemSel.ShowLines = False
        Me.TvRemSel.ShowPlusMinus = False
        Me.TvRemSel.ShowRootLines = False
        Me.TvRemSel.Size = New System.Drawing.Size(144, 143)
        Me.TvRemSel.TabIndex = 77
        '
        'TvRemedy
        '
        Me.TvRemedy.HideSelection = False
        Me.TvRemedy.Location = New System.Drawing.Point(10, 63)
        Me.TvRemedy.Name = "TvRemedy"
        Me.TvRemedy.ShowLines = False
        Me.TvRemedy.ShowPlusMinus = False
        Me.TvRemedy.ShowRootLines = False
        Me.TvRemedy.Size = New System.Drawing.Size(168, 143)
        Me.TvRemedy.TabIndex = 76
        '
        'TxtRemedy
        '
        Me.TxtRemedy.AcceptsReturn = True
        Me.TxtRemedy.BackColor = System.Drawing.SystemColors.Window
        Me.TxtRemedy.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtRemedy.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtRemedy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtRemedy.Location = New System.Drawing.Point(10, 38)
        Me.TxtRemedy.MaxLength = 0
        Me.TxtRemedy.Name = "TxtRemedy"
        Me.TxtRemedy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtRemedy.Size = New System.Drawing.Size(168, 23)
        Me.TxtRemedy.TabIndex = 61
        '
        'LblSel2
        '
        Me.LblSel2.BackColor = System.Drawing.SystemColors.Control
        Me.LblSel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblSel2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSel2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblSel2.Location = New System.Drawing.Point(197, 42)
        Me.LblSel2.Name = "LblSel2"
        Me.LblSel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblSel2.Size = New System.Drawing.Size(126, 21)
        Me.LblSel2.TabIndex = 65
        Me.LblSel2.Text = "Selected remedies"
        '
        'LblType
        '
        Me.LblType.AutoSize = True
        Me.LblType.BackColor = System.Drawing.SystemColors.Control
        Me.LblType.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblType.Location = New System.Drawing.Point(11, 20)
        Me.LblType.Name = "LblType"
        Me.LblType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblType.Size = New System.Drawing.Size(164, 21)
        Me.LblType.TabIndex = 64
        Me.LblType.Text = "Type remedy here"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ChkAutoCombine)
        Me.GroupBox4.Location = New System.Drawing.Point(407, 347)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(206, 42)
        Me.GroupBox4.TabIndex = 91
        Me.GroupBox4.TabStop = False
        '
        'ChkAutoCombine
        '
        Me.ChkAutoCombine.Location = New System.Drawing.Point(10, 15)
        Me.ChkAutoCombine.Name = "ChkAutoCombine"
        Me.ChkAutoCombine.Size = New System.Drawing.Size(194, 19)
        Me.ChkAutoCombine.TabIndex = 0
        Me.ChkAutoCombine.Text = "Autosave search to cb"
        '
        'FraDisplay
        '
        Me.FraDisplay.BackColor = System.Drawing.SystemColors.Control
        Me.FraDisplay.Controls.Add(Me.Option21)
        Me.FraDisplay.Controls.Add(Me.Option22)
        Me.FraDisplay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraDisplay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraDisplay.Location = New System.Drawing.Point(0, 374)
        Me.FraDisplay.Name = "FraDisplay"
        Me.FraDisplay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraDisplay.Size = New System.Drawing.Size(608, 44)
        Me.FraDisplay.TabIndex = 81
        Me.FraDisplay.TabStop = False
        Me.FraDisplay.Visible = False
        '
        'Option21
        '
        Me.Option21.BackColor = System.Drawing.SystemColors.Control
        Me.Option21.Checked = True
        Me.Option21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option21.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option21.Location = New System.Drawing.Point(298, 15)
        Me.Option21.Name = "Option21"
        Me.Option21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option21.Size = New System.Drawing.Size(297, 21)
        Me.Option21.TabIndex = 83
        Me.Option21.TabStop = True
        Me.Option21.Tag = "1"
        Me.Option21.Text = "Display book and chapter titles after a search"
        Me.Option21.UseVisualStyleBackColor = False
        '
        'Option22
        '
        Me.Option22.BackColor = System.Drawing.SystemColors.Control
        Me.Option22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option22.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option22.Location = New System.Drawing.Point(5, 15)
        Me.Option22.Name = "Option22"
        Me.Option22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option22.Size = New System.Drawing.Size(297, 21)
        Me.Option22.TabIndex = 82
        Me.Option22.Tag = "2"
        Me.Option22.Text = "Just display book titles after a search"
        Me.Option22.UseVisualStyleBackColor = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.PicRx)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(636, 421)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Remedies"
        '
        'PicRx
        '
        Me.PicRx.BackColor = System.Drawing.SystemColors.Control
        Me.PicRx.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicRx.Controls.Add(Me.TvRxSelect)
        Me.PicRx.Controls.Add(Me.TreRx)
        Me.PicRx.Controls.Add(Me.FraRxUse)
        Me.PicRx.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicRx.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicRx.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicRx.Location = New System.Drawing.Point(1, 11)
        Me.PicRx.Name = "PicRx"
        Me.PicRx.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicRx.Size = New System.Drawing.Size(631, 395)
        Me.PicRx.TabIndex = 15
        Me.PicRx.TabStop = True
        '
        'TvRxSelect
        '
        Me.TvRxSelect.AllowDrop = True
        Me.TvRxSelect.Location = New System.Drawing.Point(346, 10)
        Me.TvRxSelect.Name = "TvRxSelect"
        Me.TvRxSelect.Size = New System.Drawing.Size(144, 295)
        Me.TvRxSelect.TabIndex = 38
        '
        'TreRx
        '
        Me.TreRx.Location = New System.Drawing.Point(154, 10)
        Me.TreRx.Name = "TreRx"
        Me.TreRx.Size = New System.Drawing.Size(182, 295)
        Me.TreRx.TabIndex = 37
        '
        'FraRxUse
        '
        Me.FraRxUse.BackColor = System.Drawing.SystemColors.Control
        Me.FraRxUse.Controls.Add(Me.ChkRxState)
        Me.FraRxUse.Controls.Add(Me.ChkRxMiasm)
        Me.FraRxUse.Controls.Add(Me.ChkRxKingdoms)
        Me.FraRxUse.Controls.Add(Me.ChkRxFamilies)
        Me.FraRxUse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraRxUse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraRxUse.Location = New System.Drawing.Point(5, 0)
        Me.FraRxUse.Name = "FraRxUse"
        Me.FraRxUse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraRxUse.Size = New System.Drawing.Size(145, 138)
        Me.FraRxUse.TabIndex = 36
        Me.FraRxUse.TabStop = False
        '
        'ChkRxState
        '
        Me.ChkRxState.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRxState.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRxState.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRxState.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRxState.Location = New System.Drawing.Point(5, 107)
        Me.ChkRxState.Name = "ChkRxState"
        Me.ChkRxState.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRxState.Size = New System.Drawing.Size(129, 22)
        Me.ChkRxState.TabIndex = 57
        Me.ChkRxState.Text = "State"
        Me.ChkRxState.UseVisualStyleBackColor = False
        '
        'ChkRxMiasm
        '
        Me.ChkRxMiasm.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRxMiasm.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRxMiasm.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRxMiasm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRxMiasm.Location = New System.Drawing.Point(5, 78)
        Me.ChkRxMiasm.Name = "ChkRxMiasm"
        Me.ChkRxMiasm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRxMiasm.Size = New System.Drawing.Size(129, 22)
        Me.ChkRxMiasm.TabIndex = 39
        Me.ChkRxMiasm.Text = "Miasm"
        Me.ChkRxMiasm.UseVisualStyleBackColor = False
        '
        'ChkRxKingdoms
        '
        Me.ChkRxKingdoms.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRxKingdoms.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRxKingdoms.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRxKingdoms.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRxKingdoms.Location = New System.Drawing.Point(5, 18)
        Me.ChkRxKingdoms.Name = "ChkRxKingdoms"
        Me.ChkRxKingdoms.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRxKingdoms.Size = New System.Drawing.Size(129, 23)
        Me.ChkRxKingdoms.TabIndex = 38
        Me.ChkRxKingdoms.Text = "Kingdoms"
        Me.ChkRxKingdoms.UseVisualStyleBackColor = False
        '
        'ChkRxFamilies
        '
        Me.ChkRxFamilies.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRxFamilies.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRxFamilies.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRxFamilies.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRxFamilies.Location = New System.Drawing.Point(5, 48)
        Me.ChkRxFamilies.Name = "ChkRxFamilies"
        Me.ChkRxFamilies.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRxFamilies.Size = New System.Drawing.Size(129, 22)
        Me.ChkRxFamilies.TabIndex = 37
        Me.ChkRxFamilies.Text = "Families"
        Me.ChkRxFamilies.UseVisualStyleBackColor = False
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.PicDict)
        Me.TabPage4.Location = New System.Drawing.Point(4, 25)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(636, 421)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Dictionary"
        '
        'PicDict
        '
        Me.PicDict.BackColor = System.Drawing.SystemColors.Control
        Me.PicDict.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicDict.Controls.Add(Me.ChkDictSynonyms)
        Me.PicDict.Controls.Add(Me.Option13)
        Me.PicDict.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicDict.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicDict.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicDict.Location = New System.Drawing.Point(1, 11)
        Me.PicDict.Name = "PicDict"
        Me.PicDict.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicDict.Size = New System.Drawing.Size(631, 395)
        Me.PicDict.TabIndex = 16
        Me.PicDict.TabStop = True
        '
        'ChkDictSynonyms
        '
        Me.ChkDictSynonyms.BackColor = System.Drawing.SystemColors.Control
        Me.ChkDictSynonyms.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkDictSynonyms.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkDictSynonyms.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkDictSynonyms.Location = New System.Drawing.Point(19, 59)
        Me.ChkDictSynonyms.Name = "ChkDictSynonyms"
        Me.ChkDictSynonyms.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkDictSynonyms.Size = New System.Drawing.Size(174, 21)
        Me.ChkDictSynonyms.TabIndex = 84
        Me.ChkDictSynonyms.Text = "Apply Synonyms"
        Me.ChkDictSynonyms.UseVisualStyleBackColor = False
        '
        'Option13
        '
        Me.Option13.BackColor = System.Drawing.SystemColors.Control
        Me.Option13.Checked = True
        Me.Option13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option13.Location = New System.Drawing.Point(19, 20)
        Me.Option13.Name = "Option13"
        Me.Option13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option13.Size = New System.Drawing.Size(183, 21)
        Me.Option13.TabIndex = 16
        Me.Option13.TabStop = True
        Me.Option13.Tag = "3"
        Me.Option13.Text = "Dictionary"
        Me.Option13.UseVisualStyleBackColor = False
        '
        'SscmdIndex
        '
        Me.SscmdIndex.Font = New System.Drawing.Font("Arial", 15.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SscmdIndex.ForeColor = System.Drawing.Color.RoyalBlue
        Me.SscmdIndex.Location = New System.Drawing.Point(530, 10)
        Me.SscmdIndex.Name = "SscmdIndex"
        Me.SscmdIndex.Size = New System.Drawing.Size(40, 31)
        Me.SscmdIndex.TabIndex = 79
        Me.SscmdIndex.Text = "?"
        '
        'LblDrag
        '
        Me.LblDrag.BackColor = System.Drawing.SystemColors.Window
        Me.LblDrag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblDrag.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblDrag.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDrag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblDrag.Location = New System.Drawing.Point(464, 48)
        Me.LblDrag.Name = "LblDrag"
        Me.LblDrag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblDrag.Size = New System.Drawing.Size(155, 21)
        Me.LblDrag.TabIndex = 30
        Me.LblDrag.Text = "Drag"
        Me.LblDrag.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(0, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(96, 21)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "but exclude"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(0, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(120, 31)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Search for"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PnlProgress
        '
        Me.PnlProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlProgress.Controls.Add(Me.LblCompleted)
        Me.PnlProgress.Controls.Add(Me.ProgressBar1)
        Me.PnlProgress.Location = New System.Drawing.Point(173, 256)
        Me.PnlProgress.Name = "PnlProgress"
        Me.PnlProgress.Size = New System.Drawing.Size(324, 39)
        Me.PnlProgress.TabIndex = 84
        Me.PnlProgress.Visible = False
        '
        'LblCompleted
        '
        Me.LblCompleted.Location = New System.Drawing.Point(0, 0)
        Me.LblCompleted.Name = "LblCompleted"
        Me.LblCompleted.Size = New System.Drawing.Size(322, 15)
        Me.LblCompleted.TabIndex = 84
        Me.LblCompleted.Text = "Label3"
        Me.LblCompleted.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 20)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(322, 19)
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.TabIndex = 83
        '
        'Timer1
        '
        Me.Timer1.Interval = 3000
        '
        'ChkSearchWords
        '
        Me.ChkSearchWords.Location = New System.Drawing.Point(530, 39)
        Me.ChkSearchWords.Name = "ChkSearchWords"
        Me.ChkSearchWords.Size = New System.Drawing.Size(150, 45)
        Me.ChkSearchWords.TabIndex = 198
        Me.ChkSearchWords.TabStop = False
        Me.ChkSearchWords.Text = "Show suggested search words"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LstWords)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Location = New System.Drawing.Point(637, 91)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(115, 118)
        Me.Panel1.TabIndex = 199
        Me.Panel1.Visible = False
        '
        'LstWords
        '
        Me.LstWords.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LstWords.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstWords.IntegralHeight = False
        Me.LstWords.ItemHeight = 18
        Me.LstWords.Location = New System.Drawing.Point(0, 0)
        Me.LstWords.Name = "LstWords"
        Me.LstWords.Size = New System.Drawing.Size(115, 90)
        Me.LstWords.TabIndex = 86
        '
        'Button1
        '
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Button1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Button1.Location = New System.Drawing.Point(0, 90)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(115, 28)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Close"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'FrmSearch
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Command10
        Me.ClientSize = New System.Drawing.Size(778, 598)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ChkSearchWords)
        Me.Controls.Add(Me.LstIndex)
        Me.Controls.Add(Me.PnlProgress)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.Command13)
        Me.Controls.Add(Me.Command12)
        Me.Controls.Add(Me.Command11)
        Me.Controls.Add(Me.Command10)
        Me.Controls.Add(Me.TabStrip)
        Me.Controls.Add(Me.SscmdIndex)
        Me.Controls.Add(Me.LblDrag)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSearch"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Search"
        Me.LstIndex.ResumeLayout(False)
        Me.TabStrip.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.PicRep.ResumeLayout(False)
        Me.FraSelect.ResumeLayout(False)
        Me.FraStemm.ResumeLayout(False)
        Me.FraTheme.ResumeLayout(False)
        Me.FraUse.ResumeLayout(False)
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.FraFilter.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.PicMM.ResumeLayout(False)
        Me.FraKingdom.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.FraMMUse.ResumeLayout(False)
        Me.FraMMUse.PerformLayout()
        Me.FraIxmelix.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraFiltMM.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.FraRemedy.ResumeLayout(False)
        Me.FraRemedy.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.FraDisplay.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.PicRx.ResumeLayout(False)
        Me.FraRxUse.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.PicDict.ResumeLayout(False)
        Me.PnlProgress.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
