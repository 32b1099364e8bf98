<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmDRAVIRIOMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    ' --- the window's frame: menus, toolbars, status line and splitters ---
    Friend WithEvents MainMenu1 As MainMenu
    Friend WithEvents MnuFile As MenuItem
    Friend WithEvents MnuNew As MenuItem
    Friend WithEvents MnuOpen As MenuItem
    Friend WithEvents MnuSave As MenuItem
    Friend WithEvents MnuSaveAs As MenuItem
    Friend WithEvents MenuItem13 As MenuItem
    Friend WithEvents MnuCaseManager As MenuItem
    Friend WithEvents MnuBackup As MenuItem
    Friend WithEvents MnuExit As MenuItem
    Friend WithEvents MnuEdit As MenuItem
    Friend WithEvents MnuUndo As MenuItem
    Friend WithEvents MnuRBBack As MenuItem
    Friend WithEvents MnuSearchTop As MenuItem
    Friend WithEvents MnuSearch As MenuItem
    Friend WithEvents MnuQSearch As MenuItem
    Friend WithEvents MnuCopySearch As MenuItem
    Friend WithEvents MnuFind As MenuItem
    Friend WithEvents MnuStrSrch As MenuItem
    Friend WithEvents MnuBCFind As MenuItem
    Friend WithEvents MnuBkFind As MenuItem
    Friend WithEvents MnuRemSrch As MenuItem
    Friend WithEvents MnuAuthorSearch As MenuItem
    Friend WithEvents MnuCase As MenuItem
    Friend WithEvents MnuClipboards As MenuItem
    Friend WithEvents MnuRepertorise As MenuItem
    Friend WithEvents MnuMultiAn As MenuItem
    Friend WithEvents MnuTools As MenuItem
    Friend WithEvents MnuUserRubric As MenuItem
    Friend WithEvents MnuMyRep As MenuItem
    Friend WithEvents MnuConnections As MenuItem
    Friend WithEvents MnuRubricNotes As MenuItem
    Friend WithEvents MnuInsight As MenuItem
    Friend WithEvents MnuPolarity As MenuItem
    Friend WithEvents MnuKFilter As MenuItem
    Friend WithEvents MnuMultiMedia As MenuItem
    Friend WithEvents MnuOptionsTop As MenuItem
    Friend WithEvents MnuOptions As MenuItem
    Friend WithEvents MnuAppearance As MenuItem
    Friend WithEvents MnuColourset As MenuItem
    Friend WithEvents MnuHelp As MenuItem
    Friend WithEvents MnuHelpContents As MenuItem
    Friend WithEvents MnuRegister As MenuItem
    Friend WithEvents MnuUpdate As MenuItem
    Friend WithEvents MnuManual As MenuItem
    Friend WithEvents MnuFAQ As MenuItem
    Friend WithEvents MnuVidsTuts As MenuItem
    Friend WithEvents MnuNotes As MenuItem
    Friend WithEvents MnuMoreInfo As MenuItem

    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents TsbNew As ToolStripButton
    Friend WithEvents TsbOpen As ToolStripButton
    Friend WithEvents TsbSave As ToolStripButton
    Friend WithEvents TsbSearch As ToolStripButton
    Friend WithEvents TsbQSearch As ToolStripButton
    Friend WithEvents TsbRemSrch As ToolStripButton
    Friend WithEvents TsbFind As ToolStripButton
    Friend WithEvents TsbMM As ToolStripButton
    Friend WithEvents TsddRepertorise As ToolStripDropDownButton
    Friend WithEvents TsbRepMultiAn As ToolStripButton
    Friend WithEvents TsbUndo As ToolStripButton
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents SRepLabel As ToolStripStatusLabel
    Friend WithEvents SplitConClip As SplitContainer
    Friend WithEvents SplitConMain As SplitContainer
    Friend WithEvents SplitConCentre As SplitContainer
    Friend WithEvents ImageList48 As ImageList

    ' --- left: the clipboards strip and the trees, one tab each (nTabCtlIndex = tab index + 1) ---
    Friend WithEvents PicClips As PictureBox
    Friend WithEvents TabControl2 As TabControl
    Friend WithEvents TabRep As TabPage
    Friend WithEvents TabMM As TabPage
    Friend WithEvents TabRx As TabPage
    Friend WithEvents TabDict As TabPage
    Friend WithEvents TabSearch As TabPage
    Friend WithEvents TabNotes As TabPage
    Friend WithEvents TreeView1 As TreeView
    Friend WithEvents TreeView2 As TreeView
    Friend WithEvents TreeView3 As TreeView
    Friend WithEvents TreeView4 As TreeView
    Friend WithEvents TreeView5 As TreeView
    Friend WithEvents TvwMMSearch As TreeView
    Friend WithEvents TreeView6 As TreeView

    ' --- centre: the pane that shows what the tab's tree selects ---
    Friend WithEvents Panel1 As Panel
    Friend WithEvents PnlRep As Panel
    Friend WithEvents PicDisplay As PictureBox
    Friend WithEvents VScrollBar1 As VScrollBar
    Friend WithEvents LblRepDragDrop As Label
    Friend WithEvents PnlExplorer As Panel
    Friend WithEvents PnlExpNode As Panel
    Friend WithEvents VScrollBar2 As VScrollBar
    Friend WithEvents PnlMM As Panel
    Friend WithEvents RtbMM1 As RichTextBoxEx
    Friend WithEvents RtbMM2 As RichTextBoxEx
    Friend WithEvents PnlRx As Panel
    Friend WithEvents SplitRx As SplitContainer
    Friend WithEvents RTBRx1 As RichTextBoxEx
    Friend WithEvents RTBRx2 As RichTextBoxEx
    Friend WithEvents PnlQRep As Panel
    Friend WithEvents PicWizard As PictureBox
    Friend WithEvents PicImage As PictureBox
    Friend WithEvents PicRecord As PictureBox
    Friend WithEvents PicRemPopup As PictureBox

    ' --- right: remedy information and the visits of the patient being repertorised ---
    Friend WithEvents TabControl3 As TabControl
    Friend WithEvents TabRemedy As TabPage
    Friend WithEvents TabVisits As TabPage
    Friend WithEvents UcRemedy1 As UCRemedy
    Friend WithEvents PnlVisits As Panel
    Friend WithEvents LstVisits As ListBox

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainMenu1 = New MainMenu(Me.components)
        Me.MnuFile = New MenuItem()
        Me.MnuNew = New MenuItem()
        Me.MnuOpen = New MenuItem()
        Me.MnuSave = New MenuItem()
        Me.MnuSaveAs = New MenuItem()
        Me.MenuItem13 = New MenuItem()
        Me.MnuCaseManager = New MenuItem()
        Me.MnuBackup = New MenuItem()
        Me.MnuExit = New MenuItem()
        Me.MnuEdit = New MenuItem()
        Me.MnuUndo = New MenuItem()
        Me.MnuRBBack = New MenuItem()
        Me.MnuSearchTop = New MenuItem()
        Me.MnuSearch = New MenuItem()
        Me.MnuQSearch = New MenuItem()
        Me.MnuCopySearch = New MenuItem()
        Me.MnuFind = New MenuItem()
        Me.MnuStrSrch = New MenuItem()
        Me.MnuBCFind = New MenuItem()
        Me.MnuBkFind = New MenuItem()
        Me.MnuRemSrch = New MenuItem()
        Me.MnuAuthorSearch = New MenuItem()
        Me.MnuCase = New MenuItem()
        Me.MnuClipboards = New MenuItem()
        Me.MnuRepertorise = New MenuItem()
        Me.MnuMultiAn = New MenuItem()
        Me.MnuTools = New MenuItem()
        Me.MnuUserRubric = New MenuItem()
        Me.MnuMyRep = New MenuItem()
        Me.MnuConnections = New MenuItem()
        Me.MnuRubricNotes = New MenuItem()
        Me.MnuInsight = New MenuItem()
        Me.MnuPolarity = New MenuItem()
        Me.MnuKFilter = New MenuItem()
        Me.MnuMultiMedia = New MenuItem()
        Me.MnuOptionsTop = New MenuItem()
        Me.MnuOptions = New MenuItem()
        Me.MnuAppearance = New MenuItem()
        Me.MnuColourset = New MenuItem()
        Me.MnuHelp = New MenuItem()
        Me.MnuHelpContents = New MenuItem()
        Me.MnuRegister = New MenuItem()
        Me.MnuUpdate = New MenuItem()
        Me.MnuManual = New MenuItem()
        Me.MnuFAQ = New MenuItem()
        Me.MnuVidsTuts = New MenuItem()
        Me.MnuNotes = New MenuItem()
        Me.MnuMoreInfo = New MenuItem()
        Me.ToolStrip1 = New ToolStrip()
        Me.TsbNew = New ToolStripButton()
        Me.TsbOpen = New ToolStripButton()
        Me.TsbSave = New ToolStripButton()
        Me.TsbSearch = New ToolStripButton()
        Me.TsbQSearch = New ToolStripButton()
        Me.TsbRemSrch = New ToolStripButton()
        Me.TsbFind = New ToolStripButton()
        Me.TsbMM = New ToolStripButton()
        Me.TsddRepertorise = New ToolStripDropDownButton()
        Me.TsbRepMultiAn = New ToolStripButton()
        Me.TsbUndo = New ToolStripButton()
        Me.ToolStrip2 = New ToolStrip()
        Me.StatusStrip1 = New StatusStrip()
        Me.SRepLabel = New ToolStripStatusLabel()
        Me.SplitConClip = New SplitContainer()
        Me.SplitConMain = New SplitContainer()
        Me.SplitConCentre = New SplitContainer()
        Me.ImageList48 = New ImageList(Me.components)
        Me.PicClips = New PictureBox()
        Me.TabControl2 = New TabControl()
        Me.TabRep = New TabPage()
        Me.TabMM = New TabPage()
        Me.TabRx = New TabPage()
        Me.TabDict = New TabPage()
        Me.TabSearch = New TabPage()
        Me.TabNotes = New TabPage()
        Me.TreeView1 = New TreeView()
        Me.TreeView2 = New TreeView()
        Me.TreeView3 = New TreeView()
        Me.TreeView4 = New TreeView()
        Me.TreeView5 = New TreeView()
        Me.TvwMMSearch = New TreeView()
        Me.TreeView6 = New TreeView()
        Me.Panel1 = New Panel()
        Me.PnlRep = New Panel()
        Me.PicDisplay = New PictureBox()
        Me.VScrollBar1 = New VScrollBar()
        Me.LblRepDragDrop = New Label()
        Me.PnlExplorer = New Panel()
        Me.PnlExpNode = New Panel()
        Me.VScrollBar2 = New VScrollBar()
        Me.PnlMM = New Panel()
        Me.RtbMM1 = New RichTextBoxEx()
        Me.RtbMM2 = New RichTextBoxEx()
        Me.PnlRx = New Panel()
        Me.SplitRx = New SplitContainer()
        Me.RTBRx1 = New RichTextBoxEx()
        Me.RTBRx2 = New RichTextBoxEx()
        Me.PnlQRep = New Panel()
        Me.PicWizard = New PictureBox()
        Me.PicImage = New PictureBox()
        Me.PicRecord = New PictureBox()
        Me.PicRemPopup = New PictureBox()
        Me.TabControl3 = New TabControl()
        Me.TabRemedy = New TabPage()
        Me.TabVisits = New TabPage()
        Me.UcRemedy1 = New UCRemedy()
        Me.PnlVisits = New Panel()
        Me.LstVisits = New ListBox()
        Me.SplitConClip.Panel1.SuspendLayout()
        Me.SplitConClip.Panel2.SuspendLayout()
        Me.SplitConClip.SuspendLayout()
        Me.SplitConMain.Panel1.SuspendLayout()
        Me.SplitConMain.Panel2.SuspendLayout()
        Me.SplitConMain.SuspendLayout()
        Me.SplitConCentre.Panel1.SuspendLayout()
        Me.SplitConCentre.Panel2.SuspendLayout()
        Me.SplitConCentre.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1: File, Edit, Search, Case, Tools, Options, Help
        '
        Me.MainMenu1.MenuItems.AddRange(New MenuItem() {Me.MnuFile, Me.MnuEdit, Me.MnuSearchTop, Me.MnuCase, Me.MnuTools, Me.MnuOptionsTop, Me.MnuHelp})
        Me.MnuFile.Text = "&File"
        Me.MnuFile.MenuItems.AddRange(New MenuItem() {Me.MnuNew, Me.MnuOpen, Me.MnuSave, Me.MnuSaveAs, Me.MenuItem13, New MenuItem("-"), Me.MnuCaseManager, Me.MnuBackup, New MenuItem("-"), Me.MnuExit})
        Me.MnuNew.Text = "&New case"
        Me.MnuNew.Shortcut = Shortcut.CtrlN
        Me.MnuOpen.Text = "&Open case..."
        Me.MnuOpen.Shortcut = Shortcut.CtrlO
        Me.MnuSave.Text = "&Save case"
        Me.MnuSave.Shortcut = Shortcut.CtrlS
        Me.MnuSaveAs.Text = "Save case &as..."
        Me.MenuItem13.Text = "&Recent cases"
        Me.MnuCaseManager.Text = "Case &manager (patients and visits)"
        Me.MnuBackup.Text = "&Backup and restore..."
        Me.MnuExit.Text = "E&xit"
        Me.MnuEdit.Text = "&Edit"
        Me.MnuEdit.MenuItems.AddRange(New MenuItem() {Me.MnuUndo, Me.MnuRBBack})
        Me.MnuUndo.Text = "&Undo jump"
        Me.MnuUndo.Enabled = False
        Me.MnuRBBack.Text = "&Back to"
        Me.MnuSearchTop.Text = "&Search"
        Me.MnuSearchTop.MenuItems.AddRange(New MenuItem() {Me.MnuSearch, Me.MnuQSearch, Me.MnuCopySearch, Me.MnuFind, Me.MnuStrSrch, Me.MnuBCFind, Me.MnuBkFind, New MenuItem("-"), Me.MnuRemSrch, Me.MnuAuthorSearch})
        Me.MnuSearch.Text = "&Search..."
        Me.MnuSearch.Shortcut = Shortcut.F3
        Me.MnuQSearch.Text = "&Quick search..."
        Me.MnuQSearch.Shortcut = Shortcut.CtrlQ
        Me.MnuCopySearch.Text = "&Combine the search results into a clipboard..."
        Me.MnuFind.Text = "&Find in page..."
        Me.MnuFind.Shortcut = Shortcut.CtrlF
        Me.MnuStrSrch.Text = "S&tructured find..."
        Me.MnuBCFind.Text = "Go to &chapter..."
        Me.MnuBkFind.Text = "Go to &book..."
        Me.MnuRemSrch.Text = "&Remedy search and compare..."
        Me.MnuAuthorSearch.Text = "&Author search..."
        Me.MnuCase.Text = "&Case"
        Me.MnuCase.MenuItems.AddRange(New MenuItem() {Me.MnuClipboards, Me.MnuRepertorise, Me.MnuMultiAn})
        Me.MnuClipboards.Text = "&Clipboards"
        Me.MnuRepertorise.Text = "&Repertorise"
        Me.MnuMultiAn.Text = "&Multi-clipboard analysis"
        Me.MnuTools.Text = "&Tools"
        Me.MnuTools.MenuItems.AddRange(New MenuItem() {Me.MnuUserRubric, Me.MnuMyRep, Me.MnuConnections, Me.MnuRubricNotes, New MenuItem("-"), Me.MnuInsight, Me.MnuPolarity, Me.MnuKFilter, Me.MnuMultiMedia})
        Me.MnuUserRubric.Text = "&Edit rubrics (Rep Changes)..."
        Me.MnuMyRep.Text = "&My Repertory..."
        Me.MnuConnections.Text = "My &Connections..."
        Me.MnuRubricNotes.Text = "Rubric &notes..."
        Me.MnuInsight.Text = "&Insights..."
        Me.MnuPolarity.Text = "&Polarity..."
        Me.MnuKFilter.Text = "&Kingdom filter..."
        Me.MnuMultiMedia.Text = "M&ultimedia..."
        Me.MnuOptionsTop.Text = "&Options"
        Me.MnuOptionsTop.MenuItems.AddRange(New MenuItem() {Me.MnuOptions, Me.MnuAppearance, Me.MnuColourset})
        Me.MnuOptions.Text = "&Options..."
        Me.MnuAppearance.Text = "&Appearance..."
        Me.MnuColourset.Text = "&Colour themes..."
        Me.MnuHelp.Text = "&Help"
        Me.MnuHelp.MenuItems.AddRange(New MenuItem() {Me.MnuHelpContents, Me.MnuManual, Me.MnuFAQ, Me.MnuVidsTuts, Me.MnuNotes, Me.MnuMoreInfo, Me.MnuRegister, Me.MnuUpdate})
        Me.MnuHelpContents.Text = "&Contents"
        Me.MnuHelpContents.Shortcut = Shortcut.F1
        Me.MnuRegister.Text = "&Register..."
        Me.MnuUpdate.Text = "Check for &updates..."
        Me.MnuManual.Text = "&Manual"
        Me.MnuFAQ.Text = "&FAQ"
        Me.MnuVidsTuts.Text = "&Videos and tutorials"
        Me.MnuNotes.Text = "&Notes"
        Me.MnuMoreInfo.Text = "More &information"
        '
        'ToolStrip1: the main toolbar
        '
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Dock = DockStyle.Top
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.TsbNew, Me.TsbOpen, Me.TsbSave, New ToolStripSeparator(), Me.TsbSearch, Me.TsbQSearch, Me.TsbRemSrch, Me.TsbFind, New ToolStripSeparator(), Me.TsbMM, Me.TsddRepertorise, Me.TsbRepMultiAn, Me.TsbUndo})
        Me.TsbNew.Name = "TsbNew"
        Me.TsbNew.Text = "New"
        Me.TsbOpen.Name = "TsbOpen"
        Me.TsbOpen.Text = "Open"
        Me.TsbSave.Name = "TsbSave"
        Me.TsbSave.Text = "Save"
        Me.TsbSearch.Name = "TsbSearch"
        Me.TsbSearch.Text = "Search"
        Me.TsbQSearch.Name = "TsbQSearch"
        Me.TsbQSearch.Text = "Quick search"
        Me.TsbRemSrch.Name = "TsbRemSrch"
        Me.TsbRemSrch.Text = "Remedies"
        Me.TsbFind.Name = "TsbFind"
        Me.TsbFind.Text = "Find"
        Me.TsbMM.Name = "TsbMM"
        Me.TsbMM.Text = "Cases"
        Me.TsbMM.ToolTipText = "Case manager"
        Me.TsddRepertorise.Name = "TsddRepertorise"
        Me.TsddRepertorise.Text = "Repertorise"
        Me.TsddRepertorise.Enabled = False
        Me.TsbRepMultiAn.Name = "TsbRepMultiAn"
        Me.TsbRepMultiAn.Text = "Multi-analysis"
        Me.TsbRepMultiAn.Enabled = False
        Me.TsbUndo.Name = "TsbUndo"
        Me.TsbUndo.Text = "Undo"
        Me.TsbUndo.Enabled = False
        '
        'ToolStrip2: one button per view, in tab order (filled in code)
        '
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Dock = DockStyle.Top
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Items.Add(Me.SRepLabel)
        Me.SRepLabel.Name = "SRepLabel"
        Me.SRepLabel.Spring = True
        Me.SRepLabel.TextAlign = ContentAlignment.MiddleLeft
        '
        'ImageList48: the clipboard weight icons FrmClip draws (entries 30 to 37); filled in code
        '
        Me.ImageList48.ColorDepth = ColorDepth.Depth32Bit
        Me.ImageList48.ImageSize = New Size(16, 16)
        '
        'SplitConClip: the clipboards strip above the work area
        '
        Me.SplitConClip.Name = "SplitConClip"
        Me.SplitConClip.Dock = DockStyle.Fill
        Me.SplitConClip.Orientation = Orientation.Horizontal
        Me.SplitConClip.FixedPanel = FixedPanel.Panel1
        Me.SplitConClip.Panel1.Controls.Add(Me.PicClips)
        Me.SplitConClip.Panel2.Controls.Add(Me.SplitConMain)
        Me.PicClips.Name = "PicClips"
        Me.PicClips.Dock = DockStyle.Fill
        Me.PicClips.BackColor = SystemColors.Control
        Me.PicClips.AllowDrop = True
        '
        'SplitConMain: the trees on the left, the panes on the right
        '
        Me.SplitConMain.Name = "SplitConMain"
        Me.SplitConMain.Dock = DockStyle.Fill
        Me.SplitConMain.FixedPanel = FixedPanel.Panel1
        Me.SplitConMain.Panel1.Controls.Add(Me.TabControl2)
        Me.SplitConMain.Panel2.Controls.Add(Me.SplitConCentre)
        '
        'TabControl2: tab index + 1 = nTabCtlIndex (1 repertory, 2 materia medica, 3 remedies,
        '4 dictionary, 5 search results, 6 My Notes and the materia medica of one remedy)
        '
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.Dock = DockStyle.Fill
        Me.TabControl2.Multiline = True
        Me.TabControl2.TabPages.AddRange(New TabPage() {Me.TabRep, Me.TabMM, Me.TabRx, Me.TabDict, Me.TabSearch, Me.TabNotes})
        Me.TabRep.Text = "Repertory"
        Me.TabRep.Controls.Add(Me.TreeView1)
        Me.TabMM.Text = "Materia medica"
        Me.TabMM.Controls.Add(Me.TreeView2)
        Me.TabRx.Text = "Remedies"
        Me.TabRx.Controls.Add(Me.TreeView3)
        Me.TabDict.Text = "Dictionary"
        Me.TabDict.Controls.Add(Me.TreeView4)
        Me.TabSearch.Text = "Search"
        Me.TabSearch.Controls.Add(Me.TreeView5)
        Me.TabSearch.Controls.Add(Me.TvwMMSearch)
        Me.TabNotes.Text = "My Notes"
        Me.TabNotes.Controls.Add(Me.TreeView6)
        For Each tv As TreeView In New TreeView() {Me.TreeView1, Me.TreeView2, Me.TreeView3, Me.TreeView4, Me.TreeView5, Me.TvwMMSearch, Me.TreeView6}
            tv.Dock = DockStyle.Fill
            tv.HideSelection = False
            tv.PathSeparator = "\"
        Next
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView2.Name = "TreeView2"
        Me.TreeView3.Name = "TreeView3"
        Me.TreeView4.Name = "TreeView4"
        Me.TreeView5.Name = "TreeView5"
        Me.TvwMMSearch.Name = "TvwMMSearch"
        Me.TvwMMSearch.Visible = False
        Me.TreeView6.Name = "TreeView6"
        '
        'SplitConCentre: the pane in the middle, remedy information on the right
        '
        Me.SplitConCentre.Name = "SplitConCentre"
        Me.SplitConCentre.Dock = DockStyle.Fill
        Me.SplitConCentre.FixedPanel = FixedPanel.Panel2
        Me.SplitConCentre.Panel1.Controls.Add(Me.Panel1)
        Me.SplitConCentre.Panel2.Controls.Add(Me.TabControl3)
        '
        'Panel1: hosts one pane at a time (SetDisplay)
        '
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Dock = DockStyle.Fill
        Me.Panel1.Controls.AddRange(New Control() {Me.PnlRep, Me.PnlExplorer, Me.PnlMM, Me.RtbMM2, Me.PnlRx, Me.PnlQRep, Me.PicWizard, Me.PicImage, Me.PicRemPopup, Me.PicRecord})
        ' repertory rubrics and search results
        Me.PnlRep.Name = "PnlRep"
        Me.PnlRep.Dock = DockStyle.Fill
        Me.PnlRep.Controls.Add(Me.PicDisplay)
        Me.PnlRep.Controls.Add(Me.VScrollBar1)
        Me.PnlRep.Controls.Add(Me.LblRepDragDrop)
        Me.PicDisplay.Name = "PicDisplay"
        Me.PicDisplay.Dock = DockStyle.Fill
        Me.PicDisplay.BackColor = Color.White
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Dock = DockStyle.Right
        Me.VScrollBar1.LargeChange = 5
        Me.LblRepDragDrop.Name = "LblRepDragDrop"
        Me.LblRepDragDrop.Dock = DockStyle.Top
        Me.LblRepDragDrop.Text = "Double-click a rubric, or drag it onto a clipboard above, to copy it"
        Me.LblRepDragDrop.Visible = False
        ' the hierarchical explorer of a chapter (compressed rubrics)
        Me.PnlExplorer.Name = "PnlExplorer"
        Me.PnlExplorer.Dock = DockStyle.Fill
        Me.PnlExplorer.BackColor = Color.White
        Me.PnlExplorer.TabStop = True
        Me.PnlExplorer.Visible = False
        Me.PnlExplorer.Controls.Add(Me.VScrollBar2)
        Me.PnlExplorer.Controls.Add(Me.PnlExpNode)
        Me.PnlExpNode.Name = "PnlExpNode"
        Me.PnlExpNode.Dock = DockStyle.Top
        Me.PnlExpNode.Height = 24
        Me.VScrollBar2.Name = "VScrollBar2"
        Me.VScrollBar2.Dock = DockStyle.Right
        ' materia medica and My Notes text
        Me.PnlMM.Name = "PnlMM"
        Me.PnlMM.Dock = DockStyle.Fill
        Me.PnlMM.Visible = False
        Me.PnlMM.Controls.Add(Me.RtbMM1)
        Me.RtbMM1.Name = "RtbMM1"
        Me.RtbMM1.Dock = DockStyle.Fill
        Me.RtbMM2.Name = "RtbMM2"
        Me.RtbMM2.Dock = DockStyle.Fill
        Me.RtbMM2.ReadOnly = True
        Me.RtbMM2.Visible = False
        ' keynotes above, relationships below
        Me.PnlRx.Name = "PnlRx"
        Me.PnlRx.Dock = DockStyle.Fill
        Me.PnlRx.Visible = False
        Me.PnlRx.Controls.Add(Me.SplitRx)
        Me.SplitRx.Name = "SplitRx"
        Me.SplitRx.Dock = DockStyle.Fill
        Me.SplitRx.Orientation = Orientation.Horizontal
        Me.SplitRx.Panel1.Controls.Add(Me.RTBRx1)
        Me.SplitRx.Panel2.Controls.Add(Me.RTBRx2)
        Me.RTBRx1.Name = "RTBRx1"
        Me.RTBRx1.Dock = DockStyle.Fill
        Me.RTBRx2.Name = "RTBRx2"
        Me.RTBRx2.Dock = DockStyle.Fill
        ' panes shown over the others by the module routines
        Me.PnlQRep.Name = "PnlQRep"
        Me.PnlQRep.Dock = DockStyle.Fill
        Me.PnlQRep.Visible = False
        Me.PicWizard.Name = "PicWizard"
        Me.PicWizard.Dock = DockStyle.Fill
        Me.PicWizard.Visible = False
        Me.PicImage.Name = "PicImage"
        Me.PicImage.Dock = DockStyle.Top
        Me.PicImage.Height = 160
        Me.PicImage.SizeMode = PictureBoxSizeMode.Zoom
        Me.PicImage.Visible = False
        Me.PicRemPopup.Name = "PicRemPopup"
        Me.PicRemPopup.Size = New Size(200, 100)
        Me.PicRemPopup.Visible = False
        Me.PicRecord.Name = "PicRecord"
        Me.PicRecord.Size = New Size(16, 16)
        Me.PicRecord.Visible = False
        '
        'TabControl3: remedy information, and the visits of the case
        '
        Me.TabControl3.Name = "TabControl3"
        Me.TabControl3.Dock = DockStyle.Fill
        Me.TabControl3.TabPages.AddRange(New TabPage() {Me.TabRemedy, Me.TabVisits})
        Me.TabRemedy.Text = "Remedy"
        Me.TabRemedy.Controls.Add(Me.UcRemedy1)
        Me.TabVisits.Text = "Visits"
        Me.TabVisits.Enabled = False
        Me.TabVisits.Controls.Add(Me.PnlVisits)
        Me.UcRemedy1.Name = "UcRemedy1"
        Me.UcRemedy1.Dock = DockStyle.Fill
        Me.PnlVisits.Name = "PnlVisits"
        Me.PnlVisits.Dock = DockStyle.Fill
        Me.PnlVisits.Controls.Add(Me.LstVisits)
        Me.LstVisits.Name = "LstVisits"
        Me.LstVisits.Dock = DockStyle.Fill
        Me.LstVisits.IntegralHeight = False
        '
        'FrmDRAVIRIOMain
        '
        Me.ClientSize = New Size(1000, 680)
        Me.Controls.Add(Me.SplitConClip)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Menu = Me.MainMenu1
        Me.KeyPreview = True
        Me.Name = "FrmDRAVIRIOMain"
        Me.Text = "Main"
        Me.WindowState = FormWindowState.Maximized
        Me.SplitConClip.Panel1.ResumeLayout(False)
        Me.SplitConClip.Panel2.ResumeLayout(False)
        Me.SplitConClip.ResumeLayout(False)
        Me.SplitConMain.Panel1.ResumeLayout(False)
        Me.SplitConMain.Panel2.ResumeLayout(False)
        Me.SplitConMain.ResumeLayout(False)
        Me.SplitConCentre.Panel1.ResumeLayout(False)
        Me.SplitConCentre.Panel2.ResumeLayout(False)
        Me.SplitConCentre.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
