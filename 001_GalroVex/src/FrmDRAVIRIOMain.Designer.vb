<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmDRAVIRIOMain
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl2 As TabControl
    Friend WithEvents TabControl3 As TabControl
    Friend WithEvents TreeView1 As TreeView
    Friend WithEvents TreeView2 As TreeView
    Friend WithEvents TreeView3 As TreeView
    Friend WithEvents TreeView4 As TreeView
    Friend WithEvents TreeView5 As TreeView
    Friend WithEvents TreeView6 As TreeView
    Friend WithEvents TvwMMSearch As TreeView
    Friend WithEvents VScrollBar1 As VScrollBar
    Friend WithEvents VScrollBar2 As VScrollBar
    Friend WithEvents RTBRx1 As RichTextBoxEx
    Friend WithEvents RTBRx2 As RichTextBoxEx
    Friend WithEvents RtbMM1 As RichTextBoxEx
    Friend WithEvents RtbMM2 As RichTextBoxEx
    Friend WithEvents PicDisplay As PictureBox
    Friend WithEvents PicClips As PictureBox
    Friend WithEvents PicImage As PictureBox
    Friend WithEvents PicRecord As PictureBox
    Friend WithEvents PicRemPopup As PictureBox
    Friend WithEvents PicWizard As PictureBox
    Friend WithEvents PnlExplorer As Panel
    Friend WithEvents PnlExpNode As Panel
    Friend WithEvents PnlQRep As Panel
    Friend WithEvents PnlVisits As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents ImageList48 As ImageList
    Friend WithEvents LblRepDragDrop As Label
    Friend WithEvents SRepLabel As ToolStripStatusLabel
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents SplitConMain As SplitContainer
    Friend WithEvents SplitConClip As SplitContainer
    Friend WithEvents SplitConCentre As SplitContainer
    Friend WithEvents MainMenu1 As MainMenu
    Friend WithEvents MenuItem13 As MenuItem
    Friend WithEvents MnuRBBack As MenuItem
    Friend WithEvents TsbMM As ToolStripButton
    Friend WithEvents TsbRepMultiAn As ToolStripButton
    Friend WithEvents TsbUndo As ToolStripButton
    Friend WithEvents TsddRepertorise As ToolStripDropDownButton

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl2 = New TabControl()
        Me.TabControl3 = New TabControl()
        Me.TreeView1 = New TreeView()
        Me.TreeView2 = New TreeView()
        Me.TreeView3 = New TreeView()
        Me.TreeView4 = New TreeView()
        Me.TreeView5 = New TreeView()
        Me.TreeView6 = New TreeView()
        Me.TvwMMSearch = New TreeView()
        Me.VScrollBar1 = New VScrollBar()
        Me.VScrollBar2 = New VScrollBar()
        Me.RTBRx1 = New RichTextBoxEx()
        Me.RTBRx2 = New RichTextBoxEx()
        Me.RtbMM1 = New RichTextBoxEx()
        Me.RtbMM2 = New RichTextBoxEx()
        Me.PicDisplay = New PictureBox()
        Me.PicClips = New PictureBox()
        Me.PicImage = New PictureBox()
        Me.PicRecord = New PictureBox()
        Me.PicRemPopup = New PictureBox()
        Me.PicWizard = New PictureBox()
        Me.PnlExplorer = New Panel()
        Me.PnlExpNode = New Panel()
        Me.PnlQRep = New Panel()
        Me.PnlVisits = New Panel()
        Me.Panel1 = New Panel()
        Me.ImageList48 = New ImageList(Me.components)
        Me.LblRepDragDrop = New Label()
        Me.SRepLabel = New ToolStripStatusLabel()
        Me.StatusStrip1 = New StatusStrip()
        Me.ToolStrip1 = New ToolStrip()
        Me.ToolStrip2 = New ToolStrip()
        Me.SplitConMain = New SplitContainer()
        Me.SplitConClip = New SplitContainer()
        Me.SplitConCentre = New SplitContainer()
        Me.MainMenu1 = New MainMenu(Me.components)
        Me.MenuItem13 = New MenuItem()
        Me.MnuRBBack = New MenuItem()
        Me.TsbMM = New ToolStripButton()
        Me.TsbRepMultiAn = New ToolStripButton()
        Me.TsbUndo = New ToolStripButton()
        Me.TsddRepertorise = New ToolStripDropDownButton()
        Me.SuspendLayout()
        Me.StatusStrip1.Items.Add(Me.SRepLabel)
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.TsbMM, Me.TsddRepertorise, Me.TsbRepMultiAn, Me.TsbUndo})
        Me.MainMenu1.MenuItems.AddRange(New MenuItem() {Me.MenuItem13, Me.MnuRBBack})
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Menu = Me.MainMenu1
        Me.Name = "FrmDRAVIRIOMain"
        Me.Text = "Vision"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
