Partial Class FrmOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents NumUD2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUD3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUD4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUD5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUD6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents NumEUD1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumEUD2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumEUD3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumEUD4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumEUD5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumEUD6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumEUD31 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CmdRemAll As System.Windows.Forms.Button
    Friend WithEvents CmdAdd As System.Windows.Forms.Button
    Friend WithEvents CmdRem As System.Windows.Forms.Button
    Friend WithEvents CmdAddAll As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents ChkMMBrOrder As System.Windows.Forms.CheckBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents ChkMMSrchOrder As System.Windows.Forms.CheckBox
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox4 As System.Windows.Forms.ListBox
    Public WithEvents SsWiz0 As System.Windows.Forms.Button
    Public WithEvents SsWiz1 As System.Windows.Forms.Button
    Public WithEvents SsWiz2 As System.Windows.Forms.Button
    Public WithEvents SsWiz3 As System.Windows.Forms.Button
    Public WithEvents ChkShowUnclassed As System.Windows.Forms.CheckBox
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents PnlWindow As System.Windows.Forms.Panel
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Public WithEvents CmdSelectLanguage As System.Windows.Forms.Button
    Public WithEvents ChkRemember As System.Windows.Forms.CheckBox

End Class
