''' <summary>
''' The program's main window, the MDI child that LoadConfiguration creates as fDRAVIRIO: the
''' repertory, materia medica, remedies, search results and My Notes panes, and the menu and toolbar
''' that open every screen.
''' </summary>
Public Class FrmDRAVIRIOMain
    Friend aCPHL As New List(Of String)
    Friend bDeleteImage As Boolean
    Friend sDeleteImagePath As String = ""
    Friend narrRSelIndex As Integer
    Friend nHierarachcount As Integer
    Friend nHierScroll(1000) As Integer
    Friend nHScrValue(1000) As Integer
    Friend nMMZoom As Single = 1
    Friend nRxKZoom As Single = 1
    Friend nRxRZoom As Single = 1
    Friend picrowindex As Integer
    Friend searchHyper As String = ""
    Friend sNode As String = ""
    Friend mmScroll As Toolbar.ZoomToolBar

    Public Sub New()
        InitializeComponent()
        mmScroll = New Toolbar.ZoomToolBar(Me, RtbMM1, 0)
    End Sub

    Friend Function ALPartSearch(ByVal list As ArrayList, ByVal sText As String, ByVal nStart As Integer) As Integer
        Return -1
    End Function
    Friend Sub BuildDisplay(ByVal nTab As Integer)
    End Sub
    Friend Sub FilterRubricData(ByVal n As Integer)
    End Sub
    Friend Sub FilterTree(ByVal a As Integer, ByVal b As Integer)
    End Sub
    Friend Sub FindRubricinHierarchXRef(ByVal s As Symptom)
    End Sub
    Friend Function GetHierNodeArrayList(ByVal d As Object) As ArrayList
        Return New ArrayList
    End Function
    Friend Sub LoadBooks(ByVal n As Integer, ByVal b As Boolean)
    End Sub
    Friend Sub LoadData(ByVal nChapter As Integer)
    End Sub
    Friend Sub LoadDisplay(ByVal nChapterCode As Integer)
    End Sub
    Friend Sub LoadFirstNodeTvwMM()
    End Sub
    Friend Sub LoadMyNotes()
    End Sub
    Friend Sub LoadPnlVisits()
    End Sub
    Friend Sub LoadtvExplorer()
    End Sub
    Friend Function MMRepRemedySearch(ByVal sText As String, ByVal sRem() As String, ByVal nLeft As Integer, ByVal nTop As Integer) As Boolean
        Return False
    End Function
    Friend Sub MnuRBBackIndex1_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Friend Sub MnuRBBackIndex2_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Friend Sub MnuRBBackIndex3_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Friend Sub MnuRBBackIndex4_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Friend Sub Newcase(ByVal a As Boolean, ByVal b As Boolean)
    End Sub
    Friend Sub OpenNamedcase(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Friend Sub PnlExplorer_KeyDownEvent(ByVal sender As Object, ByVal e As KeyEventArgs)
    End Sub
    Friend Sub ReColourDisplay(ByVal b As Boolean)
    End Sub
    Friend Sub ReloadAllBooks()
    End Sub
    Friend Sub Save_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Friend Sub SaveCase(ByVal bTemp As Boolean, ByVal sFile As String, ByVal b As Boolean, ByVal c As Boolean)
    End Sub
    Friend Sub SetDisplay(ByVal n As Integer)
    End Sub
    Friend Sub SetKeyPreview()
    End Sub
    Friend Sub Setparams(ByVal c As String)
    End Sub
    Friend Sub ShowMyRepertory(ByVal b As Boolean, ByVal clipindex As Integer)
    End Sub
    Friend Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
    End Sub
    Friend Sub Treeview2_ItemClick(ByVal sender As Object, ByVal e As TreeViewEventArgs)
    End Sub
    Friend Sub Treeview3_ItemClick(ByVal sender As Object, ByVal e As TreeViewEventArgs)
    End Sub
    Friend Sub Treeview5_ItemClick(ByVal sender As Object, ByVal e As TreeViewEventArgs)
    End Sub
    Friend Sub TvwMMSearch_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
    End Sub
    Friend Sub TsbMM_click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
End Class
