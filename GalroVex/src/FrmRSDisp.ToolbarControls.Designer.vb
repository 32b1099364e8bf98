Partial Class FrmRSDisp
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TsbCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbChart As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbRxInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbMMRx As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbFamMembers As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsbRep As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TsbRxInst As System.Windows.Forms.ToolStripButton
    Friend WithEvents CheckBox3 As CheckBox

End Class
