Partial Class FrmOptions
    Inherits System.Windows.Forms.Form

    Private arrDirty(5, 19) As Boolean

    Public Sub New()
        InitializeComponent()
        lvwColumnSorter1 = New ListViewColumnSorter()
        lvwColumnSorter2 = New ListViewColumnSorter()
        List1.ListViewItemSorter = lvwColumnSorter1
        List2.ListViewItemSorter = lvwColumnSorter2
    End Sub

    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents CmdRestore As System.Windows.Forms.Button
    Public WithEvents Command21 As System.Windows.Forms.Button
    Public WithEvents Command20 As System.Windows.Forms.Button
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents LstNoise As System.Windows.Forms.ListBox
    Public WithEvents Command11 As System.Windows.Forms.Button
    Public WithEvents Command10 As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents CmdDef As System.Windows.Forms.Button
    Public WithEvents LblExpD As System.Windows.Forms.Label
    Public WithEvents FraExpert As System.Windows.Forms.GroupBox
    Public WithEvents ChkShowGrades As System.Windows.Forms.CheckBox
    Public WithEvents CmdOK As System.Windows.Forms.Button
    Public WithEvents TxtDrag As System.Windows.Forms.TextBox
    Public WithEvents CmdApply As System.Windows.Forms.Button
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents LstSelect As System.Windows.Forms.ListBox
    Public WithEvents SsBCK0 As System.Windows.Forms.Button
    Public WithEvents SsBCK5 As System.Windows.Forms.Button

#Disable Warning BC40005
    Public WithEvents FraSample1 As System.Windows.Forms.GroupBox
    Public WithEvents TbsOptions As System.Windows.Forms.TabControl

    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Public WithEvents PicOptions3 As System.Windows.Forms.Panel
    Public WithEvents PicOptions4 As System.Windows.Forms.Panel
    Public WithEvents PicOptions1 As System.Windows.Forms.Panel
    Public WithEvents PicOptions0 As System.Windows.Forms.Panel
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage

    Public WithEvents PicOptions8 As System.Windows.Forms.Panel
    Public WithEvents PicOptions5 As System.Windows.Forms.Panel
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Public WithEvents SsFont15 As System.Windows.Forms.Button
    Public WithEvents SsFont16 As System.Windows.Forms.Button
    Public WithEvents SsFont17 As System.Windows.Forms.Button
    Public WithEvents SsFont18 As System.Windows.Forms.Button
    Public WithEvents SsFont19 As System.Windows.Forms.Button
    Public WithEvents List2 As System.Windows.Forms.ListView
    Public WithEvents List1 As System.Windows.Forms.ListView
    Friend WithEvents FraSample2 As System.Windows.Forms.GroupBox
    Friend WithEvents TabOrder As System.Windows.Forms.TabControl
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage11 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage12 As System.Windows.Forms.TabPage
    Friend WithEvents LstExclude As System.Windows.Forms.ListBox
    Friend WithEvents LstBook As System.Windows.Forms.ListBox

#Enable Warning BC40005
    Friend WithEvents ChkUseOriginalOrder As System.Windows.Forms.CheckBox
    Friend WithEvents CmdUp As System.Windows.Forms.Button
    Friend WithEvents CmdDn As System.Windows.Forms.Button
    Friend WithEvents PicLabel As System.Windows.Forms.PictureBox
    Friend WithEvents NumUD1 As System.Windows.Forms.NumericUpDown
End Class
