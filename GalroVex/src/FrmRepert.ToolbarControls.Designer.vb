Partial Class FrmRepert
    Inherits System.Windows.Forms.Form

    Friend WithEvents TsbRuleOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbFindRx As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbRxInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbMMRx As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbFamMembers As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TsbUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbRestore As System.Windows.Forms.ToolStripButton
    Friend WithEvents MnuPrinter As System.Windows.Forms.MenuItem
    Friend WithEvents TmrRemSearch As System.Windows.Forms.Timer
End Class
