' Declares part of a Windows Forms form: public control fields marked WithEvents so that Handles
' clauses can attach to their events, friend and private fields holding record, paging and
' file-name state, a constructor that builds the controls, and a Dispose override that releases
' the component container before the base form cleans up.
Imports GalroVex.Toolbar
Partial Public Class FrmCVConsultation
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents CmbRx3 As System.Windows.Forms.ComboBox
    Public WithEvents CmbPot3 As System.Windows.Forms.ComboBox
    Public WithEvents CmbFre3 As System.Windows.Forms.ComboBox
    Public WithEvents CmbRx2 As System.Windows.Forms.ComboBox
    Public WithEvents CmbPot2 As System.Windows.Forms.ComboBox
    Public WithEvents CmbFre2 As System.Windows.Forms.ComboBox
    Public WithEvents BtnRepertorise As System.Windows.Forms.Button
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents BtnBrowse As System.Windows.Forms.Button
    Public WithEvents TxtImageFileName As System.Windows.Forms.TextBox
    Public WithEvents BtnPrevious As System.Windows.Forms.Button
    Public WithEvents BtnSaveVisit As System.Windows.Forms.Button
    Public WithEvents BtnCancel As System.Windows.Forms.Button
    Public WithEvents BtnNextVisit As System.Windows.Forms.Button
    Public WithEvents CmbSetting As System.Windows.Forms.ComboBox
    Public WithEvents CmbFrequency As System.Windows.Forms.ComboBox
    Public WithEvents CmbWellbeing As System.Windows.Forms.ComboBox
    Public WithEvents CmbPotency As System.Windows.Forms.ComboBox

#Region " Windows Form Designer generated code "

#Region " Update Procedure "

    Friend IsNewEntry As Boolean
    Friend PatientID As Integer
    ''' <summary>
    ''' Short limits the IDs held here, and FirstID and LastID below, to the range -32768 to 32767.
    ''' </summary>
    Friend CurrentID As Short
#End Region


#End Region
    Private RecordChanged As Boolean
    Private FirstTime As Boolean
    Private FirstID As Short
    Private LastID As Short
#Region "private parameters"
    Private Loaded As Boolean = False
#End Region

    Friend fM As FrmCVMain
    Private dvh As DataView

    Friend nPage As Integer
    Friend sRepFile As String = ""
    Private bHasRemedyTable As Boolean = False
    Friend sNewrem As String = ""
    Private nPrintFrom As Integer
    ''' <summary>
    ''' rtbcopy is created as a field initializer, so it exists before InitializeComponent runs,
    ''' while RichTextView1 stays Nothing until something assigns it.
    ''' </summary>
    Dim rtbcopy As New RichTextBoxEx
    Dim RichTextView1 As RichTextBoxEx

    Private ToolStrip1 As Toolbar.ConsultationToolBar

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call, so managed components are released
        ' only then and not during finalization.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both cases so the form's own resources are always released.
        MyBase.Dispose(Disposing)
    End Sub

End Class
