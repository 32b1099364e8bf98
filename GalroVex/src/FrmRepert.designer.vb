Partial Friend Class FrmRepert
    Inherits System.Windows.Forms.Form

    Public Sub New()
        dx = 160.0F
        lBr = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        sEnglish = ""
        bBgH = modDeclare.gnMMExtra.IndexOf("BGGP") > -1
        bBgHShow = False
        fPol = New System.Drawing.Font(modDeclare.fntStd(12).Name, CSng(modDeclare.fntStd(12).Size * 0.8))
        bShowKingCol = False
        bShowGradeTotal = False
        bApplyChartSettings = True
        sRxSearch = ""
        OUndo = New System.Collections.Generic.List(Of UndoItem)()
        bRuleOut = False
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents TmrXRef As System.Windows.Forms.Timer
    Public WithEvents MnuQPrint As System.Windows.Forms.MenuItem
    Public WithEvents MnuFPrint As System.Windows.Forms.MenuItem
    Public WithEvents FSepbar As System.Windows.Forms.MenuItem
    Public WithEvents MnuFExit As System.Windows.Forms.MenuItem
    Public WithEvents MnuFile As System.Windows.Forms.MenuItem
    Public WithEvents MnuFind As System.Windows.Forms.MenuItem
    Public WithEvents HsbSymp As System.Windows.Forms.HScrollBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents PicAna As System.Windows.Forms.Panel
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents Combo2 As System.Windows.Forms.ComboBox
    Public WithEvents Combo3 As System.Windows.Forms.ComboBox
    Public WithEvents PicSymp As System.Windows.Forms.Panel
    Public WithEvents TxtDrag As System.Windows.Forms.TextBox
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents PicData As System.Windows.Forms.PictureBox
    Public WithEvents PicRem As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents CMChart As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents CmRubric As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents CmRemedy As System.Windows.Forms.ContextMenu
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PnlPref As System.Windows.Forms.Panel
    Public WithEvents SsFont2 As System.Windows.Forms.Button
    Public WithEvents SsFont1 As System.Windows.Forms.Button
    Public WithEvents SsBCK0 As System.Windows.Forms.Button
    Public WithEvents SsFont0 As System.Windows.Forms.Button
    Public WithEvents SsBCK7 As System.Windows.Forms.Button
    Public WithEvents SsBCK6 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
End Class
