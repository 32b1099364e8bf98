' Loads and saves the program's persisted word and book lists, keeping them in module-level
' collections that other code reads. Most loaders prefer a binary .dta file of length-prefixed
' strings read with the fEncU encoding and fall back to an older line-based or record-based .dat
' file. The repertory and Materia Medica order loaders then add books from the Books table that
' are missing from the saved lists and write the lists back as .dta through WriteRepOrder and
' WriteMMOrder. FilterOutEmptyWordsThread rebuilds aAthIndex from searches across two sets of
' index files, using the Books table to keep only hits in books named in gsRepType.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Data.OleDb

Partial Module modMain

    '=====================================================================================================
    '= FilterOutEmptyWordsThread
    '= Purpose: Filters the global word list to remove index entries with no links to repertory books.
    '=          Also adds new index entries not covered by the original index-building code.
    '=====================================================================================================
    Public Sub FilterOutEmptyWordsThread()

        ' The view is sorted on Book Code so that dvBookList.Find(nBookID) below can locate a
        ' search hit's book row, and returns -1 when the ID has no row.
        Dim dvBookList As DataView = FillDataView("Select * from Books", OledbConnection1)
        dvBookList.Sort = "Book Code"
        AthSetIndexFilePath(sAppPath & "Index\")                                                    ' Set and load the index file
        ' nFileCount bounds the first search pass below; the CSV lines are also read into workList
        ' here.
        nFileCount = AthGetIndexFiles(sAppPath & "RepIdx.csv")

        Dim hFile As Integer = FreeFile()
        Dim workList As New List(Of String)

        FileOpen(hFile, sAppPath & "RepIdx.csv", OpenMode.Input)
        While Not EOF(hFile)
            workList.Add(LineInput(hFile))
        End While

        FileClose(hFile)

        Dim nBookID As Integer = 0
        Dim nPage As Integer = 0
        Dim nPara As Integer = 0
        Dim nFile As Integer
        Dim retAltList As New List(Of String)
        Dim nMMBooks As Integer = 0
        Dim nRow As Integer
        Dim nResults As Integer

        ' First pass: aAthIndex is still the unfiltered list here, and a word is kept only if at
        ' least one index file has a hit in a book whose name is in gsRepType.
        For Each sIndex As String In aAthIndex '= Check the word exists in the repertory
            nMMBooks = 0                               '= Check each remedy book for a match
            ' The loop starts at -1, so AthSetCurrentIndexFile is called with nFileCount + 1
            ' indexes in this pass, against nFileCount in the second pass.
            For nFile = -1 To nFileCount - 1
                If AthSetCurrentIndexFile(nFile) = True Then
                    Try
                        nResults = AthSearchIndex2(sIndex, True)
                        If nResults > 0 Then
                            '= Check the books found are repertory books
                        End If
                        ' Exit Do leaves after the first qualifying hit, so nMMBooks counts index
                        ' files with a match rather than individual hits, and only whether it is
                        ' above zero matters.
                        Do While AthGetNextSearchResult(nBookID, nPage, nPara)
                            nRow = dvBookList.Find(nBookID)
                            If nRow > -1 Then
                                If gsRepType.Contains(dvBookList(nRow)("Book Name")) Then
                                    nMMBooks += 1
                                    Exit Do
                                End If
                            End If
                        Loop
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                End If
            Next
            If nMMBooks > 0 Then retAltList.Add(sIndex)
        Next

        ' Sorted once here so that aAthIndex is already in order when no new words are added at
        ' the end.
        retAltList.Sort()

        ' Second pass switches to the Index32 file set; nFileCount2 bounds the file loop below.
        AthSetIndexFilePath32(sAppPath & "Index32\")                                                    ' Set and load the index file
        nFileCount2 = AthGetIndexFiles32(sAppPath & "RepIdx32.csv")

        workList = New List(Of String)
        hFile = FreeFile()
        FileOpen(hFile, sAppPath & "RepIdx32.csv", OpenMode.Input)
        While Not EOF(hFile)
            workList.Add(LineInput(hFile))
        End While

        FileClose(hFile)


        Dim newList As New List(Of String)

        ' aAthIndex is not cleared until after this loop, so the original word list is searched
        ' again, this time against the second file set.
        For Each sIndex As String In aAthIndex
            nMMBooks = 0                               '= Check each remedy book for a match
            For nFile = 0 To nFileCount2 - 1
                If AthSetCurrentIndexFile(nFile) = True Then
                    Try
                        nResults = AthSearchIndex2(sIndex, True)
                        Do While AthGetNextSearchResult(nBookID, nPage, nPara)
                            nRow = dvBookList.Find(nBookID)
                            If nRow > -1 Then
                                If gsRepType.Contains(dvBookList(nRow)("Book Name")) Then
                                    nMMBooks += 1
                                    Exit Do
                                End If
                            End If
                        Loop
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                End If
            Next
            ' A word goes into newList only if it has a qualifying hit in the second file set and
            ' the first pass rejected it. For example, if retAltList holds "ache" and "burn", and
            ' "cold" matches only in the second set, then newList holds just "cold".
            If nMMBooks > 0 Then If retAltList.Contains(sIndex) = False Then newList.Add(sIndex)
        Next

        dvBookList.Dispose()
        ' aAthIndex is rebuilt in place rather than replaced, so any code holding a reference to
        ' the list sees the filtered contents.
        aAthIndex.Clear()
        aAthIndex.AddRange(retAltList)
        If newList.Count > 0 Then
            aAthIndex.AddRange(newList)
            ' Re-sorting is needed only when newList adds words, because they are appended after
            ' the already sorted retAltList. In the example, "ache, burn, cold" stays in order.
            aAthIndex.Sort()
        End If
    End Sub

    '=====================================================================================================
    '= Loadresource
    '=====================================================================================================
    Public Function Loadresource(f As System.Windows.Forms.Form, sFile As String) As Image
        Try
            ' Looks the resource up by name in the assembly that defines the form's type; when no
            ' resource has that name, the resulting failure is caught and Nothing is returned.
            Dim myStream As System.IO.Stream = f.GetType().Assembly.GetManifestResourceStream(sFile)
            Dim myBuffer As [Byte]() = New [Byte](CInt(myStream.Length)) {}
            myStream.Read(myBuffer, 0, CInt(myStream.Length))
            ' The Read above advances the stream to its end, so the position is set back to 0
            ' before Image.FromStream reads it.
            myStream.Position = 0
            Return Image.FromStream(myStream)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    '=====================================================================================================
    '= LoadSynonyms
    '=====================================================================================================
    Public Sub LoadSynonyms()


        '= Load Synonyms from XRef.dta

        If File.Exists(sAppPath & "XRef.dta") Then
            Dim nWriter As New System.IO.FileStream(sAppPath & "XRef.dta", FileMode.Open)
            Dim nBinReader As New BinaryReader(nWriter, fEncU)

            ' Each ReadString consumes one length-prefixed string, and the loop stops when the
            ' position reaches the stream length.
            Do While nBinReader.BaseStream.Position < nBinReader.BaseStream.Length
                ' Only the .dat branch clears aCross first, so strings read in this branch are
                ' appended to whatever aCross already holds.
                aCross.Add(nBinReader.ReadString)
            Loop
            nBinReader.Close()
            nWriter.Close()
        Else
            Dim hFile As Integer

            Try
                hFile = FreeFile()
                ' The .dat file is read one line per entry and is used only when XRef.dta does not
                ' exist.
                FileOpen(hFile, sAppPath & "XRef.dat", OpenMode.Input)
                aCross.Clear()
                Do While Not EOF(hFile)
                    aCross.Add(LineInput(hFile))
                Loop
                FileClose(hFile)
            Catch ex As Exception
                MsgBox(ex.Message, , "LoadSynonyms")
            Finally
            End Try
        End If
    End Sub

    '=====================================================================================================
    '= LoadAuthEx
    '= Purpose: Loads the authors to be excluded from inclusion in the Find combo
    '=====================================================================================================
    Public Sub LoadAuthEx()

        Dim tb As DataTable = Nothing
        Dim dv As DataView = Nothing
        Try

            ' OledbCommand1 and OledbDataAdapter1 are module-level fields; they are reassigned
            ' here and disposed in the Finally block.
            OledbCommand1 = New OleDbCommand("SELECT [Author Number], [Author Name] From [Authors & Books];", OledbConnection1)
            tb = New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(tb)
            dv = New DataView(tb)
            ' Sorting on Author Name lets dv.Find look up an author by name in the loop below.
            dv.Sort = "[Author Name]"

            Dim sItem As String
            Dim sKey As String
            Dim nIndex As Integer
            Dim aKeys() As String
            Dim nRow As Integer

            asAuthEx.Clear()
            sKey = sAppPath & "DRAVIRIO.INI"
            sItem = Space(128)
            nSize = Len(sItem)

            nIndex = 1
            ' Entries are fetched by index starting at 1, and the loop ends at the first index
            ' that returns an empty string.
            sItem = GetStringValue("Author", nIndex, "")

            Do While sItem.Length
                aKeys = sItem.Split(CChar(vbTab))
                ' A tab-separated entry has the author number in field 0 and the name in field 1.
                ' For example, "12<tab>X" adds 12 only if an author named X exists; the number
                ' comes from the entry rather than from the table.
                If aKeys.GetLength(0) > 1 Then
                    nRow = dv.Find(aKeys(1).Trim)
                    If nRow > -1 Then
                        asAuthEx.Add(CInt(aKeys(0).Trim))
                    End If
                Else
                    ' An entry without a tab is treated as a name, and the Author Number of the
                    ' matching row is added.
                    nRow = dv.Find(aKeys(0).Trim)
                    If nRow > -1 Then asAuthEx.Add(CInt(dv(nRow)("Author Number")))
                End If
                nIndex += 1
                sItem = GetStringValue("Author", nIndex, "")
            Loop


        Catch ex As Exception
            MsgBox(ex.Message, , "LoadAuthorEx")
        Finally
            ' Finally runs whether or not an exception occurs, so the view, table, adapter and
            ' command are released on both paths.
            If Not IsNothing(dv) Then dv.Dispose()
            If Not IsNothing(tb) Then tb.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
        End Try

    End Sub
    '=====================================================================================================
    '= LoadNoise
    '= Purpose: Loads the noise words used in narrating results
    '=====================================================================================================
    Public Sub LoadNoise(ByRef sNoise As ArrayList)

        ' sNoise is cleared first, so the caller's list is replaced rather than extended, and it
        ' stays empty when none of the three files exists.
        sNoise.Clear()
        Dim hFile As Integer
        ' The three sources are tried in priority order, and only the first that exists is read:
        ' Noisedata.dta with fEncU, Noisedata.dat with fEncA, then Noisewords.dat as records.
        If File.Exists(sAppPath & "Noisedata.dta") Then

            Dim nReader As New System.IO.FileStream(sAppPath & "Noisedata.dta", FileMode.Open)
            Dim nBinReader As New BinaryReader(nReader, fEncU)
            Try

                Do While nBinReader.BaseStream.Position < nBinReader.BaseStream.Length
                    sNoise.Add(nBinReader.ReadString)
                Loop

            Catch ex As Exception
                MsgBox(ex.Message, , "LoadNoise 0")
            Finally
                ' The reader and stream are closed in Finally so that the file handle is released
                ' even when a ReadString fails partway through.
                nBinReader.Close()
                nReader.Close()
            End Try
        ElseIf File.Exists(sAppPath & "Noisedata.dat") Then
            Dim nReader As New System.IO.FileStream(sAppPath & "Noisedata.dat", FileMode.Open)
            Dim nBinReader As New BinaryReader(nReader, fEncA)
            Try
                Do While nBinReader.BaseStream.Position < nBinReader.BaseStream.Length
                    sNoise.Add(nBinReader.ReadString)
                Loop

            Catch ex As Exception
                MsgBox(ex.Message, , "LoadNoise 1")
            Finally
                nBinReader.Close()
                nReader.Close()
            End Try
        ElseIf File.Exists(sAppPath & "Noisewords.dat") Then
            Try
                hFile = FreeFile()
                ' Noisewords.dat is opened in Random mode, and each FileGet reads one record into
                ' sTerm until EOF.
                FileOpen(hFile, sAppPath & "Noisewords.dat", OpenMode.Random)
                Dim sTerm As String = ""
                Do While Not EOF(hFile)
                    FileGet(hFile, sTerm)
                    sNoise.Add(sTerm)
                Loop
                FileClose(hFile)
            Catch ex As Exception
                MsgBox(ex.Message, , "LoadNoise 2")
            Finally
            End Try
        End If
    End Sub

    '=====================================================================================================
    '= WriteNoise
    '= Purpose: Writes the noise words
    '=====================================================================================================
    Public Sub WriteNoise(fo As FrmOptions)

        If File.Exists(sAppPath & "Noisedata.dta") Then
            ' The old file is deleted first because FileMode.OpenOrCreate does not truncate, so a
            ' shorter list would otherwise leave stale bytes from the previous file after the new
            ' data.
            File.Delete(sAppPath & "Noisedata.dta")
        End If

        Dim nIndex As Integer
        Dim nWriter As New System.IO.FileStream(sAppPath & "Noisedata.dta", FileMode.OpenOrCreate)
        Dim nBinWriter As New BinaryWriter(nWriter, fEncU)

        For nIndex = 0 To fo.LstNoise.Items.Count - 1
            ' Empty list items are skipped. Each word is written as a length-prefixed string,
            ' which is the form LoadNoise reads back with ReadString from Noisedata.dta.
            If Len(fo.LstNoise.Items.Item(nIndex)) > 0 Then nBinWriter.Write(fo.LstNoise.Items.Item(nIndex))
        Next

        nBinWriter.Close()
        nWriter.Close()
    End Sub
    '=====================================================================================================
    '= ReadRepOrder
    '= Purpose: Load repertories in order. If the order list doesn't exist, generate it from datasource
    '=          Also checks that the list and dataview match. If not, regenerate list from dataview
    '=====================================================================================================
    Public Sub ReadRepOrder(Optional f As frmSplash = Nothing)

        Dim nIndex As Integer
        Dim nFound As Integer
        Dim hFile As Integer
        Dim tb As DataTable = Nothing
        Dim dv As DataView = Nothing
        Try

            asRepBook.Clear()
            asRepExcl.Clear()

            ' RepOrder.dta takes precedence; RepOrder.dat is read line by line only when the .dta
            ' file is absent.
            If File.Exists(sAppPath & "RepOrder.dta") Then
                Dim nWriter As New System.IO.FileStream(sAppPath & "RepOrder.dta", FileMode.Open)
                Dim nBinReader As New BinaryReader(nWriter, fEncU)
                Try
                    Do While nBinReader.BaseStream.Position < nBinReader.BaseStream.Length
                        asRepBook.Add(nBinReader.ReadString)
                    Loop
                Catch ex As Exception

                Finally
                    nBinReader.Close()
                    nWriter.Close()
                End Try
            ElseIf File.Exists(sAppPath & "RepOrder.dat") Then
                Try
                    hFile = FreeFile()
                    FileOpen(hFile, sAppPath & "RepOrder.dat", OpenMode.Input)

                    Do While Not EOF(hFile)
                        asRepBook.Add(LineInput(hFile))
                    Loop
                    FileClose(hFile)
                Catch ex As Exception
                    MsgBox(ex.Message, , "ReadRepOrderANSI")
                Finally
                End Try
            End If
            ReadRepExcl()
            ' Writing here saves the list just loaded as RepOrder.dta, together with the
            ' exclusions through WriteRepExcl, before the list is reconciled with the database.
            WriteRepOrder()

            OledbCommand1 = New OleDbCommand("SELECT * FROM Books;", OledbConnection1)
            tb = New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(tb)


            dv = New DataView(tb)
            ' Only repertory books are considered, and they are visited in screen display order,
            ' so any book that is added is appended in that order.
            dv.RowFilter = "[Book Type] = 'Repertory'"
            dv.Sort = "[Book Screen Display Order]"
            If dv.Count > 0 Then

                For nIndex = 0 To dv.Count - 1
                    ' Books already in the saved list keep their saved position; the list only
                    ' grows here, and entries with no matching Books row are left in place.
                    nFound = asRepBook.IndexOf(dv.Item(nIndex).Item("Book Name"))
                    If nFound = -1 Then
                        ' A missing book is appended only when SearchRepDV returns True for its
                        ' RepDongleType and name.
                        If SearchRepDV(dv.Item(nIndex).Item("RepDongleType"), dv.Item(nIndex).Item("Book Name")) = True Then
                            asRepBook.Add(dv.Item(nIndex).Item("Book Name"))
                        End If
                    End If
                Next
                ' The merged list is written only when the filtered view has rows.
                WriteRepOrder()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "ReadRepOrder")
            ' Exit Sub still runs the Finally block, so the database objects are disposed on the
            ' error path too.
            Exit Sub
        Finally
            If Not IsNothing(dv) Then dv.Dispose()
            If Not IsNothing(tb) Then tb.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
        End Try
    End Sub
    '=====================================================================================================
    '= ReadMMOrder
    '= Purpose: Load MM books in order. If the order list doesn't exist, generate it from datasource
    '=          Also check that list and dataview match. If not, regenerate list from dataview
    '=====================================================================================================
    Public Sub ReadMMOrder(Optional f As frmSplash = Nothing)

        Dim nIndex As Integer, hFile As Integer, sLine As String
        Dim tb As DataTable = Nothing
        Dim dv As DataView = Nothing
        Try

            asMMBook.Clear()
            asMMExcl.Clear()
            asMMSrchBook.Clear()

            If File.Exists(sAppPath & "MMOrder.dta") Then
                Dim nWriter As New System.IO.FileStream(sAppPath & "MMOrder.dta", FileMode.Open)
                Dim nBinReader As New BinaryReader(nWriter, fEncU)
                Do While nBinReader.BaseStream.Position < nBinReader.BaseStream.Length
                    asMMBook.Add(nBinReader.ReadString)
                Loop
                nBinReader.Close()
                nWriter.Close()
            ElseIf File.Exists(sAppPath & "MMOrder.dat") Then
                hFile = FreeFile()
                FileOpen(hFile, sAppPath & "MMOrder.dat", OpenMode.Input)
                Do While Not EOF(hFile)
                    sLine = LineInput(hFile)
                    ' Lines read from the legacy .dat file are de-duplicated; the .dta branch
                    ' above adds every string as read.
                    If asMMBook.IndexOf(sLine) = -1 Then asMMBook.Add(sLine)
                Loop
                FileClose(hFile)
            End If
            ' The search order list is loaded from its own files, independently of asMMBook, with
            ' the same .dta-before-.dat rule.
            If File.Exists(sAppPath & "MMSrchOrder.dta") Then
                Dim nWriter As New System.IO.FileStream(sAppPath & "MMSrchOrder.dta", FileMode.Open)
                Dim nBinReader As New BinaryReader(nWriter, fEncU)
                Do While nBinReader.BaseStream.Position < nBinReader.BaseStream.Length
                    asMMSrchBook.Add(nBinReader.ReadString)
                Loop
                nBinReader.Close()
                nWriter.Close()
            ElseIf File.Exists(sAppPath & "MMSrchOrder.dat") Then
                hFile = FreeFile()
                FileOpen(hFile, sAppPath & "MMSrchOrder.dat", OpenMode.Input)
                Do While Not EOF(hFile)
                    sLine = LineInput(hFile)
                    If asMMSrchBook.IndexOf(sLine) = -1 Then asMMSrchBook.Add(sLine)
                Loop
                FileClose(hFile)
            End If
            ReadMMExcl()
            ReadMMSrchExcl()

            OledbCommand1 = New OleDbCommand("SELECT * FROM Books;", OledbConnection1)
            tb = New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(tb)

            dv = New DataView(tb)
            dv.RowFilter = "[Book Type] = 'Materia Medica'"
            dv.Sort = "[Book Screen Display Order]"
            ' Reconciliation runs only when the counts differ, so a saved list with the same
            ' number of entries as the view is left unchanged even if its names differ. For
            ' example, with 5 MM books and 4 saved names, the missing name is appended and the
            ' list is written.
            If dv.Count > 0 And dv.Count <> asMMBook.Count Then
                For nIndex = 0 To dv.Count - 1
                    If asMMBook.IndexOf(dv.Item(nIndex).Item("Book Name")) = -1 Then
                        asMMBook.Add(dv.Item(nIndex).Item("Book Name"))
                    End If
                Next
                ' Passing True also saves the exclusion list through WriteMMExcl.
                WriteMMOrder(True)
            End If
            ' The search order list is reconciled separately, so it can grow even when asMMBook
            ' already matched the view's count.
            If dv.Count > 0 And dv.Count <> asMMSrchBook.Count Then
                For nIndex = 0 To dv.Count - 1
                    If asMMSrchBook.IndexOf(dv.Item(nIndex).Item("Book Name")) = -1 Then
                        asMMSrchBook.Add(dv.Item(nIndex).Item("Book Name"))
                    End If
                Next
                WriteMMSrchOrder()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "ReadMMOrder")
        Finally
            If Not IsNothing(dv) Then dv.Dispose()
            If Not IsNothing(tb) Then tb.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
        End Try
    End Sub

    Public Sub WriteRepOrder()

        Try
            Dim nIndex As Integer
            ' FileMode.Create truncates any existing file, so the .dta always holds exactly the
            ' current asRepBook entries, each as a length-prefixed string.
            Dim nWriter As New System.IO.FileStream(sAppPath & "RepOrder.dta", FileMode.Create)
            Dim nBinWriter As New BinaryWriter(nWriter, fEncU)
            For nIndex = 0 To asRepBook.Count - 1
                nBinWriter.Write(asRepBook(nIndex))
            Next

            nBinWriter.Close()
            nWriter.Close()
            ' The exclusions are saved only after the order file has been written; if an exception
            ' occurs earlier, WriteRepExcl is skipped.
            WriteRepExcl()

        Catch ex As Exception
            MsgBox(ex.Message, , "WriteRepOrder")
            Exit Sub
        Finally
        End Try

    End Sub

    Public Sub WriteMMOrder(bWriteExcl As Boolean)

        Try
            Dim nIndex As Integer
            ' FileMode.Create truncates the existing MMOrder.dta, so the file holds only the
            ' current asMMBook entries.
            Dim nWriter As New System.IO.FileStream(sAppPath & "MMOrder.dta", FileMode.Create)
            Dim nBinWriter As New BinaryWriter(nWriter, fEncU)
            For nIndex = 0 To asMMBook.Count - 1
                nBinWriter.Write(asMMBook(nIndex))
            Next

            nBinWriter.Close()
            nWriter.Close()
            ' The exclusion list is written only on request; ReadMMOrder passes True after merging
            ' new books into the list.
            If bWriteExcl Then WriteMMExcl()

        Catch ex As Exception
            MsgBox(ex.Message, , "WriteMMOrder")
            Exit Sub
        Finally
        End Try

    End Sub

End Module
