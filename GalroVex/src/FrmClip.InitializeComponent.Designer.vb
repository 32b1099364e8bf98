Partial Class FrmClip
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmClip))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PicRemPopup = New System.Windows.Forms.Panel
        Me.PnlRPUTitle = New System.Windows.Forms.Panel
        Me.BtnPopup = New System.Windows.Forms.Button
        Me.VscRemPopup = New System.Windows.Forms.VScrollBar
        Me.PnlPref = New System.Windows.Forms.Panel
        Me.ChkDefault = New System.Windows.Forms.CheckBox
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.SsFont2 = New System.Windows.Forms.Button
        Me.SsFont1 = New System.Windows.Forms.Button
        Me.SsBCK0 = New System.Windows.Forms.Button
        Me.SsFont0 = New System.Windows.Forms.Button
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar
        Me.PicDisplay = New System.Windows.Forms.PictureBox
        Me.PicClips = New System.Windows.Forms.PictureBox
        Me.TxtDrag = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MnuUndo = New System.Windows.Forms.MenuItem
        Me.MnuEdit = New System.Windows.Forms.MenuItem
        Me.MenuItem72 = New System.Windows.Forms.MenuItem
        Me.MnuWt = New System.Windows.Forms.MenuItem
        Me.MnuWt0 = New System.Windows.Forms.MenuItem
        Me.MnuWt1 = New System.Windows.Forms.MenuItem
        Me.MnuWt2 = New System.Windows.Forms.MenuItem
        Me.MnuWt3 = New System.Windows.Forms.MenuItem
        Me.MnuWt4 = New System.Windows.Forms.MenuItem
        Me.MnuWt5 = New System.Windows.Forms.MenuItem
        Me.MnuElim = New System.Windows.Forms.MenuItem
        Me.MnuCaus = New System.Windows.Forms.MenuItem
        Me.MnuRuleOut = New System.Windows.Forms.MenuItem
        Me.MnuMove = New System.Windows.Forms.MenuItem
        Me.MnuMoveTop = New System.Windows.Forms.MenuItem
        Me.MnuMoveUp = New System.Windows.Forms.MenuItem
        Me.MnuMoveDown = New System.Windows.Forms.MenuItem
        Me.MnuMoveBottom = New System.Windows.Forms.MenuItem
        Me.MnuSelect = New System.Windows.Forms.MenuItem
        Me.MnuSelAll = New System.Windows.Forms.MenuItem
        Me.MnuSelNone = New System.Windows.Forms.MenuItem
        Me.MnuCopy = New System.Windows.Forms.MenuItem
        Me.MnuCopy1 = New System.Windows.Forms.MenuItem
        Me.MnuCopy2 = New System.Windows.Forms.MenuItem
        Me.MnuCopy3 = New System.Windows.Forms.MenuItem
        Me.MnuCopy4 = New System.Windows.Forms.MenuItem
        Me.MnuCopy5 = New System.Windows.Forms.MenuItem
        Me.MnuCopy6 = New System.Windows.Forms.MenuItem
        Me.MnuCopy7 = New System.Windows.Forms.MenuItem
        Me.MnuCopy8 = New System.Windows.Forms.MenuItem
        Me.MnuCopy9 = New System.Windows.Forms.MenuItem
        Me.MnuCopy10 = New System.Windows.Forms.MenuItem
        Me.MnuCopyWin = New System.Windows.Forms.MenuItem
        Me.MnuCombine = New System.Windows.Forms.MenuItem
        Me.MnuCombAll = New System.Windows.Forms.MenuItem
        Me.MnuCombSel = New System.Windows.Forms.MenuItem
        Me.MnuUncombine = New System.Windows.Forms.MenuItem
        Me.MnuDel = New System.Windows.Forms.MenuItem
        Me.MnuRemCB = New System.Windows.Forms.MenuItem
        Me.MnuRemAll = New System.Windows.Forms.MenuItem
        Me.MnuRepertorise = New System.Windows.Forms.MenuItem
        Me.MnuTranslate = New System.Windows.Forms.MenuItem
        Me.MnuMultiMedia = New System.Windows.Forms.MenuItem
        Me.MnuMyRep = New System.Windows.Forms.MenuItem
        Me.MnuFindMM = New System.Windows.Forms.MenuItem
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.Tsdd1 = New System.Windows.Forms.ToolStripDropDownButton
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip
        Me.TsbMoveUp = New System.Windows.Forms.ToolStripButton
        Me.TsbMoveDown = New System.Windows.Forms.ToolStripButton
        Me.TsbSelect = New System.Windows.Forms.ToolStripSplitButton
        Me.TsmSelect = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmSelectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmSelectNone = New System.Windows.Forms.ToolStripMenuItem
        Me.TsbDelete = New System.Windows.Forms.ToolStripSplitButton
        Me.DeleteCurrentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteAllRubricsFromAllClipboardsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TsbRep = New System.Windows.Forms.ToolStripSplitButton
        Me.ChartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FamiliesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TsbCopy = New System.Windows.Forms.ToolStripSplitButton
        Me.TsmCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmCopyRubric = New System.Windows.Forms.ToolStripMenuItem
        Me.TsbCombine = New System.Windows.Forms.ToolStripButton
        Me.TsbUncombine = New System.Windows.Forms.ToolStripButton
        Me.TsbCaus = New System.Windows.Forms.ToolStripButton
        Me.TsbElim = New System.Windows.Forms.ToolStripButton
        Me.TsbRuleOut = New System.Windows.Forms.ToolStripButton
        Me.TsbWt = New System.Windows.Forms.ToolStripSplitButton
        Me.TsmWt0 = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmWt1 = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmWt2 = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmWt3 = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmWt4 = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmWt5 = New System.Windows.Forms.ToolStripMenuItem
        Me.TsbPrint = New System.Windows.Forms.ToolStripButton
        Me.TsbShow = New System.Windows.Forms.ToolStripButton
        Me.TsbHide = New System.Windows.Forms.ToolStripButton
        Me.TsbUndo = New System.Windows.Forms.ToolStripButton
        Me.TsbFam = New System.Windows.Forms.ToolStripButton
        Me.TsbImport = New System.Windows.Forms.ToolStripButton
        Me.Panel1.SuspendLayout()
        Me.PicRemPopup.SuspendLayout()
        Me.PnlRPUTitle.SuspendLayout()
        Me.PnlPref.SuspendLayout()
        CType(Me.PicDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicClips, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PicRemPopup)
        Me.Panel1.Controls.Add(Me.PnlPref)
        Me.Panel1.Controls.Add(Me.VScrollBar1)
        Me.Panel1.Controls.Add(Me.PicDisplay)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(77, 59)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1041, 246)
        Me.Panel1.TabIndex = 9
        '
        'PicRemPopup
        '
        Me.PicRemPopup.BackColor = System.Drawing.Color.White
        Me.PicRemPopup.Controls.Add(Me.PnlRPUTitle)
        Me.PicRemPopup.Controls.Add(Me.VscRemPopup)
        Me.PicRemPopup.Location = New System.Drawing.Point(29, 46)
        Me.PicRemPopup.Name = "PicRemPopup"
        Me.PicRemPopup.Size = New System.Drawing.Size(240, 116)
        Me.PicRemPopup.TabIndex = 24
        Me.PicRemPopup.Visible = False
        '
        'PnlRPUTitle
        '
        Me.PnlRPUTitle.Controls.Add(Me.BtnPopup)
        Me.PnlRPUTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlRPUTitle.Location = New System.Drawing.Point(0, 0)
        Me.PnlRPUTitle.Name = "PnlRPUTitle"
        Me.PnlRPUTitle.Size = New System.Drawing.Size(240, 23)
        Me.PnlRPUTitle.TabIndex = 1
        '
        'BtnPopup
        '
        Me.BtnPopup.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnPopup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnPopup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnPopup.ForeColor = System.Drawing.Color.Black
        Me.BtnPopup.Location = New System.Drawing.Point(216, 0)
        Me.BtnPopup.Name = "BtnPopup"
        Me.BtnPopup.Size = New System.Drawing.Size(24, 23)
        Me.BtnPopup.TabIndex = 0
        Me.BtnPopup.Text = "X"
        Me.BtnPopup.UseVisualStyleBackColor = True
        '
        'VscRemPopup
        '
        Me.VscRemPopup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VscRemPopup.Location = New System.Drawing.Point(221, 14)
        Me.VscRemPopup.Name = "VscRemPopup"
        Me.VscRemPopup.Size = New System.Drawing.Size(19, 101)
        Me.VscRemPopup.TabIndex = 0
        '
        'PnlPref
        '
        Me.PnlPref.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlPref.Controls.Add(Me.ChkDefault)
        Me.PnlPref.Controls.Add(Me.CheckBox7)
        Me.PnlPref.Controls.Add(Me.CheckBox5)
        Me.PnlPref.Controls.Add(Me.CheckBox6)
        Me.PnlPref.Controls.Add(Me.CheckBox2)
        Me.PnlPref.Controls.Add(Me.CheckBox1)
        Me.PnlPref.Controls.Add(Me.CheckBox4)
        Me.PnlPref.Controls.Add(Me.CheckBox3)
        Me.PnlPref.Controls.Add(Me.TextBox1)
        Me.PnlPref.Controls.Add(Me.SsFont2)
        Me.PnlPref.Controls.Add(Me.SsFont1)
        Me.PnlPref.Controls.Add(Me.SsBCK0)
        Me.PnlPref.Controls.Add(Me.SsFont0)
        Me.PnlPref.Location = New System.Drawing.Point(377, 28)
        Me.PnlPref.Name = "PnlPref"
        Me.PnlPref.Size = New System.Drawing.Size(432, 270)
        Me.PnlPref.TabIndex = 10
        Me.PnlPref.Visible = False
        '
        'ChkDefault
        '
        Me.ChkDefault.Location = New System.Drawing.Point(19, 212)
        Me.ChkDefault.Name = "ChkDefault"
        Me.ChkDefault.Size = New System.Drawing.Size(17, 16)
        Me.ChkDefault.TabIndex = 200
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(19, 97)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(17, 16)
        Me.CheckBox7.TabIndex = 194
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(19, 120)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(17, 16)
        Me.CheckBox5.TabIndex = 195
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(19, 143)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(17, 16)
        Me.CheckBox6.TabIndex = 196
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(19, 235)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(17, 17)
        Me.CheckBox2.TabIndex = 199
        Me.CheckBox2.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(19, 189)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(17, 16)
        Me.CheckBox1.TabIndex = 198
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(19, 166)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(17, 16)
        Me.CheckBox4.TabIndex = 197
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(19, 74)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(17, 16)
        Me.CheckBox3.TabIndex = 193
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(19, 37)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(125, 22)
        Me.TextBox1.TabIndex = 178
        '
        'SsFont2
        '
        Me.SsFont2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsFont2.Location = New System.Drawing.Point(288, 9)
        Me.SsFont2.Name = "SsFont2"
        Me.SsFont2.Size = New System.Drawing.Size(128, 28)
        Me.SsFont2.TabIndex = 177
        Me.SsFont2.Tag = "2"
        Me.SsFont2.Text = "Remedy"
        '
        'SsFont1
        '
        Me.SsFont1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsFont1.Location = New System.Drawing.Point(154, 37)
        Me.SsFont1.Name = "SsFont1"
        Me.SsFont1.Size = New System.Drawing.Size(128, 28)
        Me.SsFont1.TabIndex = 176
        Me.SsFont1.Tag = "1"
        Me.SsFont1.Text = "Secondary"
        '
        'SsBCK0
        '
        Me.SsBCK0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsBCK0.Location = New System.Drawing.Point(288, 37)
        Me.SsBCK0.Name = "SsBCK0"
        Me.SsBCK0.Size = New System.Drawing.Size(128, 28)
        Me.SsBCK0.TabIndex = 175
        Me.SsBCK0.Tag = "0"
        Me.SsBCK0.Text = "Background"
        '
        'SsFont0
        '
        Me.SsFont0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SsFont0.Location = New System.Drawing.Point(154, 9)
        Me.SsFont0.Name = "SsFont0"
        Me.SsFont0.Size = New System.Drawing.Size(128, 28)
        Me.SsFont0.TabIndex = 150
        Me.SsFont0.Tag = "0"
        Me.SsFont0.Text = "Primary"
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar1.Location = New System.Drawing.Point(1020, 0)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(21, 246)
        Me.VScrollBar1.TabIndex = 1
        '
        'PicDisplay
        '
        Me.PicDisplay.BackColor = System.Drawing.Color.White
        Me.PicDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicDisplay.Location = New System.Drawing.Point(0, 0)
        Me.PicDisplay.Name = "PicDisplay"
        Me.PicDisplay.Size = New System.Drawing.Size(1041, 246)
        Me.PicDisplay.TabIndex = 0
        Me.PicDisplay.TabStop = False
        '
        'PicClips
        '
        Me.PicClips.BackColor = System.Drawing.Color.Red
        Me.PicClips.Location = New System.Drawing.Point(365, 194)
        Me.PicClips.Name = "PicClips"
        Me.PicClips.Size = New System.Drawing.Size(67, 58)
        Me.PicClips.TabIndex = 22
        Me.PicClips.TabStop = False
        '
        'TxtDrag
        '
        Me.TxtDrag.Location = New System.Drawing.Point(86, 28)
        Me.TxtDrag.Name = "TxtDrag"
        Me.TxtDrag.Size = New System.Drawing.Size(120, 22)
        Me.TxtDrag.TabIndex = 27
        Me.TxtDrag.Visible = False
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuUndo, Me.MnuEdit, Me.MenuItem72, Me.MnuWt, Me.MnuElim, Me.MnuCaus, Me.MnuRuleOut, Me.MnuMove, Me.MnuSelect, Me.MnuCopy, Me.MnuCopyWin, Me.MnuCombine, Me.MnuDel, Me.MnuRepertorise, Me.MnuTranslate, Me.MnuMultiMedia, Me.MnuMyRep, Me.MnuFindMM})
        '
        'MnuUndo
        '
        Me.MnuUndo.Index = 0
        Me.MnuUndo.Text = "Undo"
        '
        'MnuEdit
        '
        Me.MnuEdit.Index = 1
        Me.MnuEdit.Text = "Edit"
        '
        'MenuItem72
        '
        Me.MenuItem72.Index = 2
        Me.MenuItem72.Text = "-"
        '
        'MnuWt
        '
        Me.MnuWt.Index = 3
        Me.MnuWt.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuWt0, Me.MnuWt1, Me.MnuWt2, Me.MnuWt3, Me.MnuWt4, Me.MnuWt5})
        Me.MnuWt.Text = "Weight"
        '
        'MnuWt0
        '
        Me.MnuWt0.Index = 0
        Me.MnuWt0.Text = "0"
        '
        'MnuWt1
        '
        Me.MnuWt1.Index = 1
        Me.MnuWt1.Text = "1"
        '
        'MnuWt2
        '
        Me.MnuWt2.Index = 2
        Me.MnuWt2.Text = "2"
        '
        'MnuWt3
        '
        Me.MnuWt3.Index = 3
        Me.MnuWt3.Text = "3"
        '
        'MnuWt4
        '
        Me.MnuWt4.Index = 4
        Me.MnuWt4.Text = "4"
        '
        'MnuWt5
        '
        Me.MnuWt5.Index = 5
        Me.MnuWt5.Text = "5"
        '
        'MnuElim
        '
        Me.MnuElim.Index = 4
        Me.MnuElim.Text = "Eliminative"
        '
        'MnuCaus
        '
        Me.MnuCaus.Index = 5
        Me.MnuCaus.Text = "Causative"
        '
        'MnuRuleOut
        '
        Me.MnuRuleOut.Index = 6
        Me.MnuRuleOut.Text = "Rule Out"
        '
        'MnuMove
        '
        Me.MnuMove.Index = 7
        Me.MnuMove.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuMoveTop, Me.MnuMoveUp, Me.MnuMoveDown, Me.MnuMoveBottom})
        Me.MnuMove.Text = "Move"
        '
        'MnuMoveTop
        '
        Me.MnuMoveTop.Index = 0
        Me.MnuMoveTop.Text = "Top"
        '
        'MnuMoveUp
        '
        Me.MnuMoveUp.Index = 1
        Me.MnuMoveUp.Text = "Up"
        '
        'MnuMoveDown
        '
        Me.MnuMoveDown.Index = 2
        Me.MnuMoveDown.Text = "Down"
        '
        'MnuMoveBottom
        '
        Me.MnuMoveBottom.Index = 3
        Me.MnuMoveBottom.Text = "Bottom"
        '
        'MnuSelect
        '
        Me.MnuSelect.Index = 8
        Me.MnuSelect.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuSelAll, Me.MnuSelNone})
        Me.MnuSelect.Text = "Select"
        '
        'MnuSelAll
        '
        Me.MnuSelAll.Index = 0
        Me.MnuSelAll.Text = "All"
        '
        'MnuSelNone
        '
        Me.MnuSelNone.Index = 1
        Me.MnuSelNone.Text = "None"
        '
        'MnuCopy
        '
        Me.MnuCopy.Index = 9
        Me.MnuCopy.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuCopy1, Me.MnuCopy2, Me.MnuCopy3, Me.MnuCopy4, Me.MnuCopy5, Me.MnuCopy6, Me.MnuCopy7, Me.MnuCopy8, Me.MnuCopy9, Me.MnuCopy10})
        Me.MnuCopy.Text = "Copy to Clipboard"
        '
        'MnuCopy1
        '
        Me.MnuCopy1.Index = 0
        Me.MnuCopy1.Text = "1"
        '
        'MnuCopy2
        '
        Me.MnuCopy2.Index = 1
        Me.MnuCopy2.Text = "2"
        '
        'MnuCopy3
        '
        Me.MnuCopy3.Index = 2
        Me.MnuCopy3.Text = "3"
        '
        'MnuCopy4
        '
        Me.MnuCopy4.Index = 3
        Me.MnuCopy4.Text = "4"
        '
        'MnuCopy5
        '
        Me.MnuCopy5.Index = 4
        Me.MnuCopy5.Text = "5"
        '
        'MnuCopy6
        '
        Me.MnuCopy6.Index = 5
        Me.MnuCopy6.Text = "6"
        '
        'MnuCopy7
        '
        Me.MnuCopy7.Index = 6
        Me.MnuCopy7.Text = "7"
        '
        'MnuCopy8
        '
        Me.MnuCopy8.Index = 7
        Me.MnuCopy8.Text = "8"
        '
        'MnuCopy9
        '
        Me.MnuCopy9.Index = 8
        Me.MnuCopy9.Text = "9"
        '
        'MnuCopy10
        '
        Me.MnuCopy10.Index = 9
        Me.MnuCopy10.Text = "10"
        '
        'MnuCopyWin
        '
        Me.MnuCopyWin.Index = 10
        Me.MnuCopyWin.Text = "Copy to Windows"
        '
        'MnuCombine
        '
        Me.MnuCombine.Index = 11
        Me.MnuCombine.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuCombAll, Me.MnuCombSel, Me.MnuUncombine})
        Me.MnuCombine.Text = "Combine"
        '
        'MnuCombAll
        '
        Me.MnuCombAll.Index = 0
        Me.MnuCombAll.Text = "All"
        '
        'MnuCombSel
        '
        Me.MnuCombSel.Index = 1
        Me.MnuCombSel.Text = "Selected"
        '
        'MnuUncombine
        '
        Me.MnuUncombine.Index = 2
        Me.MnuUncombine.Text = "Uncombine"
        '
        'MnuDel
        '
        Me.MnuDel.Index = 12
        Me.MnuDel.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuRemCB, Me.MnuRemAll})
        Me.MnuDel.Text = "Delete"
        '
        'MnuRemCB
        '
        Me.MnuRemCB.Index = 0
        Me.MnuRemCB.Text = "Remove from this clipboard"
        '
        'MnuRemAll
        '
        Me.MnuRemAll.Index = 1
        Me.MnuRemAll.Text = "Remove from entire case"
        '
        'MnuRepertorise
        '
        Me.MnuRepertorise.Index = 13
        Me.MnuRepertorise.Text = "Repertorise"
        '
        'MnuTranslate
        '
        Me.MnuTranslate.Index = 14
        Me.MnuTranslate.Text = "Translate"
        '
        'MnuMultiMedia
        '
        Me.MnuMultiMedia.Index = 15
        Me.MnuMultiMedia.Text = "Multimedia"
        '
        'MnuMyRep
        '
        Me.MnuMyRep.Index = 16
        Me.MnuMyRep.Text = "My Repertory"
        '
        'MnuFindMM
        '
        Me.MnuFindMM.Index = 17
        Me.MnuFindMM.Text = "Find in Materia Medica"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.Tsdd1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 305)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1118, 30)
        Me.StatusStrip1.TabIndex = 42
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(990, 24)
        Me.ToolStripStatusLabel1.Spring = True
        '
        'Tsdd1
        '
        Me.Tsdd1.Image = CType(resources.GetObject("Tsdd1.Image"), System.Drawing.Image)
        Me.Tsdd1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tsdd1.Name = "Tsdd1"
        Me.Tsdd1.ShowDropDownArrow = False
        Me.Tsdd1.Size = New System.Drawing.Size(113, 28)
        Me.Tsdd1.Text = "Preferences"
        Me.Tsdd1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 59)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(77, 246)
        Me.Panel2.TabIndex = 43
        '
        'ToolStrip2
        '
        Me.ToolStrip2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ToolStrip2.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsbMoveUp, Me.TsbMoveDown, Me.TsbSelect, Me.TsbDelete, Me.TsbRep, Me.TsbCopy, Me.TsbCombine, Me.TsbUncombine, Me.TsbCaus, Me.TsbElim, Me.TsbRuleOut, Me.TsbWt, Me.TsbPrint, Me.TsbShow, Me.TsbHide, Me.TsbUndo, Me.TsbFam, Me.TsbImport})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(1118, 59)
        Me.ToolStrip2.TabIndex = 47
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'TsbMoveUp
        '
        Me.TsbMoveUp.Image = CType(resources.GetObject("TsbMoveUp.Image"), System.Drawing.Image)
        Me.TsbMoveUp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbMoveUp.Name = "TsbMoveUp"
        Me.TsbMoveUp.Size = New System.Drawing.Size(85, 56)
        Me.TsbMoveUp.Text = "Move up"
        Me.TsbMoveUp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbMoveDown
        '
        Me.TsbMoveDown.Image = CType(resources.GetObject("TsbMoveDown.Image"), System.Drawing.Image)
        Me.TsbMoveDown.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbMoveDown.Name = "TsbMoveDown"
        Me.TsbMoveDown.Size = New System.Drawing.Size(109, 56)
        Me.TsbMoveDown.Text = "Move down"
        Me.TsbMoveDown.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbSelect
        '
        Me.TsbSelect.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmSelect, Me.TsmSelectAll, Me.TsmSelectNone})
        Me.TsbSelect.Image = CType(resources.GetObject("TsbSelect.Image"), System.Drawing.Image)
        Me.TsbSelect.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbSelect.Name = "TsbSelect"
        Me.TsbSelect.Size = New System.Drawing.Size(81, 56)
        Me.TsbSelect.Text = "Select"
        Me.TsbSelect.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsmSelect
        '
        Me.TsmSelect.Name = "TsmSelect"
        Me.TsmSelect.Size = New System.Drawing.Size(193, 26)
        Me.TsmSelect.Text = "Select"
        '
        'TsmSelectAll
        '
        Me.TsmSelectAll.Name = "TsmSelectAll"
        Me.TsmSelectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.TsmSelectAll.ShowShortcutKeys = False
        Me.TsmSelectAll.Size = New System.Drawing.Size(193, 26)
        Me.TsmSelectAll.Text = "Select all"
        '
        'TsmSelectNone
        '
        Me.TsmSelectNone.Name = "TsmSelectNone"
        Me.TsmSelectNone.Size = New System.Drawing.Size(193, 26)
        Me.TsmSelectNone.Text = "Select none"
        '
        'TsbDelete
        '
        Me.TsbDelete.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteCurrentToolStripMenuItem, Me.DeleteAllToolStripMenuItem, Me.DeleteAllRubricsFromAllClipboardsToolStripMenuItem})
        Me.TsbDelete.Image = CType(resources.GetObject("TsbDelete.Image"), System.Drawing.Image)
        Me.TsbDelete.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbDelete.Name = "TsbDelete"
        Me.TsbDelete.Size = New System.Drawing.Size(83, 56)
        Me.TsbDelete.Text = "Delete"
        Me.TsbDelete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'DeleteCurrentToolStripMenuItem
        '
        Me.DeleteCurrentToolStripMenuItem.Name = "DeleteCurrentToolStripMenuItem"
        Me.DeleteCurrentToolStripMenuItem.Size = New System.Drawing.Size(404, 26)
        Me.DeleteCurrentToolStripMenuItem.Text = "Delete current"
        '
        'DeleteAllToolStripMenuItem
        '
        Me.DeleteAllToolStripMenuItem.Name = "DeleteAllToolStripMenuItem"
        Me.DeleteAllToolStripMenuItem.Size = New System.Drawing.Size(404, 26)
        Me.DeleteAllToolStripMenuItem.Text = "Delete all"
        '
        'DeleteAllRubricsFromAllClipboardsToolStripMenuItem
        '
        Me.DeleteAllRubricsFromAllClipboardsToolStripMenuItem.Name = "DeleteAllRubricsFromAllClipboardsToolStripMenuItem"
        Me.DeleteAllRubricsFromAllClipboardsToolStripMenuItem.Size = New System.Drawing.Size(404, 26)
        Me.DeleteAllRubricsFromAllClipboardsToolStripMenuItem.Text = "Delete all rubrics from all clipboards"
        '
        'TsbRep
        '
        Me.TsbRep.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChartToolStripMenuItem, Me.FamiliesToolStripMenuItem})
        Me.TsbRep.Image = CType(resources.GetObject("TsbRep.Image"), System.Drawing.Image)
        Me.TsbRep.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbRep.Name = "TsbRep"
        Me.TsbRep.Size = New System.Drawing.Size(126, 56)
        Me.TsbRep.Text = "Repertorise"
        Me.TsbRep.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ChartToolStripMenuItem
        '
        Me.ChartToolStripMenuItem.Name = "ChartToolStripMenuItem"
        Me.ChartToolStripMenuItem.Size = New System.Drawing.Size(211, 26)
        Me.ChartToolStripMenuItem.Text = "Chart"
        '
        'FamiliesToolStripMenuItem
        '
        Me.FamiliesToolStripMenuItem.Name = "FamiliesToolStripMenuItem"
        Me.FamiliesToolStripMenuItem.Size = New System.Drawing.Size(211, 26)
        Me.FamiliesToolStripMenuItem.Text = "Multi-analysis"
        '
        'TsbCopy
        '
        Me.TsbCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmCopy, Me.TsmCopyRubric})
        Me.TsbCopy.Image = CType(resources.GetObject("TsbCopy.Image"), System.Drawing.Image)
        Me.TsbCopy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbCopy.Name = "TsbCopy"
        Me.TsbCopy.Size = New System.Drawing.Size(71, 56)
        Me.TsbCopy.Text = "Copy"
        Me.TsbCopy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsmCopy
        '
        Me.TsmCopy.Name = "TsmCopy"
        Me.TsmCopy.Size = New System.Drawing.Size(191, 26)
        Me.TsmCopy.Text = "Copy all"
        '
        'TsmCopyRubric
        '
        Me.TsmCopyRubric.Name = "TsmCopyRubric"
        Me.TsmCopyRubric.Size = New System.Drawing.Size(191, 26)
        Me.TsmCopyRubric.Text = "Copy rubric"
        '
        'TsbCombine
        '
        Me.TsbCombine.Image = CType(resources.GetObject("TsbCombine.Image"), System.Drawing.Image)
        Me.TsbCombine.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbCombine.Name = "TsbCombine"
        Me.TsbCombine.Size = New System.Drawing.Size(89, 56)
        Me.TsbCombine.Text = "Combine"
        Me.TsbCombine.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbUncombine
        '
        Me.TsbUncombine.Image = CType(resources.GetObject("TsbUncombine.Image"), System.Drawing.Image)
        Me.TsbUncombine.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbUncombine.Name = "TsbUncombine"
        Me.TsbUncombine.Size = New System.Drawing.Size(109, 56)
        Me.TsbUncombine.Text = "Uncombine"
        Me.TsbUncombine.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbCaus
        '
        Me.TsbCaus.Image = CType(resources.GetObject("TsbCaus.Image"), System.Drawing.Image)
        Me.TsbCaus.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbCaus.Name = "TsbCaus"
        Me.TsbCaus.Size = New System.Drawing.Size(97, 56)
        Me.TsbCaus.Text = "Causative"
        Me.TsbCaus.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbElim
        '
        Me.TsbElim.Image = CType(resources.GetObject("TsbElim.Image"), System.Drawing.Image)
        Me.TsbElim.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbElim.Name = "TsbElim"
        Me.TsbElim.Size = New System.Drawing.Size(109, 56)
        Me.TsbElim.Text = "Eliminative"
        Me.TsbElim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbRuleOut
        '
        Me.TsbRuleOut.Image = CType(resources.GetObject("TsbRuleOut.Image"), System.Drawing.Image)
        Me.TsbRuleOut.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbRuleOut.Name = "TsbRuleOut"
        Me.TsbRuleOut.Size = New System.Drawing.Size(88, 56)
        Me.TsbRuleOut.Text = "Rule Out"
        Me.TsbRuleOut.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbWt
        '
        Me.TsbWt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmWt0, Me.TsmWt1, Me.TsmWt2, Me.TsmWt3, Me.TsmWt4, Me.TsmWt5})
        Me.TsbWt.Image = CType(resources.GetObject("TsbWt.Image"), System.Drawing.Image)
        Me.TsbWt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbWt.Name = "TsbWt"
        Me.TsbWt.Size = New System.Drawing.Size(88, 56)
        Me.TsbWt.Tag = "1"
        Me.TsbWt.Text = "Weight"
        Me.TsbWt.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsmWt0
        '
        Me.TsmWt0.Name = "TsmWt0"
        Me.TsmWt0.Size = New System.Drawing.Size(169, 26)
        Me.TsmWt0.Tag = "0"
        Me.TsmWt0.Text = "Weight 0"
        '
        'TsmWt1
        '
        Me.TsmWt1.Name = "TsmWt1"
        Me.TsmWt1.Size = New System.Drawing.Size(169, 26)
        Me.TsmWt1.Tag = "1"
        Me.TsmWt1.Text = "Weight 1"
        '
        'TsmWt2
        '
        Me.TsmWt2.Name = "TsmWt2"
        Me.TsmWt2.Size = New System.Drawing.Size(169, 26)
        Me.TsmWt2.Tag = "2"
        Me.TsmWt2.Text = "Weight 2"
        '
        'TsmWt3
        '
        Me.TsmWt3.Name = "TsmWt3"
        Me.TsmWt3.Size = New System.Drawing.Size(169, 26)
        Me.TsmWt3.Tag = "3"
        Me.TsmWt3.Text = "Weight 3"
        '
        'TsmWt4
        '
        Me.TsmWt4.Name = "TsmWt4"
        Me.TsmWt4.Size = New System.Drawing.Size(169, 26)
        Me.TsmWt4.Tag = "4"
        Me.TsmWt4.Text = "Weight 4"
        '
        'TsmWt5
        '
        Me.TsmWt5.Name = "TsmWt5"
        Me.TsmWt5.Size = New System.Drawing.Size(169, 26)
        Me.TsmWt5.Tag = "5"
        Me.TsmWt5.Text = "Weight 5"
        '
        'TsbPrint
        '
        Me.TsbPrint.Image = CType(resources.GetObject("TsbPrint.Image"), System.Drawing.Image)
        Me.TsbPrint.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbPrint.Name = "TsbPrint"
        Me.TsbPrint.Size = New System.Drawing.Size(53, 56)
        Me.TsbPrint.Text = "Print"
        Me.TsbPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbShow
        '
        Me.TsbShow.Image = CType(resources.GetObject("TsbShow.Image"), System.Drawing.Image)
        Me.TsbShow.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbShow.Name = "TsbShow"
        Me.TsbShow.Size = New System.Drawing.Size(83, 56)
        Me.TsbShow.Text = "Show rx"
        Me.TsbShow.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbHide
        '
        Me.TsbHide.Image = CType(resources.GetObject("TsbHide.Image"), System.Drawing.Image)
        Me.TsbHide.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbHide.Name = "TsbHide"
        Me.TsbHide.Size = New System.Drawing.Size(75, 56)
        Me.TsbHide.Text = "Hide rx"
        Me.TsbHide.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TsbHide.Visible = False
        '
        'TsbUndo
        '
        Me.TsbUndo.Image = CType(resources.GetObject("TsbUndo.Image"), System.Drawing.Image)
        Me.TsbUndo.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbUndo.Name = "TsbUndo"
        Me.TsbUndo.Size = New System.Drawing.Size(57, 56)
        Me.TsbUndo.Text = "Undo"
        Me.TsbUndo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbFam
        '
        Me.TsbFam.Image = CType(resources.GetObject("TsbFam.Image"), System.Drawing.Image)
        Me.TsbFam.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbFam.Name = "TsbFam"
        Me.TsbFam.Size = New System.Drawing.Size(83, 56)
        Me.TsbFam.Text = "Families"
        Me.TsbFam.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbImport
        '
        Me.TsbImport.Image = CType(resources.GetObject("TsbImport.Image"), System.Drawing.Image)
        Me.TsbImport.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TsbImport.Name = "TsbImport"
        Me.TsbImport.Size = New System.Drawing.Size(73, 56)
        Me.TsbImport.Text = "Import"
        Me.TsbImport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TsbImport.Visible = False
        '
        'FrmClip
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(1118, 335)
        Me.Controls.Add(Me.PicClips)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.TxtDrag)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.StatusStrip1)
        Me.MinimumSize = New System.Drawing.Size(576, 208)
        Me.Name = "FrmClip"
        Me.Text = "Clipboard"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.PicRemPopup.ResumeLayout(False)
        Me.PnlRPUTitle.ResumeLayout(False)
        Me.PnlPref.ResumeLayout(False)
        Me.PnlPref.PerformLayout()
        CType(Me.PicDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicClips, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
