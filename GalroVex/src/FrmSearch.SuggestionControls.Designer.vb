Partial Class FrmSearch
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel1 As Windows.Forms.Panel
    Friend WithEvents LstWords As Windows.Forms.ListBox
    Friend WithEvents Button1 As Windows.Forms.Button
    Friend WithEvents VScrollBar1 As Windows.Forms.VScrollBar
End Class
