Option Compare Text

Imports VB = Microsoft.VisualBasic
Imports System.Text

Partial Module modSearch

#Region "Sort Functions"
    ''  *************************************
    ''          Sort Functions Below
    ''  *************************************


    Friend Sub SortSrchLookup()
        'Sort the lookup array to include only those books which are owned by this user and selected
        'for display. Furthermore only include them if the parent has been selected as indicated in 
        '.lstBkPrf
        Dim i, j, k, os As Integer
        Dim tempSrch As New ArrayList
        Dim dvCh, dvBk, dvRepBk As DataView
        Dim bExclude As Boolean

        'Make a 2 dataview's, one for chapters and one for books
        OledbCommand1 = New OleDb.OleDbCommand("SELECT [Chapter Code], [Book Name] FROM Chapters;", OledbConnection1)
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        Dim dtTemp As New DataTable
        OledbDataAdapter1.Fill(dtTemp)
        dvCh = New DataView(dtTemp)
        dvCh.Sort = "Chapter Code"

        OledbCommand1 = New OleDb.OleDbCommand("SELECT [Book Code], [Book Name], [Book Screen Display Order], RepDongleType, [Book Type] FROM Books;", OledbConnection1)
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        dtTemp = New DataTable
        OledbDataAdapter1.Fill(dtTemp)
        dvRepBk = New DataView(dtTemp)
        dvRepBk.RowFilter = "[Book Type]='Repertory'"

        ' First sort on the book displayed order
        modDeclare.srchLookup.Sort(New ClsCompare.SLUComparer)

        ' When the repertory-order flag is set or there is no preferred list, books follow Book
        ' Screen Display Order. Otherwise they follow asRepBook, and hits from books not named in
        ' asRepBook are dropped.
        If bRepOrder Or asRepBook.Count = 0 Then
            dvRepBk.Sort = "Book Screen Display Order"
            For i = 0 To dvRepBk.Count - 1
                If SearchRepDV(dvRepBk(i)("RepDongleType"), CStr(dvRepBk(i)("Book Name"))) Then
                    For j = 0 To modDeclare.srchLookup.Count - 1
                        ' Find needs dvCh sorted on Chapter Code and returns -1 when the chapter
                        ' is not listed, so such hits are dropped. Hits are scanned in list order
                        ' for each book, so the order from the earlier sort is kept within each
                        ' book.
                        k = dvCh.Find(CType(modDeclare.srchLookup.Item(j), SLU).nCh)
                        If k > -1 Then
                            ' Book names are matched case-insensitively. A name that appears twice
                            ' in the repertory view, or twice in asRepBook, adds the same hits
                            ' twice.
                            If String.Compare(CStr(dvCh(k)("Book Name")), CStr(dvRepBk(i)("Book Name")), True) = 0 Then
                                tempSrch.Add(modDeclare.srchLookup.Item(j))
                            End If
                        End If
                    Next j
                End If
            Next i
        Else
            'We need to display in order of the asRepBook array
            dvRepBk.Sort = "Book Name"
            For i = 0 To asRepBook.Count - 1
                bExclude = asRepExcl.IndexOf(asRepBook.Item(i)) > -1
                If Not bExclude Then
                    ' Find relies on the Book Name sort set just above. A name not among the
                    ' repertory books returns -1 and is skipped.
                    os = dvRepBk.Find(asRepBook.Item(i))
                    If os > -1 Then
                        If SearchRepDV(dvRepBk(os)("RepDongleType"), CStr(dvRepBk(os)("Book Name"))) Then
                            For j = 0 To modDeclare.srchLookup.Count - 1
                                k = dvCh.Find(CType(modDeclare.srchLookup.Item(j), SLU).nCh)
                                If k > -1 Then
                                    If String.Compare(CStr(dvCh(k)("Book Name")), CStr(dvRepBk(os)("Book Name")), True) = 0 Then
                                        tempSrch.Add(modDeclare.srchLookup.Item(j))
                                    End If
                                End If
                            Next j
                        End If
                    End If
                End If
            Next i
        End If
        ' Only books that pass the Repertory filter and SearchRepDV can contribute, so every other
        ' hit is removed from srchLookup here.
        modDeclare.srchLookup = tempSrch
    End Sub

    Public Sub FillSrchLookup()
        'This ensures that the word has been read in for this chapter of the search
        'so that if they sort it will show the relevent word that has been found.
        Dim i, ch As Integer
        Dim nBk As Integer = 0
        Dim WordStuff As SLU
        Dim strSQL As String

        If OledbConnection1.State = ConnectionState.Closed Then
            OledbConnection1.Open()
        End If

        'We will set achap with the relevent words as needed

        'Get the means to find all the MatMed's
        strSQL = "SELECT * FROM Books WHERE [Book Type] = " & Chr(34) & "Materia Medica" & Chr(34) & ";"
        OledbCommand1 = New OleDb.OleDbCommand(strSQL, OledbConnection1)

        Dim dttemp As New DataTable
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dttemp)
        Dim dv As New DataView(dttemp)
        dv.Sort = "Book Code"

        ' Sorting by book groups each book's hits so its file is read once per run of hits, not
        ' once per hit. nBk starts at 0 and achap starts empty, so hits with book 0 that come
        ' before any load are left unchanged.
        srchLookup.Sort(New ClsCompare.SLUBkSorter)
        achap = New List(Of String)

        For ch = 0 To srchLookup.Count - 1
            WordStuff = CType(srchLookup.Item(ch), SLU)
            If nBk <> WordStuff.nBk Then
                'Load achap with necessary words
                achap.Clear()
                ' Index 0 holds an empty string, so a hit with chapter 0 always gets an empty
                ' word. If the book is not found, achap keeps only this entry, and hits of that
                ' book with a higher chapter keep their old word.
                achap.Add("")
                i = dv.Find(WordStuff.nBk)
                If i > -1 Then
                    ReadChapSearch(sAppPath & "Books\" & dv(i)("Matmedfileprefix") & ".nma", achap)
                End If
                nBk = WordStuff.nBk
            End If
            If WordStuff.nCh < achap.Count Then
                WordStuff.sWord = achap(WordStuff.nCh)
                ' An empty word marks the hit with book -1. This changes the sort key after the
                ' sort, so srchLookup may end this loop out of book order. The loop itself is
                ' unaffected because it compares against nBk, not against list order.
                If WordStuff.sWord.Length = 0 Then WordStuff.nBk = -1
                srchLookup.Item(ch) = WordStuff
            End If
        Next ch

        dv.Dispose()
        dttemp.Dispose()
    End Sub

#End Region

    Public Function GetDataFiltRS() As DataView
        Dim i, lv As Short
        Dim strsql As New StringBuilder
        Dim dt As DataTable
        Dim dv As DataView

        With fSrch.LstSelect
            'Build the SQL string
            ' Family_... =
            For i = 0 To .GetNodeCount(False) - 1
                ' Tag ranges are as follows. Below 5000 is a family code, checked in all six
                ' Family columns. 5000 to 9999 is a classification, 10000 to 19999 is Sub-Class 1,
                ' and 20000 and above is Sub-Class 2, each with its range base subtracted.
                ' Example: Tag 10012 adds "[Sub-Class 1]=12", and Tag 42 adds "Family_1=42 OR ...
                ' OR Family_6=42".
                If .Nodes.Item(i).Tag < 5000 Then
                    For lv = 1 To 6
                        ' All terms are joined by OR, so a remedy matches if it fits any selected
                        ' node. Only top-level nodes are read.
                        If strsql.Length > 0 Then strsql.Append(" OR ")
                        strsql.Append("Family_" & lv & "=" & .Nodes.Item(i).Tag)
                    Next
                ElseIf .Nodes.Item(i).Tag < 10000 Then
                    'Classification
                    If strsql.Length > 0 Then
                        strsql.Append(" OR ")
                    End If
                    strsql.Append("Classification=" & .Nodes.Item(i).Tag - 5000)
                ElseIf .Nodes.Item(i).Tag < 20000 Then
                    'SubClass 1
                    If strsql.Length > 0 Then
                        strsql.Append(" OR ")
                    End If
                    strsql.Append("[Sub-Class 1]=" & .Nodes.Item(i).Tag - 10000)
                Else
                    'SubClass 2
                    If strsql.Length > 0 Then
                        strsql.Append(" OR ")
                    End If
                    strsql.Append("[Sub-Class 2]=" & .Nodes.Item(i).Tag - 20000)

                End If
            Next i
        End With

        OledbCommand1 = New OleDb.OleDbCommand("SELECT * From Remedies;", OledbConnection1)
        dt = New DataTable

        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        dv = New DataView(dt)
        ' With nothing selected the filter is an empty string, which leaves every remedy visible.
        dv.RowFilter = strsql.ToString
        dv.Sort = "Remedy_Number"

        If Not IsNothing(dt) Then
            dt.Dispose()
        End If
        If Not IsNothing(OledbDataAdapter1) Then
            OledbDataAdapter1.Dispose()
        End If
        If Not IsNothing(OledbCommand1) Then
            OledbCommand1.Dispose()
        End If



        Return dv


    End Function

End Module

    ''' <summary>Used by the search display's to sort on the date order</summary>
    Friend Class DateSorter
        Implements IComparer

        Friend Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' x and y must be strings whose second "|" field is an OLE Automation date number, for
            ' example "x|45000.5". A string without "|" throws. The field is converted to Double
            ' using the current culture's number format.
            Dim dX As Date = DateTime.FromOADate(CStr(x).Split("|"c)(1))
            Dim dY As Date = DateTime.FromOADate(CStr(y).Split("|"c)(1))

            Return dX.CompareTo(dY)

        End Function

    End Class

    ''' <summary>Used by the search display's to compare a search entry with a book number</summary>
    Friend Class BookSearchOld
        Implements IComparer

        ''' <summary>
        ''' x must be an SLU and y an Integer book number. A binary search with this needs a list
        ''' sorted by nBk, and it may return any matching index, not the first.
        ''' </summary>
        Friend Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim sX, sY As Integer

            sX = CType(x, SLU).nBk
            sY = CType(y, Integer)

            Return sX.CompareTo(sY)

        End Function

    End Class

    ''' <summary>Used by the search display's to sort on the book</summary>
    Friend Class BookSearchNew
        Implements IComparer

        Friend Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim sX, sY As SLU
            sX = CType(x, SLU)
            sY = CType(y, SLU)

            Return sX.nBk.CompareTo(sY.nBk)

        End Function
    End Class

    ''' <summary>Used by the search display's to sort on the book</summary>
    Friend Class SLUSortOld
        Implements IComparer

        Friend Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim sX, sY As Integer

            sX = CType(x, SLU).nBk
            sY = CType(y, SLU).nBk

            Return sX.CompareTo(sY)

        End Function

    End Class

    ''' <summary>Used by the search display's to sort on the full location</summary>
    Friend Class SLUSortNew
        Implements IComparer

        Friend Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim sX As Integer
            Dim sXL, sYL As SLU

            sXL = CType(x, SLU)
            sYL = CType(y, SLU)


            ' Section is compared before chapter here, while every SearchValueFinder comparer and
            ' SearchValueComparer compare chapter before section. A binary search with those
            ' finders needs a list sorted in their key order, not this one.
            If sXL.nBk.CompareTo(sYL.nBk) <> 0 Then
                sX = sXL.nBk.CompareTo(sYL.nBk)
            ElseIf sXL.nSc.CompareTo(sYL.nSc) <> 0 Then
                sX = sXL.nSc.CompareTo(sYL.nSc)
            ElseIf sXL.nCh.CompareTo(sYL.nCh) <> 0 Then
                sX = sXL.nCh.CompareTo(sYL.nCh)
            ElseIf sXL.nPar.CompareTo(sYL.nPar) <> 0 Then
                sX = sXL.nPar.CompareTo(sYL.nPar)
            ElseIf sXL.nSn.CompareTo(sYL.nSn) <> 0 Then
                sX = sXL.nSn.CompareTo(sYL.nSn)
            ElseIf sXL.nW.CompareTo(sYL.nW) <> 0 Then
                sX = sXL.nW.CompareTo(sYL.nW)
            End If

            ' Returns 0 when all six fields are equal.
            Return sX

        End Function

    End Class

    ''' <summary>Used by the search display's to find a section or
    ''' paragraph in the remedy list that matches our selected location
    ''' </summary>
    Friend Class SearchValueFinderFull
        Implements IComparer

        ''' <summary>
        ''' nW is not compared, so any word in the same sentence counts as a match. This gives the
        ''' same result as SearchValueFinderSentence.
        ''' </summary>
        Friend Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim sXL, sYL As SLU

            sXL = CType(x, SLU)
            sYL = CType(y, SLU)

            If sXL.nBk = sYL.nBk Then
                If sXL.nCh = sYL.nCh Then
                    If sXL.nSc = sYL.nSc Then
                        If sXL.nPar = sYL.nPar Then
                            If sXL.nSn = sYL.nSn Then
                                Return 0
                            Else
                                Return sXL.nSn.CompareTo(sYL.nSn)
                            End If
                        Else
                            Return sXL.nPar.CompareTo(sYL.nPar)
                        End If
                    Else
                        Return sXL.nSc.CompareTo(sYL.nSc)
                    End If
                Else
                    Return sXL.nCh.CompareTo(sYL.nCh)
                End If
            Else
                Return sXL.nBk.CompareTo(sYL.nBk)
            End If

        End Function

    End Class
    ''' <summary>Used by the search display's to find a section or
    ''' paragraph in the remedy list that matches our selected location
    ''' </summary>
    Friend Class SearchValueFinderChapter
        Implements IComparer

        ''' <summary>
        ''' Only book and chapter are compared, so a binary search lands on some hit in the chapter,
        ''' not necessarily the first.
        ''' </summary>
        Friend Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                Implements IComparer.Compare
            Dim sXL, sYL As SLU

            sXL = CType(x, SLU)
            sYL = CType(y, SLU)

            If sXL.nBk = sYL.nBk Then
                Return sXL.nCh.CompareTo(sYL.nCh)
            Else
                Return sXL.nBk.CompareTo(sYL.nBk)
            End If

        End Function

    End Class

    ''' <summary>Used by the search display's to find a section or
    ''' paragraph in the remedy list that matches our selected location
    ''' </summary>
    Friend Class SearchValueFinderBook
        Implements IComparer

        ''' <summary>
        ''' y is converted with CInt, so it must be a book number, not an SLU.
        ''' </summary>
        Friend Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                Implements IComparer.Compare
            Dim sXL As SLU
            Dim iYL As Integer

            sXL = CType(x, SLU)
            iYL = CInt(y)

            Return sXL.nBk.CompareTo(iYL)

        End Function

    End Class

    ''' <summary>Used by the search display's to find a section or
    ''' paragraph in the remedy list that matches our selected location
    ''' </summary>
    Friend Class SearchValueFinderSection
        Implements IComparer

        Friend Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                Implements IComparer.Compare
            Dim sXL, sYL As SLU

            sXL = CType(x, SLU)
            sYL = CType(y, SLU)

            If sXL.nBk = sYL.nBk Then
                If sXL.nCh = sYL.nCh Then
                    Return sXL.nSc.CompareTo(sYL.nSc)
                Else
                    Return sXL.nCh.CompareTo(sYL.nCh)
                End If
            Else
                Return sXL.nBk.CompareTo(sYL.nBk)
            End If

        End Function

    End Class

    ''' <summary>Used by the search display's to find a section or
    ''' paragraph in the remedy list that matches our selected location
    ''' </summary>
    Friend Class SearchValueFinderParagraph
        Implements IComparer

        Friend Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                Implements IComparer.Compare
            Dim sXL, sYL As SLU

            sXL = CType(x, SLU)
            sYL = CType(y, SLU)

            If sXL.nBk = sYL.nBk Then
                If sXL.nCh = sYL.nCh Then
                    If sXL.nSc = sYL.nSc Then
                        Return sXL.nPar.CompareTo(sYL.nPar)
                    Else
                        Return sXL.nSc.CompareTo(sYL.nSc)
                    End If
                Else
                    Return sXL.nCh.CompareTo(sYL.nCh)
                End If
            Else
                Return sXL.nBk.CompareTo(sYL.nBk)
            End If

        End Function

    End Class

    ''' <summary>Used by the search display's to find a sentence in the remedy list that matches our selected location
    ''' </summary>
    Friend Class SearchValueFinderSentence
        Implements IComparer

        Friend Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                Implements IComparer.Compare
            Dim sXL, sYL As SLU

            sXL = CType(x, SLU)
            sYL = CType(y, SLU)

            If sXL.nBk = sYL.nBk Then
                If sXL.nCh = sYL.nCh Then
                    If sXL.nSc = sYL.nSc Then
                        If sXL.nPar = sYL.nPar Then
                            Return sXL.nSn.CompareTo(sYL.nSn)
                        Else
                            Return sXL.nPar.CompareTo(sYL.nPar)
                        End If
                    Else
                        Return sXL.nSc.CompareTo(sYL.nSc)
                    End If
                Else
                    Return sXL.nCh.CompareTo(sYL.nCh)
                End If
            Else
                Return sXL.nBk.CompareTo(sYL.nBk)
            End If

        End Function
    End Class

    ''' <summary>Used by the search display's to find a comparison in the remedy list that matches our selected location
    ''' </summary>
    Friend Class SearchValueComparer
        Implements IComparer

        Friend Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                Implements IComparer.Compare
            Dim sXL, sYL As SLU

            sXL = CType(x, SLU)
            sYL = CType(y, SLU)

            If sXL.nBk = sYL.nBk Then
                If sXL.nCh = sYL.nCh Then
                    If sXL.nSc = sYL.nSc Then
                        If sXL.nPar = sYL.nPar Then
                            If sXL.nSn = sYL.nSn Then
                                Return sXL.nW.CompareTo(sYL.nW)
                            Else
                                Return sXL.nSn.CompareTo(sYL.nSn)
                            End If
                        Else
                            Return sXL.nPar.CompareTo(sYL.nPar)
                        End If
                    Else
                        Return sXL.nSc.CompareTo(sYL.nSc)
                    End If
                Else
                    Return sXL.nCh.CompareTo(sYL.nCh)
                End If
            Else
                Return sXL.nBk.CompareTo(sYL.nBk)
            End If

        End Function

    End Class
