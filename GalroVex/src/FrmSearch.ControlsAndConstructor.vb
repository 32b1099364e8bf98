' Declares the controls of a search form, three fields of form state, the constructor and
' disposal. The constructor runs InitializeComponent, which must create and wire the controls
' before any of them is used. Dispose releases the components container only during explicit
' disposal and then always hands off to the base form.
Partial Friend Class FrmSearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so it holds a usable string before anything
    ''' is assigned.
    ''' </summary>
    Private sEntered As String = ""
    ''' <summary>
    ''' True from construction; nothing in this file sets it back to False.
    ''' </summary>
    Private loading As Boolean = True
    Private sLstSrch As String = ""

    'Required by the Windows Form Designer

    Public WithEvents Tmrsearch As System.Windows.Forms.Timer
    ''' <summary>
    ''' Declared as a Panel despite its name, so it hosts child controls rather than list items.
    ''' </summary>
    Public WithEvents LstIndex As System.Windows.Forms.Panel
    Public WithEvents Command13 As System.Windows.Forms.Button
    Public WithEvents Command12 As System.Windows.Forms.Button
    Public WithEvents Command11 As System.Windows.Forms.Button
    Public WithEvents Command10 As System.Windows.Forms.Button
    Public WithEvents Text2 As System.Windows.Forms.TextBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents TabStrip As System.Windows.Forms.TabControl
    Public WithEvents SscmdIndex As System.Windows.Forms.Button
    Public WithEvents LblDrag As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents PicRep As System.Windows.Forms.Panel
    Public WithEvents FraTheme As System.Windows.Forms.GroupBox
    Public WithEvents TvSelThemes As System.Windows.Forms.TreeView
    Public WithEvents TvThemes As System.Windows.Forms.TreeView
    Public WithEvents LblSelected As System.Windows.Forms.Label
    Public WithEvents LblAvailable As System.Windows.Forms.Label
    Public WithEvents LstSelect As System.Windows.Forms.TreeView
    Public WithEvents TreRem As System.Windows.Forms.TreeView
    Public WithEvents FraSelect As System.Windows.Forms.GroupBox
    Public WithEvents OptConnections As System.Windows.Forms.RadioButton
    Public WithEvents OptThemes As System.Windows.Forms.RadioButton
    Public WithEvents OptKeywords As System.Windows.Forms.RadioButton
    Public WithEvents CmdEdit As System.Windows.Forms.Button
    Public WithEvents FraUse As System.Windows.Forms.GroupBox
    Public WithEvents ChkRem As System.Windows.Forms.CheckBox
    Public WithEvents ChkFamilies As System.Windows.Forms.CheckBox
    Public WithEvents ChkKingdoms As System.Windows.Forms.CheckBox
    Public WithEvents FraStemm As System.Windows.Forms.GroupBox
    Public WithEvents OptWhole As System.Windows.Forms.RadioButton
    Public WithEvents OptStemming As System.Windows.Forms.RadioButton
    Public WithEvents FraFilter As System.Windows.Forms.GroupBox
    Public WithEvents ChkChapter As System.Windows.Forms.CheckBox
    Public WithEvents ChkSynonym As System.Windows.Forms.CheckBox
    Public WithEvents PicMM As System.Windows.Forms.Panel
    Public WithEvents FraKingdom As System.Windows.Forms.GroupBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents LstMMSearch As System.Windows.Forms.ListBox
    Public WithEvents FraDavid As System.Windows.Forms.GroupBox
    Public WithEvents OptNeither As System.Windows.Forms.RadioButton
    Public WithEvents OptDescSize As System.Windows.Forms.RadioButton
    Public WithEvents OptAscSize As System.Windows.Forms.RadioButton
    Public WithEvents ChkMessages As System.Windows.Forms.CheckBox
    Public WithEvents FraMMUse As System.Windows.Forms.GroupBox
    Public WithEvents FraIxmelix As System.Windows.Forms.GroupBox
    Public WithEvents OptMMSelect1 As System.Windows.Forms.RadioButton
    Public WithEvents OptMMSelect0 As System.Windows.Forms.RadioButton
    Public WithEvents ChkMMRemedy As System.Windows.Forms.CheckBox
    Public WithEvents ChkMMFamilies As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Until InitializeComponent runs, every control field here is Nothing, so no member should
    ''' touch them before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True when called through Dispose() and False from finalization, when
        ' managed objects such as components must not be touched.
        If Disposing Then
            ' The container may never have been created, so a missing one is skipped rather than
            ' dereferenced.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths and after the components, so the base form always gets to release its
        ' own handle and child controls.
        MyBase.Dispose(Disposing)
    End Sub

End Class
