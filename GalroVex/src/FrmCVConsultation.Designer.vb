Partial Class FrmCVConsultation
    Inherits System.Windows.Forms.Form

    Public WithEvents TxtHeight As TextBox
    Public WithEvents TextName As TextBox
    Public WithEvents CmbRxPrescribed As ComboBox
    Public WithEvents TxtWeight As TextBox
    Public WithEvents TxtOtherRx As TextBox
    Public WithEvents TxtFeeCharged As TextBox
    Public WithEvents TxtBloodPressure As TextBox
    Public WithEvents Label18 As Label
    Public WithEvents Label16 As Label
    Public WithEvents Label4 As Label
    Public WithEvents Label15 As Label
    Public WithEvents Label14 As Label
    Public WithEvents Label13 As Label
    Public WithEvents Label12 As Label
    Public WithEvents Label3 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Label1 As Label
    Public WithEvents Label11 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label9 As Label
    Public WithEvents Label8 As Label
    Public WithEvents Label7 As Label
    Public WithEvents Label6 As Label
    Public WithEvents Label5 As Label
    Public WithEvents Image1 As PictureBox
    Public WithEvents DateTimePicker2 As DateTimePicker
    Friend WithEvents Panel1 As Panel
    Public WithEvents BtnFamilies As Button
    Public WithEvents TxtCaseFile As TextBox
    Public WithEvents Label17 As Label
    Public WithEvents Label19 As Label
    Public WithEvents CmbConfidence As ComboBox
    Public WithEvents Label20 As Label
    Public WithEvents CmbHering As ComboBox
    Public WithEvents PictureBox1 As PictureBox
    Public WithEvents Label21 As Label
    Friend WithEvents Panel2 As Panel
    Public WithEvents Label22 As Label
    Friend WithEvents UcDateCtl1 As UCDateCtl
    Public WithEvents BtnPrintVisit As Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PnlWidget As Panel
    Public WithEvents CmdNewConsult As Button
End Class
