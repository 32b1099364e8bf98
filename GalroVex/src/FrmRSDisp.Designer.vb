Partial Class FrmRSDisp
    Inherits System.Windows.Forms.Form

    Friend WithEvents HScrollBar2 As System.Windows.Forms.HScrollBar
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents PicAna As System.Windows.Forms.Panel
    Friend WithEvents PicSymp As System.Windows.Forms.Panel
    Friend WithEvents PicRem As System.Windows.Forms.Panel
    Friend WithEvents PicData As System.Windows.Forms.Panel
    Friend WithEvents Combo2 As System.Windows.Forms.ComboBox
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents MnuPUShow As System.Windows.Forms.MenuItem
    Friend WithEvents PnlPref As System.Windows.Forms.Panel
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Public WithEvents SSFont1 As System.Windows.Forms.Button
    Public WithEvents SSFont0 As System.Windows.Forms.Button
    Public WithEvents SsBCK8 As System.Windows.Forms.Button
    Public WithEvents SSBck5 As System.Windows.Forms.Button
    Public WithEvents SSBck4 As System.Windows.Forms.Button
    Public WithEvents SsBCK3 As System.Windows.Forms.Button
    Public WithEvents SsBCK2 As System.Windows.Forms.Button
    Public WithEvents SsBCK1 As System.Windows.Forms.Button
    Public WithEvents SsBCK7 As System.Windows.Forms.Button
    Public WithEvents SsBCK6 As System.Windows.Forms.Button
    Public WithEvents SSFont2 As System.Windows.Forms.Button
    Public WithEvents SsBCK0 As System.Windows.Forms.Button
    Friend WithEvents CmRemedy As System.Windows.Forms.ContextMenu
    Friend WithEvents CmMnuRemedyInfo As System.Windows.Forms.MenuItem
    Friend WithEvents CmMnuMatMed As System.Windows.Forms.MenuItem
    Friend WithEvents CmMnuFamily As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFCopyAll As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFCopyRubrics As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFindMM As System.Windows.Forms.MenuItem
    Public WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents PicRemPopup As System.Windows.Forms.Panel
    Friend WithEvents PnlRPUTitle As System.Windows.Forms.Panel
    Friend WithEvents VscRemPopup As System.Windows.Forms.VScrollBar
    Friend WithEvents TmrPopup As System.Windows.Forms.Timer
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripSplitButton1 As System.Windows.Forms.ToolStripSplitButton
End Class
