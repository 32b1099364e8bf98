' Declares, without any logic, the controls and state fields of a Windows Forms form, with each
' control declared WithEvents so that methods can handle its events through Handles clauses.
Imports ClassCBLib
Imports ClassImportLib
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports OxyPlot.WindowsForms
Imports OxyPlot.Axes
Imports OxyPlot.Series
Imports OxyPlot
Imports System.Media
Imports System.Drawing.Drawing2D
Partial Public Class FrmClip
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a different control to one of them moves any
    ''' Handles-bound handlers to the new object and detaches them from the old one.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PicDisplay As System.Windows.Forms.PictureBox
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents PnlPref As System.Windows.Forms.Panel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents PicClips As System.Windows.Forms.PictureBox
    Friend WithEvents TxtDrag As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' ContextMenu and MenuItem are the older WinForms menu classes, not ContextMenuStrip and
    ''' ToolStripMenuItem.
    ''' </summary>
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuWt As System.Windows.Forms.MenuItem
    Friend WithEvents MnuWt0 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuWt1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuWt3 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuWt4 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuWt5 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuWt2 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuElim As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCaus As System.Windows.Forms.MenuItem
    Friend WithEvents MnuRuleOut As System.Windows.Forms.MenuItem
    Friend WithEvents MnuMove As System.Windows.Forms.MenuItem
    Friend WithEvents MnuMoveUp As System.Windows.Forms.MenuItem
    Friend WithEvents MnuMoveDown As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSelect As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSelAll As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSelNone As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCopy1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCopy2 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCopy3 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCopy4 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCopy5 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCopy6 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCopy7 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCopy8 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCopy9 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCopy10 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCopyWin As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCombine As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCombAll As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCombSel As System.Windows.Forms.MenuItem
    Friend WithEvents MnuUncombine As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDel As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Friend fields can be read and written from any code in the same assembly, not only from this
    ''' form.
    ''' </summary>
    Friend Username As String
    Friend bShowClipNoRem As Boolean
    Friend bShowAuthorsClip As Boolean
    Friend picrowindex As Integer
    Private RowIndex As Integer
    '
    Dim xpos As Single
    ''' <summary>
    ''' A Dim at class level declares a Private instance field, so each form instance has its own
    ''' copy of these values.
    ''' </summary>
    Dim ypos As Single
    ''' <summary>
    ''' This array is declared without bounds, so it stays Nothing until it is assigned or ReDim'd,
    ''' and indexing it before then throws.
    ''' </summary>
    Dim arrCRep() As RectangleF
    Dim nRetSx As SizeF
    ''' <summary>
    ''' Font and SolidBrush hold GDI+ handles that are released by Dispose.
    ''' </summary>
    Dim fFont As Font
    Dim bBr As SolidBrush
    Dim nStyle As FontStyle
    '
    '
    Dim nMove As Integer
    Dim nDir As Integer
    ''' <summary>
    ''' Numeric fields start at zero and Boolean fields start at False until they are assigned.
    ''' </summary>
    Dim vClipScale As Single
    Dim nPrintFrom As Integer
    Dim nPrintTo As Integer
    Dim settingsload As Boolean
    Dim nPopupValue As Integer
    Dim nRemSel As Integer
    ''' <summary>
    ''' The ImageList stays Nothing until it is assigned.
    ''' </summary>
    Dim Im As ImageList
End Class
