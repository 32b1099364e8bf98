' Provides a quick rubric search over a repertory book (held in sBook) and hands one picked rubric
' back to the caller through sSympReturn. Button1_Click checks the typed words and adds spelling
' variants. It then queries the index files, or scans the chapter 38 data file directly, and fills
' srchLookup and the list view with the hits. Picking a row by Enter, double-click or Button3
' loads that rubric through GetRepertory and hides the form. Closing only hides it, so the same
' instance and its result stay reusable. A timed message panel and a slide-in preferences panel
' (font choice saved to settings) round out the form. Option Compare Text makes this file's =,
' InStr and Like comparisons case-insensitive, but String.IndexOf and Replace are not affected.
Option Compare Text

Public Class FrmQSearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Book name, expected to be set before the form loads: it becomes the caption and filters the
    ''' Chapters query in Button1_Click.
    ''' </summary>
    Friend sBook As String
    ''' <summary>
    ''' Result for the caller: filled from GetRepertory when a row is picked, otherwise left as it
    ''' was when the form hides.
    ''' </summary>
    Friend sSympReturn As Symptom
    ''' <summary>
    ''' Full text painted on PnlMessage: sMsg1 plus a line with the seconds left, rebuilt on each
    ''' Timer1 tick.
    ''' </summary>
    Private sMsg As String
    Private sMsg1 As String

    ''' <summary>
    ''' Countdown for the message panel, reset to 3 before each message and counted down by
    ''' Timer1_Tick.
    ''' </summary>
    Private TmrCtr As Integer = 3
    ''' <summary>
    ''' Slide direction for PnlPref: -1 opens (panel grows upward), 1 closes; nMove is the pixel
    ''' step per TmrPref tick.
    ''' </summary>
    Private nDir As Integer
    Private nMove As Integer
    ''' <summary>
    ''' Font shared by the search box and list, loaded from and saved to the "Easy Search" setting.
    ''' </summary>
    Private MyFontValue As Font

    Private Sub FrmQSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SetLocalText(Me)
        sSympReturn = New Symptom
        Me.Text = sBook
        ' The setting has the form "name:size:style", so a valid value splits into exactly three
        ' parts (upper bound 2); "Arial:10:0" gives Arial, 10 pt, style 0 (Regular).
        Dim SettingsString As String = GetStringValue("Settings", "Easy Search", "Arial:10:0")
        Dim MyFontName As String
        Dim MyFontSize As Single
        Dim MyFontStyle As FontStyle
        ' A size or style that fails CSng/CInt lands in the Catch and falls back to the same Arial
        ' 10 Regular as a wrong part count.
        Try
            If SettingsString.Split(":").GetUpperBound(0) = 2 Then
                MyFontName = SettingsString.Split(":")(0)
                MyFontSize = CSng(SettingsString.Split(":")(1))
                MyFontStyle = CType(CInt(SettingsString.Split(":")(2)), FontStyle)
            Else
                MyFontName = "Arial"
                MyFontSize = 10
                MyFontStyle = FontStyle.Regular
            End If
        Catch
            MyFontName = "Arial"
            MyFontSize = 10
            MyFontStyle = FontStyle.Regular
        End Try
        MyFontValue = New Font(MyFontName, MyFontSize, MyFontStyle)
        Me.TextBox1.Font = New Font(MyFontValue.Name, MyFontValue.Size, MyFontValue.Style)
        ' Panel1 is sized to the text box plus 4 pixels so a larger font does not clip the box;
        ' Button5_Click repeats this after a font change.
        Me.Panel1.Height = Me.TextBox1.Height + 4
        Me.ListView1.Font = New Font(MyFontValue.Name, MyFontValue.Size, MyFontValue.Style)

    End Sub

    Private Sub ListView1_Select(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyDown

        If e.KeyCode = Keys.Enter Then
            If ListView1.SelectedItems.Count > 0 Then
                ' Column 2 holds the rubric's lOrdRef, read here as chapter * 1000000 + remainder:
                ' 38000125 gives chapter 38 (integer division) and first argument 126 (remainder +
                ' 1), matching how Button1_Click passes nSc + 1.
                sSympReturn = GetRepertory(CLng(ListView1.SelectedItems(0).SubItems(2).Text) Mod 1000000 + 1, CLng(ListView1.SelectedItems(0).SubItems(2).Text) \ 1000000, True)
            End If
            ' The form hides on Enter even with nothing selected, leaving sSympReturn unchanged.
            Me.Hide()
        End If

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick

        If ListView1.SelectedItems.Count > 0 Then
            sSympReturn = GetRepertory(CLng(ListView1.SelectedItems(0).SubItems(2).Text) Mod 1000000 + 1, CLng(ListView1.SelectedItems(0).SubItems(2).Text) \ 1000000, True)
            Me.Hide()
        End If

    End Sub

    Private Sub FrmQSearch_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Cancelling the close keeps the form instance alive so the caller can read sSympReturn
        ' and show it again.
        e.Cancel = True
        Me.Hide()

    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim i, j, a, b, nCounter, nCount, nCh, nBk, nSc, nBookTitle As Integer
        Dim strIndexValue As String
        Dim aWords() As String
        Dim aNode(2) As TreeNode
        Dim ch As DataTable
        Dim Tch As DataView
        Dim CSearchstring As System.Collections.ArrayList = New System.Collections.ArrayList
        Dim sLupSt As SLU

        Try
            Cursor.Current = Cursors.WaitCursor
            Dim SrchString As String = Me.TextBox1.Text.Trim
            ' An upper bound above 2 means four or more space-separated parts. Doubled spaces
            ' create empty parts, which then fail the three-character check below.
            If SrchString.Split(CChar(" ")).GetUpperBound(0) > 2 Then
                ' Each validation failure shows a 3-second message, returns focus to the search
                ' box and leaves the method through Exit Try, so the Finally still restores the
                ' cursor.
                TmrCtr = 3
                sMsg1 = GetLocalString("A maximum of 3 words can be used to search")
                sMsg = sMsg1 & vbCrLf & TmrCtr.ToString
                Me.PnlMessage.Show()
                Me.TextBox1.Select()
                Me.Timer1.Start()
                Exit Try
            End If


            For i = 0 To SrchString.Split(CChar(" ")).GetUpperBound(0)
                If SrchString.Split(CChar(" "))(i).Length < 3 Then
                    TmrCtr = 3
                    sMsg1 = GetLocalString("You must type at least 3 characters for each word")
                    sMsg = sMsg1 & vbCrLf & TmrCtr.ToString
                    Me.PnlMessage.Show()
                    Me.TextBox1.Select()
                    Me.Timer1.Start()
                    Exit Try
                End If
            Next
            ' Keeps the text as typed; the expansion loop below reads the words from this copy
            ' while SrchString collects the added variants.
            Dim sSrchString As String = SrchString

            ' These lists and fDRAVIRIO.TreeView5 are shared outside this form, and each search
            ' here empties them.
            ReDim SrchSymp(0)
            SrchSymp(0).Initialize()
            ReDim asFList(0)
            fDRAVIRIO.TreeView5.Nodes.Clear()
            srchLookup.Clear()

            ' Only chapters of the current book are loaded. Sorting the view on Chapter Code lets
            ' the later Tch.Find(nCh) calls test chapter membership and find the row for the
            ' chapter name.
            OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Chapters WHERE [Book Name]=?;", OledbConnection1)
            OledbCommand1.Parameters.AddWithValue("@BookName", If(sBook, ""))
            OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
            ch = New Data.DataTable
            OledbDataAdapter1.Fill(ch)
            Tch = New Data.DataView(ch)
            Tch.Sort = "[Chapter Code]"
            If Not IsNothing(OledbDataAdapter1) Then
                OledbDataAdapter1.Dispose()
            End If
            If Not IsNothing(OledbCommand1) Then
                OledbCommand1.Dispose()
            End If
            Dim aFList As New ArrayList

            ' nCounter marks progress (1 after the chapter query, 2 after the search branch) and
            ' is shown in the error box to tell where a failure happened.
            nCounter = nCounter + 1

            nBookTitle = -1
            nCh = -1
            AthSetIndexFilePath(sAppPath & "Index\")
            ' nFileCount becomes the number of index files; the loops below also visit index -1
            ' before files 0 to nFileCount - 1.
            nFileCount = AthGetIndexFiles(sAppPath & "RepIdx.csv")

            Dim FN As Integer = FreeFile()
            i = -1
            Dim sArr(0) As String
            ' Each line of RepIdx.csv is kept in sArr so sArr(b) can be checked for a User folder
            ' when index file b is searched.
            FileOpen(FN, CStr(sAppPath & "RepIdx.csv"), OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            Do While EOF(FN) = False
                i += 1
                ReDim Preserve sArr(i)
                sArr(i) = LineInput(FN)
            Loop
            FileClose(FN)

            ' Commas count as word separators. Text containing "ss" or "ß" gets a second
            ' vbCr-separated line with the other spelling, so "Fuss" becomes "Fuss" + vbCr +
            ' "Fuß".
            SrchString = SrchString.Replace(",", " ")
            SrchString = SrchString.Trim
            Dim PhrArr() As String = SrchString.Split(CChar(vbCr))
            SrchString = SrchString.Replace(" " & vbCr, vbCr)
            If SrchString.IndexOf("ss", StringComparison.OrdinalIgnoreCase) > -1 Then
                SrchString = SrchString & vbCr & SrchString.Replace("ss", "ß")
            ElseIf SrchString.IndexOf("ß", StringComparison.OrdinalIgnoreCase) > -1 Then
                SrchString = SrchString & vbCr & SrchString.Replace("ß", "ss")
            End If
            ' Splits the original text on line breaks into phrases; for typed single-line input
            ' this is one phrase.
            PhrArr = sSrchString.Replace(vbLf, vbCr).Split(CChar(vbCr))
            For i = 0 To PhrArr.GetUpperBound(0)
                aWords = PhrArr(i).Split(CChar(" "))
                For j = 0 To aWords.GetUpperBound(0)
                    If aWords(j).Length > 2 Then
                        ' Umlauts are folded and the word lowercased so "Übel" looks up as "ubel"
                        ' in the prefix index.
                        Dim csIndex As String = aWords(j).Replace("ä", "a").Replace("ö", "o").Replace("ü", "u").ToLower
                        nCount = csIndex.Length
                        ' FindAthPartialarr gives the first entry in aAthIndex that matches the
                        ' word as a prefix, or -1 when none does.
                        a = FindAthPartialarr(aAthIndex, csIndex, 0)
                        If a > -1 Then
                            Dim sTrim As String
                            ' sTrim is the entry cut to the typed word's length (or the whole
                            ' entry if shorter), so "kopf" against "kopfschmerz" compares "kopf".
                            If CStr(aAthIndex(a)).Length >= nCount Then
                                sTrim = CStr(aAthIndex(a)).Substring(0, nCount)
                            Else
                                sTrim = CStr(aAthIndex(a))
                            End If
                            Dim sCompare As String = sTrim
                            sTrim = sTrim.Replace("ä", "a").Replace("ö", "o").Replace("ü", "u")
                            ' Entries are walked forward while they still match the typed prefix;
                            ' each matching entry found in any index file is added to SrchString
                            ' as an extra spelling by AddWordtoSearchstring.
                            Do While sTrim.ToLower.IndexOf(csIndex) >= 0 Or CStr(aAthIndex(a)).ToLower.IndexOf(csIndex) = 0
                                For b = -1 To nFileCount - 1
                                    If AthSetCurrentIndexFile(b) Then
                                        If AthSearchIndex2(CStr(aAthIndex(a)).ToLower, True) > 0 Then
                                            AddWordtoSearchstring(SrchString, aWords(j).ToLower, CStr(aAthIndex(a)).ToLower, sCompare)
                                        End If
                                        ' Each hit set is freed after the check so the next
                                        ' AthSearchIndex2 starts clean.
                                        AthFreeSearchResult()
                                    End If
                                Next
                                a += 1
                                ' Stops at the end of aAthIndex before the next entry is read.
                                If a >= aAthIndex.Count Then Exit Do
                                If CStr(aAthIndex(a)).Length >= nCount Then
                                    sTrim = CStr(aAthIndex(a)).Substring(0, nCount)
                                Else
                                    sTrim = CStr(aAthIndex(a))
                                End If
                                sTrim = sTrim.Replace("ä", "a").Replace("ö", "o").Replace("ü", "u")
                            Loop
                        End If
                    End If
                Next
            Next
            ' sRepSearchString is rebuilt as the distinct words of all phrase lines, original and
            ' added, for use outside this form.
            sRepSearchString.Clear()
            PhrArr = SrchString.Split(CChar(vbCr))
            For i = 0 To PhrArr.GetUpperBound(0)
                ' Lines after the first can start with a vbLf left from a vbCrLf break, so that
                ' first character is dropped.
                If PhrArr(i).IndexOf(vbLf) > -1 Then
                    PhrArr(i) = PhrArr(i).Substring(1)
                End If
                Dim sAr() As String = PhrArr(i).Split(CChar(" "))
                For j = 0 To sAr.GetUpperBound(0)
                    If sRepSearchString.IndexOf(sAr(j)) = -1 Then sRepSearchString.Add(sAr(j))
                Next
            Next


            nBookTitle = -1
            nCh = -1

            Dim SLUf32 As New ClsCompare.SLURepFinder

            ' A book made of chapter 38 alone is searched by scanning its rubric file rather than
            ' the index files.
            If Tch.Count = 1 AndAlso Tch(0)("Chapter Code") = 38 Then
                nCounter = nCounter + 1
                If System.IO.File.Exists(sAppPath & "Data\sym00038.bin") Then
                    Dim RepMat0(0) As Symptom
                    ' RepReader loads every rubric of chapter 38 into RepMat0; the scan below
                    ' reads strRubric from each.
                    RepReader(38, RepMat0, True)
                    Dim rsDataFilt = GetDataFiltRS()

                    Dim aFrmList As New ArrayList

                    For i = 0 To PhrArr.GetUpperBound(0)
                        Dim sPhrase() As String = PhrArr(i).Trim.ToLower.Split(CChar(" "))
                        For a = 0 To RepMat0.GetUpperBound(0)
                            If Not IsNothing(RepMat0(a).strRubric) Then
                                Dim RMFoundSpot As Integer
                                Dim sRMatch32 As String
                                ' Rubric text is cut at the first null character, since the stored
                                ' string can carry padding after it.
                                If InStr(RepMat0(a).strRubric, vbNullChar) > 0 Then
                                    sRMatch32 = RepMat0(a).strRubric.Substring(0, RepMat0(a).strRubric.IndexOf(vbNullChar)).ToLower
                                Else
                                    sRMatch32 = RepMat0(a).strRubric.ToLower
                                End If
                                ' RMFoundSpot starts at -1 and gains 1 per phrase word found, so
                                ' it equals the upper bound only when every word occurs: "head
                                ' pain" has upper bound 1, and two hits give -1 + 2 = 1.
                                RMFoundSpot = -1
                                For b = 0 To sPhrase.GetUpperBound(0)
                                    If sRMatch32.IndexOf(sPhrase(b)) > -1 Then RMFoundSpot += 1
                                Next
                                If RMFoundSpot = sPhrase.GetUpperBound(0) Then
                                    sLupSt.sWord = ""
                                    sLupSt.nBk = 0
                                    sLupSt.nCh = 38
                                    ' The zero-based rubric position a is the section number;
                                    ' GetRepertory later gets it back as nSc + 1.
                                    sLupSt.nSc = a
                                    ' BinarySearch needs aFrmList sorted by SLUf32, which is why
                                    ' the list is sorted again after each add; a non-negative
                                    ' result means this rubric is already listed.
                                    Dim nPos As Integer = aFrmList.BinarySearch(sLupSt, SLUf32)
                                    If nPos < 0 Then
                                        aFrmList.Add(sLupSt)
                                        aFrmList.Sort(SLUf32)
                                    End If
                                    ' CSearchstring records each chapter that produced a hit.
                                    If CSearchstring.IndexOf(38) = -1 Then
                                        CSearchstring.Add(38)
                                    End If

                                End If
                            End If
                        Next
                    Next
                    rsDataFilt.Dispose()
                    srchLookup.AddRange(aFrmList)
                    SortSrchLookup()
                End If ' if Sym000038.bin exists =True
            Else

                ' Index -1 is tried first and counts as a non-user index; each numbered index's
                ' flag comes from whether its RepIdx.csv path has a User folder.
                For b = -1 To nFileCount - 1
                    If AthSetCurrentIndexFile(b) Then
                        Dim isUserndx As Boolean
                        If b = -1 Then
                            isUserndx = False
                        Else
                            isUserndx = sArr(b).IndexOf(System.IO.Path.DirectorySeparatorChar & "User") > -1
                        End If
                        For i = 0 To PhrArr.GetUpperBound(0)
                            If PhrArr(i).IndexOf(vbLf) >= 0 Then PhrArr(i) = PhrArr(i).Substring(1)
                            strIndexValue = PhrArr(i).Trim
                            Try
                                ' AthSearchIndex2 returns the number of hits for the phrase in the
                                ' current index file; a failed call shows its message and leaves a
                                ' unchanged.
                                a = AthSearchIndex2(strIndexValue, True)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            End Try

                            If a > 0 Then
                                ' A non-user index that hits replaces earlier results. The first
                                ' hit's book and chapter are read, and every srchLookup entry with
                                ' that book and chapter is removed, so the later index overrides
                                ' earlier ones for that chapter.
                                If b > -1 And Not isUserndx Then
                                    Try
                                        AthGetNextSearchResult(nBk, nCh, nSc)
                                        nCount = 0
                                        ' nCount steps back after a removal so the shifted next
                                        ' entry is checked; the loop exits once nCount + 1 passes
                                        ' the list count.
                                        Do While srchLookup.Count > 0
                                            With CType(srchLookup(nCount), SLU)
                                                If .nBk = nBk AndAlso .nCh = nCh Then
                                                    srchLookup.RemoveAt(nCount)
                                                    nCount -= 1
                                                End If
                                            End With
                                            nCount += 1
                                            If nCount + 1 > srchLookup.Count Then
                                                Exit Do
                                            End If
                                        Loop
                                    Catch Se As SystemException

                                    Finally
                                        Try
                                            ' Reading the first hit moved the result cursor, so
                                            ' the search is run again and the loop below starts
                                            ' from the first hit; the flag is set so this purge
                                            ' runs once per index file.
                                            a = AthSearchIndex2(strIndexValue, True)
                                        Catch ex As Exception
                                            MsgBox(ex.Message)
                                        End Try
                                        isUserndx = True
                                    End Try
                                End If
                                Try
                                    ' Only hits in chapters of the current book are kept, and each
                                    ' book/chapter/section triple is added once.
                                    Do While AthGetNextSearchResult(nBk, nCh, nSc)
                                        If Tch.Find(nCh) > -1 Then
                                            With sLupSt
                                                .sWord = ""
                                                .nBk = nBk
                                                .nCh = nCh
                                                .nSc = nSc
                                            End With
                                            Dim nPos As Integer = srchLookup.BinarySearch(sLupSt, SLUf32)
                                            If nPos < 0 Then
                                                srchLookup.Add(sLupSt)
                                                If CSearchstring.IndexOf(nCh) = -1 Then
                                                    CSearchstring.Add(nCh)
                                                End If
                                            End If
                                        End If
                                    Loop
                                Catch SE As Exception

                                End Try
                                ' Sorting after each phrase keeps srchLookup ordered for the next
                                ' phrase's BinarySearch lookups.
                                srchLookup.Sort(SLUf32)
                            End If

                            AthFreeSearchResult()
                        Next
                    End If

                Next b
                Dim nFC As Integer
                nFC = FreeFile()

                ' The second pass repeats the same search over the Index32 files listed in
                ' RepIdx32.csv.
                AthSetIndexFilePath32(sAppPath & "Index32\")
                nFileCount2 = AthGetIndexFiles32(sAppPath & "RepIdx32.csv")
                i = -1
                FileOpen(nFC, CStr(sAppPath & "RepIdx32.csv"), OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                Do While EOF(nFC) = False
                    i += 1
                    ' RepIdx32 lines overwrite sArr from index 0, so sArr(b) now describes Index32
                    ' file b.
                    ReDim Preserve sArr(i)
                    sArr(i) = LineInput(nFC)
                Loop
                ' nFileCount is reset to the last line index (line count minus 1), so b = 0 To
                ' nFileCount visits one index per line. Since b never reaches -1 here, the b = -1
                ' case below is never taken.
                nFileCount = i
                FileClose(nFC)

                For b = 0 To nFileCount
                    If AthSetCurrentIndexFile32(b) Then
                        Dim isUserndx As Boolean
                        If b = -1 Then
                            isUserndx = False
                        Else
                            isUserndx = sArr(b).IndexOf(System.IO.Path.DirectorySeparatorChar & "User") > -1
                        End If
                        For i = 0 To PhrArr.GetUpperBound(0)
                            If PhrArr(i).IndexOf(vbLf) >= 0 Then PhrArr(i) = PhrArr(i).Substring(1)
                            strIndexValue = PhrArr(i).Trim
                            Try
                                a = AthSearchIndex32(strIndexValue, True)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            End Try
                            If a > 0 Then
                                ' As in the first pass, a non-user Index32 hit removes earlier
                                ' entries for its book and chapter before its own hits are added.
                                If b > -1 And Not isUserndx Then
                                    Try
                                        AthGetNextSearchResult32(nBk, nCh, nSc)
                                        nCount = 0
                                        Do While srchLookup.Count > 0
                                            With CType(srchLookup(nCount), SLU)
                                                If .nBk = nBk AndAlso .nCh = nCh Then
                                                    srchLookup.RemoveAt(nCount)
                                                    nCount -= 1
                                                End If
                                            End With
                                            nCount += 1
                                            If nCount + 1 > srchLookup.Count Then
                                                Exit Do
                                            End If
                                        Loop
                                    Catch Se As SystemException

                                    Finally
                                        Try
                                            a = AthSearchIndex32(strIndexValue, True)
                                        Catch ex As Exception
                                            MsgBox(ex.Message)
                                        End Try
                                        isUserndx = True
                                    End Try
                                End If
                                Try

                                    Do While AthGetNextSearchResult32(nBk, nCh, nSc)
                                        If Tch.Find(nCh) > -1 Then
                                            With sLupSt
                                                .sWord = ""
                                                .nBk = nBk
                                                .nCh = nCh
                                                .nSc = nSc
                                            End With
                                            Dim nPos As Integer = srchLookup.BinarySearch(sLupSt, SLUf32)
                                            If nPos < 0 Then
                                                srchLookup.Add(sLupSt)
                                                If CSearchstring.IndexOf(nCh) = -1 Then
                                                    CSearchstring.Add(nCh)
                                                End If
                                            End If
                                        End If
                                    Loop
                                Catch SE As Exception
                                End Try
                                srchLookup.Sort(SLUf32)
                            End If

                            AthFreeSearchResult32()
                        Next
                    End If
                    ' Frees the result set once more after all phrases of this index, including an
                    ' index file that failed to open.
                    AthFreeSearchResult32()
                Next b
                ' SortSrchLookup orders the combined results for display; both branches call it
                ' before the list is filled.
                SortSrchLookup()
                nCounter = nCounter + 1
            End If
            Me.ListView1.Items.Clear()
            Me.ListView1.View = View.Details
            If srchLookup.Count > 0 Then
                Dim TmprY As Symptom
                Dim j1, nChNum, row1 As Integer
                TmprY.Initialize()

                Me.ListView1.BeginUpdate()
                Me.ListView1.Items.Clear()
                j1 = 0
                ' Each result is looked up by chapter and section (nSc + 1) to get its rubric text
                ' and lOrdRef. A failing entry is skipped by the empty Catch so the rest still
                ' show.
                For Each Y As SLU In srchLookup
                    Try
                        j1 += 1
                        nChNum = Y.nCh
                        row1 = Tch.Find(nChNum)

                        TmprY = GetRepertory(Y.nSc + 1, nChNum, False)

                        Dim cItem As ListViewItem = New ListViewItem
                        With cItem
                            ' row1 comes from the sorted chapter view; every kept hit passed
                            ' Tch.Find, so the chapter name is there.
                            .Text = CStr(Tch(row1)("Chapter Name"))
                        End With
                        cItem.SubItems.Add(TmprY.strRubric)
                        ' lOrdRef goes in the third subitem, which the row-pick handlers read.
                        ' Only two columns are added, so it has no visible column.
                        cItem.SubItems.Add(CStr(TmprY.lOrdRef))
                        ' Rows alternate white and light blue, starting with light blue for the
                        ' first row.
                        If j1 Mod 2 = 0 Then
                            cItem.BackColor = Color.White
                        Else
                            cItem.BackColor = Color.LightBlue
                        End If
                        Me.ListView1.Items.Add(cItem)
                    Catch ex As Exception
                    End Try
                Next Y


                ' Columns are added only on the first search with results, sized to 25% and 74% of
                ' the list width at that moment.
                If Me.ListView1.Columns.Count = 0 Then
                    With Me.ListView1
                        .Columns.Add(ModLocal.GetLocalString("Chapter"), CInt(.Width * 0.25), HorizontalAlignment.Left)
                        .Columns.Add(ModLocal.GetLocalString("Rubric"), CInt(.Width * 0.74), HorizontalAlignment.Left)
                    End With
                End If
                Me.ListView1.EndUpdate()
                If Me.ListView1.Items.Count > 0 Then
                    ' Selecting the first row and focusing the list lets Enter pick it at once.
                    Me.ListView1.Items(0).Selected = True
                End If
                Me.ListView1.Focus()
            End If
            ' Also covers a search whose hits all failed to load, since it checks the rows shown
            ' and not srchLookup.
            If Me.ListView1.Items.Count = 0 Then
                TmrCtr = 3
                sMsg1 = GetLocalString("No items found")
                sMsg = sMsg1 & vbCrLf & TmrCtr.ToString
                Me.PnlMessage.Show()
                Me.Timer1.Start()
            End If
            ' Tch and ch are disposed only on success; an exception skips these lines.
            If Not IsNothing(Tch) Then
                Tch.Dispose()
            End If
            If Not IsNothing(ch) Then
                ch.Dispose()
            End If
        Catch ex As Exception
            ' The nCounter value in the error box shows which stage had been reached.
            MsgBox(ex.Message & vbCrLf & nCounter.ToString, , "Quick Search Repertories")
        Finally
            Cursor.Current = Cursors.Arrow
        End Try
    End Sub

    ''' <summary>
    ''' Cancel: hides without touching sSympReturn.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Hide()

    End Sub

    ''' <summary>
    ''' Same pick as double-click, but the form hides whether or not a row is selected.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click

        If ListView1.SelectedItems.Count > 0 Then
            sSympReturn = GetRepertory(CLng(ListView1.SelectedItems(0).SubItems(2).Text) Mod 1000000 + 1, CLng(ListView1.SelectedItems(0).SubItems(2).Text) \ 1000000, True)
        End If
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Form-level keys: Enter picks the selected row, or runs the search when none is selected;
    ''' Escape hides the form.
    ''' </summary>
    Private Sub PrmQSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        If e.KeyCode = Keys.Enter Then
            If ListView1.SelectedItems.Count > 0 Then
                sSympReturn = GetRepertory(CLng(ListView1.SelectedItems(0).SubItems(2).Text) Mod 1000000 + 1, CLng(ListView1.SelectedItems(0).SubItems(2).Text) \ 1000000, True)
                Me.Hide()
            Else
                Button1_Click(Button1, New EventArgs)
            End If
        ElseIf e.KeyCode = Keys.Escape Then
            Me.Hide()
        End If

    End Sub


    ''' <summary>
    ''' Editing the text clears old results so a stale row cannot be picked for the new words.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        If ListView1.Items.Count > 0 Then
            ListView1.Items.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Counts the message down once per tick; at zero the panel hides. The repaint shows the new
    ''' count, so the user sees 3, 2, 1.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        TmrCtr -= 1
        If TmrCtr = 0 Then
            Me.Timer1.Stop()
            Me.PnlMessage.Hide()
        End If
        sMsg = sMsg1 & vbCrLf & TmrCtr.ToString
        PnlMessage.Refresh()

    End Sub

    Private Sub PnlMessage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlMessage.Paint

        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        ' Draws the message centred in the panel using the panel's own font.
        e.Graphics.DrawString(sMsg, sender.font, New SolidBrush(Color.Black), New RectangleF(New PointF(0, 0), New SizeF(PnlMessage.DisplayRectangle.Width, PnlMessage.DisplayRectangle.Height)), sf)

    End Sub

    ''' <summary>
    ''' Button4 toggles the preferences panel: an open panel (Height &gt; 0) closes with direction
    ''' 1, a closed one opens with direction -1, both 10 pixels per TmrPref tick.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click

        Button5.ForeColor = Color.Black
        Button5.Font = MyFontValue
        If PnlPref.Height > 0 Then
            nDir = 1
            nMove = 10
        Else
            nDir = -1 'show panel
            nMove = 10
        End If
        TmrPref.Start()

    End Sub

    Private Sub TmrPref_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrPref.Tick

        ' Opening moves Top up and adds the same amount to Height, keeping the bottom edge fixed;
        ' closing does the reverse.
        If nDir = -1 Then
            PnlPref.Top += nDir * nMove
            PnlPref.Height -= nDir * nMove
        Else
            PnlPref.Height -= nDir * nMove
            PnlPref.Top += nDir * nMove
        End If

        If nDir = -1 Then
            ' Opening stops once the height reaches 56 pixels scaled by nDPIy; closing stops at
            ' zero height.
            If PnlPref.Height >= 56 * nDPIy Then
                TmrPref.Stop()
            End If
        Else
            If PnlPref.Height <= 0 Then
                TmrPref.Stop()
            End If
        End If
        PnlPref.Refresh()

    End Sub

    ''' <summary>
    ''' Lets the user pick a new font, applies it to the box and list, and saves it in the
    ''' "name:size:style" form that FrmQSearch_Load parses. Style is stored as its integer value.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Dim fdd As New FontDialog
        With fdd
            .Font = New Font(MyFontValue.Name, MyFontValue.Size, MyFontValue.Style)
            ' Cancelling the dialog leaves the font and the saved setting unchanged.
            If .ShowDialog = DialogResult.Cancel Then Exit Sub
        End With
        MyFontValue = New Font(fdd.Font.Name, fdd.Font.Size, fdd.Font.Style)

        Me.TextBox1.Font = New Font(MyFontValue.Name, MyFontValue.Size, MyFontValue.Style)
        Me.Panel1.Height = Me.TextBox1.Height + 4
        Me.ListView1.Font = New Font(MyFontValue.Name, MyFontValue.Size, MyFontValue.Style)

        WriteSettingsFile("Settings", "Easy Search", MyFontValue.Name & ":" & MyFontValue.Size.ToString & ":" & CInt(MyFontValue.Style))

    End Sub

    ''' <summary>
    ''' A release inside the 10x10 top-right box, where PnlPref_Paint draws the red close mark,
    ''' collapses the panel at once and stops any slide.
    ''' </summary>
    Private Sub PnlPref_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlPref.MouseUp

        If e.X >= sender.width - 10 And e.Y <= 10 Then
            PnlPref.Height = 0
            PnlPref.Top = ClientSize.Height - Me.Panel2.Height
            TmrPref.Stop()
        End If

    End Sub

    Private Sub PnlPref_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlPref.Paint

        Dim objFont As New Font("Arial", 8)
        Dim objFontBrush As New SolidBrush(Color.Black)
        Try
            ColourBackground(sender, e)
        Catch
        End Try
        ' Draws the close box as a red square with a white X, in the spot PnlPref_MouseUp tests
        ' for clicks.
        e.Graphics.FillRectangle(New SolidBrush(Color.Red), sender.width - 11, 0, 10, 10)
        e.Graphics.DrawLine(New Pen(Color.White, 2), sender.width - 10, 1, sender.width - 2, 8)
        e.Graphics.DrawLine(New Pen(Color.White, 2), sender.width - 10, 8, sender.width - 2, 1)
        objFont.Dispose()
        objFontBrush.Dispose()

    End Sub

    ''' <summary>
    ''' On any resize the preferences panel is closed and parked at the bottom-right corner just
    ''' above Panel2, and any slide in progress is stopped.
    ''' </summary>
    Private Sub FrmQSearch_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        PnlPref.SetBounds(ClientSize.Width - PnlPref.Width, ClientSize.Height - Me.Panel2.Height, PnlPref.Width, 0)
        TmrPref.Stop()

    End Sub

End Class
