Partial Class FrmRepert
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRepert))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TmrXRef = New System.Windows.Forms.Timer(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MnuFile = New System.Windows.Forms.MenuItem()
        Me.MnuQPrint = New System.Windows.Forms.MenuItem()
        Me.MnuFPrint = New System.Windows.Forms.MenuItem()
        Me.MnuPrinter = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MnuOrientP = New System.Windows.Forms.MenuItem()
        Me.MnuOrientL = New System.Windows.Forms.MenuItem()
        Me.FSepbar = New System.Windows.Forms.MenuItem()
        Me.MnuFExit = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MnuCopytoWClip = New System.Windows.Forms.MenuItem()
        Me.MnuFind = New System.Windows.Forms.MenuItem()
        Me.HsbSymp = New System.Windows.Forms.HScrollBar()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.PicSymp = New System.Windows.Forms.Panel()
        Me.PicRemPopup = New System.Windows.Forms.Panel()
        Me.PnlRPUTitle = New System.Windows.Forms.Panel()
        Me.VscRemPopup = New System.Windows.Forms.VScrollBar()
        Me.TxtDrag = New System.Windows.Forms.TextBox()
        Me.PicAna = New System.Windows.Forms.Panel()
        Me.Combo4 = New System.Windows.Forms.ComboBox()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.Combo2 = New System.Windows.Forms.ComboBox()
        Me.Combo3 = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.VScroll1 = New System.Windows.Forms.VScrollBar()
        Me.HScroll2 = New System.Windows.Forms.HScrollBar()
        Me.PicData = New System.Windows.Forms.PictureBox()
        Me.Splitter3 = New System.Windows.Forms.Splitter()
        Me.PicRem = New System.Windows.Forms.PictureBox()
        Me.PnlKingdomKey = New System.Windows.Forms.Panel()
        Me.PnlPref = New System.Windows.Forms.Panel()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.SsBck10 = New System.Windows.Forms.Button()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.SsBCK9 = New System.Windows.Forms.Button()
        Me.SsBCK8 = New System.Windows.Forms.Button()
        Me.SsBck5 = New System.Windows.Forms.Button()
        Me.SsBck4 = New System.Windows.Forms.Button()
        Me.SsBCK3 = New System.Windows.Forms.Button()
        Me.SsBCK2 = New System.Windows.Forms.Button()
        Me.SsBCK1 = New System.Windows.Forms.Button()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.SsBCK7 = New System.Windows.Forms.Button()
        Me.SsBCK6 = New System.Windows.Forms.Button()
        Me.SsFont2 = New System.Windows.Forms.Button()
        Me.SsFont1 = New System.Windows.Forms.Button()
        Me.SsBCK0 = New System.Windows.Forms.Button()
        Me.SsFont0 = New System.Windows.Forms.Button()
        Me.CMChart = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.CmRubric = New System.Windows.Forms.ContextMenu()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MnuFindMM = New System.Windows.Forms.MenuItem()
        Me.CmRemedy = New System.Windows.Forms.ContextMenu()
        Me.CmMnuRemedyInfo = New System.Windows.Forms.MenuItem()
        Me.CmMnuMatMed = New System.Windows.Forms.MenuItem()
        Me.CmMnuFamily = New System.Windows.Forms.MenuItem()
        Me.CMnuSynergy = New System.Windows.Forms.MenuItem()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.TmrPopup = New System.Windows.Forms.Timer(Me.components)
        Me.ToolBar1 = New System.Windows.Forms.ToolStrip()
        Me.TsbCopy = New System.Windows.Forms.ToolStripButton()
        Me.TsbPrint = New System.Windows.Forms.ToolStripButton()
        Me.TsbFindRx = New System.Windows.Forms.ToolStripButton()
        Me.TsbRxInfo = New System.Windows.Forms.ToolStripButton()
        Me.TsbMMRx = New System.Windows.Forms.ToolStripButton()
        Me.TsbFamMembers = New System.Windows.Forms.ToolStripButton()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolStripButton()
        Me.TsbUndo = New System.Windows.Forms.ToolStripButton()
        Me.TsbRuleOut = New System.Windows.Forms.ToolStripButton()
        Me.TsbSave = New System.Windows.Forms.ToolStripButton()
        Me.TsbRestore = New System.Windows.Forms.ToolStripButton()
        Me.TSLabel = New System.Windows.Forms.ToolStripLabel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        Me.TmrKingdomKey = New System.Windows.Forms.Timer(Me.components)
        Me.TmrRemSearch = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        Me.PicSymp.SuspendLayout()
        Me.PicRemPopup.SuspendLayout()
        Me.PicAna.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PicData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicRem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PicRem.SuspendLayout()
        Me.PnlPref.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.ToolBar1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TmrXRef
        '
        Me.TmrXRef.Interval = 500
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuFile, Me.MenuItem7, Me.MnuFind})
        '
        'MnuFile
        '
        Me.MnuFile.Index = 0
        Me.MnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuQPrint, Me.MnuFPrint, Me.MnuPrinter, Me.MenuItem8, Me.FSepbar, Me.MnuFExit})
        Me.MnuFile.Text = "&File"
        '
        'MnuQPrint
        '
        Me.MnuQPrint.Index = 0
        Me.MnuQPrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.MnuQPrint.Text = "Quick Print"
        '
        'MnuFPrint
        '
        Me.MnuFPrint.Index = 1
        Me.MnuFPrint.Text = "Print Preview"
        '
        'MnuPrinter
        '
        Me.MnuPrinter.Index = 2
        Me.MnuPrinter.Text = "Printer Setup"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 3
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuOrientP, Me.MnuOrientL})
        Me.MenuItem8.Text = "Print orientation"
        '
        'MnuOrientP
        '
        Me.MnuOrientP.Index = 0
        Me.MnuOrientP.Text = "Portrait"
        '
        'MnuOrientL
        '
        Me.MnuOrientL.Checked = True
        Me.MnuOrientL.Index = 1
        Me.MnuOrientL.Text = "Landscape"
        '
        'FSepbar
        '
        Me.FSepbar.Index = 4
        Me.FSepbar.Text = "-"
        '
        'MnuFExit
        '
        Me.MnuFExit.Index = 5
        Me.MnuFExit.Text = "&Close"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuCopytoWClip})
        Me.MenuItem7.Text = "Edit"
        '
        'MnuCopytoWClip
        '
        Me.MnuCopytoWClip.Index = 0
        Me.MnuCopytoWClip.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.MnuCopytoWClip.Text = "Copy"
        '
        'MnuFind
        '
        Me.MnuFind.Index = 2
        Me.MnuFind.Text = "&Find"
        '
        'HsbSymp
        '
        Me.HsbSymp.Cursor = System.Windows.Forms.Cursors.Default
        Me.HsbSymp.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HsbSymp.LargeChange = 1000
        Me.HsbSymp.Location = New System.Drawing.Point(0, 192)
        Me.HsbSymp.Maximum = 32000
        Me.HsbSymp.Name = "HsbSymp"
        Me.HsbSymp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HsbSymp.Size = New System.Drawing.Size(240, 20)
        Me.HsbSymp.SmallChange = 100
        Me.HsbSymp.TabIndex = 17
        Me.HsbSymp.TabStop = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Splitter2)
        Me.Panel1.Controls.Add(Me.PicSymp)
        Me.Panel1.Controls.Add(Me.PicAna)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(240, 374)
        Me.Panel1.TabIndex = 23
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 162)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(240, 4)
        Me.Splitter2.TabIndex = 26
        Me.Splitter2.TabStop = False
        '
        'PicSymp
        '
        Me.PicSymp.BackColor = System.Drawing.SystemColors.Window
        Me.PicSymp.Controls.Add(Me.PicRemPopup)
        Me.PicSymp.Controls.Add(Me.TxtDrag)
        Me.PicSymp.Controls.Add(Me.HsbSymp)
        Me.PicSymp.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicSymp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicSymp.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.PicSymp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicSymp.Location = New System.Drawing.Point(0, 162)
        Me.PicSymp.Name = "PicSymp"
        Me.PicSymp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicSymp.Size = New System.Drawing.Size(240, 212)
        Me.PicSymp.TabIndex = 25
        Me.PicSymp.TabStop = True
        '
        'PicRemPopup
        '
        Me.PicRemPopup.BackColor = System.Drawing.Color.White
        Me.PicRemPopup.Controls.Add(Me.PnlRPUTitle)
        Me.PicRemPopup.Controls.Add(Me.VscRemPopup)
        Me.PicRemPopup.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.PicRemPopup.Location = New System.Drawing.Point(48, 59)
        Me.PicRemPopup.Name = "PicRemPopup"
        Me.PicRemPopup.Size = New System.Drawing.Size(240, 123)
        Me.PicRemPopup.TabIndex = 25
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
        'TxtDrag
        '
        Me.TxtDrag.AcceptsReturn = True
        Me.TxtDrag.BackColor = System.Drawing.SystemColors.Window
        Me.TxtDrag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtDrag.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtDrag.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.TxtDrag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtDrag.Location = New System.Drawing.Point(0, 0)
        Me.TxtDrag.MaxLength = 0
        Me.TxtDrag.Name = "TxtDrag"
        Me.TxtDrag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtDrag.Size = New System.Drawing.Size(97, 26)
        Me.TxtDrag.TabIndex = 6
        Me.TxtDrag.TabStop = False
        Me.TxtDrag.Text = "txtDrag"
        Me.TxtDrag.Visible = False
        '
        'PicAna
        '
        Me.PicAna.BackColor = System.Drawing.SystemColors.Window
        Me.PicAna.Controls.Add(Me.Combo4)
        Me.PicAna.Controls.Add(Me.Combo1)
        Me.PicAna.Controls.Add(Me.Combo2)
        Me.PicAna.Controls.Add(Me.Combo3)
        Me.PicAna.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicAna.Dock = System.Windows.Forms.DockStyle.Top
        Me.PicAna.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.PicAna.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicAna.Location = New System.Drawing.Point(0, 0)
        Me.PicAna.Name = "PicAna"
        Me.PicAna.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicAna.Size = New System.Drawing.Size(240, 162)
        Me.PicAna.TabIndex = 23
        '
        'Combo4
        '
        Me.Combo4.BackColor = System.Drawing.SystemColors.Window
        Me.Combo4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo4.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Combo4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo4.Location = New System.Drawing.Point(19, 79)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo4.Size = New System.Drawing.Size(240, 26)
        Me.Combo4.TabIndex = 5
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(19, 0)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(240, 26)
        Me.Combo1.TabIndex = 2
        '
        'Combo2
        '
        Me.Combo2.BackColor = System.Drawing.SystemColors.Window
        Me.Combo2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Combo2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.Location = New System.Drawing.Point(19, 26)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo2.Size = New System.Drawing.Size(240, 26)
        Me.Combo2.TabIndex = 3
        '
        'Combo3
        '
        Me.Combo3.BackColor = System.Drawing.SystemColors.Window
        Me.Combo3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo3.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Combo3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo3.Location = New System.Drawing.Point(19, 52)
        Me.Combo3.Name = "Combo3"
        Me.Combo3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo3.Size = New System.Drawing.Size(240, 26)
        Me.Combo3.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.VScroll1)
        Me.Panel2.Controls.Add(Me.HScroll2)
        Me.Panel2.Controls.Add(Me.PicData)
        Me.Panel2.Controls.Add(Me.Splitter3)
        Me.Panel2.Controls.Add(Me.PicRem)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Panel2.Location = New System.Drawing.Point(244, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(624, 374)
        Me.Panel2.TabIndex = 28
        '
        'VScroll1
        '
        Me.VScroll1.Cursor = System.Windows.Forms.Cursors.Default
        Me.VScroll1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScroll1.LargeChange = 1
        Me.VScroll1.Location = New System.Drawing.Point(605, 166)
        Me.VScroll1.Maximum = 32767
        Me.VScroll1.Name = "VScroll1"
        Me.VScroll1.Size = New System.Drawing.Size(19, 189)
        Me.VScroll1.TabIndex = 33
        Me.VScroll1.TabStop = True
        '
        'HScroll2
        '
        Me.HScroll2.Cursor = System.Windows.Forms.Cursors.Default
        Me.HScroll2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HScroll2.LargeChange = 1
        Me.HScroll2.Location = New System.Drawing.Point(0, 355)
        Me.HScroll2.Maximum = 32767
        Me.HScroll2.Name = "HScroll2"
        Me.HScroll2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HScroll2.Size = New System.Drawing.Size(624, 19)
        Me.HScroll2.TabIndex = 32
        Me.HScroll2.TabStop = True
        '
        'PicData
        '
        Me.PicData.BackColor = System.Drawing.SystemColors.Window
        Me.PicData.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicData.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicData.Location = New System.Drawing.Point(0, 166)
        Me.PicData.Name = "PicData"
        Me.PicData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicData.Size = New System.Drawing.Size(624, 208)
        Me.PicData.TabIndex = 28
        Me.PicData.TabStop = False
        '
        'Splitter3
        '
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Location = New System.Drawing.Point(0, 162)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(624, 4)
        Me.Splitter3.TabIndex = 30
        Me.Splitter3.TabStop = False
        '
        'PicRem
        '
        Me.PicRem.BackColor = System.Drawing.SystemColors.Window
        Me.PicRem.Controls.Add(Me.PnlKingdomKey)
        Me.PicRem.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicRem.Dock = System.Windows.Forms.DockStyle.Top
        Me.PicRem.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicRem.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicRem.Location = New System.Drawing.Point(0, 0)
        Me.PicRem.Name = "PicRem"
        Me.PicRem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicRem.Size = New System.Drawing.Size(624, 162)
        Me.PicRem.TabIndex = 21
        Me.PicRem.TabStop = False
        '
        'PnlKingdomKey
        '
        Me.PnlKingdomKey.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.PnlKingdomKey.Location = New System.Drawing.Point(0, 0)
        Me.PnlKingdomKey.Name = "PnlKingdomKey"
        Me.PnlKingdomKey.Size = New System.Drawing.Size(240, 197)
        Me.PnlKingdomKey.TabIndex = 42
        Me.PnlKingdomKey.Visible = False
        '
        'PnlPref
        '
        Me.PnlPref.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlPref.Controls.Add(Me.CheckBox13)
        Me.PnlPref.Controls.Add(Me.CheckBox12)
        Me.PnlPref.Controls.Add(Me.CheckBox11)
        Me.PnlPref.Controls.Add(Me.CheckBox10)
        Me.PnlPref.Controls.Add(Me.SsBck10)
        Me.PnlPref.Controls.Add(Me.CheckBox9)
        Me.PnlPref.Controls.Add(Me.Button1)
        Me.PnlPref.Controls.Add(Me.CheckBox8)
        Me.PnlPref.Controls.Add(Me.SsBCK9)
        Me.PnlPref.Controls.Add(Me.SsBCK8)
        Me.PnlPref.Controls.Add(Me.SsBck5)
        Me.PnlPref.Controls.Add(Me.SsBck4)
        Me.PnlPref.Controls.Add(Me.SsBCK3)
        Me.PnlPref.Controls.Add(Me.SsBCK2)
        Me.PnlPref.Controls.Add(Me.SsBCK1)
        Me.PnlPref.Controls.Add(Me.CheckBox7)
        Me.PnlPref.Controls.Add(Me.CheckBox6)
        Me.PnlPref.Controls.Add(Me.CheckBox5)
        Me.PnlPref.Controls.Add(Me.CheckBox4)
        Me.PnlPref.Controls.Add(Me.CheckBox3)
        Me.PnlPref.Controls.Add(Me.CheckBox2)
        Me.PnlPref.Controls.Add(Me.CheckBox1)
        Me.PnlPref.Controls.Add(Me.SsBCK7)
        Me.PnlPref.Controls.Add(Me.SsBCK6)
        Me.PnlPref.Controls.Add(Me.SsFont2)
        Me.PnlPref.Controls.Add(Me.SsFont1)
        Me.PnlPref.Controls.Add(Me.SsBCK0)
        Me.PnlPref.Controls.Add(Me.SsFont0)
        Me.PnlPref.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.PnlPref.Location = New System.Drawing.Point(211, 160)
        Me.PnlPref.Name = "PnlPref"
        Me.PnlPref.Size = New System.Drawing.Size(415, 357)
        Me.PnlPref.TabIndex = 33
        Me.PnlPref.Visible = False
        '
        'CheckBox13
        '
        Me.CheckBox13.Location = New System.Drawing.Point(10, 361)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.Size = New System.Drawing.Size(16, 17)
        Me.CheckBox13.TabIndex = 176
        Me.CheckBox13.TabStop = False
        '
        'CheckBox12
        '
        Me.CheckBox12.Location = New System.Drawing.Point(10, 337)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Size = New System.Drawing.Size(16, 17)
        Me.CheckBox12.TabIndex = 175
        Me.CheckBox12.TabStop = False
        '
        'CheckBox11
        '
        Me.CheckBox11.Location = New System.Drawing.Point(10, 313)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(16, 17)
        Me.CheckBox11.TabIndex = 174
        Me.CheckBox11.TabStop = False
        '
        'CheckBox10
        '
        Me.CheckBox10.Location = New System.Drawing.Point(10, 289)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(16, 17)
        Me.CheckBox10.TabIndex = 173
        Me.CheckBox10.TabStop = False
        '
        'SsBck10
        '
        Me.SsBck10.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBck10.Location = New System.Drawing.Point(143, 137)
        Me.SsBck10.Name = "SsBck10"
        Me.SsBck10.Size = New System.Drawing.Size(128, 29)
        Me.SsBck10.TabIndex = 162
        Me.SsBck10.TabStop = False
        Me.SsBck10.Tag = "14"
        Me.SsBck10.Text = "Background"
        Me.SsBck10.Visible = False
        '
        'CheckBox9
        '
        Me.CheckBox9.Location = New System.Drawing.Point(10, 126)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(16, 17)
        Me.CheckBox9.TabIndex = 166
        Me.CheckBox9.TabStop = False
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Button1.Location = New System.Drawing.Point(278, 246)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(129, 30)
        Me.Button1.TabIndex = 164
        Me.Button1.TabStop = False
        Me.Button1.Tag = "-1"
        Me.Button1.Text = "Appearance"
        '
        'CheckBox8
        '
        Me.CheckBox8.Location = New System.Drawing.Point(10, 266)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(16, 17)
        Me.CheckBox8.TabIndex = 172
        Me.CheckBox8.TabStop = False
        '
        'SsBCK9
        '
        Me.SsBCK9.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK9.Location = New System.Drawing.Point(278, 217)
        Me.SsBCK9.Name = "SsBCK9"
        Me.SsBCK9.Size = New System.Drawing.Size(129, 29)
        Me.SsBCK9.TabIndex = 163
        Me.SsBCK9.TabStop = False
        Me.SsBCK9.Tag = "-1"
        Me.SsBCK9.Text = "Background"
        '
        'SsBCK8
        '
        Me.SsBCK8.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK8.Location = New System.Drawing.Point(278, 187)
        Me.SsBCK8.Name = "SsBCK8"
        Me.SsBCK8.Size = New System.Drawing.Size(129, 30)
        Me.SsBCK8.TabIndex = 161
        Me.SsBCK8.TabStop = False
        Me.SsBCK8.Tag = "12"
        Me.SsBCK8.Text = "Background"
        '
        'SsBck5
        '
        Me.SsBck5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBck5.Location = New System.Drawing.Point(278, 98)
        Me.SsBck5.Name = "SsBck5"
        Me.SsBck5.Size = New System.Drawing.Size(129, 30)
        Me.SsBck5.TabIndex = 158
        Me.SsBck5.TabStop = False
        Me.SsBck5.Tag = "9"
        Me.SsBck5.Text = "Background"
        '
        'SsBck4
        '
        Me.SsBck4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBck4.Location = New System.Drawing.Point(278, 69)
        Me.SsBck4.Name = "SsBck4"
        Me.SsBck4.Size = New System.Drawing.Size(129, 29)
        Me.SsBck4.TabIndex = 157
        Me.SsBck4.TabStop = False
        Me.SsBck4.Tag = "8"
        Me.SsBck4.Text = "Background"
        '
        'SsBCK3
        '
        Me.SsBCK3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK3.Location = New System.Drawing.Point(278, 39)
        Me.SsBCK3.Name = "SsBCK3"
        Me.SsBCK3.Size = New System.Drawing.Size(129, 30)
        Me.SsBCK3.TabIndex = 156
        Me.SsBCK3.TabStop = False
        Me.SsBCK3.Tag = "7"
        Me.SsBCK3.Text = "Background"
        '
        'SsBCK2
        '
        Me.SsBCK2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK2.Location = New System.Drawing.Point(278, 10)
        Me.SsBCK2.Name = "SsBCK2"
        Me.SsBCK2.Size = New System.Drawing.Size(129, 29)
        Me.SsBCK2.TabIndex = 155
        Me.SsBCK2.TabStop = False
        Me.SsBCK2.Tag = "6"
        Me.SsBCK2.Text = "Background"
        '
        'SsBCK1
        '
        Me.SsBCK1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK1.Location = New System.Drawing.Point(144, 69)
        Me.SsBCK1.Name = "SsBCK1"
        Me.SsBCK1.Size = New System.Drawing.Size(128, 29)
        Me.SsBCK1.TabIndex = 154
        Me.SsBCK1.TabStop = False
        Me.SsBCK1.Tag = "20"
        Me.SsBCK1.Text = "Background"
        Me.SsBCK1.Visible = False
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(10, 242)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(16, 18)
        Me.CheckBox7.TabIndex = 171
        Me.CheckBox7.TabStop = False
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(10, 219)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(16, 17)
        Me.CheckBox6.TabIndex = 170
        Me.CheckBox6.TabStop = False
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(10, 196)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(16, 17)
        Me.CheckBox5.TabIndex = 169
        Me.CheckBox5.TabStop = False
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(10, 149)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(16, 17)
        Me.CheckBox4.TabIndex = 167
        Me.CheckBox4.TabStop = False
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(10, 102)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(16, 17)
        Me.CheckBox3.TabIndex = 165
        Me.CheckBox3.TabStop = False
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(10, 79)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(16, 17)
        Me.CheckBox2.TabIndex = 164
        Me.CheckBox2.TabStop = False
        Me.CheckBox2.Tag = ""
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(10, 172)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(16, 18)
        Me.CheckBox1.TabIndex = 168
        Me.CheckBox1.TabStop = False
        '
        'SsBCK7
        '
        Me.SsBCK7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK7.Location = New System.Drawing.Point(278, 158)
        Me.SsBCK7.Name = "SsBCK7"
        Me.SsBCK7.Size = New System.Drawing.Size(129, 29)
        Me.SsBCK7.TabIndex = 160
        Me.SsBCK7.TabStop = False
        Me.SsBCK7.Tag = "11"
        Me.SsBCK7.Text = "Background"
        '
        'SsBCK6
        '
        Me.SsBCK6.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK6.Location = New System.Drawing.Point(278, 128)
        Me.SsBCK6.Name = "SsBCK6"
        Me.SsBCK6.Size = New System.Drawing.Size(129, 30)
        Me.SsBCK6.TabIndex = 159
        Me.SsBCK6.TabStop = False
        Me.SsBCK6.Tag = "10"
        Me.SsBCK6.Text = "Background"
        '
        'SsFont2
        '
        Me.SsFont2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsFont2.Location = New System.Drawing.Point(144, 10)
        Me.SsFont2.Name = "SsFont2"
        Me.SsFont2.Size = New System.Drawing.Size(128, 29)
        Me.SsFont2.TabIndex = 152
        Me.SsFont2.TabStop = False
        Me.SsFont2.Tag = "14"
        Me.SsFont2.Text = "Remedy"
        Me.SsFont2.Visible = False
        '
        'SsFont1
        '
        Me.SsFont1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsFont1.Location = New System.Drawing.Point(10, 39)
        Me.SsFont1.Name = "SsFont1"
        Me.SsFont1.Size = New System.Drawing.Size(128, 30)
        Me.SsFont1.TabIndex = 151
        Me.SsFont1.TabStop = False
        Me.SsFont1.Tag = "13"
        Me.SsFont1.Text = "Secondary"
        Me.SsFont1.Visible = False
        '
        'SsBCK0
        '
        Me.SsBCK0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK0.Location = New System.Drawing.Point(144, 39)
        Me.SsBCK0.Name = "SsBCK0"
        Me.SsBCK0.Size = New System.Drawing.Size(128, 30)
        Me.SsBCK0.TabIndex = 153
        Me.SsBCK0.TabStop = False
        Me.SsBCK0.Tag = "5"
        Me.SsBCK0.Text = "Background"
        '
        'SsFont0
        '
        Me.SsFont0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsFont0.Location = New System.Drawing.Point(10, 10)
        Me.SsFont0.Name = "SsFont0"
        Me.SsFont0.Size = New System.Drawing.Size(128, 29)
        Me.SsFont0.TabIndex = 150
        Me.SsFont0.TabStop = False
        Me.SsFont0.Tag = "12"
        Me.SsFont0.Text = "Primary"
        Me.SsFont0.Visible = False
        '
        'CMChart
        '
        Me.CMChart.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Colour"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "3D"
        '
        'CmRubric
        '
        Me.CmRubric.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem3, Me.MnuFindMM})
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 0
        Me.MenuItem3.Text = "Multimedia"
        '
        'MnuFindMM
        '
        Me.MnuFindMM.Index = 1
        Me.MnuFindMM.Text = "Find in Materia Medica"
        '
        'CmRemedy
        '
        Me.CmRemedy.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CmMnuRemedyInfo, Me.CmMnuMatMed, Me.CmMnuFamily, Me.CMnuSynergy})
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
        'CMnuSynergy
        '
        Me.CMnuSynergy.Index = 3
        Me.CMnuSynergy.Text = "Play Digital Remedy"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel2)
        Me.Panel3.Controls.Add(Me.Splitter1)
        Me.Panel3.Controls.Add(Me.Panel1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(868, 374)
        Me.Panel3.TabIndex = 27
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(240, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 374)
        Me.Splitter1.TabIndex = 29
        Me.Splitter1.TabStop = False
        '
        'TmrPopup
        '
        Me.TmrPopup.Interval = 1200
        '
        'ToolBar1
        '
        Me.ToolBar1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ToolBar1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsbCopy, Me.TsbPrint, Me.TsbFindRx, Me.TsbRxInfo, Me.TsbMMRx, Me.TsbFamMembers, Me.ToolBarButton1, Me.ToolBarButton2, Me.TsbUndo, Me.TsbRuleOut, Me.TsbSave, Me.TsbRestore, Me.TSLabel})
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.Size = New System.Drawing.Size(868, 57)
        Me.ToolBar1.TabIndex = 38
        '
        'TsbCopy
        '
        Me.TsbCopy.Image = CType(resources.GetObject("TsbCopy.Image"), System.Drawing.Image)
        Me.TsbCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbCopy.Name = "TsbCopy"
        Me.TsbCopy.Size = New System.Drawing.Size(94, 54)
        Me.TsbCopy.Text = "Copy chart"
        Me.TsbCopy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbPrint
        '
        Me.TsbPrint.Image = CType(resources.GetObject("TsbPrint.Image"), System.Drawing.Image)
        Me.TsbPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbPrint.Name = "TsbPrint"
        Me.TsbPrint.Size = New System.Drawing.Size(88, 54)
        Me.TsbPrint.Text = "Print chart"
        Me.TsbPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbFindRx
        '
        Me.TsbFindRx.Image = CType(resources.GetObject("TsbFindRx.Image"), System.Drawing.Image)
        Me.TsbFindRx.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbFindRx.Name = "TsbFindRx"
        Me.TsbFindRx.Size = New System.Drawing.Size(104, 54)
        Me.TsbFindRx.Text = "Find remedy"
        Me.TsbFindRx.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbRxInfo
        '
        Me.TsbRxInfo.Enabled = False
        Me.TsbRxInfo.Image = CType(resources.GetObject("TsbRxInfo.Image"), System.Drawing.Image)
        Me.TsbRxInfo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbRxInfo.Name = "TsbRxInfo"
        Me.TsbRxInfo.Size = New System.Drawing.Size(105, 54)
        Me.TsbRxInfo.Text = "Remedy info"
        Me.TsbRxInfo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbMMRx
        '
        Me.TsbMMRx.Enabled = False
        Me.TsbMMRx.Image = CType(resources.GetObject("TsbMMRx.Image"), System.Drawing.Image)
        Me.TsbMMRx.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbMMRx.Name = "TsbMMRx"
        Me.TsbMMRx.Size = New System.Drawing.Size(108, 54)
        Me.TsbMMRx.Text = "Remedy mm"
        Me.TsbMMRx.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbFamMembers
        '
        Me.TsbFamMembers.Enabled = False
        Me.TsbFamMembers.Image = CType(resources.GetObject("TsbFamMembers.Image"), System.Drawing.Image)
        Me.TsbFamMembers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbFamMembers.Name = "TsbFamMembers"
        Me.TsbFamMembers.Size = New System.Drawing.Size(91, 54)
        Me.TsbFamMembers.Text = "Family info"
        Me.TsbFamMembers.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ToolBarButton1.Image = CType(resources.GetObject("ToolBarButton1.Image"), System.Drawing.Image)
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Size = New System.Drawing.Size(93, 54)
        Me.ToolBarButton1.Tag = "0"
        Me.ToolBarButton1.Text = "Polarity On"
        Me.ToolBarButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Image = CType(resources.GetObject("ToolBarButton2.Image"), System.Drawing.Image)
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Size = New System.Drawing.Size(94, 54)
        Me.ToolBarButton2.Tag = "1"
        Me.ToolBarButton2.Text = "Polarity Off"
        Me.ToolBarButton2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbUndo
        '
        Me.TsbUndo.Enabled = False
        Me.TsbUndo.Image = CType(resources.GetObject("TsbUndo.Image"), System.Drawing.Image)
        Me.TsbUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbUndo.Name = "TsbUndo"
        Me.TsbUndo.Size = New System.Drawing.Size(51, 54)
        Me.TsbUndo.Text = "Undo"
        Me.TsbUndo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbRuleOut
        '
        Me.TsbRuleOut.CheckOnClick = True
        Me.TsbRuleOut.Image = CType(resources.GetObject("TsbRuleOut.Image"), System.Drawing.Image)
        Me.TsbRuleOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbRuleOut.Name = "TsbRuleOut"
        Me.TsbRuleOut.Size = New System.Drawing.Size(75, 54)
        Me.TsbRuleOut.Text = "Rule Out"
        Me.TsbRuleOut.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbSave
        '
        Me.TsbSave.Image = CType(resources.GetObject("TsbSave.Image"), System.Drawing.Image)
        Me.TsbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbSave.Name = "TsbSave"
        Me.TsbSave.Size = New System.Drawing.Size(94, 54)
        Me.TsbSave.Text = "Save Blend"
        Me.TsbSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbRestore
        '
        Me.TsbRestore.Image = CType(resources.GetObject("TsbRestore.Image"), System.Drawing.Image)
        Me.TsbRestore.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsbRestore.Name = "TsbRestore"
        Me.TsbRestore.Size = New System.Drawing.Size(115, 54)
        Me.TsbRestore.Text = "Restore Blend"
        Me.TsbRestore.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSLabel
        '
        Me.TSLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TSLabel.Name = "TSLabel"
        Me.TSLabel.Size = New System.Drawing.Size(120, 54)
        Me.TSLabel.Text = "ToolStripLabel1"
        Me.TSLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.ListBox1)
        Me.Panel4.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Panel4.Location = New System.Drawing.Point(60, 12)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(726, 376)
        Me.Panel4.TabIndex = 40
        Me.Panel4.Visible = False
        '
        'ListBox1
        '
        Me.ListBox1.ColumnWidth = 80
        Me.ListBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 18
        Me.ListBox1.Location = New System.Drawing.Point(0, 0)
        Me.ListBox1.MultiColumn = True
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(726, 376)
        Me.ListBox1.Sorted = True
        Me.ListBox1.TabIndex = 40
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripSplitButton1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 374)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(868, 26)
        Me.StatusStrip1.TabIndex = 41
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(733, 20)
        Me.ToolStripStatusLabel1.Spring = True
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSplitButton1.DropDownButtonWidth = 0
        Me.ToolStripSplitButton1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ToolStripSplitButton1.Image = CType(resources.GetObject("ToolStripSplitButton1.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ToolStripSplitButton1.Size = New System.Drawing.Size(120, 24)
        Me.ToolStripSplitButton1.Text = "Preferences"
        Me.ToolStripSplitButton1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripSplitButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'TmrKingdomKey
        '
        Me.TmrKingdomKey.Interval = 5000
        '
        'TmrRemSearch
        '
        Me.TmrRemSearch.Interval = 600
        '
        'FrmRepert
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(868, 400)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.PnlPref)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(11, 57)
        Me.Menu = Me.MainMenu1
        Me.MinimumSize = New System.Drawing.Size(780, 473)
        Me.Name = "FrmRepert"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Repertorise"
        Me.Panel1.ResumeLayout(False)
        Me.PicSymp.ResumeLayout(False)
        Me.PicSymp.PerformLayout()
        Me.PicRemPopup.ResumeLayout(False)
        Me.PicAna.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.PicData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicRem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PicRem.ResumeLayout(False)
        Me.PnlPref.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ToolBar1.ResumeLayout(False)
        Me.ToolBar1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
