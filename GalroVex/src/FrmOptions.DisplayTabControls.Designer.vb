Partial Friend Class FrmOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents BtnReset As Button
    Friend WithEvents ChkNoApplyNoise As CheckBox
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents ChkShowRxPopUp As CheckBox
    Friend WithEvents BtnHighLight As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents ChkColour As CheckBox
    Friend WithEvents ChkSrchProgress As CheckBox
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents Label1 As Label
    Friend WithEvents BtnRBottom As Button
    Friend WithEvents BtnRTop As Button
    Friend WithEvents BtnMMBBottom As Button
    Friend WithEvents BtnMMBTop As Button
    Friend WithEvents BtnMMSBottom As Button
    Friend WithEvents BtnMMSTop As Button
    Friend WithEvents TextBox1 As TextBox
End Class
