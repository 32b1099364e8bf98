Partial Class FrmClip
    Inherits System.Windows.Forms.Form

    Private WithEvents TsmWt1 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TsmWt2 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TsmWt3 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TsmWt4 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TsmWt5 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TsbPrint As System.Windows.Forms.ToolStripButton
    Private WithEvents TsbShow As System.Windows.Forms.ToolStripButton
    Private WithEvents TsbUndo As System.Windows.Forms.ToolStripButton
    Private WithEvents TsbFam As System.Windows.Forms.ToolStripButton
    Private WithEvents TsbImport As System.Windows.Forms.ToolStripButton
    Private WithEvents TsbHide As System.Windows.Forms.ToolStripButton
    Friend WithEvents ChkDefault As System.Windows.Forms.CheckBox
    Friend WithEvents Tsdd1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents MnuTranslate As System.Windows.Forms.MenuItem
    Friend WithEvents BtnPopup As System.Windows.Forms.Button
    Friend WithEvents MnuMoveTop As System.Windows.Forms.MenuItem
    Friend WithEvents MnuMoveBottom As System.Windows.Forms.MenuItem
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
End Class
