' Runs a text search over the materia medica and dictionary books and fills the TvwMMSearch tree
' with the results. SearchMM first builds lstBk, the candidate book codes from the Books table,
' optionally narrowed to books that hold remedies of the chosen families, remedies or classes.
' With such a filter and no search text, chapters named after matching remedies become the hits.
' Otherwise the text is expanded (noise words, ß/ss, stems, synonyms, wildcards) and each line is
' run against every .ix1 index except diction, with hits gathered in the module-level srchLookup
' and hits of "not" lines subtracted. RemoveWholeWord serves the noise-word step, and Option
' Compare Text makes the = and Like comparisons case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports System.IO
Imports GalroVex.modMain
Imports GalroVex.ModLocal
Imports System.Data.DataTable
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.DataSet
Imports System.Text.RegularExpressions
Imports System.Data.DataRelation
Imports System.Text

Partial Module modSearch
#Region "Search"
    'Make synonym functional in Search
    'New logic
    'if RFK
    '   clear RFK lookup table
    'else
    '   get all possible books where search term occurs based on 
    'end if
    '
    'Then find all chapters to the remedies; the search terms must lie within these chapters

    Public Sub SearchMM(ByRef sSearch As String,
                        ByRef srchHit As Boolean,
                        ByRef bFamilies As Boolean,
                        ByRef bKingdom As Boolean,
                        ByRef bRemedy As Boolean,
                        ByRef sRem() As String,
                        ByRef nShowProgress As Short,
                        ByVal nSrchMethod As Integer,
                        ByVal nWordDifference As Integer,
                        ByVal bfMMBooks As Boolean,
                        Optional ByVal sBookTypeFilter As String = "",
                        Optional bOpenNewNode As Boolean = True)
        'Search used to pass also ByVal nSrchBk, books searched
        'This function will add to the module level collection variable srchlookup
        'this is a list of book code, chapter, section, sentence and word number on which to
        'search
        'nShowProgress if 1, display progress in search panel
        '               if -1, display progress in progress form

        Dim a, b, c, d, e, f, g As Integer
        ' n2 is a stage marker for the filter pass. It is set at each step so the error message in
        ' the catch can show how far the loop got before failing.
        Dim n2 As Integer = 0, n3 As Integer = 0
        Dim str As String, sOrig As String
        ' lstBk holds the book codes that are allowed to appear in the results. It is built from
        ' the Books query and the user's book choice before any index is searched.
        Dim lstBk As List(Of Integer)
        ' rfkBk holds the distinct book codes that actually have hits. The book nodes of the tree
        ' are added in the order of this list.
        Dim rfkBk As List(Of Integer)
        Dim Logcmd As String = ""
        ' AchBk collects distinct remedy names when results are grouped by remedy. Each name
        ' becomes one root node of the tree.
        Dim AchBk As ArrayList
        ' srchPix is a scratch list for the hits that survive a filtering pass. It then replaces
        ' srchLookup.
        Dim srchPix As ArrayList
        ' ListCit records the My Notes numbers already placed in the tree, so each note is added
        ' only once per search.
        Dim ListCit As ArrayList
        ' altWords holds lowercase "bookprefix,remedy name" keys from the filter queries. A
        ' chapter counts as a hit only if its "prefix,title" key is in this list.
        Dim altWords As ArrayList
        Dim bMyIndexHit As Boolean
        Dim dt1 As DataTable
        Dim dt2 As DataTable
        Dim dt3 As DataTable
        Dim dv1 As DataView
        Dim dv2 As DataView
        Dim dv2a As DataView
        Dim dv3 As DataView
        Dim dv3a As DataView
        Dim dv4 As DataView
        Dim tnBk, tnBk1, tnBk2 As TreeNode
        Dim NodeFamily As TreeNode
        Dim LastBk As Integer = 0
        ' InnArCh gathers the positive hits of one index file before they are merged into
        ' srchLookup.
        Dim InnArCh As ArrayList
        Dim TestHit As Boolean = False
        Dim bPrevHit As Boolean
        ' dd holds one hit: book, chapter, section, paragraph, sentence and word numbers plus an
        ' optional word. Lower levels are set to -1 when a whole chapter is meant.
        Dim dd As SLU
        Dim dk As Integer = 0, dt As Integer = 0, iScr As Integer = 0, iPar As Integer = 0, iSn As Integer = 0, iWo As Integer = 0
        Dim temp As String
        Dim parstr As ArrayList
        Dim d1() As String
        Dim sSearchVar As String
        ' notcoll receives the positions found for lines that start with "not". These positions
        ' are later removed from srchLookup.
        Dim notcoll As ArrayList

        'Variables for reading the index files in time sorted order
        Dim Files As String()
        Dim lstFiles As ArrayList
        Dim SetBookSearchNew As BookSearchNew
        Dim SetComparerNew As ClsCompare.SLUBkSorter
        Dim SetPkgDateSorter As SLUSortNew

        'Variables for the search of Myindex
        Dim lstAddFiles As SortedList
        Dim aAddFiles() As String
        Dim AddFiles() As String
        Dim addFileVar As String

        Dim drvArr() As DataRowView
        Dim ProgressStep As Integer = 0
        Dim sRemSql() As String
        Try

            sOrig = sSearch
            lstBk = New List(Of Integer)
            Logcmd = ""
            srchPix = New ArrayList
            AchBk = New ArrayList
            ListCit = New ArrayList
            bMyIndexHit = False
            dv1 = Nothing
            dv2 = Nothing
            dv3 = Nothing
            dv4 = Nothing
            dv2a = Nothing
            dv3a = Nothing
            dt1 = Nothing
            dt2 = Nothing
            dt3 = Nothing
            sRemSql = Nothing
            ' Double quotes in each filter value are doubled so the value can sit inside the
            ' double-quoted SQL literals built below. For example, Ars"x becomes Ars""x.
            If sRem IsNot Nothing Then sRemSql = Array.ConvertAll(sRem, Function(v) If(v, "").Replace("""", """"""))
            System.GC.Collect()
            If bLog Then LogData("MM Search started")
            ' srchLookup is shared at module level. It is emptied here so that only this search's
            ' hits reach the tree and the result flag.
            srchLookup.Clear()
            lstBk.Clear()
            Cursor.Current = Cursors.WaitCursor
            'Initialize treeview
            With fDRAVIRIO.TvwMMSearch
                .BeginUpdate()
                .Nodes.Clear()
                .EndUpdate()
                .Refresh()
            End With
            ' The text is lowercased early because the noise-word removal and the stem suffixes
            ' below use case-sensitive string operations.
            sSearch = sSearch.ToLower.Trim
            If bLog Then LogData("MM Search: " & sSearch)
            ' sBookTypeFilter is appended as raw SQL after the book-type condition. A caller must
            ' pass a complete condition, such as a column test, without a leading AND.
            If sBookTypeFilter.Length > 0 Then
                Logcmd = " AND " & sBookTypeFilter
            End If
            ' Only books of type Materia Medica or Dictionary are loaded. dv1 over this table
            ' serves as the lookup for prefixes, names and codes for the rest of the method, with
            ' its sort changed to suit each lookup.
            Logcmd = "SELECT * FROM Books WHERE ([Book Type] = ""Materia Medica"" OR [Book Type] = ""Dictionary"")  " _
                & Logcmd & " ORDER BY [Book Screen Display Order];"
            ' The connection is opened only when closed and is not closed here, so it stays open
            ' for later queries.
            If OledbConnection1.State = ConnectionState.Closed Then
                OledbConnection1.Open()
            End If

            OledbCommand1 = New OleDb.OleDbCommand(Logcmd, OledbConnection1)
            Logcmd = ""
            dt1 = New DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dt1)
            dv1 = New DataView(dt1)
            With dv1
                .Sort = "Book Name"
            End With
            If dv1.Count > 0 Then
                With dv1
                    ' Only one of the three filters is applied, in the order families, remedy,
                    ' kingdom. Each builds dv2a, a list of MM Book values sorted for Find, which
                    ' names the books that contain a matching remedy.
                    If bFamilies Then
                        'family
                        Dim srchFam As New System.Text.StringBuilder
                        For a = 0 To sRem.GetUpperBound(0)
                            If srchFam.Length = 0 Then
                                srchFam.Append("WHERE ")
                            Else
                                srchFam.Append(" OR ")
                            End If
                            ' Each value in sRem is compared with the column named by sFamilyText
                            ' in all six family slots of a remedy. For example, two values produce
                            ' a WHERE clause of twelve OR terms.
                            srchFam.Append("((Families.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_1.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_2.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_3.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_4.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_5.[" & sFamilyText & "]=""" & sRemSql(a) & """))")
                        Next
                        ' The six joins link each remedy's Family_1..Family_6 codes to the
                        ' Families table. MM Browse maps remedies to books, so DISTINCT yields
                        ' each book prefix once.
                        Logcmd = "SELECT DISTINCT [MM Browse].[MM Book] FROM [MM Browse] INNER JOIN ((((((Families RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1) LEFT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Code]) LEFT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family Code]) LEFT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Family Code]) LEFT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[Family Code]) LEFT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5.[Family Code]) ON [MM Browse].[MM Remedy Abbrev] = Remedies.Abbreviation " & srchFam.ToString & ";"

                        OledbCommand1 = New OleDb.OleDbCommand(Logcmd, OledbConnection1)

                        dt2 = New DataTable
                        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(dt2)
                        dv2a = New DataView(dt2)
                        dv2a.Sort = "[MM Book]"
                    ElseIf bRemedy Then
                        'Remedy filter
                        Dim srch As New System.Text.StringBuilder

                        For a = 0 To sRem.GetUpperBound(0)

                            If srch.Length = 0 Then
                                srch.Append("WHERE ")
                            Else
                                srch.Append(" OR ")
                            End If
                            ' sRem holds remedy abbreviations in this branch, and they are matched
                            ' against [MM Remedy Abbrev] directly.
                            srch.Append("[MM Remedy Abbrev]=""" & sRemSql(a) & """")
                        Next
                        Logcmd = "SELECT [MM Book] FROM [MM Browse] " & srch.ToString & ";"

                        OledbCommand1 = New OleDb.OleDbCommand(Logcmd, OledbConnection1)

                        dt2 = New DataTable
                        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(dt2)

                        dv2a = New DataView(dt2)

                        dv2a.Sort = "[MM Book]"
                    ElseIf bKingdom Then
                        'subclass categories filter
                        'remedy categories filter
                        Dim txt As New System.Text.StringBuilder
                        For a = 0 To UBound(sRem)
                            If txt.Length = 0 Then
                                txt.Append("WHERE ")
                            Else
                                txt.Append(" OR ")
                            End If
                            ' A value matches if it equals the class text, the sub-class 1 name or
                            ' the sub-class 2 name of a remedy.
                            txt.Append("((([Sub Class 1].[Sub Class 1 Name])=""" & sRemSql(a) & """)) OR (((Classifications.[Class Text])=""" & sRemSql(a) & """)) OR ((([Sub Class 2].[Sub-Class 2 Name])=""" & sRemSql(a) & """))")
                        Next
                        Logcmd = "SELECT DISTINCT [MM Browse].[MM Book] FROM [MM Browse] INNER JOIN (((Remedies INNER JOIN Classifications ON Remedies.Classification = Classifications.[Class Code]) INNER JOIN [Sub Class 1] ON Remedies.[Sub-Class 1] = [Sub Class 1].[Sub Class 1 Ref]) INNER JOIN [Sub Class 2] ON Remedies.[Sub-Class 2] = [Sub Class 2].[Sub-Class 2 Ref]) ON [MM Browse].[MM Remedy Abbrev] = Remedies.Abbreviation " & txt.ToString & ";"

                        OledbCommand1 = New OleDb.OleDbCommand(Logcmd, OledbConnection1)

                        dt2 = New DataTable
                        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(dt2)

                        dv2a = New DataView(dt2)

                        dv2a.Sort = "[MM Book]"
                    Else
                        'no search category changes
                    End If
                    ' When bMMSrchOrder is set or no book list is stored, all loaded books are
                    ' checked in screen display order. Otherwise only the books named in
                    ' asMMSrchBook are checked.
                    If bMMSrchOrder Or asMMSrchBook.Count = 0 Then
                        'check on all books
                        dv1.Sort = "Book Screen Display order"
                        For a = 0 To dv1.Count - 1
                            ' A book is skipped when its .nma file is missing from the Books
                            ' folder, and also when SearchRtbMM reports no search term in it.
                            If Not File.Exists(sAppPath & "\Books\" & .Item(a)("MatMedFilePrefix") & ".nma") Then Continue For
                            'search the rtf file for any of the search terms
                            If Not SearchRtbMM(dv1(a)) Then Continue For 'if none execute next search iteration

                            If bFamilies = False And bKingdom = False And bRemedy = False Then
                                TestHit = True 'no restricting criteria; everything goes
                            Else
                                ' dv2a is sorted on MM Book, so Find with the book's
                                ' MatMedFilePrefix returns -1 when no filtered remedy belongs to
                                ' this book.
                                e = dv2a.Find(.Item(a)("MatMedFilePrefix"))
                            End If

                            If e > -1 Then
                                'add book to lstBK
                                If bfMMBooks Then
                                    lstBk.Add(.Item(a)("Book Code"))

                                Else
                                    If fSrch.LstMMSearch.SelectedItems.IndexOf(.Item(a)("Book Name")) > -1 Then
                                        lstBk.Add(.Item(a)("Book Code"))
                                    End If
                                End If
                            End If
                        Next
                    Else
                        ' asMMSrchBook holds book names, so dv1 is sorted by Book Name to let
                        ' FindRows match them. Names listed in asMMSrchExcl are skipped.
                        dv1.Sort = "Book Name"
                        For a = 0 To asMMSrchBook.Count - 1
                            b = asMMSrchExcl.IndexOf(asMMSrchBook(a))
                            TestHit = b > -1
                            'Excluded books are skipped
                            If Not TestHit Then
                                Dim drv() As DataRowView = .FindRows(asMMSrchBook(a))
                                If drv.GetLength(0) > 0 Then
                                    For Each dr As DataRowView In drv
                                        If SearchRtbMM(dr) Then
                                            ' Without a filter any book that passes SearchRtbMM
                                            ' and has an .nma file is taken. With a filter the
                                            ' book must also be found in dv2a.
                                            If Not bFamilies And Not bKingdom And Not bRemedy Then
                                                TestHit = True
                                                If File.Exists(sAppPath & "\Books\" & dr.Item("MatMedFilePrefix") & ".nma") Then

                                                    If bfMMBooks Then
                                                        lstBk.Add(dr.Item("Book Code"))

                                                    Else
                                                        If fSrch.LstMMSearch.SelectedItems.IndexOf(dr.Item("Book Name")) > -1 Then
                                                            lstBk.Add(dr.Item("Book Code"))
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                e = dv2a.Find(dr("MatMedFilePrefix"))
                                                If e > -1 Then
                                                    If File.Exists(sAppPath & "\Books\" & dr.Item("MatMedFilePrefix") & ".nma") Then

                                                        If bfMMBooks Then
                                                            lstBk.Add(dr.Item("Book Code"))

                                                        Else
                                                            If fSrch.LstMMSearch.SelectedItems.IndexOf(dr.Item("Book Name")) > -1 Then
                                                                lstBk.Add(dr.Item("Book Code"))
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End With
            End If
            rfkBk = New List(Of Integer)
            altWords = New ArrayList
            System.GC.Collect()
            If bLog Then LogData("MM Search: Files loaded")
            'RFK search and no search term entered
            If (bFamilies Or bKingdom Or bRemedy) And sSearch.Length = 0 Then
                If nShowProgress = 1 Then
                    fSrch.PnlProgress.Visible = True
                    fSrch.ProgressBar1.Value = fSrch.ProgressBar1.Minimum
                    ' The progress bar advances once per candidate book in the loop below.
                    fSrch.ProgressBar1.Maximum = lstBk.Count
                    fSrch.ProgressBar1.Refresh()
                End If

                Logcmd = ""
                Try
                    Dim RfkSearch As New StringBuilder

                    If bFamilies Then
                        'family
                        For a = 0 To UBound(sRem)
                            If RfkSearch.Length = 0 Then
                                RfkSearch.Append("WHERE ")
                            Else
                                RfkSearch.Append(" OR ")
                            End If
                            RfkSearch.Append("((Families.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_1.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_2.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_3.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_4.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_5.[" & sFamilyText & "]=""" & sRemSql(a) & """))")
                        Next
                        Logcmd = "SELECT Families.[" & sFamilyText & "] As Family1, Families_1.[" & sFamilyText & "] As Family2, Families_2.[" & sFamilyText & "] As Family3, Families_3.[" & sFamilyText & "] As Family4, Families_4.[" & sFamilyText & "] As Family5, Families_5.[" & sFamilyText & "] As Family6, [MM Remedy Name], [MM Book] FROM ((((((Families RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1) LEFT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Code]) LEFT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family Code]) LEFT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Family Code]) LEFT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[Family Code]) LEFT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5.[Family Code]) INNER JOIN [MM Browse] ON  Remedies.Abbreviation = [MM Browse].[MM Remedy Abbrev] " & RfkSearch.ToString & ";"
                        OledbCommand1 = New OledbCommand(Logcmd, OledbConnection1)
                        dt3 = New DataTable
                        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(dt3)
                        dv3a = New DataView(dt3)
                        dv3a.Sort = "[MM Book]"
                        altWords.Clear()
                        For a = 0 To dv3a.Count - 1
                            'loop up to family 6
                            For b = 1 To 6
                                If IsDBNull(dv3a(a)("Family" & b)) = False Then
                                    ' One key is added for each non-null family column, so a
                                    ' remedy with several families yields repeated keys. This is
                                    ' harmless because only IndexOf is used on the list.
                                    altWords.Add(dv3a(a).Item("MM Book").tolower & "," & dv3a(a).Item("MM Remedy Name").tolower)
                                End If
                            Next b
                        Next a
                        altWords.Sort()
                    ElseIf bRemedy Then
                        'abbreviation
                        'remedy
                        For a = 0 To UBound(sRem)
                            If RfkSearch.Length = 0 Then
                                RfkSearch.Append("WHERE ")
                            Else
                                RfkSearch.Append(" OR ")
                            End If
                            RfkSearch.Append("[MM Remedy Abbrev]=""" & sRemSql(a) & """")
                        Next
                        Logcmd = "SELECT Remedies.*, [MM Browse].[MM Remedy Abbrev], [MM Remedy Name], [MM Book] FROM Remedies INNER JOIN [MM Browse] ON  Remedies.Abbreviation = [MM Browse].[MM Remedy Abbrev] " & RfkSearch.ToString & ";"
                        OledbCommand1 = New OledbCommand(Logcmd, OledbConnection1)

                        dt3 = New DataTable
                        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(dt3)

                        dv3a = New DataView(dt3)

                        dv3a.Sort = "[MM Book]"
                        altWords.Clear()
                        For a = 0 To dv3a.Count - 1
                            ' Each row returned by the inner join gives one "book,remedy name"
                            ' key.
                            If IsDBNull(dv3a(a)("Abbreviation")) = False Then
                                altWords.Add(dv3a(a)("MM Book").tolower & "," & dv3a(a).Item("MM Remedy Name").tolower)
                            End If
                        Next a
                        altWords.Sort()
                    ElseIf bKingdom Then
                        'Reign1
                        'class
                        'Reign2
                        For a = 0 To UBound(sRem)
                            If RfkSearch.Length = 0 Then
                                RfkSearch.Append("WHERE ")
                            Else
                                RfkSearch.Append(" OR ")
                            End If
                            RfkSearch.Append("((([Sub Class 1].[Sub Class 1 Name])=""" & sRemSql(a) & """)) OR (((Classifications.[Class Text])=""" & sRemSql(a) & """)) OR ((([Sub Class 2].[Sub-Class 2 Name])=""" & sRemSql(a) & """))")
                        Next
                        Logcmd = "SELECT Classifications.[" & sClassText & "], [Sub Class 1].[" & sSubClass1Name & "], [Sub Class 2].[" & sSubClass2Name & "], [MM Remedy Name], [MM Book] FROM (((Remedies INNER JOIN Classifications ON Remedies.Classification = Classifications.[Class Code]) INNER JOIN [Sub Class 1] ON Remedies.[Sub-Class 1] = [Sub Class 1].[Sub Class 1 Ref]) INNER JOIN [Sub Class 2] ON Remedies.[Sub-Class 2] = [Sub Class 2].[Sub-Class 2 Ref]) INNER JOIN [MM Browse] ON  Remedies.Abbreviation = [MM Browse].[MM Remedy Abbrev] " & RfkSearch.ToString & ";"

                        OledbCommand1 = New OledbCommand(Logcmd, OledbConnection1)

                        dt3 = New DataTable
                        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(dt3)

                        dv3a = New DataView(dt3)
                        dv3a.Sort = "[MM Book]"

                        altWords.Clear()

                        For a = 0 To dv3a.Count - 1
                            'class
                            'sub1
                            'sub2
                            If IsDBNull(dv3a(a).Item(sClassText)) = False Then
                                altWords.Add(dv3a(a).Item("MM Book").tolower & "," & dv3a(a).Item("MM Remedy Name").tolower)
                            ElseIf IsDBNull(dv3a(a).Item(sSubClass1Name)) = False Then
                                altWords.Add(dv3a(a).Item("MM Book").tolower & "," & dv3a(a).Item("MM Remedy Name").tolower)
                            ElseIf IsDBNull(dv3a(a).Item(sSubClass2Name)) = False Then
                                altWords.Add(dv3a(a).Item("MM Book").tolower & "," & dv3a(a).Item("MM Remedy Name").tolower)
                            End If
                        Next a
                        altWords.Sort()

                    End If
                    ' dv1 is re-sorted by Book Code so Find can take the codes stored in lstBk.
                    dv1.Sort = "Book Code"
                    achap = New Generic.List(Of String)
                    For a = 0 To lstBk.Count - 1
                        If nShowProgress = 1 Then
                            fSrch.UpdateProgress()
                        End If
                        e = dv1.Find(lstBk(a))
                        If e > -1 Then
                            str = sAppPath & "Books\" & dv1(e).Item("Matmedfileprefix") & ".nma"
                            ' ReadChapSearch fills achap with the book's chapter titles. A title's
                            ' position in the list is the chapter number used in each hit.
                            Call ReadChapSearch(str, achap)
                        End If
                        For b = 0 To achap.Count - 1
                            'achap contains chapter names
                            'find the chapter names in the the book, and record only these chapters in the bk sections
                            'altword is bk and remedy search words
                            If altWords.IndexOf(dv1(e).Item("Matmedfileprefix").tolower & "," & achap(b).ToLower) > -1 Then
                                dd.nBk = lstBk.Item(a)
                                ' Section, paragraph, sentence and word are set to -1 to mark the
                                ' entry as a whole chapter rather than a word position.
                                dd.nCh = b
                                dd.nSc = -1
                                dd.nPar = -1
                                dd.nSn = -1
                                dd.nW = -1
                                dd.sWord = ""
                                srchLookup.Add(dd)
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try

                ' After sorting, rfkBk is rebuilt as the distinct book codes in the order they
                ' appear in the sorted hits.
                srchLookup.Sort(New ClsCompare.SLUComparer)
                rfkBk.Clear()
                d = -1
                For a = 0 To srchLookup.Count - 1
                    If rfkBk.IndexOf(CType(srchLookup.Item(a), SLU).nBk) = -1 Then
                        rfkBk.Add(CType(srchLookup.Item(a), SLU).nBk)
                    End If
                Next
            Else


                parstr = New ArrayList
                ' LoadNoise fills parstr with the noise words, which are dropped from the search
                ' text unless bNoNoiseSearch is set.
                LoadNoise(parstr)
                parstr.Sort()

                If bLog Then LogData("MM Search: noise words: " & parstr.Count)

                b = -1
                d = -1
                rfkBk.Clear()
                ' The return value is only kept in a, which is overwritten before it is read
                ' again.
                a = SetIndexFilePath(sAppPath & "Index\")  'has to be as soon as possible after call engine. Otherwise the engine hangs up

                ' Commas count as word separators. Carriage returns separate independent search
                ' lines throughout the rest of the method.
                sSearch = sSearch.Replace(",", " ").Trim
                ' Method 5 skips the whole term expansion, so the text is searched exactly as
                ' entered, apart from comma removal.
                If nSrchMethod = 5 Then
                Else
                    d1 = sSearch.Split(ControlChars.Cr)
                    Dim lind, lind1 As Integer
                    If bNoNoiseSearch = False Then
                        For b = 0 To d1.GetUpperBound(0)
                            Dim d2() As String = d1(b).Split(" ")
                            For a = 0 To d2.GetUpperBound(0)
                                If parstr.IndexOf(d2(a)) > -1 Then
                                    ' RemoveWholeWord leaves the spaces around the removed word.
                                    ' The replace just below and the double-space collapse further
                                    ' down tidy them up.
                                    sSearch = RemoveWholeWord(sSearch, d2(a))
                                End If
                            Next a
                        Next b
                        ' parstr is emptied after noise removal. The noise check in the index loop
                        ' can therefore only spare a word when bNoNoiseSearch is set.
                        parstr.Clear()
                    End If
                    ' A space left before a line break by word removal is dropped, so the line's
                    ' last word does not end in an empty token.
                    sSearch = sSearch.Replace(" " & ControlChars.Cr, ControlChars.Cr)

                    'Line containing 'ss' added so that words get searched in their 'ß'/'ss' variants
                    If sSearch.IndexOf("ss", StringComparison.OrdinalIgnoreCase) > -1 Then
                        sSearch = sSearch & ControlChars.Cr & sSearch.Replace("ss", "ß")
                    ElseIf sSearch.IndexOf("ß", StringComparison.OrdinalIgnoreCase) > -1 Then
                        sSearch = sSearch & ControlChars.Cr & sSearch.Replace("ß", "ss")
                    End If

                    'Try to clean up any characters that are not in our index
                    Dim csTemp As New Text.StringBuilder
                    ' Each word is stripped of characters not in ValidChars. When something was
                    ' removed, the cleaned word is handed to AddWordtoSearchstring as a variant of
                    ' the original.
                    d1 = sSearch.Split(ControlChars.Cr)
                    For b = 0 To d1.GetUpperBound(0)
                        Dim d2() As String = d1(b).Split(" ")
                        For a = 0 To d2.GetUpperBound(0)
                            csTemp = New Text.StringBuilder
                            For i As Integer = 0 To d2(a).ToString.Length - 1
                                Dim ch As String = d2(a).Chars(i)
                                If ValidChars.IndexOf(ch) > -1 Then
                                    csTemp.Append(ch)
                                End If
                            Next i
                            If d2(a).ToString.Length > csTemp.Length Then
                                Call AddWordtoSearchstring(sSearch, d2(a), csTemp.ToString)
                            End If
                        Next a
                    Next b

                    'save sSearch Before repstems search word is changed
                    sSearchVar = sSearch
                    ' Words of three or more letters get suffix variants. For example, "fever"
                    ' adds "fevers", "fevered", "fevere" and "feveren", while "pale" adds "pales",
                    ' "paled" and "palen". The same variants are added whether or not bRepStemMM
                    ' is set; the flag also enables the wildcard step below.
                    If bRepStemMM Then
                        d1 = sSearch.Split(ControlChars.Cr)
                        lind = d1.GetUpperBound(0)
                        For b = 0 To lind

                            Dim d2() As String = d1(b).Split(" ")
                            lind1 = (d1(b).Split(" ")).GetUpperBound(0)
                            For a = 0 To lind1
                                If d2(a).Length > 2 Then

                                    Call AddWordtoSearchstring(sSearch, d2(a).ToLower, (d1(b).Split(" "))(a).ToLower & "s")
                                    If (d1(b).Split(" "))(a).ToLower.EndsWith("e") Then
                                        Call AddWordtoSearchstring(sSearch, d2(a), (d1(b).Split(" "))(a).ToLower & "d")
                                    Else
                                        Call AddWordtoSearchstring(sSearch, d2(a).ToLower, (d1(b).Split(" "))(a).ToLower & "ed")
                                    End If
                                    If Not (d1(b).Split(" "))(a).tolower.endswith("e") Then
                                        Call AddWordtoSearchstring(sSearch, d2(a), (d1(b).Split(" "))(a).ToLower & "e")
                                    End If
                                    If (d1(b).Split(" "))(a).ToLower.EndsWith("e") Then
                                        Call AddWordtoSearchstring(sSearch, d2(a), (d1(b).Split(" "))(a).ToLower & "n")
                                    Else
                                        Call AddWordtoSearchstring(sSearch, d2(a).ToLower, (d1(b).Split(" "))(a).ToLower & "en")
                                    End If
                                End If
                            Next a
                        Next b
                    Else
                        d1 = sSearch.Split(ControlChars.Cr)
                        lind = d1.GetUpperBound(0)
                        For b = 0 To lind
                            Dim d2() As String = d1(b).Split(" ")
                            lind1 = (d1(b).Split(" ")).GetUpperBound(0)
                            For a = 0 To lind1
                                If d2(a).Length > 2 Then
                                    'measles, measl, meas
                                    Call AddWordtoSearchstring(sSearch, d2(a).ToLower, (d1(b).Split(" "))(a).ToLower & "s")
                                    If (d1(b).Split(" "))(a).ToLower.EndsWith("e") Then
                                        Call AddWordtoSearchstring(sSearch, d2(a), (d1(b).Split(" "))(a).ToLower & "d")
                                    Else
                                        Call AddWordtoSearchstring(sSearch, d2(a).ToLower, (d1(b).Split(" "))(a).ToLower & "ed")
                                    End If
                                    'meas, measle
                                    If Not (d1(b).Split(" "))(a).tolower.endswith("e") Then
                                        Call AddWordtoSearchstring(sSearch, d2(a), (d1(b).Split(" "))(a).ToLower & "e")
                                    End If
                                    'violence, violen
                                    If (d1(b).Split(" "))(a).ToLower.EndsWith("e") Then
                                        Call AddWordtoSearchstring(sSearch, d2(a), (d1(b).Split(" "))(a).ToLower & "n")
                                    Else
                                        Call AddWordtoSearchstring(sSearch, d2(a).ToLower, (d1(b).Split(" "))(a).ToLower & "en")
                                    End If
                                End If
                            Next a
                        Next b
                    End If

                    ' FindExactXRef returns an index into aCross for a known word, or -1. That
                    ' entry is a comma-separated list, and each item is added as a variant of the
                    ' word.
                    If bSynMM Then
                        Dim lind2, lind3 As Integer
                        d1 = sSearchVar.Split(ControlChars.Cr)
                        lind2 = d1.GetUpperBound(0)
                        For b = 0 To lind2
                            lind3 = (d1(b).Split(" ")).GetUpperBound(0)
                            For a = 0 To lind3
                                If (d1(b).Split(" "))(a).Length > 2 Then
                                    str = (d1(b).Split(" "))(a).ToLower
                                    d = FindExactXRef(str)
                                    If d > -1 Then
                                        Dim asXRef() As String = aCross(d).Split(",")
                                        For c = 0 To asXRef.GetUpperBound(0)
                                            Call AddWordtoSearchstring(sSearch, (d1(b).Split(" "))(a).ToLower, asXRef(c).ToLower)
                                        Next
                                    End If
                                End If
                            Next a
                        Next b
                    End If

                    ' A copy of every line is appended in which each word ends in "*". Lines in
                    ' the copy are joined with CR+LF, and stray LF characters are removed from the
                    ' words first.
                    If bRepStemMM Then
                        'append the *
                        Dim combinedWds As New System.Text.StringBuilder
                        d1 = sSearch.Split(ControlChars.Cr)
                        For b = 0 To d1.GetUpperBound(0)
                            If combinedWds.Length > 0 Then
                                combinedWds.Append(ControlChars.CrLf)
                            End If
                            Dim d2() As String = d1(b).Split(" ")
                            For a = 0 To d2.GetUpperBound(0)
                                d2(a) = d2(a).Replace(Chr(10), "")
                                If combinedWds.Length > 0 Then
                                    If combinedWds.ToString.EndsWith(ControlChars.CrLf) = False Then
                                        combinedWds.Append(" ")
                                    End If
                                End If
                                combinedWds.Append(d2(a) & "*")
                            Next
                        Next b
                        ' The copy is joined with CR+LF. After the split on CR below, each copied
                        ' line starts with an LF, which the index loops strip with Substring(1).
                        sSearch = sSearch & ControlChars.CrLf & combinedWds.ToString
                    End If
                End If

                ' A single pass turns double spaces into one; a run of three spaces would still
                ' leave two.
                sSearch = sSearch.Replace("  ", " ").Trim

                ' sMMSearchString keeps the expanded text with wildcards, for use elsewhere in the
                ' module.
                sMMSearchString = sSearch

                System.GC.Collect()
                If bLog Then LogData("MM Search: new search words " & sSearch)

                bPrevHit = False
                a = -1
                ' d1 is split before the asterisks are removed, so the index searches still
                ' receive the wildcard lines. Only the ByRef sSearch returned to the caller loses
                ' them.
                d1 = sSearch.Split(ControlChars.Cr)
                sSearch = sSearch.Replace("*", "")
                b = -1
                d = -1
                notcoll = New ArrayList

                Files = Directory.GetFiles(sAppPath & "Index\", "*.ix1")

                'Read and sort the Index Files on differences in the Written Date.
                SetBookSearchNew = New BookSearchNew
                SetComparerNew = New ClsCompare.SLUBkSorter
                lstFiles = New ArrayList
                'Index files are sorted in time sequence; the files with the most recent
                'Changes will be read and processed first

                For i As Integer = 0 To Files.GetUpperBound(0)
                    If File.Exists(Files(i)) Then
                        ' Each entry is stored as "path|last write time as an OLE date number" so
                        ' DateSorter can order the files by time. The path part is split back out
                        ' below.
                        lstFiles.Add(Files(i) & "|" & File.GetLastWriteTime(Files(i)).ToOADate)
                    End If
                Next i
                lstFiles.Sort(New DateSorter())

                ' If no index files exist, the array becomes empty and the index loop does not
                ' run.
                ReDim Files(lstFiles.Count - 1)
                For i As Integer = 0 To lstFiles.Count - 1
                    Files(i) = (lstFiles(i).ToString).Split("|")(0)
                Next

                SetPkgDateSorter = New SLUSortNew

                System.GC.Collect()

                If bLog Then LogData("MM Search: Index files: " & Files.GetUpperBound(0))


                For i As Integer = 0 To Files.GetUpperBound(0)
                    If bLog Then LogData("MM Search: Index file searched: " & Files(i))
                    ' Only the bare name is kept, with the extension removed in either case,
                    ' because LoadSearchIndices and SetActiveIndex take the index name.
                    Files(i) = Path.GetFileName(Files(i))
                    Files(i) = Files(i).Replace(".ix1", "")
                    Files(i) = Files(i).Replace(".IX1", "")
                    ' MyIndex covers the user's own notes and builds tree nodes directly. The
                    ' diction index is never searched, and every other index adds to srchLookup.
                    If String.Compare(Files(i), "MyIndex", True) = 0 Then
                        'For Myindex and Myfolders enabling searching single and combinations of those files.
                        If Not String.Compare(sAddedIndex, Files(i)) = 0 Then
                            LoadSearchIndices(Files(i))
                            SetActiveIndex(Files(i))
                            sAddedIndex = Files(i)
                        End If

                        bPrevHit = False
                        a = -1
                        'Read sets in My Notes folders: the 'variable' & ".rtf" is stored in Myindex
                        lstAddFiles = New SortedList()
                        If File.Exists(sAppPath & "Index\MyIndex.txt") Then
                            Dim fileVar As Integer = FreeFile()

                            FileOpen(fileVar, sAppPath & "Index\MyIndex.txt", OpenMode.Input)
                            While EOF(fileVar) = False
                                aAddFiles = LineInput(fileVar).Split(",")
                                Try
                                    ' Commas in the file name are restored by folding the extra
                                    ' fields back together. For example, "7,a,b.rtf" first splits
                                    ' into three parts, then becomes "7" and "a,b.rtf".
                                    While aAddFiles.GetUpperBound(0) > 1
                                        aAddFiles(aAddFiles.GetUpperBound(0) - 1) = aAddFiles(aAddFiles.GetUpperBound(0) - 1) & "," & aAddFiles(aAddFiles.GetUpperBound(0))
                                        ReDim Preserve aAddFiles(aAddFiles.GetUpperBound(0) - 1)
                                    End While
                                Catch ex As Exception

                                End Try

                                'add all values 
                                If File.Exists(sAppPath & "My Notes\" & aAddFiles(1)) Then
                                    ' Dir returns the file name as it is found on disk, and that
                                    ' name becomes the key.
                                    lstAddFiles.Add(Dir(sAppPath & "My Notes\" & aAddFiles(1), FileAttribute.Normal), aAddFiles(0))
                                Else
                                    'Addfiles in Myfolders
                                    Dim MyFolders() As String
                                    MyFolders = Directory.GetDirectories(sAppPath & "My Notes\")
                                    For Each MyFolder As String In MyFolders
                                        'Check of the datefile is in the folder and if so, save only the name of the folder the file is located in.
                                        If File.Exists(MyFolder & "\" & aAddFiles(1)) = True Then
                                            ' Only the folder's name goes in front of the file
                                            ' name (Mono's path ends it in "My Notes\/folder").
                                            lstAddFiles.Add(Path.GetFileName(MyFolder) & "\" & aAddFiles(1), aAddFiles(0))
                                        End If
                                    Next
                                End If
                            End While
                            FileClose(fileVar)

                        ElseIf Directory.Exists(sAppPath & "My Notes") Then
                            ' Without MyIndex.txt, every .rtf in My Notes is keyed by its file
                            ' name, with its 1-based position as text as the value.
                            AddFiles = Directory.GetFiles(sAppPath & "My Notes", "*.rtf")
                            ' Each .rtf file is keyed by its name, with its 1-based position as
                            ' text as the value. For example, a.rtf and b.rtf get "1" and "2".
                            For a = 0 To AddFiles.GetUpperBound(0)
                                lstAddFiles.Add(Path.GetFileName(AddFiles(a)), (a + 1).ToString)
                            Next
                        End If

                        ' Each line of d1 is one independent query against MyIndex.
                        For c = 0 To d1.GetUpperBound(0)
                            If d1(c).IndexOf(ControlChars.Lf) >= 0 Then
                                d1(c) = d1(c).Substring(1)
                            End If
                            addFileVar = d1(c).Trim

                            ' b is the word count minus one. It also serves as the last argument
                            ' for method 5.
                            b = addFileVar.Split(" ").GetUpperBound(0)
                            bPrevHit = False

                            ' Each word is first searched on its own. If any word has no hit, the
                            ' line cannot match and is skipped. Results of the single-word
                            ' searches are freed before the next one.
                            If nSrchMethod < 5 Then
                                For a = 0 To b
                                    If SearchIndexRemoveDuplicatesMem(addFileVar.Split(" ")(a), False, False, False, 0) = 0 Then
                                        bPrevHit = True
                                        Exit For
                                    End If
                                    FreeSearchResult()
                                Next
                            End If


                            If bPrevHit = False Then
                                addFileVar = addFileVar.Replace("  ", " ")
                                Try
                                    ' The method number only selects which flags and distance are
                                    ' passed. Method 4 passes nWordDifference and method 5 passes
                                    ' the word count minus one.
                                    If nSrchMethod = 5 Then
                                        'total match search
                                        a = SearchIndexRemoveDuplicatesMem(addFileVar, True, True, True, b)
                                    ElseIf nSrchMethod = 4 Then
                                        a = SearchIndexRemoveDuplicatesMem(addFileVar, True, True, False, nWordDifference)
                                    ElseIf nSrchMethod = 3 Then
                                        'PHRASE
                                        a = SearchIndexRemoveDuplicatesMem(addFileVar, True, True, True, 0)
                                    ElseIf nSrchMethod = 2 Then
                                        a = SearchIndexRemoveDuplicatesMem(addFileVar, True, True, False, 0)
                                    ElseIf nSrchMethod = 1 Then
                                        a = SearchIndexRemoveDuplicatesMem(addFileVar, True, False, False, 0)
                                    Else
                                        a = SearchIndexRemoveDuplicatesMem(addFileVar, False, False, False, 0)
                                    End If

                                Catch ex As Exception
                                    MessageBox.Show(ex.Message)
                                End Try

                                ' The flag is overwritten for each line, so it reflects the last
                                ' line that was searched.
                                bMyIndexHit = a > 0
                                If a > 0 Then
                                    ' GetNextSearchResult fills the six position variables for
                                    ' each hit until it returns False. For MyIndex only dk, the
                                    ' note number, is used.
                                    While GetNextSearchResult(dk, dt, iScr, iPar, iSn, iWo)
                                        Try
                                            'Arrange the 'hits' through the text-files.
                                            If dk > 0 AndAlso ListCit.IndexOf(dk) = -1 Then
                                                ListCit.Add(dk)
                                                ' If no note has this number, IndexOfValue gives -1
                                                ' and GetKey throws. The inner Catch then drops that
                                                ' hit.
                                                a = lstAddFiles.IndexOfValue(dk.ToString)
                                                'Check if the datefile is still valid.
                                                d = GetMyNotesIndex(lstAddFiles.GetKey(a).replace(".rtf", ""))
                                                If d > -1 Then
                                                    'add the named folders and files in these folders to the MM treeview,
                                                    'which are not books
                                                    tnBk = TVFindNode(fDRAVIRIO.TvwMMSearch, LocGetStr(ELocGuruStringID.Hardcode80_str), 0, 0, 1)
                                                    If IsNothing(tnBk) Then
                                                        tnBk = fDRAVIRIO.TvwMMSearch.Nodes.Add(LocGetStr(ELocGuruStringID.Hardcode80_str))
                                                        tnBk.Tag = LocGetStr(ELocGuruStringID.Hardcode80_str) & ";" & "-1" & ";" & ";" & "-1" & ";" & ";"
                                                    End If


                                                    ' Notes in a subfolder get a folder node under the
                                                    ' root, reused if found. Each note's tag ends with
                                                    ' its g_asBook index so the note can be opened from
                                                    ' the tree.
                                                    If g_asBook(d).SFolder.Length > 0 Then
                                                        'make a folder and file structure
                                                        'find folder
                                                        tnBk2 = TVFindNode(fDRAVIRIO.TvwMMSearch, g_asBook(d).SFolder, 0, 0, 1)
                                                        If IsNothing(tnBk2) Then
                                                            tnBk2 = tnBk.Nodes.Add(g_asBook(d).SFolder)
                                                        End If
                                                        tnBk1 = tnBk2.Nodes.Add(g_asBook(d).SFile)
                                                        tnBk1.Tag = g_asBook(d).SFolder & "\" & g_asBook(d).SFile & ";" & "-1" & ";" & ";" & "-1" & ";" & ";" & d
                                                    Else
                                                        ' make file structure available below node tnBk
                                                        tnBk2 = TVFindNode(fDRAVIRIO.TvwMMSearch, g_asBook(d).SFile, 0, 0, 1)
                                                        ' A loose note is added only if no node with its
                                                        ' name exists yet. An existing node without a tag
                                                        ' receives one.
                                                        If IsNothing(tnBk2) Then
                                                            tnBk1 = tnBk.Nodes.Add(g_asBook(d).SFile)
                                                            tnBk1.Tag = g_asBook(d).SFile & ";" & "-1" & ";" & ";" & "-1" & ";" & ";" & d
                                                        ElseIf IsNothing(tnBk2.Tag) Then
                                                            tnBk2.Tag = g_asBook(d).SFile & ";" & "-1" & ";" & ";" & "-1" & ";" & ";" & d
                                                        End If
                                                    End If

                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    End While
                                End If
                                FreeSearchResult()
                            End If
                        Next
                    ElseIf String.Compare(Files(i), "diction", True) <> 0 Then
                        If bLog Then LogData("MM Search: file: " & Files(i))
                        If Not String.Compare(sAddedIndex, Files(i)) = 0 Then
                            LoadSearchIndices(Files(i))
                            SetActiveIndex(Files(i))
                            sAddedIndex = Files(i)
                        End If

                        'Process the not values from all indices
                        InnArCh = New ArrayList

                        For c = 0 To d1.GetUpperBound(0)
                            If d1(c).IndexOf(ControlChars.Lf) >= 0 Then
                                d1(c) = d1(c).Substring(1)
                            End If
                            ' A line starting with "not" is searched without that word. Its hits
                            ' go to notcoll for removal after all indices are processed.
                            If String.Compare(d1(c).Split(" ")(0), "not", True) = 0 Then
                                str = d1(c).Substring(3).Trim
                                b = str.Split(" ").GetUpperBound(0)
                                bPrevHit = False
                                If nSrchMethod < 5 Then
                                    For a = 0 To b
                                        'count how many words are in the phrase
                                        If SearchIndexRemoveDuplicatesMem(str.Split(" ")(a), False, False, False, 0) = 0 Then
                                            bPrevHit = True
                                            Exit For
                                        End If
                                        FreeSearchResult()
                                    Next
                                End If


                                If bPrevHit = False Then
                                    str = str.Replace("  ", " ")
                                    Try
                                        If nSrchMethod = 5 Then
                                            a = SearchIndexRemoveDuplicatesMem(str, True, True, True, b)
                                        ElseIf nSrchMethod = 4 Then
                                            a = SearchIndexRemoveDuplicatesMem(str, True, True, False, nWordDifference)
                                        ElseIf nSrchMethod = 3 Then
                                            'PHRASE
                                            a = SearchIndexRemoveDuplicatesMem(str, True, True, True, 0)
                                        ElseIf nSrchMethod = 2 Then
                                            a = SearchIndexRemoveDuplicatesMem(str, True, True, False, 0)
                                        ElseIf nSrchMethod = 1 Then
                                            a = SearchIndexRemoveDuplicatesMem(str, True, False, False, 0)
                                        Else
                                            a = SearchIndexRemoveDuplicatesMem(str, False, False, False, 0)
                                        End If

                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message)
                                    End Try

                                    If a > 0 Then
                                        Try
                                            While GetNextSearchResult(dk, dt, iScr, iPar, iSn, iWo)
                                                ' Each hit is stored twice: as a zero-padded text
                                                ' key such as "00012,00003,..." for book 12 chapter
                                                ' 3, and as an SLU entry.
                                                notcoll.Add(Format(dk, "00000") & "," & Format(dt, "00000") & "," & Format(iScr, "00000") & "," & Format(iPar, "00000") & "," & Format(iSn, "00000") & "," & Format(iWo, "00000"))
                                                dd.nBk = dk
                                                dd.nCh = dt
                                                dd.nSc = iScr
                                                dd.nPar = iPar
                                                dd.nSn = iSn
                                                dd.nW = iWo
                                                dd.sWord = ""
                                                notcoll.Add(dd)
                                            End While
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    FreeSearchResult()
                                End If
                            Else ' Not is not specified
                                str = d1(c).Trim
                                b = str.Split(" ").GetUpperBound(0)
                                bPrevHit = False
                                If nSrchMethod < 5 Then
                                    For a = 0 To b
                                        'count how many words are in the phrase
                                        If SearchIndexRemoveDuplicatesMem(str.Split(" ")(a), False, False, False, 0) = 0 Then
                                            ' A word with no hits blocks the line only if it is
                                            ' not in parstr, so a listed noise word cannot stop
                                            ' the search.
                                            bPrevHit = parstr.IndexOf(str.Split(" ")(a)) < 0
                                            Exit For
                                        End If
                                        FreeSearchResult()
                                    Next
                                End If


                                If bPrevHit = False Then
                                    str = str.Replace("  ", " ")
                                    Try
                                        If nSrchMethod = 5 Then
                                            a = SearchIndexRemoveDuplicatesMem(str, True, True, True, b)
                                        ElseIf nSrchMethod = 4 Then
                                            a = SearchIndexRemoveDuplicatesMem(str, True, True, False, nWordDifference)
                                        ElseIf nSrchMethod = 3 Then
                                            'PHRASE
                                            a = SearchIndexRemoveDuplicatesMem(str, True, True, True, 0)
                                        ElseIf nSrchMethod = 2 Then
                                            a = SearchIndexRemoveDuplicatesMem(str, True, True, False, 0)
                                        ElseIf nSrchMethod = 1 Then
                                            a = SearchIndexRemoveDuplicatesMem(str, True, False, False, 0)
                                        Else
                                            a = SearchIndexRemoveDuplicatesMem(str, False, False, False, 0)
                                        End If

                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message)
                                    End Try

                                    If a > 0 Then
                                        Try
                                            ' Both branches gather this index's positive hits into
                                            ' InnArCh in the same way.
                                            If c = 0 Then
                                                While GetNextSearchResult(dk, dt, iScr, iPar, iSn, iWo)
                                                    dd.nBk = dk
                                                    dd.nCh = dt
                                                    dd.nSc = iScr
                                                    dd.nPar = iPar
                                                    dd.nSn = iSn
                                                    dd.nW = iWo
                                                    dd.sWord = ""
                                                    InnArCh.Add(dd)
                                                End While
                                            Else
                                                While GetNextSearchResult(dk, dt, iScr, iPar, iSn, iWo)
                                                    dd.nBk = dk
                                                    dd.nCh = dt
                                                    dd.nSc = iScr
                                                    dd.nPar = iPar
                                                    dd.nSn = iSn
                                                    dd.nW = iWo
                                                    dd.sWord = ""
                                                    InnArCh.Add(dd)
                                                End While
                                            End If

                                        Catch ex As Exception

                                        End Try

                                    End If
                                    FreeSearchResult()
                                End If
                            End If

                        Next

                        ' InnArCh is sorted so hits of one book are adjacent, which lets the loop
                        ' act once per book change.
                        InnArCh.Sort(SetPkgDateSorter)
                        For Each dd In InnArCh
                            ' On reaching a new book, srchLookup is sorted for the binary search.
                            ' Every entry that BookSearchNew matches against dd is then removed,
                            ' so hits stored for that book by earlier indices give way to this
                            ' index's hits.
                            If Not LastBk = dd.nBk Then

                                If rfkBk.IndexOf(dd.nBk) = -1 Then
                                    ' Entries with book code 1817 and chapter 0 are never added,
                                    ' neither to rfkBk nor to srchLookup.
                                    If dd.nBk = 1817 And dd.nCh = 0 Then

                                    Else
                                        rfkBk.Add(dd.nBk)
                                    End If

                                End If
                                LastBk = dd.nBk
                                ' BinarySearch only works on a list sorted by the same order as
                                ' its comparer, so the list is sorted before each search.
                                srchLookup.Sort(SetComparerNew)

                                While srchLookup.BinarySearch(dd, SetBookSearchNew) > -1
                                    srchLookup.RemoveAt(srchLookup.BinarySearch(dd, SetBookSearchNew))
                                End While
                            End If

                            If dd.nBk = 1817 And dd.nCh = 0 Then

                            Else
                                srchLookup.Add(dd)
                                If rfkBk.IndexOf(dd.nBk) = -1 Then rfkBk.Add(dd.nBk)
                            End If
                        Next
                    End If
                Next i

                If bLog Then LogData("MM Search: Hits: " & srchLookup.Count)
                srchLookup.Sort(New ClsCompare.SLUComparer)
                If notcoll.Count > 0 Then
                    ' When notcoll is larger, the hits are walked backwards so RemoveAt does not
                    ' shift entries not yet visited. Otherwise each entry of notcoll is looked up
                    ' in the hits. Both ways match by the entry's Equals.
                    If notcoll.Count > srchLookup.Count Then
                        'If more not-results than search results:
                        For a = srchLookup.Count - 1 To 0 Step -1
                            b = notcoll.IndexOf(srchLookup.Item(a))
                            If b > -1 Then srchLookup.RemoveAt(a)
                        Next a

                    Else
                        'If less not-results than search results:
                        For a = 0 To notcoll.Count - 1
                            b = srchLookup.IndexOf(notcoll(a))
                            If b > -1 Then
                                srchLookup.RemoveAt(b)
                            End If
                        Next a
                    End If


                    ' The book list is rebuilt from the remaining hits, because removing "not"
                    ' hits may leave a book empty.
                    rfkBk.Clear()
                    d = -1
                    For a = 0 To srchLookup.Count - 1
                        If rfkBk.IndexOf(CType(srchLookup.Item(a), SLU).nBk) = -1 Then
                            rfkBk.Add(CType(srchLookup.Item(a), SLU).nBk)
                        End If
                    Next
                End If

                ' lstBk (list of bks) vs srchLookup (all search results)
                If srchLookup.Count > 0 Then
                    ' Leading Nothing entries are dropped so the first entry is a real hit.
                    Do Until Not IsNothing(srchLookup.Item(0))
                        srchLookup.RemoveAt(0)
                    Loop

                    LastBk = 0
                    dv1.Sort = "Book Code"
                    ' With a filter and search text, a hit is kept only if its chapter title names
                    ' a remedy matching the filter. The queries repeat those of the no-text
                    ' branch, with each key trimmed.
                    If bFamilies = True Or bKingdom = True Or bRemedy = True Then
                        Dim SearchStr As New Text.StringBuilder
                        Dim sStage As String = "Stage 1"
                        Try
                            If bFamilies Then
                                'family
                                For a = 0 To UBound(sRem)
                                    If SearchStr.Length = 0 Then
                                        SearchStr.Append("WHERE ")
                                    Else
                                        SearchStr.Append(" OR ")
                                    End If
                                    SearchStr.Append("((Families.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_1.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_2.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_3.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_4.[" & sFamilyText & "]=""" & sRemSql(a) & """)) OR ((Families_5.[" & sFamilyText & "]=""" & sRemSql(a) & """))")
                                Next
                                Logcmd = "SELECT Families.[" & sFamilyText & "] As Family1, Families_1.[" & sFamilyText & "] As Family2, Families_2.[" & sFamilyText & "] As Family3, Families_3.[" & sFamilyText & "] As Family4, Families_4.[" & sFamilyText & "] As Family5, Families_5.[" & sFamilyText & "] As Family6, [MM Remedy Name], [MM Book] FROM ((((((Families RIGHT JOIN Remedies ON Families.[Family Code] = Remedies.Family_1) LEFT JOIN Families AS Families_1 ON Remedies.Family_2 = Families_1.[Family Code]) LEFT JOIN Families AS Families_2 ON Remedies.Family_3 = Families_2.[Family Code]) LEFT JOIN Families AS Families_3 ON Remedies.Family_4 = Families_3.[Family Code]) LEFT JOIN Families AS Families_4 ON Remedies.Family_5 = Families_4.[Family Code]) LEFT JOIN Families AS Families_5 ON Remedies.Family_6 = Families_5.[Family Code]) INNER JOIN [MM Browse] ON  Remedies.Abbreviation = [MM Browse].[MM Remedy Abbrev] " & SearchStr.ToString & ";"
                                OledbCommand1 = New OleDb.OleDbCommand(Logcmd, OledbConnection1)
                                dt3 = New DataTable
                                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                                OledbDataAdapter1.Fill(dt3)
                                dv3a = New DataView(dt3)
                                dv3a.Sort = "[MM Book]"
                                altWords.Clear()
                                For a = 0 To dv3a.Count - 1
                                    'loop up to family 6
                                    For b = 1 To 6
                                        If IsDBNull(dv3a(a)("Family" & b)) = False Then
                                            altWords.Add((dv3a(a).Item("MM Book").tolower & "," & dv3a(a).Item("MM Remedy Name").tolower).Trim)
                                        End If
                                    Next b
                                Next a
                                altWords.Sort()
                            ElseIf bRemedy Then
                                'Remedy options
                                For a = 0 To UBound(sRem)
                                    If SearchStr.Length = 0 Then
                                        SearchStr.Append("WHERE ")
                                    Else
                                        SearchStr.Append(" OR ")
                                    End If
                                    SearchStr.Append("[MM Remedy Abbrev]=""" & sRemSql(a) & """")
                                Next
                                Logcmd = "SELECT Remedies.*, [MM Browse].[MM Remedy Abbrev], [MM Remedy Name], [MM Book] FROM Remedies INNER JOIN [MM Browse] ON  Remedies.Abbreviation = [MM Browse].[MM Remedy Abbrev] " & SearchStr.ToString & ";"
                                OledbCommand1 = New OledbCommand(Logcmd, OledbConnection1)

                                dt3 = New DataTable
                                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                                OledbDataAdapter1.Fill(dt3)

                                dv3a = New DataView(dt3)

                                dv3a.Sort = "[MM Book]"

                                altWords.Clear()

                                For a = 0 To dv3a.Count - 1
                                    If IsDBNull(dv3a(a)("Abbreviation")) = False Then
                                        altWords.Add((dv3a(a).Item("MM Book").tolower & "," & dv3a(a).Item("MM Remedy Name").tolower).Trim)
                                    End If

                                Next a
                                altWords.Sort()

                            ElseIf bKingdom Then
                                'class options
                                For a = 0 To UBound(sRem)
                                    If SearchStr.Length = 0 Then
                                        SearchStr.Append("WHERE ")
                                    Else
                                        SearchStr.Append(" OR ")
                                    End If
                                    SearchStr.Append("((([Sub Class 1].[Sub Class 1 Name])=""" & sRemSql(a) & """)) OR (((Classifications.[Class Text])=""" & sRemSql(a) & """)) OR ((([Sub Class 2].[Sub-Class 2 Name])=""" & sRemSql(a) & """))")
                                Next
                                Logcmd = "SELECT Classifications.[" & sClassText & "], [Sub Class 1].[" & sSubClass1Name & "], [Sub Class 2].[" & sSubClass2Name & "], [MM Remedy Name], [MM Book] FROM (((Remedies INNER JOIN Classifications ON Remedies.Classification = Classifications.[Class Code]) INNER JOIN [Sub Class 1] ON Remedies.[Sub-Class 1] = [Sub Class 1].[Sub Class 1 Ref]) INNER JOIN [Sub Class 2] ON Remedies.[Sub-Class 2] = [Sub Class 2].[Sub-Class 2 Ref]) INNER JOIN [MM Browse] ON  Remedies.Abbreviation = [MM Browse].[MM Remedy Abbrev] " & SearchStr.ToString & ";"
                                OledbCommand1 = New OledbCommand(Logcmd, OledbConnection1)

                                dt3 = New DataTable
                                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                                OledbDataAdapter1.Fill(dt3)

                                dv3a = New DataView(dt3)

                                dv3a.Sort = "[MM Book]"

                                altWords.Clear()

                                For a = 0 To dv3a.Count - 1
                                    '3 categories
                                    If IsDBNull(dv3a(a).Item(sClassText)) = False Then
                                        altWords.Add((dv3a(a).Item("MM Book").tolower & "," & dv3a(a).Item("MM Remedy Name").tolower).Trim)
                                    ElseIf IsDBNull(dv3a(a).Item(sSubClass1Name)) = False Then
                                        altWords.Add((dv3a(a).Item("MM Book").tolower & "," & dv3a(a).Item("MM Remedy Name").tolower).Trim)
                                    ElseIf IsDBNull(dv3a(a).Item(sSubClass2Name)) = False Then
                                        altWords.Add((dv3a(a).Item("MM Book").tolower & "," & dv3a(a).Item("MM Remedy Name").tolower).Trim)
                                    End If
                                Next
                                altWords.Sort()
                            End If

                            ' n3 is the update interval, about one step per hundredth of the hits.
                            ' For example, 250 hits give CInt(2.49) = 2, updating every second
                            ' hit. Fewer than 151 hits round to 0, which is raised to 1, and the
                            ' maximum becomes the hit count minus one.
                            n3 = CInt(((srchLookup.Count - 1) / 100))
                            If nShowProgress = 1 Then
                                fSrch.ProgressBar1.Value = 0
                                fSrch.ProgressBar1.Maximum = 100
                                If n3 = 0 Then
                                    n3 = 1
                                    fSrch.ProgressBar1.Maximum = srchLookup.Count - 1
                                End If
                                fSrch.PnlProgress.Visible = True
                                fSrch.ProgressBar1.Refresh()
                            ElseIf nShowProgress = -1 Then
                                If IsNothing(fPr) Then fPr = New FrmProgress
                                fPr.ProgressBar1.Value = 0
                                fPr.Refresh()
                                fPr.ProgressBar1.Maximum = 100
                                If n3 = 0 Then
                                    n3 = 1
                                    fPr.ProgressBar1.Maximum = srchLookup.Count - 1
                                End If
                                fPr.Show()
                                fPr.UpdateProgress()
                                fPr.ProgressBar1.Refresh()
                            End If

                            srchPix = New ArrayList
                            For a = 0 To srchLookup.Count - 1
                                If bLog Then LogData("MM Search: Book/Table search: " & a.ToString)
                                n2 = 0
                                dk = CType(srchLookup.Item(a), SLU).nBk

                                n2 = 1
                                ' Hits outside lstBk are dropped. Because the hits are sorted by
                                ' book, the chapter list and e are reloaded only when the book
                                ' changes and are reused for later hits of the same book.
                                If lstBk.IndexOf(dk) > -1 Then
                                    n2 = 2 ' true bcode exist
                                    If LastBk = dk Then

                                    Else
                                        n2 = 3
                                        e = dv1.Find(dk)
                                        n2 = 4
                                        If e > -1 Then
                                            n2 = 5
                                            Try
                                                Try
                                                    If IsDBNull(dv1(e).Item("Matmedfileprefix")) = False Then
                                                        str = sAppPath & "Books\" & dv1(e).Item("Matmedfileprefix").ToString & ".nma"
                                                        Call ReadChapSearch(str, achap)
                                                    Else
                                                        achap = New Generic.List(Of String)
                                                    End If
                                                Catch ex As Exception
                                                    achap = New Generic.List(Of String)
                                                    If bLog Then LogData("MM Search: Book/Table Search. Read Chapters" & ControlChars.CrLf & ex.Message)
                                                End Try
                                            Finally

                                            End Try
                                        End If
                                        n2 = 6
                                        LastBk = dk
                                    End If

                                    n2 = 7
                                    dt = CType(srchLookup.Item(a), SLU).nCh
                                    n2 = 8
                                    ' A chapter number beyond the book's chapter list cannot be
                                    ' matched and is dropped.
                                    If dt < achap.Count Then
                                        n2 = 9
                                        Try
                                            n2 = 10
                                            ' The key is tried as is and then without periods. For
                                            ' example, a chapter titled "Acon." in book "abc"
                                            ' matches the key "abc,acon".
                                            bPrevHit = altWords.IndexOf((dv1(e).Item("Matmedfileprefix").tolower & "," & achap(dt).ToLower).Trim) > -1

                                            n2 = 11
                                            If bPrevHit = False Then
                                                n2 = 12
                                                bPrevHit = altWords.IndexOf((dv1(e).Item("Matmedfileprefix").tolower & "," & achap(dt).ToLower).Replace(".", "").Trim) > -1
                                            End If

                                            n2 = 13
                                            If bPrevHit Then
                                                srchPix.Add(srchLookup.Item(a))
                                            End If

                                            n2 = 14
                                        Catch ex As Exception

                                        End Try
                                    End If
                                End If
                                n2 = 15
                                'progress bar
                                If a Mod n3 = 0 Then
                                    n2 = 16
                                    If nShowProgress = 1 Then
                                        n2 = 17
                                        fSrch.UpdateProgress()
                                        fSrch.ProgressBar1.Refresh()
                                    ElseIf nShowProgress = -1 Then
                                        n2 = 18
                                        fPr.UpdateProgress()
                                        fPr.ProgressBar1.Refresh()
                                    End If
                                End If
                                n2 = 19
                            Next a 'srchlookup for each
                            sStage = "Stage 2"
                            ' Only hits in matching remedy chapters remain, and rfkBk is rebuilt
                            ' from them below.
                            srchLookup = srchPix  'srchpix are all the remaining search results
                            dv3a.Dispose()
                            dt3.Dispose()
                            srchLookup.Sort(New ClsCompare.SLUComparer)
                            rfkBk.Clear()
                            For a = 0 To srchLookup.Count - 1
                                If bLog Then LogData("MM Search: Book list check: " & a.ToString)
                                If rfkBk.IndexOf(CType(srchLookup.Item(a), SLU).nBk) = -1 Then
                                    rfkBk.Add(CType(srchLookup.Item(a), SLU).nBk)
                                End If

                            Next a
                        Catch ex As Exception
                            ' The message shows the stage, the loop counters, the key count and
                            ' n2, which locates the failing step.
                            MessageBox.Show("RFK Search " & sStage & vbCrLf & ex.Message & " " & a & " " & c & " " & altWords.Count & " Linectr: " & n2)
                        End Try
                    End If
                    LastBk = 0
                End If
            End If


            ' When books were chosen, rfkBk and lstBk are passed to ReorderArray. Without any,
            ' rfkBk is emptied unless bfMMBooks is set, in which case it is sorted by code.
            If lstBk.Count > 0 Then
                ReorderArray(rfkBk, lstBk)
            Else
                If bfMMBooks = False Then
                    rfkBk.Clear()
                Else
                    rfkBk.Sort()
                End If
            End If
            ' In remedy view each hit is labelled with the remedy whose MM Browse entry matches
            ' its book prefix and chapter title. The tree lists remedies instead of books.
            If bShowMMRemedy Then
                Try
                    dv1.Sort = "[Book Code]"
                    ' dsRem's first table is sorted on two columns, so FindRows takes a two-part
                    ' key of book prefix and remedy name.
                    dv2 = New DataView(dsRem.Tables(0))
                    dv2.Sort = "MM Book, MM Remedy Name"
                    LastBk = 0
                    c = -1
                    AchBk.Clear()
                    srchLookup.Sort(New ClsCompare.SLUComparer) 'bk=ch=sec

                    ' ProgressStep is forced to at least 1 here, so the maximum stays 100 and the
                    ' updates run every ProgressStep hits.
                    ProgressStep = CInt(((srchLookup.Count - 1) / 100))
                    If ProgressStep = 0 Then
                        ProgressStep = 1
                    End If
                    If nShowProgress = 1 Then
                        fSrch.ProgressBar1.Value = 0
                        fSrch.ProgressBar1.Maximum = 100
                        If ProgressStep = 0 Then
                            ProgressStep = 1
                            fSrch.ProgressBar1.Maximum = srchLookup.Count - 1
                        End If
                        fSrch.PnlProgress.Visible = True
                        fSrch.ProgressBar1.Refresh()
                    ElseIf nShowProgress = -1 Then
                        If IsNothing(fPr) Then fPr = New FrmProgress
                        fPr.ProgressBar1.Value = 0
                        fPr.Refresh()
                        fPr.ProgressBar1.Maximum = 100
                        If ProgressStep = 0 Then
                            ProgressStep = 1
                            fPr.ProgressBar1.Maximum = srchLookup.Count - 1
                        End If
                        fPr.Show()
                        fPr.UpdateProgress()
                        fPr.ProgressBar1.Refresh()
                    End If
                Catch ex As Exception
                    LogData("Start By Rem analysis: " & ex.Message)
                End Try
                Dim SearchKey(1) As String
                dd = New SLU
                srchPix = New ArrayList

                For d = 0 To srchLookup.Count - 1
                    Try
                        dd = CType(srchLookup.Item(d), SLU)
                        dk = dd.nBk

                        ' Hits in books outside lstBk are skipped. achap and e carry over between
                        ' hits of the same book, relying on the sort by book above.
                        If lstBk.IndexOf(dk) > -1 Then
                            If LastBk = dk Then
                            Else
                                e = dv1.Find(dk)
                                If e > -1 Then
                                    LogData("Step 13c")

                                    str = sAppPath & "Books\" & dv1(e).Item("Matmedfileprefix").ToString & ".nma"

                                    Call ReadChapSearch(str, achap)
                                    LogData("Step 13d")
                                End If
                                LastBk = dk
                            End If

                            dt = dd.nCh

                            If dt < achap.Count Then
                                If Not IsNothing(achap.Item(dt)) Then
                                    SearchKey(0) = dv1(e).Item("Matmedfileprefix").ToString
                                    SearchKey(1) = achap.Item(dt)
                                    ' The chapter title is tried in several forms until rows are
                                    ' found: as is, upper case, lower case, trimmed, without
                                    ' periods and without colons.
                                    drvArr = dv2.FindRows(SearchKey)
                                    If drvArr.Length = 0 Then
                                        SearchKey(1) = achap.Item(dt).ToUpper
                                        drvArr = dv2.FindRows(SearchKey)
                                        If drvArr.Length = 0 Then
                                            SearchKey(1) = achap.Item(dt).ToLower
                                            drvArr = dv2.FindRows(SearchKey)
                                            If drvArr.Length = 0 Then
                                                SearchKey(1) = achap.Item(dt).ToLower.Trim
                                                drvArr = dv2.FindRows(SearchKey)
                                                If drvArr.Length = 0 Then
                                                    SearchKey(1) = achap.Item(dt).ToLower.Replace(".", "").Trim
                                                    drvArr = dv2.FindRows(SearchKey)
                                                    If drvArr.Length = 0 Then
                                                        SearchKey(1) = achap.Item(dt).ToLower.Replace(":", "").Trim
                                                        drvArr = dv2.FindRows(SearchKey)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    If drvArr.Length > 0 Then
                                        For f = 0 To drvArr.Length - 1
                                            'add remedy name
                                            If IsDBNull(drvArr(f)("Long_Name")) = False Then
                                                temp = drvArr(f)("Long_Name").ToString
                                                temp = temp.Trim

                                                ' Trailing characters other than letters, digits,
                                                ' parentheses and quotes are stripped. For example,
                                                ' "Aconitum napellus.:" becomes "Aconitum napellus".
                                                While temp.Substring(temp.Length - 1, 1) Like "[!a-zA-Z0-9()""]"
                                                    temp = temp.Substring(0, temp.Length - 1)
                                                End While
                                                If AchBk.IndexOf(temp) = -1 Then
                                                    AchBk.Add(temp)
                                                End If
                                                dd.sWord = temp
                                                ' dd is added once per matching row, so a chapter
                                                ' shared by several remedies gives one labelled hit
                                                ' for each.
                                                srchPix.Add(dd)
                                            Else
                                                ' Without a long name, the cleaned chapter title is
                                                ' used as the remedy label.
                                                temp = achap.Item(dt)
                                                temp = temp.Trim

                                                While temp.Substring(temp.Length - 1, 1) Like "[!a-zA-Z0-9()""]"
                                                    temp = temp.Substring(0, temp.Length - 1)
                                                End While
                                                If AchBk.IndexOf(temp) = -1 Then
                                                    AchBk.Add(temp)
                                                End If
                                                dd.sWord = temp
                                                srchPix.Add(dd)
                                            End If
                                        Next
                                    End If

                                End If
                            End If
                        End If

                        ' Progress advances every ProgressStep hits on whichever display
                        ' nShowProgress selects.
                        If d Mod ProgressStep = 0 Then
                            If nShowProgress = 1 Then
                                fSrch.UpdateProgress()
                                fSrch.ProgressBar1.Refresh()
                            ElseIf nShowProgress = -1 Then
                                fPr.UpdateProgress()
                                fPr.ProgressBar1.Refresh()

                            End If
                        End If
                    Catch ex As Exception
                        ' A failure inside a known book shows the chapter and book file. Other
                        ' failures are only logged.
                        If e > -1 Then
                            MessageBox.Show("Chapter: " & dt & ": Book " & sAppPath & "Books\" & dv1(e)("Matmedfileprefix") & ".nma " & ex.Message)

                        Else
                            LogData(ex.Message & ": " & dd.ToString & "; " & e & vbCrLf)
                        End If
                    End Try

                Next d
                ' srchLookup now holds only the labelled hits, and AchBk is sorted so remedies
                ' appear alphabetically.
                srchLookup = srchPix
                srchLookup.Sort(New ClsCompare.SLUComparer())
                AchBk.Sort()
                Dim Fam As TreeView = fDRAVIRIO.TvwMMSearch
                dv1.Sort = "[Book Code]"
                If AchBk.Count > 0 Then
                    Fam.BeginUpdate()
                    For a = 0 To AchBk.Count - 1
                        ' Each remedy gets a root node and a child with the same text and tag.
                        NodeFamily = Fam.Nodes.Add(AchBk(a))
                        NodeFamily.Tag = CStr(AchBk(a))
                        NodeFamily = NodeFamily.Nodes.Add(AchBk(a))
                        NodeFamily.Tag = CStr(AchBk(a))
                    Next
                    Fam.EndUpdate()
                End If
                Fam = Nothing
            Else
                'Not bShowMMremedy
                FillSrchLookup()

                Dim Fam As TreeView = fDRAVIRIO.TvwMMSearch
                dv1.Sort = "[Book Code]"

                'read bk, chap, sec, sen, wo from srchlooklup
                If srchLookup.Count > 0 Then
                    If Not IsNothing(srchLookup.Item(0)) Then

                        Fam.BeginUpdate()

                        For a = 0 To rfkBk.Count - 1

                            e = dv1.Find(rfkBk(a))
                            If e > -1 Then

                                NodeFamily = Fam.Nodes.Add(dv1(e).Item("Book Name"))
                                ' The tag holds name; code; file prefix; display order; name; book
                                ' code, separated by semicolons.
                                NodeFamily.Tag = dv1(e).Item("Book Name") & ";" &
                                    dv1(e).Item("Book Code") & ";" & dv1(e).Item("matmedfileprefix") & ";" &
                                     dv1(e).Item("Book Screen Display Order") & ";" & dv1(e).Item("Book Name") & ";" & rfkBk(a)
                                ' add a blank treenode to bk so plus sign shows up currently
                                NodeFamily = NodeFamily.Nodes.Add(FormatNumber(rfkBk(a), 0))
                                ' chapter structure was added to the nodefamily data below the book
                                ' such that on clic its title can be read
                                NodeFamily.Tag = dv1(e).Item("Book Name") & ";" &
                                    dv1(e).Item("Book Code") & ";" & dv1(e).Item("matmedfileprefix") & ";" &
                                    dv1(e).Item("Book Screen Display Order") & ";" & dv1(e).Item("Book Name") & ";" & rfkBk(a)
                            End If
                        Next
                        Fam.EndUpdate()
                    End If
                End If
                Fam = Nothing
            End If

            If nShowProgress = 1 Then
                fSrch.PnlProgress.Visible = False
            ElseIf nShowProgress = -1 Then
                If IsNothing(fPr) = False Then
                    fPr.Visible = False
                End If
            End If

            If bOpenNewNode Then
                fDRAVIRIO.LoadFirstNodeTvwMM()
            End If

            ' A search counts as a hit if any book hit remains or the last MyIndex line matched.
            srchHit = srchLookup.Count > 0 Or bMyIndexHit

            ' The adapters, command, views and tables created by this search are disposed. The
            ' shared connection stays open.
            If IsNothing(OledbDataAdapter1) = False Then OledbDataAdapter1.Dispose()
            If IsNothing(OledbCommand1) = False Then OledbCommand1.Dispose()
            If IsNothing(dv2a) = False Then dv2a.Dispose()
            If IsNothing(dt2) = False Then dt2.Dispose()
            If IsNothing(dv3a) = False Then dv3a.Dispose()
            If IsNothing(dt3) = False Then dt3.Dispose()
            If IsNothing(dv1) = False Then dv1.Dispose()
            If IsNothing(dt1) = False Then dt1.Dispose()
            If IsNothing(dv2) = False Then dv2.Dispose()
            If IsNothing(dv3) = False Then dv3.Dispose()
            If IsNothing(dv4) = False Then dv4.Dispose()
            If IsNothing(fPr) = False Then fPr.Hide()
            ' With bAutoCombine, the original unexpanded search text is passed to CopySearchMM2.
            If bAutoCombine = True Then
                CopySearchMM2(sOrig, 0, 2)
            End If

        Catch ex As Exception
            ' Any failure is only logged, and the Finally block restores the cursor on every path.
            LogData("Error in MM Search: " & ex.Message)
        Finally
            Cursor.Current = Cursors.Arrow
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Removes sWord from s wherever it stands whole, between spaces or line breaks.
    ''' </summary>
    Private Function RemoveWholeWord(ByVal s As String, ByVal sWord As String) As String
        ' The lookarounds accept a match only when it is bounded by a space, CR, LF or the
        ' string's edge, and Regex.Escape makes the word's characters literal. For example,
        ' removing "the" from "the other the" gives " other ", leaving "other" untouched. The
        ' match is case-sensitive.
        Return Regex.Replace(s, "(?<![^ \r\n])" & Regex.Escape(sWord) & "(?![^ \r\n])", "")
    End Function

End Module
