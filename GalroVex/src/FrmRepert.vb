' Holds the fields of a Windows Forms form: selection flags, combo indices, layout and print
' positions, fonts, a brush, rectangle lists and an undo list. None has an initializer, so each
' starts at its type's default (0, False, or Nothing) until other code assigns it.
Imports OxyPlot
Partial Friend Class FrmRepert
    Inherits System.Windows.Forms.Form
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public MainMenu1 As System.Windows.Forms.MainMenu

    ''' <summary>
    ''' Short fields hold only -32768 to 32767, so assigning a larger Integer here throws an
    ''' OverflowException.
    ''' </summary>
    Friend clipindex As Short
    Friend moving As Boolean
    Friend nDownX As Integer
    Friend nDownY As Integer
    ''' <summary>
    ''' Arrays declared without bounds are Nothing until ReDim, so indexing these before allocation
    ''' throws a NullReferenceException.
    ''' </summary>
    Friend aBnRemSelect() As Boolean
    Friend aBnRubSelect() As Boolean
    Private picrowindex As Short
    Private loading As Boolean
    Friend strRemedy As String
    Friend strFamCaption As String
    Friend intRemedy As Short
    Friend PULeft As Integer
    Friend PUTop As Integer
    Friend intSCN2 As Short
    Friend nRepCombo3 As Short
    Friend nRepCombo1 As Short
    Friend nRepCombo2 As Short
    Friend nRepCombo4 As Short
    Friend nRemCount As Integer
    Friend assort() As ArraySorter
    ''' <summary>
    ''' A two-dimensional array, also Nothing until it is sized with ReDim.
    ''' </summary>
    Private repsort(,) As String
    Private mseX As Single
    Private mseY As Single
    Private bIndChange As Boolean
    Private dx As Single
    Private PrtFont As System.Drawing.Font
    Private PrtRepFont As System.Drawing.Font
    Friend nPreHt As Integer
    Friend nPreWid As Integer
    Private nStart As Integer
    Private nEnd As Integer
    Private nDataTop As Integer
    Private nNewStart As Integer
    Private nNewRemStart As Integer
    Private nRemStart As Integer
    Private nRemEnd As Integer
    ''' <summary>
    ''' SolidBrush and the Font fields wrap GDI resources and implement IDisposable.
    ''' </summary>
    Private lBr As System.Drawing.SolidBrush
    Private nPrtRectHt As Single
    Private nMLeft As Integer
    Private nMTop As Integer
    Private nMWidth As Integer
    Private nMHeight As Integer
    Private nMove As Integer
    Private nDir As Integer
    Private bColour As Boolean
    Private arRct() As System.Drawing.RectangleF
    Private nPagesPrinted As Integer
    Private nPMajor As Integer
    Private nPMinor As Integer
    Private nPopupValue As Integer
    Private nRemSel As Integer
    Private nMseOver As Integer
    Private sEnglish As String
    Private bBgH As Boolean
    Private bBgHShow As Boolean
    Private fPol As System.Drawing.Font
    Private bNumbered As Boolean
    Private nOldC1Index As Integer
    Private nPnlPrefOffset As Integer
    Private aHS() As Hyper
    Private bShowKingCol As Boolean
    Private bShowGradeTotal As Boolean
    Private bApplyChartSettings As Boolean
    ''' <summary>
    ''' Declared without New, so each of these collections is Nothing until it is assigned.
    ''' </summary>
    Private kRct As List(Of System.Drawing.RectangleF)
    Private LSelRem As List(Of String)
    Private sRxSearch As String
    Private alPagePrint As ArrayList
    Private dvRem As DataView
    Private OUndo As List(Of UndoItem)
    Private bRuleOut As Boolean
    ''' <summary>
    ''' Declared without WithEvents, so a Handles clause cannot bind to this button's events;
    ''' AddHandler is needed instead.
    ''' </summary>
    Private btnReset As System.Windows.Forms.Button

End Class
