' Declares part of a Windows Forms form: its constructor, its disposal, its menu, status bar,
' panel, splitter and scroll bar controls, and the class-level fields its members share. The
' constructor builds the controls through InitializeComponent. Dispose releases the components
' container only when called with Disposing true, and then always hands off to the base form. The
' remaining fields hold selection flags, clip, symptom and remedy arrays, sort tables, scroll
' positions and print settings.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing

Partial Friend Class FrmRSDisp
    Inherits System.Windows.Forms.Form

    Public Sub New()
        ' The base Form is constructed first, so InitializeComponent can create controls and add
        ' them to a fully initialised form.
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            ' components is never assigned here, so it can still be Nothing, and this check avoids
            ' calling Dispose on a null reference.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs whether Disposing is True or False, so the base form cleans up on both paths.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets Handles clauses on this class's methods attach to the events of these
    ''' controls.
    ''' </summary>
    Public WithEvents TxtDrag As System.Windows.Forms.TextBox
    Public WithEvents Statusbar1 As System.Windows.Forms.StatusBar
    Public WithEvents MnuFPrint As System.Windows.Forms.MenuItem
    Public WithEvents MnuFChart As System.Windows.Forms.MenuItem
    Public WithEvents MnuFRep As System.Windows.Forms.MenuItem
    Public WithEvents MnuFCopy As System.Windows.Forms.MenuItem
    Public WithEvents Sepbar As System.Windows.Forms.MenuItem
    Public WithEvents MnuFileExit As System.Windows.Forms.MenuItem
    Public WithEvents MnuFile As System.Windows.Forms.MenuItem
    Public MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

    ''' <summary>
    ''' These arrays are declared without bounds, so each stays Nothing until a ReDim or an
    ''' assignment sizes it.
    ''' </summary>
    Friend aBnRubRSSelect() As Boolean
    Friend aBnRemRSSelect() As Boolean
    Friend RSClipData() As modDeclare.ClipItem
    Friend RSClipSymp() As modDeclare.Symptom
    Friend l_RSItem() As modDeclare.ClipItem
    Friend l_aRSSymp() As modDeclare.Symptom
    Friend l_aRSRem(,) As modDeclare.Drug
    Friend l_aRSRemList() As modDeclare.RemSrchRemedy
    Friend l_asRemSort(,) As Integer
    Friend l_RepRemSort(,) As String
    Friend loading As Boolean

    Friend strRemedy As String
    Friend strFamCaption As String
    Friend intRemedy As Short
    Friend intSCN2 As Short

    'Form Movement Variables
    Private nMLeft As Integer
    Private nMTop As Integer
    Private nMWidth As Integer
    Private nMHeight As Integer
    Private nMove As Integer
    Private nDir As Integer
    Private nEnd As Integer
    Private nStart As Integer
    Private nNewStart As Integer

    Private nRemEnd As Integer
    Private nRemStart As Integer
    Private nNewRemStart As Integer

    'Screen Repertory Print Variables
    Private PrtFont As System.Drawing.Font
    Private bColour As Boolean
    ''' <summary>
    ''' bShowInfo starts True, while the other print fields start at False, 0 or Nothing.
    ''' </summary>
    Private bShowInfo As Boolean = True
    Private nDataTop As Single
    Private nPrtRectHt As Single
    Private nPreHt As Single
    Private nPreWid As Single
    Private lBr As System.Drawing.SolidBrush
    Private arRct() As System.Drawing.RectangleF
    Private nPrintscaler As Single
    Private nPagesPrinted As Integer
    Private assort(,) As Integer
    Private repsort(,) As String
    ''' <summary>
    ''' MyOwner stays Nothing until some code assigns the FrmRemSrch instance.
    ''' </summary>
    Friend MyOwner As FrmRemSrch

    ''' <summary>
    ''' Dim at class level makes these fields Private.
    ''' </summary>
    Dim dllll As Integer = 10
    Dim dx As Single = 160
    ''' <summary>The width of a remedy column (FrmFamily scrolls to a remedy with it).</summary>
    Friend nRemWid As Integer
    Dim nPopupValue As Integer
    Dim nRemSel As Integer
    Dim nMseOver As Integer
    Dim sEnglish As String = ""

End Class
