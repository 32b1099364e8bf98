Option Compare Text

Imports System.IO
Imports System.Data.OleDb

''' <summary>
''' The program's main window, the MDI child that LoadConfiguration creates as fDRAVIRIO: the
''' repertory, materia medica, remedies, dictionary, search results and My Notes views, and the menu
''' and toolbar that open every screen. The tabs of TabControl2 follow nTabCtlIndex: tab index + 1.
''' The data work is done by the module routines (RepReader, RemReader, GetRemedies, ReadChapters2,
''' RefillSrchSympArray, SearchMM, ShowXRefList, MoveXRef, CopyReptoClipboard, ActivateClipboard,
''' ShowRepertorisation, LoadFile, UpdateCaseFile, ...); this form lays their results out.
''' </summary>
Public Class FrmDRAVIRIOMain
    Friend aCPHL As New List(Of String)
    Friend bDeleteImage As Boolean
    Friend sDeleteImagePath As String = ""
    Friend narrRSelIndex As Integer = -1
    Friend nHierarachcount As Integer = 1
    Friend nHierScroll(4) As Integer
    Friend nHScrValue(4) As Integer
    Friend nMMZoom As Single = 1
    Friend nRxKZoom As Single = 1
    Friend nRxRZoom As Single = 1
    Friend picrowindex As Integer
    Friend searchHyper As String = ""
    Friend sNode As String = ""
    Friend mmScroll As Toolbar.ZoomToolBar

    ''' <summary>A book's text is Books\&lt;MatMedFilePrefix&gt; plus this extension, read through Decrypt.</summary>
    Friend Const BookTextExtension As String = ".txt"
    Private Const MaxClipboards As Integer = 10

    Private tbNotes, tbBook As Toolbar.GeneralToolBar
    Private tbKey, tbRel As Toolbar.RemediesToolBar
    Private zmKey, zmRel As Toolbar.ZoomToolBar
    Private nCurrentClip As Integer
    Private bSwitchingTab As Boolean
    Private bClosingWithMdi As Boolean
    Private dvRemedies As DataView
    Private nSelHier As Integer
    Private aClipRects(MaxClipboards - 1) As Rectangle
    ' One entry per rubric drawn on PicDisplay: its index in the shown array and where it is.
    Private Structure RowHit
        Dim nIndex As Integer
        Dim rRubric As RectangleF
        Dim rXRef As RectangleF
    End Structure
    Private ReadOnly aRows As New List(Of RowHit)
    Private ReadOnly aHierRows As New List(Of RectangleF)
    Private ReadOnly aQRows As New List(Of RowHit)

    Public Sub New()
        InitializeComponent()
        ' FrmClip draws the clipboard weight icons from entries 30 to 37: blank placeholders here.
        For i As Integer = 0 To 37
            ImageList48.Images.Add(New Bitmap(16, 16))
        Next
        PicRecord.Image = New Bitmap(16, 16)
        ' The pane toolbars and zoom bars of Toolbar.vb, on the text panes they serve.
        mmScroll = New Toolbar.ZoomToolBar(Me, RtbMM1, 0)
        tbNotes = New Toolbar.GeneralToolBar(RtbMM1, True)
        tbBook = New Toolbar.GeneralToolBar(RtbMM1, False) With {.Visible = False}
        PnlMM.Controls.Add(mmScroll)
        PnlMM.Controls.Add(tbNotes)
        PnlMM.Controls.Add(tbBook)
        zmKey = New Toolbar.ZoomToolBar(Me, RTBRx1, 1)
        zmRel = New Toolbar.ZoomToolBar(Me, RTBRx2, 2)
        tbKey = New Toolbar.RemediesToolBar(RTBRx1) With {.nFileSource = 1}
        tbRel = New Toolbar.RemediesToolBar(RTBRx2) With {.nFileSource = 2}
        SplitRx.Panel1.Controls.Add(zmKey)
        SplitRx.Panel1.Controls.Add(tbKey)
        SplitRx.Panel2.Controls.Add(zmRel)
        SplitRx.Panel2.Controls.Add(tbRel)
        ' ToolStrip2: one button per view; the clipboards in the Case menu and under Repertorise.
        For n As Integer = 0 To TabControl2.TabPages.Count - 1
            Dim b As New ToolStripButton(TabControl2.TabPages(n).Text) With {.Name = "TsbView" & (n + 1), .Tag = n}
            AddHandler b.Click, Sub(s, e) TabControl2.SelectedIndex = CInt(CType(s, ToolStripItem).Tag)
            ToolStrip2.Items.Add(b)
        Next
        For n As Integer = 0 To MaxClipboards - 1
            Dim m As New MenuItem(ClipName(n)) With {.Tag = n}
            AddHandler m.Click, AddressOf ClipboardMenu_Click
            MnuClipboards.MenuItems.Add(m)
            Dim r As New ToolStripMenuItem(ClipName(n)) With {.Tag = n}
            AddHandler r.Click, AddressOf Repertorise_Click
            TsddRepertorise.DropDownItems.Add(r)
        Next
        AddHandler RtbMM1.TextChanged, Sub(s, e) If MyFile.Length > 0 AndAlso RtbMM1.Modified Then bRTBEdit = True
        AddHandler RTBRx1.TextChanged, Sub(s, e) dirty1 = RTBRx1.Modified
        AddHandler RTBRx2.TextChanged, Sub(s, e) dirty2 = RTBRx2.Modified
        RebuildBackMenu()
    End Sub

    Private Sub FrmDRAVIRIOMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            SplitConClip.SplitterDistance = 60
            SplitConMain.SplitterDistance = 200
            SplitConCentre.SplitterDistance = Math.Max(SplitConCentre.Panel1MinSize, SplitConCentre.Width - 200)
        Catch
        End Try
        LoadToolStripLayout(ToolStrip1)
        ReColourDisplay(False)
        ' A new window shows its first chapter afresh, whatever an earlier one had loaded.
        nLoadedChapter = 0
        nTabCtlIndex = 1
        LoadBooks(1, False)
        ' The recent cases that LoadConfiguration read from the settings.
        For Each s As String In sOpenFileList
            Dim m As New MenuItem(s)
            AddHandler m.Click, AddressOf OpenNamedcase
            MenuItem13.MenuItems.Add(m)
        Next
        SetDisplay(1)
        If bCheckForUpdates Then CheckForUpdates(True)
    End Sub

    Private Sub FrmDRAVIRIOMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        bClosingWithMdi = (e.CloseReason = CloseReason.MdiFormClosing)
        SaveToolStripLayout(ToolStrip1)
        SaveOpenNote()
    End Sub

    ''' <summary>
    ''' Closed with its MDI window, this window stays whole until the MDI window's own Closed
    ''' (MDIForm_Closed) has saved the place the user left, and goes with the MDI window: Mono's MDI
    ''' client disposes a child on the child's Closed, which comes first.
    ''' </summary>
    Protected Overrides Sub OnClosed(e As EventArgs)
        If Not bClosingWithMdi Then MyBase.OnClosed(e)
    End Sub

#Region "Views: tabs, panes, colours"

    Private Sub TabControl2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl2.SelectedIndexChanged
        If bSwitchingTab Then Exit Sub
        ' BuildDisplay sets nTabCtlIndex once it has seen the view left.
        BuildDisplay(TabControl2.SelectedIndex + 1)
    End Sub

    ''' <summary>
    ''' Brings view nTab up: fills its tree the first time, selects its tab and shows its pane. View
    ''' 5 shows TvwMMSearch for a materia medica search (srchIndex 2) and TreeView5 otherwise.
    ''' </summary>
    Friend Sub BuildDisplay(ByVal nTab As Integer)
        ' Leaving the Repertory view keeps its place for MDIForm_Closed, as that keeps the shown view's.
        ' A tab clicked is already selected; callers by code may set nTabCtlIndex first, so the tab
        ' still selected tells the view being left.
        If nTab <> 1 AndAlso (nTabCtlIndex = 1 OrElse TabControl2.SelectedIndex = 0) Then VscrValue(1).ScrollPosn = VScrollBar1.Value
        Try
            Select Case nTab
                Case 1
                    If TreeView1.GetNodeCount(False) = 0 Then LoadBooks(1, False)
                    If fntPane(0).A > 0 Then PicDisplay.BackColor = fntPane(0)
                    SetScroll(recSymptom)
                    ' Coming back to it from another view shows the rubric left.
                    If nTabCtlIndex <> 1 AndAlso VscrValue(1).ScrollPosn <= VScrollBar1.Maximum Then VScrollBar1.Value = VscrValue(1).ScrollPosn
                Case 2
                    If TreeView2.GetNodeCount(False) = 0 Then LoadBooks(2, False)
                Case 3
                    If TreeView3.GetNodeCount(False) = 0 Then LoadBooks(3, False)
                Case 4
                    If TreeView4.GetNodeCount(False) = 0 Then LoadBooks(4, False)
                Case 5
                    TvwMMSearch.Visible = (srchIndex = 2 OrElse srchIndex = 4)
                    TreeView5.Visible = Not (srchIndex = 2 OrElse srchIndex = 4)
                    If srchIndex = 1 Then SetScroll(SrchSymp)
                Case 6
                    If TreeView6.GetNodeCount(False) = 0 Then LoadBooks(6, False)
            End Select
            If nTab >= 1 AndAlso nTab <= TabControl2.TabCount AndAlso TabControl2.SelectedIndex <> nTab - 1 Then
                bSwitchingTab = True
                TabControl2.SelectedIndex = nTab - 1
            End If
        Finally
            bSwitchingTab = False
        End Try
        If nTab >= 1 AndAlso nTab <= 6 Then nTabCtlIndex = nTab
        SetDisplay(nTab)
    End Sub

    ''' <summary>Shows the pane of view n in Panel1 and hides the others.</summary>
    Friend Sub SetDisplay(ByVal n As Integer)
        Dim p As Control
        Select Case n
            Case 1
                p = If(bIsQRep, CType(PnlQRep, Control), If(booCompressRubric, CType(PnlExplorer, Control), PnlRep))
            Case 2, 6
                p = PnlMM
            Case 3
                p = PnlRx
            Case 5
                Select Case srchIndex
                    Case 2, 4 : p = RtbMM2
                    Case 3 : p = PnlRx
                    Case Else : p = PnlRep
                End Select
            Case Else
                p = RtbMM2
        End Select
        For Each c As Control In New Control() {PnlRep, PnlExplorer, PnlMM, RtbMM2, PnlRx, PnlQRep}
            c.Visible = c Is p
        Next
        PicImage.Visible = p Is PnlRx AndAlso PicImage.Image IsNot Nothing
        LblRepDragDrop.Visible = (n = 5 AndAlso srchIndex = 1)
        p.BringToFront()
        If p Is PnlRep Then PicDisplay.Invalidate()
        If p Is PnlExplorer Then PnlExplorer.Invalidate()
        If p Is PnlQRep Then PnlQRep.Invalidate()
    End Sub

    ''' <summary>
    ''' Applies the theme colours and the explorer font to the window. Shared, as FrmBackup calls it
    ''' on the class: it acts on the open main window.
    ''' </summary>
    Friend Shared Sub ReColourDisplay(ByVal bRefresh As Boolean)
        Dim f As FrmDRAVIRIOMain = fDRAVIRIO
        If f Is Nothing OrElse f.IsDisposed Then Exit Sub
        Try
            Dim st As FontStyle = FontStyle.Regular
            If fntStd(15).Bold Then st = st Or FontStyle.Bold
            If fntStd(15).Italic Then st = st Or FontStyle.Italic
            If fntStd(15).Underline Then st = st Or FontStyle.Underline
            Dim fnt As Font = Nothing
            If Not String.IsNullOrEmpty(fntStd(15).Name) AndAlso fntStd(15).Size > 0 Then fnt = New Font(fntStd(15).Name, fntStd(15).Size, st)
            For Each tv As TreeView In New TreeView() {f.TreeView1, f.TreeView2, f.TreeView3, f.TreeView4, f.TreeView5, f.TreeView6, f.TvwMMSearch}
                If fnt IsNot Nothing Then tv.Font = fnt
                If fntStd(15).Colour.A > 0 Then tv.ForeColor = fntStd(15).Colour
            Next
            If nTabCtlIndex >= 1 AndAlso nTabCtlIndex <= 4 AndAlso fntPane(nTabCtlIndex - 1).A > 0 Then f.PicDisplay.BackColor = fntPane(nTabCtlIndex - 1)
        Catch
        End Try
        RebuildToolbar(f.ToolStrip2)
        RebuildTabControl(f.TabControl2)
        If bRefresh Then f.Refresh()
    End Sub

    ''' <summary>Lets the window see the keys again (UCRemedy calls it when the explorer has the focus).</summary>
    Friend Sub SetKeyPreview()
        KeyPreview = True
        If PnlExplorer.Visible Then PnlExplorer.Focus()
    End Sub

    Private Sub FrmDRAVIRIOMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If TypeOf ActiveControl Is TextBoxBase Then Exit Sub
        If PnlExplorer.Visible AndAlso ActiveControl Is PnlExplorer Then
            PnlExplorer_KeyDownEvent(PnlExplorer, e)
        ElseIf PnlRep.Visible AndAlso (e.KeyCode = Keys.PageDown OrElse e.KeyCode = Keys.PageUp) Then
            Dim v As Integer = VScrollBar1.Value + If(e.KeyCode = Keys.PageDown, 1, -1) * Math.Max(1, aRows.Count - 1)
            VScrollBar1.Value = Math.Max(VScrollBar1.Minimum, Math.Min(v, VScrollBar1.Maximum))
            e.Handled = True
        End If
    End Sub

#End Region

#Region "Trees: loading the books"

    ''' <summary>
    ''' Fills the tree of a view: 1 the repertories and their chapters, 2 My Notes and the materia
    ''' medica books, 3 the remedies, 4 the dictionary, 6 My Notes and the materia medica; with b (as
    ''' MatMedLink asks) view 6 keeps only the chapters about the remedy in lngPos(0)/sRemed.
    ''' </summary>
    Friend Sub LoadBooks(ByVal n As Integer, ByVal b As Boolean)
        Cursor.Current = Cursors.WaitCursor
        Try
            Select Case n
                Case 1 : LoadRepertories()
                Case 2 : LoadMMTree(TreeView2, False)
                Case 3 : LoadRemedyTree()
                Case 4 : LoadDictionary()
                Case 6 : LoadMMTree(TreeView6, b)
            End Select
        Catch ex As Exception
            SRepLabel.Text = ex.Message
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Function ReadTable(ByVal sSql As String) As DataTable
        Dim dt As New DataTable
        Using cmd As New OleDbCommand(sSql, OledbConnection1), da As New OleDbDataAdapter(cmd)
            da.Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' The repertories in the user's order (asRepBook, read by ReadRepOrder), less the excluded ones
    ''' and those the licence doesn't hold (gsRepType); each with its chapters from Chapters.
    ''' </summary>
    Private Sub LoadRepertories()
        Dim dvBooks As New DataView(ReadTable("SELECT * FROM Books;")) With {.RowFilter = "[Book Type] = 'Repertory'", .Sort = "[Book Screen Display Order]"}
        dvChapter = New DataView(ReadTable("SELECT * FROM Chapters;")) With {.Sort = "[Chapter Code]"}
        If IsNothing(dvAuth) Then dvAuth = New DataView(ReadTable("SELECT * FROM [Authors & Books];")) With {.Sort = "[Author Number]"}
        Dim order As New List(Of String)
        For Each o As Object In asRepBook
            order.Add(CStr(o))
        Next
        For i As Integer = 0 To dvBooks.Count - 1
            If Not order.Contains(CStr(dvBooks(i)("Book Name"))) Then order.Add(CStr(dvBooks(i)("Book Name")))
        Next
        Dim sCol As String = If(String.IsNullOrEmpty(sChapterName), "Chapter Display Name", sChapterName)
        TreeView1.BeginUpdate()
        nodeloading = True
        Try
            TreeView1.Nodes.Clear()
            For Each sBook As String In order
                If asRepExcl.Contains(sBook) OrElse Not gsRepType.Contains(sBook) Then Continue For
                dvBooks.RowFilter = "[Book Type] = 'Repertory' AND [Book Name] = '" & sBook.Replace("'", "''") & "'"
                If dvBooks.Count = 0 Then Continue For
                Dim rBook As New RepData With {.Bookcode = CInt(NulltoZero(dvBooks(0)("Book Code"))), .ChapterCode = -1, .BSDO = CInt(NulltoZero(dvBooks(0)("Book Screen Display Order")))}
                Dim nBook As TreeNode = TreeView1.Nodes.Add(sBook)
                nBook.Tag = rBook
                For i As Integer = 0 To dvChapter.Count - 1
                    If String.Compare(NulltoBlank(dvChapter(i)("Book Name")), sBook, True) <> 0 Then Continue For
                    Dim sText As String = NulltoBlank(dvChapter(i)(sCol))
                    If sText.Length = 0 Then sText = NulltoBlank(dvChapter(i)("Chapter Name"))
                    nBook.Nodes.Add(sText).Tag = New RepData With {.Bookcode = rBook.Bookcode, .ChapterCode = CInt(NulltoZero(dvChapter(i)("Chapter Code"))), .BSDO = rBook.BSDO}
                Next
            Next
            dvBooks.RowFilter = "[Book Type] = 'Repertory'"
        Finally
            nodeloading = False
            TreeView1.EndUpdate()
        End Try
        If TreeView1.GetNodeCount(False) = 0 Then
            SRepLabel.Text = GetLocalString("No repertory is available")
            Exit Sub
        End If
        ' The last position the user had (its chapter and first rubric), else the first chapter of
        ' the first book.
        If Not String.IsNullOrEmpty(sRememberRep) Then
            Try
                ReloadLastPosition(Me)
                If Not booCompressRubric AndAlso VscrValue(1).ScrollPosn <= VScrollBar1.Maximum Then VScrollBar1.Value = VscrValue(1).ScrollPosn
            Catch
            End Try
        End If
        If TreeView1.SelectedNode Is Nothing Then
            TreeView1.Nodes(0).Expand()
            TreeView1.SelectedNode = If(TreeView1.Nodes(0).FirstNode, TreeView1.Nodes(0))
        Else
            TreeView1.SelectedNode.EnsureVisible()
        End If
        ' Selecting the node that is already selected raises no event.
        If TreeView1.SelectedNode IsNot Nothing AndAlso CType(TreeView1.SelectedNode.Tag, RepData).ChapterCode <> nLoadedChapter Then
            TreeView1_AfterSelect(TreeView1, New TreeViewEventArgs(TreeView1.SelectedNode))
        End If
    End Sub

    Private Function NotesRootText() As String
        Return LocGetStr(ELocGuruStringID.Hardcode80_str)
    End Function

    ''' <summary>
    ''' A materia medica tree: "My Notes" first, then the MM books of the user's order (asMMBook)
    ''' that the licence holds (SearchRtbMM). The chapters of a book come from ReadChapters2 when it
    ''' opens, or at once with bFilter (only those about the remedy; books without one go).
    ''' </summary>
    Private Sub LoadMMTree(ByVal tv As TreeView, ByVal bFilter As Boolean)
        Dim dvBooks As New DataView(ReadTable("SELECT * FROM Books;")) With {.RowFilter = "[Book Type] = 'Materia Medica'", .Sort = "[Book Screen Display Order]"}
        Dim order As New List(Of String)
        For Each o As Object In asMMBook
            order.Add(CStr(o))
        Next
        For i As Integer = 0 To dvBooks.Count - 1
            If Not order.Contains(CStr(dvBooks(i)("Book Name"))) Then order.Add(CStr(dvBooks(i)("Book Name")))
        Next
        If IsNothing(lngPos) Then ReDim lngPos(0)
        Dim bKeep As Boolean = bRpMMFilter
        tv.BeginUpdate()
        nodeloading = True
        Try
            tv.Nodes.Clear()
            FillNotesNode(tv)
            For Each sBook As String In order
                If asMMExcl.Contains(sBook) Then Continue For
                dvBooks.RowFilter = "[Book Type] = 'Materia Medica' AND [Book Name] = '" & sBook.Replace("'", "''") & "'"
                If dvBooks.Count = 0 OrElse Not SearchRtbMM(dvBooks(0)) Then Continue For
                Dim d As New MMData With {.Book = sBook, .Bookcode = CInt(NulltoZero(dvBooks(0)("Book Code"))), .ChapterNumber = -1,
                    .BSDO = CInt(NulltoZero(dvBooks(0)("Book Screen Display Order"))), .MMFP = NulltoBlank(dvBooks(0)("MatMedFilePrefix")), .FullText = sBook}
                Dim nd As TreeNode = tv.Nodes.Add(sBook)
                nd.Tag = d
                If bFilter Then
                    bRpMMFilter = True
                    ReadChapters2(sAppPath & "Books\" & d.MMFP & ".nma", tv, nd, False)
                    If nd.GetNodeCount(False) = 0 Then nd.Remove()
                Else
                    ' A placeholder child shows the book can open; BeforeExpand replaces it.
                    nd.Nodes.Add("").Tag = New MMData With {.Book = sBook, .Bookcode = d.Bookcode, .ChapterNumber = -2, .MMFP = d.MMFP, .FullText = ""}
                End If
            Next
        Finally
            bRpMMFilter = bKeep
            nodeloading = False
            tv.EndUpdate()
        End Try
    End Sub

    Private Sub MMTree_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView2.BeforeExpand, TreeView6.BeforeExpand
        If e.Node.GetNodeCount(False) <> 1 OrElse Not TypeOf e.Node.FirstNode.Tag Is MMData OrElse CType(e.Node.FirstNode.Tag, MMData).ChapterNumber <> -2 Then Exit Sub
        Dim bKeep As Boolean = bRpMMFilter
        Try
            e.Node.Nodes.Clear()
            bRpMMFilter = False
            If IsNothing(lngPos) Then ReDim lngPos(0)
            ReadChapters2(sAppPath & "Books\" & CType(e.Node.Tag, MMData).MMFP & ".nma", CType(sender, TreeView), e.Node, False)
        Finally
            bRpMMFilter = bKeep
        End Try
    End Sub

    ''' <summary>The "My Notes" node: the user's note books (g_asBook), in their folders.</summary>
    Private Sub FillNotesNode(ByVal tv As TreeView)
        Dim sRoot As String = NotesRootText()
        Dim root As TreeNode = Nothing
        For Each n As TreeNode In tv.Nodes
            If TypeOf n.Tag Is MMData AndAlso CType(n.Tag, MMData).Bookcode = -3 Then root = n : Exit For
        Next
        If root Is Nothing Then
            root = tv.Nodes.Insert(0, sRoot)
            root.Tag = New MMData With {.Book = sRoot, .Bookcode = -3, .ChapterNumber = -1, .FullText = ""}
        End If
        root.Nodes.Clear()
        For Each nb As MyNoteBook In g_asBook
            Dim parent As TreeNode = root
            If Not String.IsNullOrEmpty(nb.SFolder) Then
                Dim sFolder As String = nb.SFolder.TrimEnd("\"c)
                parent = Nothing
                For Each n As TreeNode In root.Nodes
                    If CType(n.Tag, MMData).Bookcode = -2 AndAlso String.Compare(n.Text, sFolder, True) = 0 Then parent = n : Exit For
                Next
                If parent Is Nothing Then
                    parent = root.Nodes.Add(sFolder)
                    parent.Tag = New MMData With {.Book = sRoot, .Bookcode = -2, .ChapterNumber = -1, .FullText = sFolder}
                End If
            End If
            parent.Nodes.Add(nb.SFile).Tag = New MMData With {.Book = sRoot, .Bookcode = -1, .ChapterNumber = -1, .FullText = nb.SFile, .MMFP = If(nb.SFolder, "")}
        Next
        root.Expand()
    End Sub

    ''' <summary>Refills the My Notes node of the materia medica trees after a note book changed.</summary>
    Friend Sub LoadMyNotes()
        If TreeView2.GetNodeCount(False) = 0 Then LoadBooks(2, False) Else FillNotesNode(TreeView2)
        If TreeView6.GetNodeCount(False) > 0 Then FillNotesNode(TreeView6)
    End Sub

    ''' <summary>The remedies, by abbreviation (RemData tags, as TVFindvalue "abbrev" reads them).</summary>
    Private Sub LoadRemedyTree()
        Dim dt As DataTable = ReadTable("SELECT Remedy_Number, Abbreviation, Long_Name FROM Remedies ORDER BY Abbreviation;")
        dvRemedies = New DataView(dt) With {.Sort = "Remedy_Number"}
        TreeView3.BeginUpdate()
        Try
            TreeView3.Nodes.Clear()
            For Each r As DataRow In dt.Rows
                Dim s As String = NulltoBlank(r("Abbreviation"))
                If s.Length = 0 Then Continue For
                Dim nd As TreeNode = TreeView3.Nodes.Add(s)
                nd.Tag = New RemData With {.RxNo = CInt(NulltoZero(r("Remedy_Number"))), .Abbrev = s}
                nd.ToolTipText = NulltoBlank(r("Long_Name"))
            Next
        Finally
            TreeView3.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' FilterTree(3, 0): the remedy tree shows every remedy again; FilterTree(3, 1): only those that
    ''' the kingdom filter (sKFRFilter, "category:key:text," entries, all when empty) lets through,
    ''' by their classification ("Key n") or sub classes ("SC1Keyn", "SC2Keyn").
    ''' </summary>
    Friend Sub FilterTree(ByVal nTree As Integer, ByVal nFilter As Integer)
        If nTree = 3 Then LoadBooks(3, False)
        If nTree <> 3 OrElse nFilter = 0 OrElse sKFRFilter.Length = 0 Then Exit Sub
        Dim asKeys As List(Of String) = sKFRFilter.TrimEnd(","c).Split(","c).Select(Function(s) s.Split(":"c)(1)).ToList()
        Dim dv As New DataView(ReadTable("SELECT Remedy_Number, Classification, [Sub-Class 1], [Sub-Class 2] FROM Remedies;")) With {.Sort = "Remedy_Number"}
        For Each nd As TreeNode In TreeView3.Nodes.Cast(Of TreeNode)().ToList()
            Dim r As DataRowView = dv(dv.Find(CType(nd.Tag, RemData).RxNo))
            If Not (asKeys.Contains("Key " & NulltoZero(r("Classification"))) OrElse asKeys.Contains("SC1Key" & NulltoZero(r("Sub-Class 1"))) OrElse asKeys.Contains("SC2Key" & NulltoZero(r("Sub-Class 2")))) Then nd.Remove()
        Next
    End Sub

    ''' <summary>The dictionary words, from Books\Diction.nma (ReadChapSearch).</summary>
    Private Sub LoadDictionary()
        Dim words As New List(Of String)
        ReadChapSearch(sAppPath & "Books\Diction.nma", words)
        TreeView4.BeginUpdate()
        Try
            TreeView4.Nodes.Clear()
            For i As Integer = 1 To words.Count - 1
                TreeView4.Nodes.Add(words(i)).Tag = New MMData With {.Book = "Diction", .MMFP = "Diction", .Bookcode = 0, .ChapterNumber = i, .FullText = words(i)}
            Next
        Finally
            TreeView4.EndUpdate()
        End Try
    End Sub

    ''' <summary>Reloads the repertories and materia medica after the updater ran (called on the class).</summary>
    Friend Shared Sub ReloadAllBooks()
        Dim f As FrmDRAVIRIOMain = fDRAVIRIO
        If f Is Nothing OrElse f.IsDisposed Then Exit Sub
        ReadRepOrder(Nothing)
        ReadMMOrder(Nothing)
        nLoadedChapter = 0
        f.TreeView1.Nodes.Clear()
        f.TreeView2.Nodes.Clear()
        f.TreeView6.Nodes.Clear()
        f.LoadBooks(1, False)
        If nTabCtlIndex = 2 Then f.LoadBooks(2, False)
    End Sub

#End Region

#Region "Repertory: chapter data and the rubric pane"

    Friend Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        If nodeloading OrElse e.Node Is Nothing OrElse Not TypeOf e.Node.Tag Is RepData Then Exit Sub
        Dim rd As RepData = CType(e.Node.Tag, RepData)
        SRepLabel.Text = e.Node.FullPath.Replace(TreeView1.PathSeparator, ", ")
        If rd.ChapterCode <= 0 Then
            e.Node.Expand()
            Exit Sub
        End If
        If nTabCtlIndex <> 1 Then BuildDisplay(1)
        If rd.ChapterCode <> nLoadedChapter OrElse IsNothing(recSymptom) Then LoadDisplay(rd.ChapterCode) Else PicDisplay.Invalidate()
    End Sub

    ''' <summary>Loads a chapter and shows its rubrics from the top.</summary>
    Friend Sub LoadDisplay(ByVal nChapterCode As Integer)
        If nChapterCode <= 0 Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        Try
            LoadData(nChapterCode)
            intFirst = 0
            VScrollBar1.Value = 0
            ' Loaded while another view shows, it starts at its top there too when the user comes back.
            If nTabCtlIndex <> 1 Then VscrValue(1).ScrollPosn = 0
            SetScroll(recSymptom)
            If booCompressRubric Then LoadtvExplorer()
            If nTabCtlIndex = 1 Then SetDisplay(1)
            PicDisplay.Invalidate()
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reads chapter nChapter into LoadRecSymptom (RepReader, with the user's changes that
    ''' UserRepReader reads, RationaliseRubricNodes), its remedies into recRemedy (RemReader), its
    ''' authors into aAuth (AuthorReader) and the book's cross-references into tXRefData (LoadXRef),
    ''' then filters it into recSymptom. A chapter whose files are missing loads as one empty rubric,
    ''' as RepReader gives an empty file; no file is made.
    ''' </summary>
    Friend Sub LoadData(ByVal nChapter As Integer)
        Dim sBase As String = sAppPath & "Data\"
        Dim sCh As String = Format(nChapter, "00000")
        nLoadedChapter = nChapter
        If FileExists(sBase & "SYM" & sCh) Then
            RepReader(nChapter, LoadRecSymptom, True)
            ' The user's changes (FrmUserRubric, User\UserSym): an edited rubric stands in place of
            ' the book's, an added one after it, as the remedy search merges them.
            Dim lUser As New List(Of Symptom)
            UserRepReader(nChapter, lUser)
            If lUser.Count > 0 Then
                Dim l As New List(Of Symptom)(LoadRecSymptom)
                For Each u As Symptom In lUser
                    Dim k As Integer = l.FindIndex(Function(x) x.lOrdRef = u.lOrdRef)
                    If k < 0 Then Continue For
                    If u.lOrdRefAdd > 0 Then k += 1 : l.Insert(k, u) Else l(k) = u
                    Dim s As Symptom = l(k)
                    BreakSymptom(s.strRubric, s.sNode, If(k > 0, l(k - 1).sNode, Nothing), k, nChapter)
                    l(k) = s
                Next
                LoadRecSymptom = l.ToArray()
            End If
            RationaliseRubricNodes(nChapter, LoadRecSymptom)
        Else
            ReDim LoadRecSymptom(0)
            LoadRecSymptom(0).Initialize()
            SRepLabel.Text = GetLocalString("The data of this chapter is missing") & " (SYM" & sCh & ")"
        End If
        If FileExists(sBase & "SDL" & sCh) Then
            RemReader(nChapter, recRemedy, True, True)
        Else
            ReDim recRemedy(0)
        End If
        If FileExists(sBase & "SDA" & sCh) Then AuthorReader(nChapter, aAuth) Else aAuth = Nothing
        If nChapter \ 100 <> nLoadedBook OrElse IsNothing(tXRefData) Then LoadXRef(nChapter \ 100, tXRefData)
        FilterRubricData(0)
        ' A quick-repertory chapter (1700-1799, 6100-6199) is shown on PnlQRep from its qItem list.
        bIsQRep = (nChapter \ 100 = 17 OrElse nChapter \ 100 = 61)
        If bIsQRep Then FillQRep()
    End Sub

    ''' <summary>recSymptom from LoadRecSymptom: all rubrics (0), or only those with remedies (1).</summary>
    Friend Sub FilterRubricData(ByVal n As Integer)
        If IsNothing(LoadRecSymptom) Then ReDim LoadRecSymptom(0) : LoadRecSymptom(0).Initialize()
        If n = 0 Then
            recSymptom = LoadRecSymptom
        Else
            recSymptom = LoadRecSymptom.Where(Function(s) s.lCrossRef > 0).ToArray()
            If recSymptom.Length = 0 Then ReDim recSymptom(0) : recSymptom(0).Initialize()
        End If
        SetScroll(recSymptom)
    End Sub

    Private Sub SetScroll(ByVal a() As Symptom)
        Dim n As Integer = If(IsNothing(a), 0, a.Length)
        VScrollBar1.Minimum = 0
        VScrollBar1.SmallChange = 1
        VScrollBar1.LargeChange = 5
        VScrollBar1.Maximum = Math.Max(0, n - 1) + VScrollBar1.LargeChange - 1
        If VScrollBar1.Value > n - 1 Then VScrollBar1.Value = Math.Max(0, n - 1)
    End Sub

    ''' <summary>The rubrics the rubric pane shows: the chapter's, or the search results'.</summary>
    Private Function ShownRubrics() As Symptom()
        If nTabCtlIndex = 5 AndAlso srchIndex = 1 Then Return SrchSymp
        Return recSymptom
    End Function

    Private Sub VScrollBar1_ValueChanged(sender As Object, e As EventArgs) Handles VScrollBar1.ValueChanged
        intFirst = VScrollBar1.Value
        PicDisplay.Invalidate()
    End Sub

    Private Shared Function MakeFont(ByVal f As MyFont, ByVal st As FontStyle, Optional ByVal nDefault As Single = 10) As Font
        Try
            Return New Font(If(String.IsNullOrEmpty(f.Name), "Arial", f.Name), If(f.Size > 0, f.Size, nDefault), st Or If(f.Bold, FontStyle.Bold, FontStyle.Regular) Or If(f.Italic, FontStyle.Italic, FontStyle.Regular))
        Catch
            Return New Font("Arial", nDefault, st)
        End Try
    End Function

    ''' <summary>A remedy's abbreviation: from Remedy (LoadAllRemedies), else from the Remedies table.</summary>
    Friend Function RemedyAbbrev(ByVal nCode As Integer) As String
        Dim n As Integer = nCode Mod 10000
        Try
            If Remedy IsNot Nothing AndAlso Remedy.Count > 0 Then
                Dim i As Integer = Remedy.BinarySearch(n, New ClsCompare.RLFinder)
                If i > -1 Then Return CType(Remedy(i), RemedyList).sRem
            End If
            If dvRemedies Is Nothing Then dvRemedies = New DataView(ReadTable("SELECT Remedy_Number, Abbreviation, Long_Name FROM Remedies;")) With {.Sort = "Remedy_Number"}
            Dim j As Integer = dvRemedies.Find(n)
            If j > -1 Then Return NulltoBlank(dvRemedies(j)("Abbreviation"))
        Catch
        End Try
        Return "#" & n
    End Function

    ''' <summary>The remedies of a rubric: the user's (uRem), and the loaded chapter's (recRemedy) or GetRemedies.</summary>
    Private Function RubricRemedies(ByVal s As Symptom) As List(Of Drug)
        Dim l As New List(Of Drug)
        ' The user's remedies (uRem) come with the book's, as the clipboards show them.
        If s.uRem IsNot Nothing Then l.AddRange(s.uRem)
        If s.lCrossRef > 0 Then
            Dim ch As Integer = CInt(s.lOrdRef \ 1000000)
            If ch = nLoadedChapter AndAlso recRemedy IsNot Nothing Then
                For j As Integer = 0 To s.lCrossRef - 1
                    Dim k As Integer = s.iNumRem \ RemedyFileSize + j
                    If k >= 0 AndAlso k <= recRemedy.GetUpperBound(0) Then l.Add(recRemedy(k))
                Next
            ElseIf FileExists(sAppPath & "Data\SDL" & Format(ch, "00000")) Then
                For j As Integer = 0 To s.lCrossRef - 1
                    l.Add(GetRemedies(s.iNumRem, j, ch, False))
                Next
            End If
        End If
        Return l
    End Function

    ''' <summary>
    ''' Draws the rubrics from intFirst on: each at the depth of its heading, then its remedies in
    ''' the style of their grade. Every remedy drawn becomes a link (SetRemLink, arrRLink) that
    ''' UCRemedy shows; a rubric with cross-references gets the marker DrawRubCrossRef draws.
    ''' </summary>
    Private Sub PicDisplay_Paint(sender As Object, e As PaintEventArgs) Handles PicDisplay.Paint
        aRows.Clear()
        arrRLink.Clear()
        Dim a() As Symptom = ShownRubrics()
        intLast = -1
        If IsNothing(a) OrElse a.Length = 0 Then Exit Sub
        Dim g As Graphics = e.Graphics
        Dim fRub As Font = MakeFont(fntStd(1), FontStyle.Regular)
        Dim fHead As New Font(fRub, FontStyle.Bold)
        Dim brRub As New SolidBrush(If(fntStd(1).Colour.A = 0, Color.Black, fntStd(1).Colour))
        Dim brHigh As New SolidBrush(Color.FromArgb(255, 255, 200))
        Dim fonts(5) As Font
        Dim fRem As Font = MakeFont(fntStd(2), FontStyle.Regular, fRub.Size)
        fonts(1) = fRem
        fonts(2) = New Font(fRem, FontStyle.Italic)
        fonts(3) = New Font(fRem, FontStyle.Bold)
        fonts(4) = New Font(fRem, FontStyle.Bold Or FontStyle.Underline)
        fonts(5) = New Font(fRem, FontStyle.Italic Or FontStyle.Underline)
        Dim h As Single = Math.Max(fRub.GetHeight(g), fRem.GetHeight(g))
        ' A line of the pane (lines are h + 3 apart): UCRemedy sizes its first row and its list of
        ' related remedies by it.
        nTxtHt = h + 3
        ' Typographic measures (trailing spaces counted), so the remedies sit where they are measured.
        Dim sf As StringFormat = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
        sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
        Dim wMax As Single = PicDisplay.ClientSize.Width - 6
        Dim y As Single = 2
        Dim bXRef As Boolean = (nTabCtlIndex = 1 OrElse (nTabCtlIndex = 5 AndAlso srchIndex = 1)) AndAlso Not IsNothing(tXRefData) AndAlso tXRefData.Length > 1
        Try
            For i As Integer = Math.Min(Math.Max(0, VScrollBar1.Value), a.GetUpperBound(0)) To a.GetUpperBound(0)
                If y > PicDisplay.ClientSize.Height Then Exit For
                Dim s As Symptom = a(i)
                intLast = i
                If String.IsNullOrEmpty(s.strRubric) Then Continue For
                ' Depth and text: the last filled heading level, indented by its depth.
                Dim nLevel As Integer = 0
                Dim sText As String = s.strRubric
                If s.sNode IsNot Nothing Then
                    For k As Integer = s.sNode.GetUpperBound(0) To 0 Step -1
                        If Not String.IsNullOrEmpty(s.sNode(k)) Then nLevel = k : sText = s.sNode(k) : Exit For
                    Next
                End If
                If nTabCtlIndex = 5 Then sText = s.strRubric : nLevel = 0
                sText = ApplyBoennFilter(sText)
                Dim x As Single = 4 + nLevel * 16
                Dim fnt As Font = If(nLevel = 0, fHead, fRub)
                Dim sz As SizeF = g.MeasureString(sText, fnt, CInt(Math.Max(20, wMax - x)))
                Dim row As New RowHit With {.nIndex = i, .rRubric = New RectangleF(x, y, sz.Width, sz.Height)}
                If s.bHighlight Then g.FillRectangle(brHigh, row.rRubric)
                g.DrawString(sText, fnt, brRub, New RectangleF(x, y, wMax - x, sz.Height + 1))
                ' x, y: where the remedies start, after the end of the rubric's last line.
                If sz.Height > h * 1.5 Then
                    y += sz.Height - h
                    x += 12
                Else
                    x += g.MeasureString(sText, fnt, PointF.Empty, sf).Width + 4
                End If
                If bXRef Then
                    Dim bHas As Boolean = False
                    Try
                        bHas = RubCrossRef(s.lOrdRef Mod 1000000)
                    Catch
                    End Try
                    If bHas Then
                        DrawRubCrossRef(g, CInt(x), CInt(y + 1), CInt(h - 2))
                        row.rXRef = New RectangleF(x, y, h, h)
                        x += h + 2
                    End If
                End If
                Dim xStart As Single = 4 + nLevel * 16 + 12
                Dim nRem As Integer = 0
                For Each d As Drug In RubricRemedies(s)
                    If d.iCodeRem < 0 OrElse Not NotExcludedAuthor(d) Then Continue For
                    Dim k As Integer = Math.Max(1, Math.Min(5, GetGradeValue(d.iCodeRem)))
                    Dim sAbb As String = RemedyAbbrev(d.iCodeRem)
                    Dim sShow As String = If(k >= 3, sAbb.ToUpper, sAbb.ToLower)
                    Dim sep As String = If(nRem = 0, " ", ", ")
                    Dim wSep As Single = g.MeasureString(sep, fRem, PointF.Empty, sf).Width
                    Dim w As Single = g.MeasureString(sShow, fonts(k), PointF.Empty, sf).Width
                    If x + wSep + w > wMax AndAlso x > xStart Then
                        y += h
                        x = xStart
                        sep = ""
                        wSep = 0
                    End If
                    If sep.Length > 0 Then g.DrawString(sep, fRem, brRub, x, y, sf)
                    x += wSep
                    Dim c As Color = If(k - 1 <= fntCol.GetUpperBound(0) AndAlso fntCol(k - 1).A > 0, fntCol(k - 1), Color.Black)
                    Using br As New SolidBrush(c)
                        g.DrawString(sShow, fonts(k), br, x, y, sf)
                    End Using
                    SetRemLink(sAbb, x, y, h, w, d, i)
                    x += w
                    nRem += 1
                Next
                aRows.Add(row)
                y += h + 3
            Next
        Catch ex As Exception
            g.DrawString(ex.Message, SystemFonts.DefaultFont, Brushes.Red, 4, y)
        Finally
            brRub.Dispose()
            brHigh.Dispose()
        End Try
    End Sub

    Private Sub PicDisplay_Resize(sender As Object, e As EventArgs) Handles PicDisplay.Resize
        PicDisplay.Invalidate()
    End Sub

    Private Function RowAt(ByVal x As Integer, ByVal y As Integer) As Integer
        For n As Integer = 0 To aRows.Count - 1
            If aRows(n).rRubric.Contains(x, y) Then Return n
            If y >= aRows(n).rRubric.Top AndAlso (n = aRows.Count - 1 OrElse y < aRows(n + 1).rRubric.Top) Then Return n
        Next
        Return -1
    End Function

    ''' <summary>
    ''' A remedy shows its information; the cross-reference marker opens the list of
    ''' cross-references (ShowXRefList) and jumps to the chosen one (MoveXRef); a rubric is
    ''' highlighted, or copied to the current clipboard on a double click (CopyReptoClipboard).
    ''' </summary>
    Private Sub PicDisplay_MouseDown(sender As Object, e As MouseEventArgs) Handles PicDisplay.MouseDown
        Dim a() As Symptom = ShownRubrics()
        If IsNothing(a) Then Exit Sub
        For n As Integer = 0 To arrRLink.Count - 1
            Dim hy As Hyper = CType(arrRLink(n), Hyper)
            If hy.Rect.Contains(e.X, e.Y) Then
                narrRSelIndex = n
                searchHyper = hy.hypertext
                sRemed = hy.hypertext
                TabControl3.SelectedIndex = 0
                UcRemedy1.Refresh()
                Exit Sub
            End If
        Next
        Dim r As Integer = RowAt(e.X, e.Y)
        If r < 0 Then Exit Sub
        Dim i As Integer = aRows(r).nIndex
        If e.Button = MouseButtons.Left AndAlso aRows(r).rXRef.Contains(e.X, e.Y) Then
            Dim nX As Integer = -1
            For k As Integer = 1 To tXRefData.GetUpperBound(0)
                If tXRefData(k).nChapter = nLoadedChapter AndAlso tXRefData(k).nSymRef = a(i).lOrdRef Mod 1000000 Then nX = k : Exit For
            Next
            If nX > 0 Then
                Dim sel As Integer = ShowXRefList(nX, a(i).strRubric, a(i).lOrdRef, e.X, e.Y)
                If sel > -1 Then MoveXRef(sel, a(i).strRubric)
                MnuUndo.Enabled = TsbUndo.Enabled
            End If
            Exit Sub
        End If
        If e.Button = MouseButtons.Left Then
            If e.Clicks > 1 Then
                CopyRubric(a, i)
            Else
                a(i).bHighlight = Not a(i).bHighlight
            End If
            PicDisplay.Invalidate()
        End If
    End Sub

    ''' <summary>Copies rubric i to the current clipboard, as a double click or a drop does.</summary>
    Friend Sub CopyRubric(ByVal a() As Symptom, ByVal i As Integer)
        a(i).bHighlight = True
        Try
            CopyReptoClipboard(a, nCurrentClip, True, i)
        Finally
            a(i).bHighlight = False
        End Try
        bChangedClipboards = True
        PicClips.Invalidate()
    End Sub

    Private Sub PicDisplay_MouseMove(sender As Object, e As MouseEventArgs) Handles PicDisplay.MouseMove
        If e.Button = MouseButtons.Left Then
            Dim r As Integer = RowAt(e.X, e.Y)
            If r >= 0 AndAlso aRows(r).rRubric.Contains(e.X, e.Y) Then PicDisplay.DoDragDrop(aRows(r).nIndex, DragDropEffects.Copy)
            Exit Sub
        End If
        Dim bLink As Boolean = False
        For Each o As Object In arrRLink
            If CType(o, Hyper).Rect.Contains(e.X, e.Y) Then bLink = True : Exit For
        Next
        PicDisplay.Cursor = If(bLink, Cursors.Hand, Cursors.Default)
    End Sub

#End Region

#Region "The quick repertory: PnlQRep"

    ''' <summary>
    ''' qItem for the loaded quick-repertory chapter: one entry per rubric, at its ordinal (lOrdRef Mod
    ''' 1000000). The picks (Selected) are kept (an imported case clears them); Highlight marks the
    ''' rubrics that a clipboard holds, by the test the copying routines make.
    ''' </summary>
    Private Sub FillQRep()
        ReDim Preserve qItem(LoadRecSymptom.GetUpperBound(0))
        For i As Integer = 0 To qItem.GetUpperBound(0)
            qItem(i).Highlight = False
        Next
        If IsNothing(ClipSymp) Then Exit Sub
        For Each c As Symptom In ClipSymp
            If (c.lOrdRef \ 100000000 = 17 OrElse c.lOrdRef \ 100000000 = 61) AndAlso c.lOrdRef Mod 1000000 < qItem.GetLength(0) Then qItem(CInt(c.lOrdRef Mod 1000000)).Highlight = True
        Next
    End Sub

    ''' <summary>
    ''' The rubrics of the quick repertory, column after column: one in a clipboard on the highlight
    ''' colour of the rubric pane, one picked (Selected) in a frame.
    ''' </summary>
    Private Sub PnlQRep_Paint(sender As Object, e As PaintEventArgs) Handles PnlQRep.Paint
        aQRows.Clear()
        If Not bIsQRep OrElse IsNothing(recSymptom) Then Exit Sub
        Dim g As Graphics = e.Graphics
        Using fnt As Font = MakeFont(fntStd(1), FontStyle.Regular), brRub As New SolidBrush(If(fntStd(1).Colour.A = 0, Color.Black, fntStd(1).Colour)), brHigh As New SolidBrush(Color.FromArgb(255, 255, 200))
            Dim h As Single = fnt.GetHeight(g) + 3
            Dim x As Single = 4, y As Single = 2, wCol As Single = 0
            For i As Integer = 0 To recSymptom.GetUpperBound(0)
                Dim k As Long = recSymptom(i).lOrdRef Mod 1000000
                If String.IsNullOrEmpty(recSymptom(i).strRubric) OrElse k >= qItem.GetLength(0) Then Continue For
                Dim sz As SizeF = g.MeasureString(recSymptom(i).strRubric, fnt)
                If y + h > PnlQRep.ClientSize.Height AndAlso y > 2 Then x += wCol + 12 : y = 2 : wCol = 0
                Dim r As New RectangleF(x, y, sz.Width, h - 1)
                If qItem(CInt(k)).Highlight Then g.FillRectangle(brHigh, r)
                g.DrawString(recSymptom(i).strRubric, fnt, brRub, x, y + 1)
                If qItem(CInt(k)).Selected Then g.DrawRectangle(SystemPens.Highlight, r.X, r.Y, r.Width, r.Height)
                aQRows.Add(New RowHit With {.nIndex = i, .rRubric = r})
                wCol = Math.Max(wCol, sz.Width)
                y += h
            Next
        End Using
    End Sub

    ''' <summary>
    ''' A click picks a rubric or lets it go (Selected); a double click copies it to the current
    ''' clipboard (CopyQReptoClipboard, which copies a highlighted rubric) and marks it in qItem.
    ''' </summary>
    Private Sub PnlQRep_MouseDown(sender As Object, e As MouseEventArgs) Handles PnlQRep.MouseDown
        If e.Button <> MouseButtons.Left Then Exit Sub
        For Each row As RowHit In aQRows
            If Not row.rRubric.Contains(e.X, e.Y) Then Continue For
            Dim s As Symptom = recSymptom(row.nIndex)
            Dim k As Integer = CInt(s.lOrdRef Mod 1000000)
            If e.Clicks > 1 Then
                qItem(k).Selected = True
                s.bHighlight = True
                CopyQReptoClipboard(s, nCurrentClip)
                FillQRep()
                PicClips.Invalidate()
            Else
                qItem(k).Selected = Not qItem(k).Selected
            End If
            PnlQRep.Invalidate()
            Exit For
        Next
    End Sub

#End Region

#Region "Compressed rubrics: the hierarchical explorer"

    Private Function CurrentDrill() As DrillDown
        If IsNothing(PnlExpNode.Tag) Then
            Dim d As New DrillDown
            d.Initialize()
            PnlExpNode.Tag = d
        End If
        Return CType(PnlExpNode.Tag, DrillDown)
    End Function

    ''' <summary>Starts the explorer at the top level of the loaded chapter.</summary>
    Friend Sub LoadtvExplorer()
        Dim d As New DrillDown
        d.Initialize()
        PnlExpNode.Tag = d
        nSelHier = 0
        ResetHierScroll()
        PnlExpNode.Invalidate()
        PnlExplorer.Invalidate()
    End Sub

    ''' <summary>The headings at the drill level d.nNode under the path d.sNode(0 .. nNode - 1).</summary>
    Friend Function GetHierNodeArrayList(ByVal d As DrillDown) As ArrayList
        Dim al As New ArrayList
        If IsNothing(recSymptom) OrElse d.sNode Is Nothing Then Return al
        Dim last As String = Nothing
        For i As Integer = 0 To recSymptom.GetUpperBound(0)
            Dim s As Symptom = recSymptom(i)
            If String.IsNullOrEmpty(s.strRubric) OrElse s.sNode Is Nothing Then Continue For
            Dim bIn As Boolean = True
            For k As Integer = 0 To d.nNode - 1
                If String.Compare(s.sNode(k), d.sNode(k), True) <> 0 Then bIn = False : Exit For
            Next
            If Not bIn Then Continue For
            Dim key As String = If(d.nNode <= 4, s.sNode(d.nNode), "")
            If String.IsNullOrEmpty(key) Then Continue For
            If last IsNot Nothing AndAlso String.Compare(last, key, True) = 0 Then
                Dim hd As HierData = CType(al(al.Count - 1), HierData)
                hd.nCount += 1
                al(al.Count - 1) = hd
            Else
                Dim hd As New HierData
                hd.Initialize()
                hd.sNode1 = key
                hd.sDisplay = key
                hd.nStart = i
                hd.nCount = 1
                al.Add(hd)
                last = key
            End If
        Next
        Return al
    End Function

    ''' <summary>The first heading from nStart on that begins with sText (ignoring case), or -1.</summary>
    Friend Function ALPartSearch(ByVal list As ArrayList, ByVal sText As String, ByVal nStart As Integer) As Integer
        If list Is Nothing OrElse String.IsNullOrEmpty(sText) Then Return -1
        For i As Integer = Math.Max(0, nStart) To list.Count - 1
            If CType(list(i), HierData).sNode1.StartsWith(sText, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    Private Sub ResetHierScroll()
        Dim n As Integer = GetHierNodeArrayList(CurrentDrill()).Count
        VScrollBar2.Minimum = 0
        VScrollBar2.LargeChange = Math.Max(1, nHierarachcount)
        VScrollBar2.Maximum = Math.Max(0, n - 1) + VScrollBar2.LargeChange - 1
        VScrollBar2.Value = 0
    End Sub

    ''' <summary>Right goes into the selected heading, Left back up, Up and Down move the selection.</summary>
    Friend Sub PnlExplorer_KeyDownEvent(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim d As DrillDown = CurrentDrill()
        Dim al As ArrayList = GetHierNodeArrayList(d)
        Select Case e.KeyCode
            Case Keys.Right, Keys.Enter
                If nSelHier >= 0 AndAlso nSelHier < al.Count AndAlso d.nNode < 4 Then
                    nHierScroll(d.nNode) = VScrollBar2.Value
                    nHScrValue(d.nNode) = nSelHier
                    d.sNode(d.nNode) = CType(al(nSelHier), HierData).sNode1
                    d.nHier(d.nNode) = nSelHier
                    d.nNode += 1
                    d.nTopMkr = CType(al(nSelHier), HierData).nStart
                    PnlExpNode.Tag = d
                    If GetHierNodeArrayList(d).Count = 0 Then
                        ' A rubric without sub-headings: show it in the rubric pane.
                        d.nNode -= 1
                        d.sNode(d.nNode) = ""
                        PnlExpNode.Tag = d
                        ShowRubricAt(CType(al(nSelHier), HierData).nStart)
                        Exit Sub
                    End If
                    nSelHier = 0
                    ResetHierScroll()
                End If
            Case Keys.Left, Keys.Back
                If d.nNode > 0 Then
                    d.nNode -= 1
                    d.sNode(d.nNode) = ""
                    PnlExpNode.Tag = d
                    ResetHierScroll()
                    nSelHier = nHScrValue(d.nNode)
                    If nHierScroll(d.nNode) <= VScrollBar2.Maximum Then VScrollBar2.Value = nHierScroll(d.nNode)
                End If
            Case Keys.Down
                If nSelHier < al.Count - 1 Then nSelHier += 1
            Case Keys.Up
                If nSelHier > 0 Then nSelHier -= 1
            Case Else
                Exit Sub
        End Select
        e.Handled = True
        PnlExpNode.Invalidate()
        PnlExplorer.Invalidate()
    End Sub

    ''' <summary>Opens the explorer at the heading path of rubric s (after a cross-reference jump).</summary>
    Friend Sub FindRubricinHierarchXRef(ByVal s As Symptom)
        If s.sNode Is Nothing Then Exit Sub
        Dim d As New DrillDown
        d.Initialize()
        Dim nDeep As Integer = 0
        For k As Integer = 0 To 4
            If Not String.IsNullOrEmpty(s.sNode(k)) Then nDeep = k
        Next
        For k As Integer = 0 To nDeep - 1
            d.sNode(k) = s.sNode(k)
        Next
        d.nNode = nDeep
        d.nTopMkr = CInt(s.lOrdRef Mod 1000000)
        PnlExpNode.Tag = d
        Dim al As ArrayList = GetHierNodeArrayList(d)
        nSelHier = Math.Max(0, ALPartSearch(al, s.sNode(nDeep), 0))
        ResetHierScroll()
        If nSelHier <= VScrollBar2.Maximum Then VScrollBar2.Value = nSelHier
        For i As Integer = 0 To recSymptom.GetUpperBound(0)
            recSymptom(i).bHighlight = (recSymptom(i).lOrdRef = s.lOrdRef)
        Next
        PnlExpNode.Invalidate()
        PnlExplorer.Invalidate()
    End Sub

    Private Sub ShowRubricAt(ByVal i As Integer)
        If IsNothing(recSymptom) OrElse i < 0 OrElse i > recSymptom.GetUpperBound(0) Then Exit Sub
        recSymptom(i).bHighlight = True
        For Each c As Control In New Control() {PnlExplorer, PnlMM, RtbMM2, PnlRx}
            c.Visible = False
        Next
        PnlRep.Visible = True
        PnlRep.BringToFront()
        If i <= VScrollBar1.Maximum Then VScrollBar1.Value = i
        PicDisplay.Invalidate()
    End Sub

    Private Sub PnlExplorer_Paint(sender As Object, e As PaintEventArgs) Handles PnlExplorer.Paint
        aHierRows.Clear()
        Dim al As ArrayList = GetHierNodeArrayList(CurrentDrill())
        Dim fnt As Font = MakeFont(fntStd(17), FontStyle.Regular)
        Dim h As Single = fnt.GetHeight(e.Graphics) + 2
        Dim y As Single = PnlExpNode.Height + 2
        nHierarachcount = Math.Max(1, CInt((PnlExplorer.ClientSize.Height - PnlExpNode.Height) / h) - 1)
        For i As Integer = Math.Max(0, VScrollBar2.Value) To al.Count - 1
            If y > PnlExplorer.ClientSize.Height Then Exit For
            Dim hd As HierData = CType(al(i), HierData)
            Dim r As New RectangleF(4, y, PnlExplorer.ClientSize.Width - VScrollBar2.Width - 8, h)
            If i = nSelHier Then e.Graphics.FillRectangle(SystemBrushes.Highlight, r)
            e.Graphics.DrawString(hd.sDisplay & If(hd.nCount > 1, "  (" & hd.nCount & ")", ""), fnt, If(i = nSelHier, SystemBrushes.HighlightText, Brushes.Black), r)
            aHierRows.Add(r)
            y += h
        Next
    End Sub

    Private Sub PnlExpNode_Paint(sender As Object, e As PaintEventArgs) Handles PnlExpNode.Paint
        Dim d As DrillDown = CurrentDrill()
        Dim parts As New List(Of String)
        For k As Integer = 0 To d.nNode - 1
            parts.Add(d.sNode(k))
        Next
        Dim sPath As String = If(TreeView1.SelectedNode IsNot Nothing, TreeView1.SelectedNode.Text, "")
        If parts.Count > 0 Then sPath = String.Join(" > ", parts)
        e.Graphics.DrawString(sPath, SystemFonts.DefaultFont, Brushes.Black, 4, 4)
    End Sub

    Private Sub PnlExplorer_MouseDown(sender As Object, e As MouseEventArgs) Handles PnlExplorer.MouseDown
        PnlExplorer.Focus()
        For n As Integer = 0 To aHierRows.Count - 1
            If aHierRows(n).Contains(e.X, e.Y) Then
                nSelHier = VScrollBar2.Value + n
                If e.Clicks > 1 Then PnlExplorer_KeyDownEvent(PnlExplorer, New KeyEventArgs(Keys.Right))
                PnlExplorer.Invalidate()
                Exit Sub
            End If
        Next
    End Sub

    Private Sub VScrollBar2_ValueChanged(sender As Object, e As EventArgs) Handles VScrollBar2.ValueChanged
        PnlExplorer.Invalidate()
    End Sub

#End Region

#Region "Materia medica, dictionary, remedies, search results"

    ''' <summary>Writes the note being edited back to its file (MyFile) when it changed.</summary>
    Private Sub SaveOpenNote()
        If String.IsNullOrEmpty(MyFile) OrElse Not RtbMM1.Modified Then Exit Sub
        Try
            RtbMM1.SaveFile(MyFile, RichTextBoxStreamType.RichText)
        Catch
            Try
                RtbMM1.SaveFile(MyFile, RichTextBoxStreamType.PlainText)
            Catch
            End Try
        End Try
        RtbMM1.Modified = False
    End Sub

    ''' <summary>
    ''' The text of a materia medica chapter (or dictionary entry), which Decrypt writes out of
    ''' Books\&lt;prefix&gt;.txt; the title alone when it can't.
    ''' </summary>
    Private Sub LoadMMChapter(ByVal d As MMData, ByVal rtb As RichTextBox, ByVal sTitle As String)
        rtb.Clear()
        Dim sTmp As String = Path.Combine(Path.GetTempPath(), "GalroVexMM" & Process.GetCurrentProcess().Id & ".tmp")
        Dim sBook As String = sAppPath & "Books\" & d.MMFP & BookTextExtension
        Dim bDone As Boolean = False
        Try
            If File.Exists(sBook) AndAlso Decrypt(sBook, sTmp, d.ChapterNumber, -1, -1) AndAlso File.Exists(sTmp) Then
                Dim sText As String = File.ReadAllText(sTmp)
                If sText.StartsWith("{\rtf") Then rtb.LoadFile(sTmp, RichTextBoxStreamType.RichText) Else rtb.Text = sText
                bDone = True
                File.Delete(sTmp)
            End If
        Catch
        End Try
        If Not bDone Then rtb.Text = sTitle & vbCrLf & vbCrLf & GetLocalString("The text of this book can't be opened here.")
        rtb.ZoomFactor = Math.Max(0.5F, Math.Min(4.0F, nMMZoom))
    End Sub

    ''' <summary>
    ''' A node of the materia medica trees (TreeView2, TreeView6): a note of My Notes opens in
    ''' RtbMM1 to be edited (MyFile), a chapter of a book opens read only.
    ''' </summary>
    Friend Sub Treeview2_ItemClick(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView2.AfterSelect, TreeView6.AfterSelect
        If nodeloading Then Exit Sub
        SaveOpenNote()
        ' A node no longer in the tree (Mono keeps the selected node when the tree is cleared) is none.
        If e Is Nothing OrElse e.Node Is Nothing OrElse e.Node.TreeView Is Nothing OrElse Not TypeOf e.Node.Tag Is MMData Then
            RtbMM1.Clear()
            MyFile = ""
            Exit Sub
        End If
        Dim d As MMData = CType(e.Node.Tag, MMData)
        SRepLabel.Text = e.Node.FullPath.Replace(CType(sender, TreeView).PathSeparator, ", ")
        Select Case d.Bookcode
            Case -1
                Dim sFolder As String = If(e.Node.Parent IsNot Nothing AndAlso CType(e.Node.Parent.Tag, MMData).Bookcode = -2, e.Node.Parent.Text & "\", "")
                MyFile = ""
                RtbMM1.ReadOnly = False
                RtbMM1.Clear()
                Dim sNote As String = sAppPath & "My Notes\" & sFolder & d.FullText & ".rtf"
                Try
                    If File.Exists(sNote) Then RtbMM1.LoadFile(sNote, RichTextBoxStreamType.RichText)
                Catch
                    RtbMM1.LoadFile(sNote, RichTextBoxStreamType.PlainText)
                End Try
                RtbMM1.Modified = False
                MyFile = sNote
            Case -2, -3
                MyFile = ""
                RtbMM1.Clear()
            Case Else
                MyFile = ""
                RtbMM1.ReadOnly = True
                If d.ChapterNumber > 0 Then LoadMMChapter(d, RtbMM1, d.Book & ": " & e.Node.Text) Else RtbMM1.Clear()
        End Select
        ' A note is edited with the My Notes bar, a book's text read with the general one.
        tbNotes.Visible = (d.Bookcode < 0)
        tbBook.Visible = Not tbNotes.Visible
    End Sub

    Private Sub TreeView4_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView4.AfterSelect
        If e.Node Is Nothing OrElse Not TypeOf e.Node.Tag Is MMData Then Exit Sub
        LoadMMChapter(CType(e.Node.Tag, MMData), RtbMM2, e.Node.Text)
    End Sub

    ''' <summary>
    ''' A remedy of the remedies tree (or of the remedy search results): its keynotes (My KeyNotes)
    ''' and relationships (Relate), the user's own copy first, and its information in UCRemedy.
    ''' </summary>
    Friend Sub Treeview3_ItemClick(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView3.AfterSelect
        If e Is Nothing OrElse e.Node Is Nothing Then Exit Sub
        ShowRemedy(e.Node)
    End Sub

    Private Sub ShowRemedy(ByVal nd As TreeNode)
        Dim sAbb As String = If(TypeOf nd.Tag Is RemData, CType(nd.Tag, RemData).Abbrev, nd.Text)
        sNode = sAbb
        sRemed = sAbb
        searchHyper = sAbb
        LoadRxText(RTBRx1, sAppPath & "My KeyNotes\", sAbb, sKeyExt)
        LoadRxText(RTBRx2, sAppPath & "Relate\", sAbb, sRelExt)
        dirty1 = False
        dirty2 = False
        RTBRx1.ZoomFactor = Math.Max(0.5F, Math.Min(4.0F, nRxKZoom))
        RTBRx2.ZoomFactor = Math.Max(0.5F, Math.Min(4.0F, nRxRZoom))
        SRepLabel.Text = sAbb & If(String.IsNullOrEmpty(nd.ToolTipText), "", " - " & nd.ToolTipText)
        TabControl3.SelectedIndex = 0
        UcRemedy1.Refresh()
        ' The remedy's picture (LoadMMFile, the user's own first) above its keynotes, if it has one.
        Dim sSound As String = "", sImage As String = "", sMovie As String = ""
        If TypeOf nd.Tag Is RemData Then LoadMMFile(CType(nd.Tag, RemData).RxNo, sSound, sImage, sMovie)
        PicImage.Image = Nothing
        If sImage.Length > 0 Then
            Using fs As FileStream = File.OpenRead(sImage), img As Image = Image.FromStream(fs)
                PicImage.Image = New Bitmap(img)
            End Using
        End If
        PicImage.Visible = PnlRx.Visible AndAlso PicImage.Image IsNot Nothing
    End Sub

    Private Shared Sub LoadRxText(ByVal rtb As RichTextBox, ByVal sFolder As String, ByVal sAbb As String, ByVal sExt As String)
        rtb.Clear()
        For Each f As String In {sFolder & BuildFilename(sAbb, "user." & sExt), sFolder & BuildFilename(sAbb, sExt)}
            If File.Exists(f) Then
                Try
                    rtb.LoadFile(f, RichTextBoxStreamType.RichText)
                Catch
                    rtb.LoadFile(f, RichTextBoxStreamType.PlainText)
                End Try
                Exit For
            End If
        Next
        rtb.Modified = False
    End Sub

    ''' <summary>
    ''' A node of the search results: a chapter shows its rubrics (RefillSrchSympArray, unless the
    ''' search already filled SrchSymp for it), a book or "All" those of the book or of all books
    ''' (RefillSrchSympArrayBk), a remedy its keynotes.
    ''' </summary>
    Friend Sub Treeview5_ItemClick(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView5.AfterSelect
        If nodeloading OrElse e Is Nothing OrElse e.Node Is Nothing Then Exit Sub
        If TypeOf e.Node.Tag Is RemData OrElse srchIndex = 3 Then
            ShowRemedy(e.Node)
        ElseIf TypeOf e.Node.Tag Is RepData Then
            Dim ch As Integer = CType(e.Node.Tag, RepData).ChapterCode
            ' The theme and connection searches keep their rubrics in SrchSympStore.
            Dim bStore As Boolean = fSrch IsNot Nothing AndAlso (fSrch.OptThemes.Checked OrElse fSrch.OptConnections.Checked)
            If ch > -1 Then
                Dim bHave As Boolean = Not IsNothing(SrchSymp) AndAlso SrchSymp.Length > 0 AndAlso SrchSymp.All(Function(x) x.lOrdRef \ 1000000 = ch)
                If Not bHave Then
                    If bStore Then RefillSrchSympArray(ch, SrchSympStore) Else RefillSrchSympArray(ch)
                End If
            ElseIf bStore Then
                RefillSrchSympArrayBk(CType(e.Node.Tag, RepData).Bookcode, SrchSympStore)
            Else
                ' A book, or "All" (book -1): the rubrics found in it.
                RefillSrchSympArrayBk(CType(e.Node.Tag, RepData).Bookcode)
            End If
            SetScroll(SrchSymp)
            VScrollBar1.Value = 0
            SRepLabel.Text = e.Node.FullPath.Replace(TreeView5.PathSeparator, ", ")
        End If
        If nTabCtlIndex = 5 Then SetDisplay(5)
        PicDisplay.Invalidate()
    End Sub

    ''' <summary>
    ''' A node of the materia medica search results. Tags are "book;code;prefix;order;name;..." (a
    ''' note of My Notes has -1 as its code). A book opens onto the chapters the search found
    ''' (srchLookup); a chapter or a note shows its text in RtbMM2. Results by remedy are tagged
    ''' with the remedy's name.
    ''' </summary>
    Friend Sub TvwMMSearch_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TvwMMSearch.AfterSelect
        If e Is Nothing OrElse e.Node Is Nothing OrElse e.Node.Tag Is Nothing Then Exit Sub
        Dim f() As String = CStr(e.Node.Tag).Split(";"c)
        Try
            If f.Length > 1 AndAlso f(1) = "-1" Then
                If f(0) = NotesRootText() Then Exit Sub
                Dim sNote As String = sAppPath & "My Notes\" & f(0) & ".rtf"
                RtbMM2.Clear()
                If File.Exists(sNote) Then RtbMM2.LoadFile(sNote, RichTextBoxStreamType.RichText)
            ElseIf f.Length > 5 Then
                Dim nBook As Integer = CInt(Val(f(1)))
                If e.Node.Parent Is Nothing Then
                    ' A book: its chapters with hits, in place of the placeholder node.
                    Dim chaps As New List(Of String)
                    ReadChapSearch(sAppPath & "Books\" & f(2) & ".nma", chaps)
                    Dim seen As New List(Of Integer)
                    For Each o As Object In srchLookup
                        Dim sl As SLU = CType(o, SLU)
                        If sl.nBk = nBook AndAlso Not seen.Contains(sl.nCh) Then seen.Add(sl.nCh)
                    Next
                    If seen.Count > 0 Then
                        TvwMMSearch.BeginUpdate()
                        e.Node.Nodes.Clear()
                        For Each nCh As Integer In seen
                            Dim sName As String = If(nCh >= 0 AndAlso nCh < chaps.Count, chaps(nCh), CStr(nCh))
                            e.Node.Nodes.Add(sName).Tag = f(0) & ";" & f(1) & ";" & f(2) & ";" & f(3) & ";" & sName & ";" & nCh
                        Next
                        TvwMMSearch.EndUpdate()
                    End If
                    e.Node.Expand()
                    RtbMM2.Text = e.Node.Text
                Else
                    Dim d As New MMData With {.Book = f(0), .Bookcode = nBook, .MMFP = f(2), .ChapterNumber = CInt(Val(f(5)))}
                    LoadMMChapter(d, RtbMM2, f(0) & ": " & e.Node.Text)
                End If
            ElseIf f.Length = 1 Then
                ' Results by remedy: the tag is the remedy's name, and its first hit names the
                ' book and chapter.
                For Each sl As SLU In srchLookup
                    If sl.sWord <> f(0) Then Continue For
                    Dim dvBooks As New DataView(ReadTable("SELECT * FROM Books;")) With {.RowFilter = "[Book Code] = " & sl.nBk}
                    If dvBooks.Count > 0 Then LoadMMChapter(New MMData With {.Book = CStr(dvBooks(0)("Book Name")), .Bookcode = sl.nBk, .MMFP = NulltoBlank(dvBooks(0)("MatMedFilePrefix")), .ChapterNumber = sl.nCh}, RtbMM2, dvBooks(0)("Book Name") & ": " & f(0))
                    Exit For
                Next
            End If
        Catch ex As Exception
            RtbMM2.Text = ex.Message
        End Try
        If nTabCtlIndex = 5 Then SetDisplay(5)
    End Sub

    ''' <summary>After a materia medica search: opens the first book of the results.</summary>
    Friend Sub LoadFirstNodeTvwMM()
        If TvwMMSearch.GetNodeCount(False) = 0 Then Exit Sub
        TvwMMSearch.SelectedNode = TvwMMSearch.Nodes(0)
        If TvwMMSearch.Nodes(0).GetNodeCount(False) > 0 Then TvwMMSearch.SelectedNode = TvwMMSearch.Nodes(0).FirstNode
    End Sub

    ''' <summary>
    ''' Finds sText in the materia medica (SearchMM), in the books of the remedies sRem when given,
    ''' and shows the results on the search tab. FrmMMBooks, shown at nLeft, nTop, first takes the
    ''' words to search for and the kinds of book (sMMFilter). True when something was found.
    ''' </summary>
    Friend Function MMRepRemedySearch(ByVal sText As String, ByVal sRem() As String, ByVal nLeft As Integer, ByVal nTop As Integer) As Boolean
        Dim bHit As Boolean = False
        If String.IsNullOrEmpty(sText) Then Return False
        Dim sWords As String
        Using f As New FrmMMBooks With {.sSearch = sText, .sAbb = If(sRem Is Nothing, "", String.Join(", ", sRem)), .StartPosition = FormStartPosition.Manual, .Location = New Point(nLeft, nTop)}
            f.ShowDialog()
            If f.bMMCancel OrElse f.fullsSearch Is Nothing Then Return False
            sWords = f.fullsSearch
        End Using
        Dim nKeep As Integer = srchIndex
        srchIndex = 2
        Try
            Cursor.Current = Cursors.WaitCursor
            SearchMM(sWords, bHit, False, False, sRem IsNot Nothing, sRem, -1, 0, 0, True, sMMFilter, False)
        Catch ex As Exception
            bHit = False
        Finally
            Cursor.Current = Cursors.Default
        End Try
        If bHit Then
            nTabCtlIndex = 5
            BuildDisplay(5)
            ' The first book opens once its tree is shown: a hidden tree raises no AfterSelect.
            LoadFirstNodeTvwMM()
            SRepLabel.Text = sText
        Else
            srchIndex = nKeep
            MessageBox.Show(LocGetStr(ELocGuruStringID.Hardcode102_str) & vbCrLf & sText, Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return bHit
    End Function

#End Region

#Region "Clipboards strip, back history, visits"

    Private Function ClipCount(ByVal n As Integer) As Integer
        Dim c As Integer = 0
        If IsNothing(ClipSymp) OrElse n > ClipSymp.GetUpperBound(0) Then Return 0
        For j As Integer = 0 To ClipSymp.GetUpperBound(1)
            If Not String.IsNullOrEmpty(ClipSymp(n, j).strRubric) Then c += 1
        Next
        Return c
    End Function

    Private Function ClipName(ByVal n As Integer) As String
        If n <= gaCBSet.GetUpperBound(0) AndAlso Not String.IsNullOrEmpty(gaCBSet(n).Username) Then Return gaCBSet(n).Username
        Return GetLocalString("Clipboard") & " " & (n + 1)
    End Function

    ''' <summary>One box per clipboard: its name and number of rubrics; the current one is marked.</summary>
    Private Sub PicClips_Paint(sender As Object, e As PaintEventArgs) Handles PicClips.Paint
        Dim w As Integer = Math.Max(40, (PicClips.ClientSize.Width - 4) \ MaxClipboards)
        Dim hgt As Integer = Math.Max(20, PicClips.ClientSize.Height - 6)
        For n As Integer = 0 To MaxClipboards - 1
            Dim r As New Rectangle(2 + n * w, 3, w - 4, hgt)
            aClipRects(n) = r
            e.Graphics.FillRectangle(If(n = nCurrentClip, Brushes.LightSteelBlue, Brushes.WhiteSmoke), r)
            e.Graphics.DrawRectangle(If(aCPHL.Contains("CB" & n), Pens.Red, Pens.Gray), r)
            Dim c As Integer = ClipCount(n)
            e.Graphics.DrawString(ClipName(n) & vbCrLf & c & " " & GetLocalString("rubrics"), SystemFonts.DefaultFont, If(c > 0, Brushes.Black, Brushes.Gray), New RectangleF(r.X + 2, r.Y + 2, r.Width - 4, r.Height - 4))
        Next
    End Sub

    Private Function ClipAt(ByVal p As Point) As Integer
        For n As Integer = 0 To MaxClipboards - 1
            If aClipRects(n).Contains(p) Then Return n
        Next
        Return -1
    End Function

    ''' <summary>A click makes a clipboard current; a double click opens it (ActivateClipboard).</summary>
    Private Sub PicClips_MouseDown(sender As Object, e As MouseEventArgs) Handles PicClips.MouseDown
        Dim n As Integer = ClipAt(e.Location)
        If n < 0 Then Exit Sub
        nCurrentClip = n
        If e.Clicks > 1 Then OpenClipboard(n)
        PicClips.Invalidate()
    End Sub

    Private Sub PicClips_DragEnter(sender As Object, e As DragEventArgs) Handles PicClips.DragEnter
        e.Effect = If(e.Data.GetDataPresent(GetType(Integer)), DragDropEffects.Copy, DragDropEffects.None)
    End Sub

    Private Sub PicClips_DragDrop(sender As Object, e As DragEventArgs) Handles PicClips.DragDrop
        Dim n As Integer = ClipAt(PicClips.PointToClient(New Point(e.X, e.Y)))
        Dim a() As Symptom = ShownRubrics()
        If n < 0 OrElse IsNothing(a) Then Exit Sub
        nCurrentClip = n
        Dim i As Integer = CInt(e.Data.GetData(GetType(Integer)))
        If i >= 0 AndAlso i <= a.GetUpperBound(0) Then CopyRubric(a, i)
    End Sub

    Friend Sub OpenClipboard(ByVal n As Integer)
        Dim f As FrmClip = Nothing
        ActivateClipboard(n, f)
        f.Show()
        f.BringToFront()
    End Sub

    Private Sub ClipboardMenu_Click(sender As Object, e As EventArgs)
        nCurrentClip = CInt(CType(sender, MenuItem).Tag)
        OpenClipboard(nCurrentClip)
        PicClips.Invalidate()
    End Sub

    ''' <summary>Repertorise: the clipboard of the drop-down item, or the current one.</summary>
    Private Sub Repertorise_Click(sender As Object, e As EventArgs) Handles MnuRepertorise.Click
        Dim n As Integer = If(TypeOf sender Is ToolStripMenuItem, CInt(CType(sender, ToolStripMenuItem).Tag), nCurrentClip)
        If ClipCount(n) = 0 Then
            MessageBox.Show(GetLocalString("This clipboard has no rubrics"), Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ShowRepertorisation(n)
    End Sub

    Private Sub TsbRepMultiAn_Click(sender As Object, e As EventArgs) Handles TsbRepMultiAn.Click, MnuMultiAn.Click
        ShowRepertorisation3()
    End Sub

    ''' <summary>The Back menu, four places as MoveXRef keeps them in oldHyperC.</summary>
    Private Sub RebuildBackMenu()
        If MnuRBBack.MenuItems.Count > 0 Then Exit Sub
        Dim handlers() As EventHandler = {AddressOf MnuRBBackIndex1_Click, AddressOf MnuRBBackIndex2_Click, AddressOf MnuRBBackIndex3_Click, AddressOf MnuRBBackIndex4_Click}
        For k As Integer = 0 To 3
            Dim m As New MenuItem With {.Enabled = Not IsNothing(oldHyperC(k).pos), .Text = If(IsNothing(oldHyperC(k).pos), " ", oldHyperC(k).sText)}
            AddHandler m.Click, handlers(k)
            MnuRBBack.MenuItems.Add(m)
        Next
    End Sub

    ''' <summary>Goes back to place k of the history: its chapter, its first rubric and its highlight.</summary>
    Private Sub GoBack(ByVal k As Integer)
        Dim h As OldHLink = oldHyperC(k)
        If IsNothing(h.pos) OrElse h.pos.TreeView IsNot TreeView1 Then Exit Sub
        If nTabCtlIndex <> 1 Then BuildDisplay(1)
        TreeView1.SelectedNode = h.pos
        Dim rd As RepData = CType(h.pos.Tag, RepData)
        If rd.ChapterCode <> nLoadedChapter Then LoadDisplay(rd.ChapterCode)
        If h.rubMarker >= 0 AndAlso h.rubMarker <= recSymptom.GetUpperBound(0) Then recSymptom(h.rubMarker).bHighlight = True
        If h.topMarker >= 0 AndAlso h.topMarker <= VScrollBar1.Maximum Then VScrollBar1.Value = h.topMarker
        If booCompressRubric AndAlso h.rubMarker >= 0 AndAlso h.rubMarker <= recSymptom.GetUpperBound(0) Then FindRubricinHierarchXRef(recSymptom(h.rubMarker))
        PicDisplay.Invalidate()
    End Sub

    Friend Sub MnuRBBackIndex1_Click(ByVal sender As Object, ByVal e As EventArgs)
        GoBack(0)
    End Sub
    Friend Sub MnuRBBackIndex2_Click(ByVal sender As Object, ByVal e As EventArgs)
        GoBack(1)
    End Sub
    Friend Sub MnuRBBackIndex3_Click(ByVal sender As Object, ByVal e As EventArgs)
        GoBack(2)
    End Sub
    Friend Sub MnuRBBackIndex4_Click(ByVal sender As Object, ByVal e As EventArgs)
        GoBack(3)
    End Sub

    ''' <summary>Undo: back to where the last cross-reference jump started.</summary>
    Private Sub TsbUndo_Click(sender As Object, e As EventArgs) Handles TsbUndo.Click, MnuUndo.Click
        GoBack(0)
        TsbUndo.Enabled = False
        MnuUndo.Enabled = False
    End Sub

    Private Sub MnuEdit_Popup(sender As Object, e As EventArgs) Handles MnuEdit.Popup
        MnuUndo.Enabled = TsbUndo.Enabled
        RebuildBackMenu()
    End Sub

    ''' <summary>The ids of the visits that LstVisits lists, in its order.</summary>
    Private ReadOnly anPnlVisits As New List(Of Integer)

    ''' <summary>The visits of the patient in PnlVisits.Tag ("patient|visit"), from cases.mdb.</summary>
    Friend Sub LoadPnlVisits()
        LstVisits.Items.Clear()
        anPnlVisits.Clear()
        TabVisits.Enabled = True
        If IsNothing(PnlVisits.Tag) Then Exit Sub
        Dim p() As String = CStr(PnlVisits.Tag).Split("|"c)
        Try
            Using conn As New OleDbConnection("Data Source=""" & sDataBaseFolder & "cases.mdb"";Provider=""Microsoft.Jet.OLEDB.4.0"";")
                Dim cmd As New OleDbCommand("SELECT Consultation.* FROM Consultation INNER JOIN [athena active patient] ON Consultation.[Unique Id]=[athena active patient].[consultation id] WHERE [athena active patient].[patient id]=? ORDER BY [Date], [Time];", conn)
                cmd.Parameters.AddWithValue("?", CInt(Val(p(0))))
                Dim dt As New DataTable
                Call New OleDbDataAdapter(cmd).Fill(dt)
                For Each r As DataRow In dt.Rows
                    LstVisits.Items.Add(NulltoBlank(r("Date")) & " " & NulltoBlank(r("Time")))
                    anPnlVisits.Add(CInt(r("Unique Id")))
                Next
            End Using
        Catch ex As Exception
            LstVisits.Items.Add(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A visit of the pane (double-click or Enter) shown as the case manager shows the visit that
    ''' it takes up again (ReActivate, from [Current Patient]): the patient and the visit selected,
    ''' its View/Edit. The row of a repertorised visit stays when that visit is chosen (ReActivate
    ''' keeps its case file); else the row names the visit chosen.
    ''' </summary>
    Private Sub LstVisits_Open(ByVal sender As Object, ByVal e As EventArgs) Handles LstVisits.DoubleClick, LstVisits.KeyDown
        If TypeOf e Is KeyEventArgs AndAlso CType(e, KeyEventArgs).KeyCode <> Keys.Enter Then Exit Sub
        Dim i As Integer = LstVisits.SelectedIndex
        If i < 0 OrElse i >= anPnlVisits.Count Then Exit Sub
        Try
            Using conn As New OleDbConnection("Data Source=""" & sDataBaseFolder & "cases.mdb"";Provider=""Microsoft.Jet.OLEDB.4.0"";")
                conn.Open()
                Dim cmd As New OleDbCommand("SELECT COUNT(*) FROM [Current Patient] WHERE [Visit Unique ID]=?;", conn)
                cmd.Parameters.AddWithValue("?", anPnlVisits(i))
                If CInt(cmd.ExecuteScalar()) = 0 Then
                    ' The repertorised visit keeps its case file, saved as ReActivate saves it.
                    Call New OleDbCommand("UPDATE Consultation SET [Repertorisation File Name]=(SELECT [Rep File Name] FROM [Current Patient]) WHERE [Unique Id] IN (SELECT [Visit Unique ID] FROM [Current Patient] WHERE [Rep File Name] IS NOT NULL);", conn).ExecuteNonQuery()
                    Call New OleDbCommand("DELETE FROM [Current Patient];", conn).ExecuteNonQuery()
                    cmd = New OleDbCommand("INSERT INTO [Current Patient] ([Patient Unique ID], [Visit Unique ID]) VALUES (?, ?);", conn)
                    cmd.Parameters.AddWithValue("?", CInt(Val(CStr(PnlVisits.Tag).Split("|"c)(0))))
                    cmd.Parameters.AddWithValue("?", anPnlVisits(i))
                    cmd.ExecuteNonQuery()
                End If
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Exit Sub
        End Try
        fCase.bShowingRepChart = False
        ShowScreen(fCase)
        WatchCaseManager()
        fCase.ReActivate(Nothing)
    End Sub

    ''' <summary>The visits pane is loaded again when the case manager is left or hidden: its patients and visits may have changed.</summary>
    Private Sub WatchCaseManager()
        RemoveHandler fCase.Deactivate, AddressOf CaseManager_Left
        AddHandler fCase.Deactivate, AddressOf CaseManager_Left
        RemoveHandler fCase.VisibleChanged, AddressOf CaseManager_Left
        AddHandler fCase.VisibleChanged, AddressOf CaseManager_Left
    End Sub

    Private Sub CaseManager_Left(ByVal sender As Object, ByVal e As EventArgs)
        If PnlVisits.Tag IsNot Nothing Then LoadPnlVisits()
    End Sub

#End Region

#Region "Cases: new, open, save, recent"

    Private Function CaseHasRubrics() As Boolean
        For n As Integer = 0 To MaxClipboards - 1
            If ClipCount(n) > 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Empties every clipboard and closes their windows. With bAsk a changed case is offered for
    ''' saving first; bClearTemp also drops the autosave file.
    ''' </summary>
    Friend Sub Newcase(ByVal bAsk As Boolean, ByVal bClearTemp As Boolean)
        If bAsk AndAlso bChangedClipboards AndAlso CaseHasRubrics() AndAlso Not bIstrial Then
            Select Case MsgBox(LocGetStr(ELocGuruStringID.Hardcode86_str), MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Yes : Save_Click(Me, EventArgs.Empty)
                Case MsgBoxResult.Cancel : Exit Sub
            End Select
        End If
        For Each f As Form In cClipForm.Cast(Of Form).ToList()
            f.Close()
        Next
        Do While cClipForm.Count > 0 : cClipForm.Remove(1) : Loop
        For Each f As Form In cRepertForm.Cast(Of Form).ToList()
            f.Close()
        Next
        Do While cRepertForm.Count > 0 : cRepertForm.Remove(1) : Loop
        ReDim ClipSymp(10, 0)
        ReDim ClipData(10, 0)
        ReDim ClipRem(0)
        ClipRem(0).iCodeRem = -1
        ClipRem(0).iCodeSrc = -1
        ReDim aCombinedSymp(0)
        aCombinedSymp(0).Initialize()
        ReDim aCombinedData(0)
        anRubrictoClip.Clear()
        ' No rubric of the quick repertory is in a clipboard now (LoadFile clears them so too).
        For i As Integer = 0 To qItem.GetUpperBound(0)
            qItem(i).Highlight = False
        Next
        aCPHL.Clear()
        SaveFileName = ""
        bChangedClipboards = False
        Text = GetLocalString("Main")
        TsddRepertorise.Enabled = False
        TsbRepMultiAn.Enabled = False
        If bClearTemp Then
            Try
                If File.Exists(TempSaveDir & sTempFile) Then File.Delete(TempSaveDir & sTempFile)
            Catch
            End Try
        End If
        PicClips.Invalidate()
        PnlQRep.Invalidate()
    End Sub

    Private Sub MnuNew_Click(sender As Object, e As EventArgs) Handles MnuNew.Click, TsbNew.Click
        Newcase(True, True)
    End Sub

    Private Sub OpenCase(ByVal sFile As String)
        If String.IsNullOrEmpty(sFile) Then Exit Sub
        SaveFileName = sFile
        LoadFile(sFile)
        UpdateCaseFile()
        WriteSettingsFile("Settings", "Current case", SaveFileName)
        bChangedClipboards = False
        PicClips.Invalidate()
        PnlQRep.Invalidate()
    End Sub

    Private Sub MnuOpen_Click(sender As Object, e As EventArgs) Handles MnuOpen.Click, TsbOpen.Click
        Newcase(True, False)
        OpenCase(OpenFile("", GetLocalString("Case files") & " (*.cdt)|*.cdt", GetLocalString("Open case"), SaveDir))
    End Sub

    ''' <summary>A file of the recent cases menu (MenuItem13, filled by UpdateCaseFile).</summary>
    Friend Sub OpenNamedcase(ByVal sender As Object, ByVal e As EventArgs)
        Dim s As String = CType(sender, MenuItem).Text
        If Not Path.IsPathRooted(s) AndAlso Not s.Contains(":\") Then s = SaveDir & s
        Newcase(True, False)
        OpenCase(s)
    End Sub

    Friend Sub Save_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuSave.Click, TsbSave.Click
        SaveCase(False, If(SaveFileName, ""), True, True)
    End Sub

    Private Sub MnuSaveAs_Click(sender As Object, e As EventArgs) Handles MnuSaveAs.Click
        SaveCase(False, "", True, True)
    End Sub

    ''' <summary>The case of a visit, from the case manager: loaded and repertorised.</summary>
    Friend Sub Setparams(ByVal c As String)
        Newcase(False, False)
        If File.Exists(c) Then
            OpenCase(c)
            For n As Integer = 0 To MaxClipboards - 1
                If ClipCount(n) > 0 Then ShowRepertorisation(n) : Exit For
            Next
        Else
            SaveFileName = c
            Text = GetLocalString("Main") & " - " & Path.GetFileNameWithoutExtension(c)
        End If
        bCVLink = True
    End Sub

    ''' <summary>
    ''' Writes the case, in the layout LoadFile reads first ("DRAVIRIO CASE FILE V44"): the
    ''' clipboards' rubrics with their remedies, their data, the remedy list and the combined
    ''' rubrics. bTemp (autosave) writes to sFile and leaves the case's name alone; otherwise an
    ''' empty sFile asks for a name (with bAsk), and the file joins the recent cases.
    ''' </summary>
    Friend Sub SaveCase(ByVal bTemp As Boolean, ByVal sFile As String, ByVal bAsk As Boolean, ByVal bRemember As Boolean)
        If Not bTemp AndAlso String.IsNullOrEmpty(sFile) Then
            If Not bAsk Then Exit Sub
            sFile = SaveFile(GetLocalString("Case files") & " (*.cdt)|*.cdt", GetLocalString("Save case"), "", SaveDir)
            If String.IsNullOrEmpty(sFile) Then Exit Sub
        End If
        Try
            Using fs As New FileStream(sFile, FileMode.Create), bw As New BinaryWriter(fs, fEnc)
                Dim nCases As Integer = ClipSymp.GetUpperBound(0)
                Dim nSymps As Integer = ClipSymp.GetUpperBound(1)
                bw.Write("DRAVIRIO CASE FILE V44")
                bw.Write(0)
                bw.Write(nCases)
                bw.Write(nSymps)
                For c As Integer = 0 To nCases
                    For j As Integer = 0 To nSymps
                        WriteSymptom(bw, ClipSymp(c, j))
                    Next
                Next
                bw.Write(ClipData.GetUpperBound(0))
                bw.Write(ClipData.GetUpperBound(1))
                For c As Integer = 0 To ClipData.GetUpperBound(0)
                    For j As Integer = 0 To ClipData.GetUpperBound(1)
                        WriteClipItem(bw, ClipData(c, j))
                    Next
                Next
                bw.Write(ClipRem.GetUpperBound(0))
                For Each d As Drug In ClipRem
                    WriteDrug(bw, d)
                Next
                Dim nComb As Integer = If(IsNothing(aCombinedSymp), 0, aCombinedSymp.GetUpperBound(0))
                bw.Write(nComb)
                If nComb >= 1 Then
                    For Each s As Symptom In aCombinedSymp
                        WriteSymptom(bw, s)
                    Next
                    bw.Write(0)
                    bw.Write(aCombinedData.GetUpperBound(0))
                    For Each ci As ClipItem In aCombinedData
                        WriteClipItem(bw, ci)
                    Next
                End If
            End Using
        Catch ex As Exception
            If Not bTemp Then MsgBox(ex.Message, MsgBoxStyle.OkOnly, GetLocalString("Save case"))
            Exit Sub
        End Try
        If bTemp Then Exit Sub
        SaveFileName = sFile
        bChangedClipboards = False
        UpdateCaseFile()
        If bRemember Then WriteSettingsFile("Settings", "Current case", SaveFileName)
    End Sub

    Private Shared Sub WriteSymptom(ByVal bw As BinaryWriter, ByVal s As Symptom)
        bw.Write(s.lOrdRef)
        bw.Write(If(s.strRubric, ""))
        bw.Write(s.iBkPt)
        bw.Write(s.iBkSrc)
        bw.Write(s.lRemAdd)
        bw.Write(s.iNumRem)
        bw.Write(s.lCrossRef)
        For i As Integer = 0 To 10
            bw.Write(If(s.lthemes IsNot Nothing AndAlso i <= s.lthemes.GetUpperBound(0), s.lthemes(i), 0))
        Next
        bw.Write(s.lAudRef)
        bw.Write(s.lBmpRef)
        bw.Write(s.lVidRef)
        bw.Write(s.isrch)
        bw.Write(s.bHighlight)
        bw.Write(If(s.combine, ""))
        For i As Integer = 0 To 4
            bw.Write(If(s.lPosn IsNot Nothing AndAlso i <= s.lPosn.GetUpperBound(0), s.lPosn(i), 0))
        Next
        If s.uRem Is Nothing Then
            bw.Write(0)
        Else
            bw.Write(s.uRem.Count)
            For Each d As Drug In s.uRem
                WriteDrug(bw, d)
            Next
        End If
    End Sub

    Private Shared Sub WriteDrug(ByVal bw As BinaryWriter, ByVal d As Drug)
        bw.Write(d.iAuCt)
        bw.Write(d.iAuNum)
        bw.Write(d.iCodeRem)
        bw.Write(d.iCodeSrc)
        bw.Write(d.iLibCt)
        bw.Write(d.iLibNum)
    End Sub

    Private Shared Sub WriteClipItem(ByVal bw As BinaryWriter, ByVal c As ClipItem)
        bw.Write(c.Counter)
        bw.Write(If(c.Book, ""))
        bw.Write(If(c.Chapter, ""))
        bw.Write(c.Firstrem)
        bw.Write(c.Lastrem)
        bw.Write(c.Weight)
        bw.Write(c.Elim)
        bw.Write(c.Caus)
        bw.Write(c.RuleOut)
        bw.Write(c.Y)
    End Sub

#End Region

#Region "Menu and toolbar: the screens nothing else opens"

    ''' <summary>Shows a screen of the program, or brings the open one forward.</summary>
    Private Shared Function ShowScreen(Of T As {Form, New})(ByRef f As T) As T
        Try
            If f Is Nothing OrElse f.IsDisposed Then f = New T
            f.Show()
            If f.WindowState = FormWindowState.Minimized Then f.WindowState = FormWindowState.Normal
            f.BringToFront()
        Catch ex As Exception
            ScreenFailed(f, ex)
        End Try
        Return f
    End Function

    ''' <summary>Shows a screen as a dialog and disposes it when it closes.</summary>
    Private Shared Sub ShowDialogScreen(ByVal f As Form)
        Try
            Using f
                f.ShowDialog()
            End Using
        Catch ex As Exception
            ScreenFailed(f, ex)
        End Try
    End Sub

    ''' <summary>Shows a screen that works on its own (not modal).</summary>
    Private Shared Sub ShowNew(ByVal f As Form)
        Try
            f.Show()
        Catch ex As Exception
            ScreenFailed(f, ex)
        End Try
    End Sub

    ''' <summary>A screen that could not open (its data missing, say) is said so, and closed.</summary>
    Private Shared Sub ScreenFailed(ByVal f As Form, ByVal ex As Exception)
        Dim sName As String = ""
        Try
            If f IsNot Nothing Then sName = f.Text & ": "
            If f IsNot Nothing AndAlso Not f.IsDisposed Then f.Dispose()
        Catch
        End Try
        MsgBox(sName & ex.Message, MsgBoxStyle.Exclamation)
    End Sub

    ''' <summary>The case manager (patients and visits), fCase.</summary>
    Friend Sub TsbMM_click(ByVal sender As Object, ByVal e As EventArgs) Handles TsbMM.Click, MnuCaseManager.Click
        ' Back from repertorising a visit: the case manager shows itself again and keeps the case.
        If fCase.bShowingRepChart Then
            fCase.bShowingRepChart = False
            fCase.ReActivate(Nothing)
        End If
        ShowScreen(fCase)
        WatchCaseManager()
    End Sub

    Private Sub MnuBackup_Click(sender As Object, e As EventArgs) Handles MnuBackup.Click
        ShowDialogScreen(New FrmBackup)
    End Sub

    Private Sub MnuExit_Click(sender As Object, e As EventArgs) Handles MnuExit.Click
        If MdiParent IsNot Nothing Then MdiParent.Close() Else Close()
    End Sub

    Private Sub MnuSearch_Click(sender As Object, e As EventArgs) Handles MnuSearch.Click, TsbSearch.Click
        ShowScreen(fSrch)
    End Sub

    ''' <summary>Quick search in the book of the selected chapter; the rubric chosen is shown.</summary>
    Private Sub MnuQSearch_Click(sender As Object, e As EventArgs) Handles MnuQSearch.Click, TsbQSearch.Click
        Dim f As New FrmQSearch
        Dim nd As TreeNode = TreeView1.SelectedNode
        If nd IsNot Nothing AndAlso nd.Parent IsNot Nothing Then nd = nd.Parent
        f.sBook = If(nd IsNot Nothing, nd.Text, "")
        AddHandler f.VisibleChanged, Sub(s, a)
                                         If f.Visible OrElse IsNothing(f.sSympReturn.strRubric) OrElse f.sSympReturn.strRubric.Length = 0 Then Exit Sub
                                         GoToRubric(f.sSympReturn)
                                     End Sub
        ShowNew(f)
    End Sub

    ''' <summary>
    ''' The rubric searched again in this chapter, this book or all books (FrmCboRubric) and its
    ''' remedies combined into a clipboard: of the repertory or materia medica search results.
    ''' </summary>
    Private Sub MnuCopySearch_Click(sender As Object, e As EventArgs) Handles MnuCopySearch.Click
        ' With nothing found (no chapter in the results) there is nothing to combine.
        If Not If(srchIndex = 2, TvwMMSearch, TreeView5).Nodes.Cast(Of TreeNode)().Any(Function(b) b.GetNodeCount(False) > 0) Then Exit Sub
        If srchIndex = 1 Then CopySearchRep(0, True)
        If srchIndex = 2 Then CopySearchMM(0)
        ' An open clipboard shows the rubric added to it, and its count in the clipboard strip.
        For Each f As FrmClip In cClipForm : f.PicDisplay.Refresh() : f.PicClips.Refresh() : Next
    End Sub

    ''' <summary>Shows a rubric in its chapter: selects the chapter and scrolls to the rubric.</summary>
    Friend Sub GoToRubric(ByVal s As Symptom)
        Dim ch As Integer = CInt(s.lOrdRef \ 1000000)
        Dim nd As TreeNode = TVFindvalue(TreeView1, ch, "Chaptercode")
        If nd Is Nothing Then Exit Sub
        BuildDisplay(1)
        TreeView1.SelectedNode = nd
        If nLoadedChapter <> ch Then LoadDisplay(ch)
        For i As Integer = 0 To recSymptom.GetUpperBound(0)
            If recSymptom(i).lOrdRef = s.lOrdRef Then
                recSymptom(i).bHighlight = True
                If i <= VScrollBar1.Maximum Then VScrollBar1.Value = i
                Exit For
            End If
        Next
        PicDisplay.Invalidate()
    End Sub

    Private Sub MnuFind_Click(sender As Object, e As EventArgs) Handles MnuFind.Click, TsbFind.Click
        ' FrmFind searches the rubrics; the materia medica text and My Notes' note have the finder
        ' of their pane's toolbar.
        If nTabCtlIndex = 2 OrElse nTabCtlIndex = 6 Then ShowDialogScreen(New FrmMMFind With {.rtb = RtbMM1}) : Exit Sub
        ShowScreen(fFind)
    End Sub

    Private Sub MnuStrSrch_Click(sender As Object, e As EventArgs) Handles MnuStrSrch.Click
        If nTabCtlIndex <> 1 Then BuildDisplay(1)
        ShowScreen(fStrSrch)
    End Sub

    ''' <summary>
    ''' Go to a chapter of the current book (LstFind, its view as the user keeps it) or to a book
    ''' (LstFindBk, with Select and Cancel): FrmBCFind shows the list it is given.
    ''' </summary>
    Private Sub MnuBCFind_Click(sender As Object, e As EventArgs) Handles MnuBCFind.Click, MnuBkFind.Click
        If nTabCtlIndex <> 1 Then BuildDisplay(1)
        If TreeView1.GetNodeCount(False) = 0 Then Exit Sub
        Dim f As New FrmBCFind With {.bChapter = (sender Is MnuBCFind)}
        Dim nd As TreeNode = If(TreeView1.SelectedNode, TreeView1.Nodes(0))
        If nd.Parent IsNot Nothing Then nd = nd.Parent
        If f.bChapter Then
            f.LstFindBk.Visible = False
            f.TabControl1.Visible = True
            f.ChkListViewImage.Visible = True
            For Each c As TreeNode In nd.Nodes
                f.LstFind.Items.Add(c.Text).Tag = c.Tag
            Next
        Else
            f.LstFind.Visible = False
            f.Button1.Visible = True
            f.Button2.Visible = True
            f.LstFindBk.Columns.Add(GetLocalString("Book"), 300)
            For Each b As TreeNode In TreeView1.Nodes
                f.LstFindBk.Items.Add(b.Text)
            Next
        End If
        ShowNew(f)
        If f.bChapter AndAlso bListViewImage AndAlso Not f.IsDisposed Then f.TabControl1.SelectedIndex = nListviewState
    End Sub

    Private Sub MnuRemSrch_Click(sender As Object, e As EventArgs) Handles MnuRemSrch.Click, TsbRemSrch.Click
        ShowScreen(fRmSrch)
    End Sub

    Private Sub MnuAuthorSearch_Click(sender As Object, e As EventArgs) Handles MnuAuthorSearch.Click
        ShowNew(New FrmAuthorSearch)
    End Sub

    ''' <summary>The rubric the user marked in the rubric pane, else the first one shown.</summary>
    Private Function SelectedRubricIndex() As Integer
        If IsNothing(recSymptom) OrElse recSymptom.Length = 0 Then Return -1
        For i As Integer = 0 To recSymptom.GetUpperBound(0)
            If recSymptom(i).bHighlight Then Return i
        Next
        Return Math.Min(Math.Max(0, intFirst), recSymptom.GetUpperBound(0))
    End Function

    ''' <summary>The rubric editor (Rep Changes), on the marked rubric of the loaded chapter.</summary>
    Private Sub MnuUserRubric_Click(sender As Object, e As EventArgs) Handles MnuUserRubric.Click
        Dim i As Integer = SelectedRubricIndex()
        Dim f As New FrmUserRubric With {.nRubNum = i, .nInsert = Math.Max(0, i), .bAdd = (i < 0)}
        If i >= 0 Then f.TextBox1.Text = recSymptom(i).strRubric
        ShowDialogScreen(f)
        ' The chapter again, with the user's changes (LoadData), where the pane stands.
        If f.bAccept Then LoadData(nLoadedChapter) : PicDisplay.Invalidate()
    End Sub

    Private Sub MnuMyRep_Click(sender As Object, e As EventArgs) Handles MnuMyRep.Click
        ShowMyRepertory(True, nCurrentClip)
    End Sub

    ''' <summary>
    ''' My Repertory, for the rubric marked in a clipboard (FrmClip calls it), else a new one. The
    ''' program stands at chapter 38 while it is edited, as LoadmyRepData takes it to: it checks the
    ''' remedies it reads against the rubrics loaded, and sets nLoadedChapter to 38.
    ''' </summary>
    Friend Sub ShowMyRepertory(ByVal bShow As Boolean, ByVal clipindex As Integer)
        Dim i As Integer = -1
        For j As Integer = 0 To ClipSymp.GetUpperBound(1)
            If ClipSymp(clipindex, j).bHighlight Then i = j : Exit For
        Next
        Dim f As New FrmMyRepertory With {.ClipIndex = clipindex, .nIndex = i, .bEdit = False, .sSource = If(i < 0, "CB", "frmClip")}
        If i >= 0 Then f.TxtRubric.Text = ClipSymp(clipindex, i).strRubric
        If bShow AndAlso nLoadedChapter <> 38 Then LoadDisplay(38)
        If bShow Then ShowDialogScreen(f) Else f.Dispose()
        If nLoadedChapter = 38 Then LoadDisplay(38)
    End Sub

    ''' <summary>The connection words, and those of the marked rubric of the loaded chapter.</summary>
    Private Sub MnuConnections_Click(sender As Object, e As EventArgs) Handles MnuConnections.Click
        Dim i As Integer = SelectedRubricIndex()
        ShowDialogScreen(New FrmConnections With {.nConnChapter = nLoadedChapter, .nIndex = i, .sRubric = If(i >= 0, recSymptom(i).strRubric, "")})
    End Sub

    ''' <summary>The notes of the marked rubric (fAEDNotes), from its chapter's notes (LoadRepNotes).</summary>
    Private Sub MnuRubricNotes_Click(sender As Object, e As EventArgs) Handles MnuRubricNotes.Click
        Dim i As Integer = SelectedRubricIndex()
        If i < 0 Then Exit Sub
        LoadRepNotes(CInt(recSymptom(i).lOrdRef \ 1000000))
        ShowDialogScreen(New fAEDNotes With {.lSymp = recSymptom(i)})
    End Sub

    Private Sub MnuInsight_Click(sender As Object, e As EventArgs) Handles MnuInsight.Click
        ShowNew(New FrmInsight)
    End Sub

    ''' <summary>The polarity of the marked rubric and its remedies.</summary>
    Private Sub MnuPolarity_Click(sender As Object, e As EventArgs) Handles MnuPolarity.Click
        Dim i As Integer = SelectedRubricIndex()
        Dim f As New FrmPolarity
        If i >= 0 Then
            f.Symp = recSymptom(i)
            f.aRem = RubricRemedies(recSymptom(i)).ToArray()
        Else
            f.Symp.Initialize()
            ReDim f.aRem(0)
        End If
        ShowNew(f)
    End Sub

    ''' <summary>The kingdom filter, built anew as the window opens with nothing ticked, on the remedy tree.</summary>
    Private Sub MnuKFilter_Click(sender As Object, e As EventArgs) Handles MnuKFilter.Click
        ' The window builds the filter afresh; closed without Filter, it leaves the one in force.
        Dim sFilter As String = sKFRFilter, f As New FrmKFilter
        sKFRFilter = ""
        ShowDialogScreen(f)
        If f.DialogResult <> DialogResult.OK Then sKFRFilter = sFilter
        FilterTree(3, 1)
    End Sub

    ''' <summary>
    ''' The user's media of the remedy chosen in the remedy view; the file that its Delete marks
    ''' (bDeleteImage, sDeleteImagePath) is deleted once the window has closed.
    ''' </summary>
    Private Sub MnuMultiMedia_Click(sender As Object, e As EventArgs) Handles MnuMultiMedia.Click
        Dim nd As TreeNode = TreeView3.SelectedNode
        Dim f As New FrmMultiMedia With {.nIndex = If(nd IsNot Nothing AndAlso TypeOf nd.Tag Is RemData, CType(nd.Tag, RemData).RxNo, -1)}
        AddHandler f.FormClosed, Sub()
                                     If bDeleteImage AndAlso File.Exists(sDeleteImagePath) Then File.Delete(sDeleteImagePath)
                                     bDeleteImage = False
                                 End Sub
        ShowNew(f)
    End Sub

    Private Sub MnuOptions_Click(sender As Object, e As EventArgs) Handles MnuOptions.Click
        ShowDialogScreen(New FrmOptions)
    End Sub

    Private Sub MnuAppearance_Click(sender As Object, e As EventArgs) Handles MnuAppearance.Click
        ShowDialogScreen(New FrmAppearance)
        PicDisplay.Invalidate()
    End Sub

    ''' <summary>
    ''' The chosen theme in FrmColourset: its place, name and colours as its Save reads them back
    ''' (a theme that Themes.ini doesn't hold is saved as a new one).
    ''' </summary>
    Private Sub MnuColourset_Click(sender As Object, e As EventArgs) Handles MnuColourset.Click
        Dim f As New FrmColourset With {.Index = MyColourThemes.IndexOf(CTChosenColourTheme)}
        If f.Index < 0 Then f.Index = MyColourThemes.Count
        f.TextBox1.Text = CTChosenColourTheme.Title
        Dim b As Button() = {f.Button2, f.Button3, f.Button4, f.Button5, f.Button6, f.Button7, f.Button8, f.Button9, f.Button10, f.Button11, f.Button12, f.Button13}
        For i As Integer = 0 To Math.Min(11, CTChosenColourTheme.Colors.Count - 1)
            ' Colours 1 and 8 to 11 are the buttons' text colours (on grey, as their colour picker
            ' sets them), the others their backgrounds.
            If i = 1 OrElse i >= 8 Then
                b(i).ForeColor = CTChosenColourTheme.Colors(i)
                b(i).BackColor = If(b(i).ForeColor.ToArgb = Color.White.ToArgb, Color.DarkGray, Color.Silver)
            Else
                b(i).BackColor = CTChosenColourTheme.Colors(i)
            End If
        Next
        ShowDialogScreen(f)
        LoadThemes()
        ReColourDisplay(True)
    End Sub

    Private Sub MnuHelpContents_Click(sender As Object, e As EventArgs) Handles MnuHelpContents.Click
        Try
            Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.NormalFocus)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Text)
        End Try
    End Sub

    Private Sub MnuRegister_Click(sender As Object, e As EventArgs) Handles MnuRegister.Click
        ShowDialogScreen(New FrmRegister)
    End Sub

    ''' <summary>
    ''' The web links of DRAVIRIOWeb.ini (CheckLimeTrial reads them), opened in the system's browser
    ''' as FrmTrial opens its links; an empty link does nothing there either.
    ''' </summary>
    Private Sub MnuWebLink_Click(sender As Object, e As EventArgs) Handles MnuManual.Click, MnuFAQ.Click, MnuVidsTuts.Click, MnuNotes.Click, MnuMoreInfo.Click
        Dim sLink As String = If(sender Is MnuManual, sManualLink, If(sender Is MnuFAQ, sFAQLink, If(sender Is MnuVidsTuts, sVidsTutsLink, If(sender Is MnuNotes, sNotesLink, sMoreInfoLink))))
        If sLink.Length > 0 Then
            Try
                Process.Start(sLink)
            Catch
                MessageBox.Show(GetLocalString("You have no default internet client installed."))
            End Try
        End If
    End Sub

    ''' <summary>The update window for the latest version that the update server gives.</summary>
    Private Sub MnuUpdate_Click(sender As Object, e As EventArgs) Handles MnuUpdate.Click
        CheckForUpdates(False)
    End Sub

    ''' <summary>
    ''' Asks the update server (UpdateServer) for the latest version; without an answer the running
    ''' version counts as the latest. At start (bStart) the window shows only a newer version that the
    ''' user hasn't excluded ("Update/Excluded download").
    ''' </summary>
    Private Sub CheckForUpdates(ByVal bStart As Boolean)
        Dim f As New frmDRAVIRIOUpdate With {.nVerInfo = If(UpdateServer.LatestVersion(), sDravirioVersion).Split("."c)}
        f.bUpdate = f.NewVersion(f.nVerInfo, sDravirioVersion)
        If bStart AndAlso Not (f.bUpdate AndAlso f.NewVersion(f.nVerInfo, GetStringValue("Update", "Excluded download", ""))) Then
            f.Dispose()
        Else
            ShowDialogScreen(f)
        End If
    End Sub

#End Region
End Class
