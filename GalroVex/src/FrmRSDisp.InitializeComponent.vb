Imports System.IO
Imports System.Drawing
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Text
Imports System.IO.Compression

Partial Friend Class FrmRSDisp
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRSDisp))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TxtDrag = New System.Windows.Forms.TextBox()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MnuFile = New System.Windows.Forms.MenuItem()
        Me.MnuFPrint = New System.Windows.Forms.MenuItem()
        Me.MnuFChart = New System.Windows.Forms.MenuItem()
        Me.MnuFRep = New System.Windows.Forms.MenuItem()
        Me.MnuFCopy = New System.Windows.Forms.MenuItem()
        Me.MnuFCopyAll = New System.Windows.Forms.MenuItem()
        Me.MnuFCopyRubrics = New System.Windows.Forms.MenuItem()
        Me.Sepbar = New System.Windows.Forms.MenuItem()
        Me.MnuFileExit = New System.Windows.Forms.MenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Combo2 = New System.Windows.Forms.ComboBox()
        Me.PicSymp = New System.Windows.Forms.Panel()
        Me.PicRemPopup = New System.Windows.Forms.Panel()
        Me.PnlRPUTitle = New System.Windows.Forms.Panel()
        Me.VscRemPopup = New System.Windows.Forms.VScrollBar()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.PicAna = New System.Windows.Forms.Panel()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.PicData = New System.Windows.Forms.Panel()
        Me.Splitter3 = New System.Windows.Forms.Splitter()
        Me.PicRem = New System.Windows.Forms.Panel()
        Me.HScrollBar2 = New System.Windows.Forms.HScrollBar()
        Me.PnlPref = New System.Windows.Forms.Panel()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SsBCK8 = New System.Windows.Forms.Button()
        Me.SSBck5 = New System.Windows.Forms.Button()
        Me.SSBck4 = New System.Windows.Forms.Button()
        Me.SsBCK3 = New System.Windows.Forms.Button()
        Me.SsBCK2 = New System.Windows.Forms.Button()
        Me.SsBCK1 = New System.Windows.Forms.Button()
        Me.SsBCK7 = New System.Windows.Forms.Button()
        Me.SsBCK6 = New System.Windows.Forms.Button()
        Me.SSFont2 = New System.Windows.Forms.Button()
        Me.SsBCK0 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.SSFont1 = New System.Windows.Forms.Button()
        Me.SSFont0 = New System.Windows.Forms.Button()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.MnuPUShow = New System.Windows.Forms.MenuItem()
        Me.MnuFindMM = New System.Windows.Forms.MenuItem()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.CmRemedy = New System.Windows.Forms.ContextMenu()
        Me.CmMnuRemedyInfo = New System.Windows.Forms.MenuItem()
        Me.CmMnuMatMed = New System.Windows.Forms.MenuItem()
        Me.CmMnuFamily = New System.Windows.Forms.MenuItem()
        Me.TmrPopup = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolBar1 = New System.Windows.Forms.ToolStrip()
        Me.TsbCopy = New System.Windows.Forms.ToolStripButton()
        Me.TsbPrint = New System.Windows.Forms.ToolStripButton()
        Me.TsbChart = New System.Windows.Forms.ToolStripButton()
        Me.TsbRep = New System.Windows.Forms.ToolStripButton()
        Me.TsbRxInfo = New System.Windows.Forms.ToolStripButton()
        Me.TsbMMRx = New System.Windows.Forms.ToolStripButton()
        Me.TsbFamMembers = New System.Windows.Forms.ToolStripButton()
        Me.TSLabel = New System.Windows.Forms.ToolStripLabel()
        Me.TsbRxInst = New System.Windows.Forms.ToolStripButton()
        Me.Panel1.SuspendLayout()
        Me.PicSymp.SuspendLayout()
        Me.PicRemPopup.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PnlPref.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolBar1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TxtDrag
        '
        Me.TxtDrag.AcceptsReturn = True
        Me.TxtDrag.BackColor = System.Drawing.SystemColors.Window
        Me.TxtDrag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtDrag.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtDrag.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDrag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtDrag.Location = New System.Drawing.Point(0, 0)
        Me.TxtDrag.MaxLength = 0
        Me.TxtDrag.Name = "TxtDrag"
        Me.TxtDrag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtDrag.Size = New System.Drawing.Size(81, 23)
        Me.TxtDrag.TabIndex = 3
        Me.TxtDrag.Text = "txtDrag"
        Me.TxtDrag.Visible = False
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuFile})
        '
        'MnuFile
        '
        Me.MnuFile.Index = 0
        Me.MnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuFPrint, Me.MnuFChart, Me.MnuFRep, Me.MnuFCopy, Me.Sepbar, Me.MnuFileExit})
        Me.MnuFile.Text = "&File"
        '
        'MnuFPrint
        '
        Me.MnuFPrint.Index = 0
        Me.MnuFPrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.MnuFPrint.Text = "&Print"
        '
        'MnuFChart
        '
        Me.MnuFChart.Index = 1
        Me.MnuFChart.Shortcut = System.Windows.Forms.Shortcut.CtrlH
        Me.MnuFChart.Text = "Chart these rubrics"
        '
        'MnuFRep
        '
        Me.MnuFRep.Index = 2
        Me.MnuFRep.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.MnuFRep.Text = "Repertorise"
        '
        'MnuFCopy
        '
        Me.MnuFCopy.Index = 3
        Me.MnuFCopy.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuFCopyAll, Me.MnuFCopyRubrics})
        Me.MnuFCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.MnuFCopy.Text = "Copy"
        '
        'MnuFCopyAll
        '
        Me.MnuFCopyAll.Index = 0
        Me.MnuFCopyAll.Text = "Entire data"
        '
        'MnuFCopyRubrics
        '
        Me.MnuFCopyRubrics.Index = 1
        Me.MnuFCopyRubrics.Text = "Rubrics"
        '
        'Sepbar
        '
        Me.Sepbar.Index = 4
        Me.Sepbar.Text = "-"
        Me.Sepbar.Visible = False
        '
        'MnuFileExit
        '
        Me.MnuFileExit.Index = 5
        Me.MnuFileExit.Shortcut = System.Windows.Forms.Shortcut.CtrlL
        Me.MnuFileExit.Text = "Close"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Combo2)
        Me.Panel1.Controls.Add(Me.PicSymp)
        Me.Panel1.Controls.Add(Me.Splitter2)
        Me.Panel1.Controls.Add(Me.PicAna)
        Me.Panel1.Controls.Add(Me.HScrollBar1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 59)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(240, 277)
        Me.Panel1.TabIndex = 0
        '
        'Combo2
        '
        Me.Combo2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo2.Location = New System.Drawing.Point(29, 10)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.Size = New System.Drawing.Size(145, 24)
        Me.Combo2.TabIndex = 4
        Me.Combo2.TabStop = False
        '
        'PicSymp
        '
        Me.PicSymp.BackColor = System.Drawing.Color.White
        Me.PicSymp.Controls.Add(Me.PicRemPopup)
        Me.PicSymp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicSymp.Location = New System.Drawing.Point(0, 166)
        Me.PicSymp.Name = "PicSymp"
        Me.PicSymp.Size = New System.Drawing.Size(240, 90)
        Me.PicSymp.TabIndex = 3
        '
        'PicRemPopup
        '
        Me.PicRemPopup.BackColor = System.Drawing.Color.White
        Me.PicRemPopup.Controls.Add(Me.PnlRPUTitle)
        Me.PicRemPopup.Controls.Add(Me.VscRemPopup)
        Me.PicRemPopup.Location = New System.Drawing.Point(10, 177)
        Me.PicRemPopup.Name = "PicRemPopup"
        Me.PicRemPopup.Size = New System.Drawing.Size(240, 123)
        Me.PicRemPopup.TabIndex = 26
        Me.PicRemPopup.Visible = False
        '
        'PnlRPUTitle
        '
        Me.PnlRPUTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlRPUTitle.Location = New System.Drawing.Point(0, 0)
        Me.PnlRPUTitle.Name = "PnlRPUTitle"
        Me.PnlRPUTitle.Size = New System.Drawing.Size(240, 18)
        Me.PnlRPUTitle.TabIndex = 1
        '
        'VscRemPopup
        '
        Me.VscRemPopup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VscRemPopup.Location = New System.Drawing.Point(221, 15)
        Me.VscRemPopup.Name = "VscRemPopup"
        Me.VscRemPopup.Size = New System.Drawing.Size(19, 108)
        Me.VscRemPopup.TabIndex = 0
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 162)
        Me.Splitter2.MinSize = 124
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(240, 4)
        Me.Splitter2.TabIndex = 2
        Me.Splitter2.TabStop = False
        '
        'PicAna
        '
        Me.PicAna.BackColor = System.Drawing.Color.White
        Me.PicAna.Dock = System.Windows.Forms.DockStyle.Top
        Me.PicAna.Location = New System.Drawing.Point(0, 0)
        Me.PicAna.Name = "PicAna"
        Me.PicAna.Size = New System.Drawing.Size(240, 162)
        Me.PicAna.TabIndex = 1
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HScrollBar1.Location = New System.Drawing.Point(0, 256)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(240, 21)
        Me.HScrollBar1.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(240, 59)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 277)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.VScrollBar1)
        Me.Panel2.Controls.Add(Me.PicData)
        Me.Panel2.Controls.Add(Me.Splitter3)
        Me.Panel2.Controls.Add(Me.PicRem)
        Me.Panel2.Controls.Add(Me.HScrollBar2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(244, 59)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(870, 277)
        Me.Panel2.TabIndex = 2
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar1.Location = New System.Drawing.Point(850, 166)
        Me.VScrollBar1.Maximum = 1000000
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(20, 91)
        Me.VScrollBar1.TabIndex = 4
        '
        'PicData
        '
        Me.PicData.BackColor = System.Drawing.Color.White
        Me.PicData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicData.Location = New System.Drawing.Point(0, 166)
        Me.PicData.Name = "PicData"
        Me.PicData.Size = New System.Drawing.Size(870, 91)
        Me.PicData.TabIndex = 3
        '
        'Splitter3
        '
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Location = New System.Drawing.Point(0, 162)
        Me.Splitter3.MinSize = 124
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(870, 4)
        Me.Splitter3.TabIndex = 2
        Me.Splitter3.TabStop = False
        '
        'PicRem
        '
        Me.PicRem.BackColor = System.Drawing.Color.White
        Me.PicRem.Dock = System.Windows.Forms.DockStyle.Top
        Me.PicRem.Location = New System.Drawing.Point(0, 0)
        Me.PicRem.Name = "PicRem"
        Me.PicRem.Size = New System.Drawing.Size(870, 162)
        Me.PicRem.TabIndex = 1
        '
        'HScrollBar2
        '
        Me.HScrollBar2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HScrollBar2.Location = New System.Drawing.Point(0, 257)
        Me.HScrollBar2.Name = "HScrollBar2"
        Me.HScrollBar2.Size = New System.Drawing.Size(870, 20)
        Me.HScrollBar2.TabIndex = 0
        '
        'PnlPref
        '
        Me.PnlPref.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlPref.Controls.Add(Me.CheckBox3)
        Me.PnlPref.Controls.Add(Me.CheckBox2)
        Me.PnlPref.Controls.Add(Me.Button1)
        Me.PnlPref.Controls.Add(Me.SsBCK8)
        Me.PnlPref.Controls.Add(Me.SSBck5)
        Me.PnlPref.Controls.Add(Me.SSBck4)
        Me.PnlPref.Controls.Add(Me.SsBCK3)
        Me.PnlPref.Controls.Add(Me.SsBCK2)
        Me.PnlPref.Controls.Add(Me.SsBCK1)
        Me.PnlPref.Controls.Add(Me.SsBCK7)
        Me.PnlPref.Controls.Add(Me.SsBCK6)
        Me.PnlPref.Controls.Add(Me.SSFont2)
        Me.PnlPref.Controls.Add(Me.SsBCK0)
        Me.PnlPref.Controls.Add(Me.CheckBox1)
        Me.PnlPref.Controls.Add(Me.SSFont1)
        Me.PnlPref.Controls.Add(Me.SSFont0)
        Me.PnlPref.Location = New System.Drawing.Point(374, 148)
        Me.PnlPref.Name = "PnlPref"
        Me.PnlPref.Size = New System.Drawing.Size(413, 266)
        Me.PnlPref.TabIndex = 34
        Me.PnlPref.Visible = False
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(10, 167)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(16, 18)
        Me.CheckBox3.TabIndex = 200
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(10, 138)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(16, 17)
        Me.CheckBox2.TabIndex = 199
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.Location = New System.Drawing.Point(278, 217)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(129, 29)
        Me.Button1.TabIndex = 198
        Me.Button1.Tag = "12"
        Me.Button1.Text = "Appearance"
        '
        'SsBCK8
        '
        Me.SsBCK8.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK8.Location = New System.Drawing.Point(278, 187)
        Me.SsBCK8.Name = "SsBCK8"
        Me.SsBCK8.Size = New System.Drawing.Size(129, 30)
        Me.SsBCK8.TabIndex = 197
        Me.SsBCK8.Tag = "12"
        Me.SsBCK8.Text = "Background"
        '
        'SSBck5
        '
        Me.SSBck5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SSBck5.Location = New System.Drawing.Point(278, 98)
        Me.SSBck5.Name = "SSBck5"
        Me.SSBck5.Size = New System.Drawing.Size(129, 30)
        Me.SSBck5.TabIndex = 194
        Me.SSBck5.Tag = "9"
        Me.SSBck5.Text = "Background"
        '
        'SSBck4
        '
        Me.SSBck4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SSBck4.Location = New System.Drawing.Point(278, 69)
        Me.SSBck4.Name = "SSBck4"
        Me.SSBck4.Size = New System.Drawing.Size(129, 29)
        Me.SSBck4.TabIndex = 193
        Me.SSBck4.Tag = "8"
        Me.SSBck4.Text = "Background"
        '
        'SsBCK3
        '
        Me.SsBCK3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK3.Location = New System.Drawing.Point(278, 39)
        Me.SsBCK3.Name = "SsBCK3"
        Me.SsBCK3.Size = New System.Drawing.Size(129, 30)
        Me.SsBCK3.TabIndex = 192
        Me.SsBCK3.Tag = "7"
        Me.SsBCK3.Text = "Background"
        '
        'SsBCK2
        '
        Me.SsBCK2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK2.Location = New System.Drawing.Point(278, 10)
        Me.SsBCK2.Name = "SsBCK2"
        Me.SsBCK2.Size = New System.Drawing.Size(129, 29)
        Me.SsBCK2.TabIndex = 191
        Me.SsBCK2.Tag = "6"
        Me.SsBCK2.Text = "Background"
        '
        'SsBCK1
        '
        Me.SsBCK1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK1.Location = New System.Drawing.Point(144, 69)
        Me.SsBCK1.Name = "SsBCK1"
        Me.SsBCK1.Size = New System.Drawing.Size(128, 29)
        Me.SsBCK1.TabIndex = 190
        Me.SsBCK1.Tag = "20"
        Me.SsBCK1.Text = "Background"
        '
        'SsBCK7
        '
        Me.SsBCK7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK7.Location = New System.Drawing.Point(278, 158)
        Me.SsBCK7.Name = "SsBCK7"
        Me.SsBCK7.Size = New System.Drawing.Size(129, 29)
        Me.SsBCK7.TabIndex = 196
        Me.SsBCK7.Tag = "11"
        Me.SsBCK7.Text = "Background"
        '
        'SsBCK6
        '
        Me.SsBCK6.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK6.Location = New System.Drawing.Point(278, 128)
        Me.SsBCK6.Name = "SsBCK6"
        Me.SsBCK6.Size = New System.Drawing.Size(129, 30)
        Me.SsBCK6.TabIndex = 195
        Me.SsBCK6.Tag = "10"
        Me.SsBCK6.Text = "Background"
        '
        'SSFont2
        '
        Me.SSFont2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SSFont2.Location = New System.Drawing.Point(144, 10)
        Me.SSFont2.Name = "SSFont2"
        Me.SSFont2.Size = New System.Drawing.Size(128, 29)
        Me.SSFont2.TabIndex = 188
        Me.SSFont2.Tag = "14"
        Me.SSFont2.Text = "Remedy"
        '
        'SsBCK0
        '
        Me.SsBCK0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK0.Location = New System.Drawing.Point(144, 39)
        Me.SsBCK0.Name = "SsBCK0"
        Me.SsBCK0.Size = New System.Drawing.Size(128, 30)
        Me.SsBCK0.TabIndex = 189
        Me.SsBCK0.Tag = "5"
        Me.SsBCK0.Text = "Background"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(10, 108)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(16, 18)
        Me.CheckBox1.TabIndex = 187
        '
        'SSFont1
        '
        Me.SSFont1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SSFont1.Location = New System.Drawing.Point(10, 39)
        Me.SSFont1.Name = "SSFont1"
        Me.SSFont1.Size = New System.Drawing.Size(128, 30)
        Me.SSFont1.TabIndex = 176
        Me.SSFont1.Tag = "13"
        Me.SSFont1.Text = "Secondary"
        '
        'SSFont0
        '
        Me.SSFont0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SSFont0.Location = New System.Drawing.Point(10, 10)
        Me.SSFont0.Name = "SSFont0"
        Me.SSFont0.Size = New System.Drawing.Size(128, 29)
        Me.SSFont0.TabIndex = 150
        Me.SSFont0.Tag = "12"
        Me.SSFont0.Text = "Primary"
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuPUShow, Me.MnuFindMM})
        '
        'MnuPUShow
        '
        Me.MnuPUShow.Index = 0
        Me.MnuPUShow.Text = "Show"
        '
        'MnuFindMM
        '
        Me.MnuFindMM.Index = 1
        Me.MnuFindMM.Text = "Find in Materia Medica"
        '
        'CmRemedy
        '
        Me.CmRemedy.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CmMnuRemedyInfo, Me.CmMnuMatMed, Me.CmMnuFamily})
        '
        'CmMnuRemedyInfo
        '
        Me.CmMnuRemedyInfo.Index = 0
        Me.CmMnuRemedyInfo.Text = "Remedy information"
        '
        'CmMnuMatMed
        '
        Me.CmMnuMatMed.Index = 1
        Me.CmMnuMatMed.Text = "Materia medica"
        '
        'CmMnuFamily
        '
        Me.CmMnuFamily.Index = 2
        Me.CmMnuFamily.Text = "Family members"
        '
        'TmrPopup
        '
        Me.TmrPopup.Interval = 1200
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripSplitButton1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 336)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1114, 26)
        Me.StatusStrip1.TabIndex = 35
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(989, 20)
        Me.ToolStripStatusLabel1.Spring = True
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSplitButton1.DropDownButtonWidth = 0
        Me.ToolStripSplitButton1.Image = CType(resources.GetObject("ToolStripSplitButton1.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ToolStripSplitButton1.Size = New System.Drawing.Size(110, 24)
        Me.ToolStripSplitButton1.Text = "Preferences"
        Me.ToolStripSplitButton1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripSplitButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'ToolBar1
        '
        Me.ToolBar1.Font = New System.Drawing.Font("Verdana", 9.75!)
        Me.ToolBar1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsbCopy, Me.TsbPrint, Me.TsbChart, Me.TsbRep, Me.TsbRxInst, Me.TsbRxInfo, Me.TsbMMRx, Me.TsbFamMembers, Me.TSLabel})
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.Size = New System.Drawing.Size(1114, 59)
        Me.ToolBar1.TabIndex = 39
        '
        'TsbCopy
        '
        Me.TsbCopy.Image = CType(resources.GetObject("TsbCopy.Image"), System.Drawing.Image)
        Me.TsbCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbCopy.Name = "TsbCopy"
        Me.TsbCopy.Size = New System.Drawing.Size(120, 56)
        Me.TsbCopy.Text = "Copy results"
        Me.TsbCopy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbPrint
        '
        Me.TsbPrint.Image = CType(resources.GetObject("TsbPrint.Image"), System.Drawing.Image)
        Me.TsbPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbPrint.Name = "TsbPrint"
        Me.TsbPrint.Size = New System.Drawing.Size(117, 56)
        Me.TsbPrint.Text = "Print results"
        Me.TsbPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbChart
        '
        Me.TsbChart.Image = CType(resources.GetObject("TsbChart.Image"), System.Drawing.Image)
        Me.TsbChart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbChart.Name = "TsbChart"
        Me.TsbChart.Size = New System.Drawing.Size(125, 56)
        Me.TsbChart.Text = "Chart rubrics"
        Me.TsbChart.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbRep
        '
        Me.TsbRep.Image = CType(resources.GetObject("TsbRep.Image"), System.Drawing.Image)
        Me.TsbRep.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbRep.Name = "TsbRep"
        Me.TsbRep.Size = New System.Drawing.Size(111, 56)
        Me.TsbRep.Text = "Repertorise"
        Me.TsbRep.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbRxInfo
        '
        Me.TsbRxInfo.Enabled = False
        Me.TsbRxInfo.Image = CType(resources.GetObject("TsbRxInfo.Image"), System.Drawing.Image)
        Me.TsbRxInfo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbRxInfo.Name = "TsbRxInfo"
        Me.TsbRxInfo.Size = New System.Drawing.Size(121, 56)
        Me.TsbRxInfo.Text = "Remedy info"
        Me.TsbRxInfo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbMMRx
        '
        Me.TsbMMRx.Enabled = False
        Me.TsbMMRx.Image = CType(resources.GetObject("TsbMMRx.Image"), System.Drawing.Image)
        Me.TsbMMRx.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbMMRx.Name = "TsbMMRx"
        Me.TsbMMRx.Size = New System.Drawing.Size(123, 56)
        Me.TsbMMRx.Text = "Remedy mm"
        Me.TsbMMRx.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbFamMembers
        '
        Me.TsbFamMembers.Enabled = False
        Me.TsbFamMembers.Image = CType(resources.GetObject("TsbFamMembers.Image"), System.Drawing.Image)
        Me.TsbFamMembers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbFamMembers.Name = "TsbFamMembers"
        Me.TsbFamMembers.Size = New System.Drawing.Size(107, 56)
        Me.TsbFamMembers.Text = "Family info"
        Me.TsbFamMembers.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSLabel
        '
        Me.TSLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TSLabel.Name = "TSLabel"
        Me.TSLabel.Size = New System.Drawing.Size(140, 56)
        Me.TSLabel.Text = "ToolStripLabel1"
        Me.TSLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TsbRxInst
        '
        Me.TsbRxInst.Image = Global.GalroVex.My.Resources.Resource.Columns1_48
        Me.TsbRxInst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbRxInst.Name = "TsbRxInst"
        Me.TsbRxInst.Size = New System.Drawing.Size(88, 56)
        Me.TsbRxInst.Text = "Chapter distribution"
        Me.TsbRxInst.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'FrmRSDisp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1114, 362)
        Me.Controls.Add(Me.PnlPref)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(11, 57)
        Me.Menu = Me.MainMenu1
        Me.Name = "FrmRSDisp"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Search Results"
        Me.Panel1.ResumeLayout(False)
        Me.PicSymp.ResumeLayout(False)
        Me.PicRemPopup.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.PnlPref.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolBar1.ResumeLayout(False)
        Me.ToolBar1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

    ''' <summary>
    ''' In a DropDownList this fires on every pick too, and unlike the handler below it ignores
    ''' loading.
    ''' </summary>
    Private Sub Combo2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.TextChanged
        ' SelectedIndex is -1 when no item is picked, and that value is stored unchanged; the
        ' handler below sets the same field.
        nRSDCombo2 = Combo2.SelectedIndex
        ' A pick raises both this event and SelectedIndexChanged, so outside loading the
        ' reorganize and the four repaints run once in each handler.
        Call RsOrganize()
        PicRem.Refresh()
        PicSymp.Refresh()
        PicAna.Refresh()
        PicData.Refresh()
        ' Focus leaves the drop-down for the data panel, so arrow keys stop changing the pick;
        ' with KeyPreview on, the form still sees keys first.
        PicData.Select()
        PicData.Focus()
    End Sub

    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        nRSDCombo2 = Combo2.SelectedIndex
        ' While loading, only the index is recorded and focus moved; no reorganize or repaint.
        If (Not loading) Then
            ' Reorganize first so all four panels repaint in the new order.
            Call RsOrganize()
            PicRem.Refresh()
            PicSymp.Refresh()
            PicAna.Refresh()
            PicData.Refresh()
        End If
        ' This runs whether or not loading is set, so the data panel takes focus in both cases.
        PicData.Select()
        PicData.Focus()
    End Sub

End Class
