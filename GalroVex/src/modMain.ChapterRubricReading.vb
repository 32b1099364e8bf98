' Loads repertory chapter files into Symptom arrays, reshapes the node levels of their rubrics,
' and counts how often remedy field values occur in search results. It also holds small helpers
' for nulls, localized form text and standard fonts. RepReader fills a Symptom array from a binary
' chapter file and cleans each rubric string according to its chapter group.
' RationaliseRubricNodes then folds node levels of that array, so a shared or lone branch
' collapses into the first node. FillDataSrch and FillDataSrchFromArrayList find each remedy's row
' in a DataView and count its field values, either in a two-row string array or in a list of
' RCRemedy. The font helpers share the module fields nStyle and bBr, and the first overload also
' overwrites the module field fFont.
Imports PVS.MediaPlayer
Imports System.IO
Imports C1.C1Zip
Imports System.Runtime.InteropServices

Partial Module modMain
    ''' <summary>
    ''' Counts field values for the remedies of one search symptom, or of its group, into data. Row
    ''' 0 holds display names and row 1 holds their counts as strings, and columns already present
    ''' keep their counts and are extended.
    ''' </summary>
    Public Sub FillDataSrch(ByRef data(,) As String, ByVal Index As Integer, ByVal dv As DataView, sField() As String, sCode() As String, bRemSrch As Boolean)
        Dim i, j, k, UB, a, f As Integer
        Dim bFnd, found As Boolean
        Dim s As String
        Dim alRemedy As New List(Of Drug)

        ' A blank name in the last column marks an unused slot, so UB points at the last filled
        ' column; e.g. a fresh data(1,0) with data(0,0)="" gives UB = -1, and the first new name
        ' goes into column 0.
        If (Len(data(0, data.GetUpperBound(1))) = 0) Then
            UB = data.GetUpperBound(1) - 1
        Else
            UB = data.GetUpperBound(1)
        End If
        ' Pads 100 spare columns so appends rarely resize; the final ReDim removes the padding.
        ReDim Preserve data(1, UB + 100)
        Dim iStart, iEnd As Integer
        ' With compression the range widens to all neighbouring SrchSymp entries sharing the same
        ' lPosn(4); e.g. if entries 4 to 7 share it and Index is 5, entries 4 to 7 are all
        ' counted.
        If booCompressRubric Then
            iStart = Index
            If (iStart > 0) Then
                ' Walks back while the previous entry has the same lPosn(4), stopping at entry 0.
                Do While SrchSymp(iStart).lPosn(4) = SrchSymp(iStart - 1).lPosn(4)
                    iStart = iStart - 1
                    If iStart = 0 Then Exit Do
                Loop
            End If
            iEnd = iStart
            If (iStart < SrchSymp.GetUpperBound(0)) Then
                ' Walks forward until the next entry differs or the last entry is reached.
                Do Until SrchSymp(iEnd + 1).lPosn(4) <> SrchSymp(iEnd).lPosn(4)
                    iEnd = iEnd + 1
                    If iEnd >= SrchSymp.GetUpperBound(0) Then Exit Do
                Loop
            Else
                iEnd = iStart
            End If
        Else
            iStart = Index
            iEnd = Index
        End If
        For Index = iStart To iEnd
            ' An Index of -1 means no symptom, so nothing is counted and data is only trimmed.
            If Index = -1 Then Exit For
            s = ""
            alRemedy.Clear()
            ' lCrossRef gives how many stored remedies the symptom has; each is fetched by
            ' position, with the chapter code taken from the millions part of lOrdRef (e.g.
            ' 12000345 \ 1000000 = 12).
            For i = 0 To SrchSymp(Index).lCrossRef - 1
                alRemedy.Add(GetRemedies(SrchSymp(Index).iNumRem, i, SrchSymp(Index).lOrdRef \ 1000000, False))
            Next i
            ' Remedies held in uRem are added after the stored ones and are counted the same way.
            If Not IsNothing(SrchSymp(Index).uRem) Then
                For j = 0 To SrchSymp(Index).uRem.Count - 1
                    alRemedy.Add(SrchSymp(Index).uRem.Item(j))
                Next
            End If
            For i = 0 To alRemedy.Count - 1
                If NotExcludedAuthor(alRemedy(i)) Then
                    ' The key is the last four digits of the remedy code, e.g. 10234 Mod 10000 =
                    ' 234. DataView.Find matches against the view's sort key and returns -1 when
                    ' no row matches, in which case the remedy is skipped.
                    a = dv.Find(alRemedy(i).iCodeRem Mod 10000)
                    If (a > -1) Then
                        found = False
                        ' sCode is paired with sField by index, so it needs at least as many
                        ' entries.
                        For j = 0 To sField.GetUpperBound(0)
                            If Not IsDBNull(dv.Item(a).Item(sField(j))) Then
                                s = CStr(dv.Item(a).Item(sField(j))).ToUpper
                                ' In remedy-search mode every non-null value is counted; otherwise
                                ' a value counts only when FieldisValid accepts its paired code
                                ' for this row.
                                If bRemSrch Then
                                    found = False
                                    ' Linear, case-insensitive search for an existing name over
                                    ' all columns, the empty padding included.
                                    For k = 0 To data.GetUpperBound(1)
                                        If String.Compare(data(0, k), s, True) = 0 Then
                                            found = True
                                            Exit For
                                        End If
                                    Next k

                                    If found Then
                                        ' Counts are strings, so each is parsed with Val,
                                        ' incremented and stored back.
                                        data(1, k) = CStr(Val(data(1, k)) + 1)
                                    Else
                                        ' A new value goes into the next free column; when the
                                        ' padding is used up the array grows by another 100.
                                        UB = UB + 1
                                        If data.GetUpperBound(1) < UB Then ReDim Preserve data(1, UB + 100)
                                        ' Names are stored with only an initial capital, e.g. "NUX
                                        ' VOMICA" becomes "Nux vomica"; later matches ignore case,
                                        ' so they land on this column.
                                        data(0, UB) = s.Substring(0, 1).ToUpper & s.Substring(1).ToLower
                                        data(1, UB) = CStr(1)
                                    End If
                                ElseIf FieldisValid(sCode(j), dv.Item(a)) Then
                                    found = False
                                    For k = 0 To UBound(data, 2)
                                        If String.Compare(data(0, k), s, True) = 0 Then
                                            found = True
                                            Exit For
                                        End If
                                    Next k

                                    If found Then
                                        data(1, k) = CStr(Val(data(1, k)) + 1)
                                    Else
                                        UB = UB + 1
                                        If data.GetUpperBound(1) < UB Then ReDim Preserve data(1, UB + 100)
                                        data(0, UB) = s.Substring(0, 1).ToUpper & s.Substring(1).ToLower
                                        data(1, UB) = CStr(1)
                                    End If
                                End If
                            End If
                        Next j
                    End If
                End If
            Next i
        Next
        ' Cuts the padding so the upper bound again equals the last used column; when nothing was
        ' stored, data becomes a single empty column.
        If UB > -1 Then
            ReDim Preserve data(1, UB)
        Else
            ReDim data(1, 0)
        End If
    End Sub
    ''' <summary>
    ''' Same counting as FillDataSrch, but over a ready list of Drug objects and into a List of
    ''' RCRemedy, where SRem holds the name and Count the number of hits; entries already present
    ''' keep their counts.
    ''' </summary>
    Public Sub FillDataSrchFromArrayList(ByRef data As List(Of RCRemedy), ByRef alRem As ArrayList,
                                            ByVal dv As DataView, ByVal sField() As String, ByVal sCode() As String, ByVal bRemSrch As Boolean)
        Dim i, j, k, a, f As Integer
        Dim bFnd, found As Boolean
        Dim s As String
        Dim [rem] As Drug
        Dim r As RCRemedy
        For i = 0 To alRem.Count - 1
            s = ""
            [rem] = alRem.Item(i)
            If NotExcludedAuthor([rem]) Then
                ' Same four-digit key lookup as in FillDataSrch.
                a = dv.Find([rem].iCodeRem Mod 10000)
                If a > -1 Then
                    found = False
                    For j = 0 To sField.GetUpperBound(0)
                        If Not IsDBNull(dv.Item(a).Item(sField(j))) Then
                            s = CStr(dv.Item(a).Item(sField(j))).ToUpper
                            If bRemSrch Then
                                found = False

                                ' Case-insensitive search for an entry with the same name.
                                For k = 0 To data.Count - 1
                                    If String.Compare(data(k).SRem, s, True) = 0 Then
                                        found = True
                                        Exit For
                                    End If
                                Next k

                                If found Then
                                    data(k).Count += 1
                                Else
                                    ' New entries start at 1 and take the initial-capital form,
                                    ' e.g. "SULPHUR" becomes "Sulphur".
                                    r = New RCRemedy With {.Count = 1, .SRem = s.Substring(0, 1).ToUpper & s.Substring(1).ToLower}
                                    data.Add(r)
                                End If
                            ElseIf FieldisValid(sCode(j), dv.Item(a)) Then
                                found = False

                                For k = 0 To data.Count - 1
                                    If String.Compare(data(k).SRem, s, True) = 0 Then
                                        found = True
                                        Exit For
                                    End If
                                Next k

                                If found Then
                                    data(k).Count += 1
                                Else
                                    r = New RCRemedy With {.Count = 1, .SRem = s.Substring(0, 1).ToUpper & s.Substring(1).ToLower}
                                    data.Add(r)
                                End If
                            End If
                        End If
                    Next j
                End If
            End If
        Next i
    End Sub
    ''' <summary>
    ''' DBNull and non-numeric values give 0. Numeric values go through CInt, which rounds halves to
    ''' even (2.5 gives 2) and throws for values outside the Integer range.
    ''' </summary>
    Public Function NulltoZero(obj As Object) As Integer
        If IsDBNull(obj) Then
            Return 0
        ElseIf IsNumeric(obj) Then
            Return CInt(obj)
        Else
            Return 0
        End If
    End Function
    Public Function NulltoBlank(obj As Object) As String
        If IsDBNull(obj) Then
            Return ""
        Else
            Return CStr(obj)
        End If
    End Function
    ''' <summary>
    ''' Runs the caption of a form and of its controls through GetLocalString, and copies the icon
    ''' of fDRAVIRIO when that form exists.
    ''' </summary>
    Public Sub SetLocalText(ByVal f As Form)
        ' Each step has its own Try, so a failure setting the icon or the title does not stop the
        ' controls from being translated.
        Try
            If Not IsNothing(fDRAVIRIO) Then f.Icon = fDRAVIRIO.Icon
        Catch
        End Try
        Try
            f.Text = GetLocalString(f.Text)
        Catch

        End Try
        Try
            ' Walks six levels of nested controls, and anything nested deeper keeps its text. An
            ' exception anywhere stops the remaining controls and the menus.
            For Each c As Control In f.Controls
                c.Text = GetLocalString(c.Text)
                For Each c1 As Control In c.Controls
                    c1.Text = GetLocalString(c1.Text)
                    For Each c2 As Control In c1.Controls
                        c2.Text = GetLocalString(c2.Text)
                        For Each c3 As Control In c2.Controls
                            c3.Text = GetLocalString(c3.Text)
                            For Each c4 As Control In c3.Controls
                                c4.Text = GetLocalString(c4.Text)
                                For Each c5 As Control In c4.Controls
                                    c5.Text = GetLocalString(c5.Text)
                                Next
                            Next
                        Next
                    Next
                Next
            Next
            ' Only the classic MainMenu is handled, down to three levels.
            If Not IsNothing(f.Menu) Then
                For Each m1 As MenuItem In f.Menu.MenuItems
                    m1.Text = GetLocalString(m1.Text)
                    For Each m2 As MenuItem In m1.MenuItems
                        m2.Text = GetLocalString(m2.Text)
                        For Each m3 As MenuItem In m2.MenuItems
                            m3.Text = GetLocalString(m3.Text)
                        Next
                    Next
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds the module's fFont and bBr from the stored style fntStd(index). The flags can only
    ''' add bold, italic or underline; they never remove a style the stored font already has.
    ''' </summary>
    Public Sub SetColorFont(ByVal index As Integer, Optional ByVal bBold As Boolean = False, Optional ByVal bItal As Boolean = False, Optional ByVal bUnderline As Boolean = False)
        Try
            With fntStd(index)
                ' The values 1, 2 and 4 added below are FontStyle.Bold, Italic and Underline, so
                ' e.g. bold plus a stored italic gives 3, which is Bold Or Italic.
                nStyle = FontStyle.Regular
                If bBold = True Then
                    nStyle = nStyle + 1
                Else
                    If .Bold = True Then nStyle = nStyle + 1
                End If
                If bItal = True Then
                    nStyle = nStyle + 2
                Else
                    If .Italic = True Then nStyle = nStyle + 2
                End If
                If bUnderline = True Then
                    nStyle = nStyle + 4
                Else
                    If .Underline = True Then nStyle = nStyle + 4
                End If
                ' A size of zero or less falls back to 10 points.
                If .Size > 0 Then
                    fFont = New Font(.Name, .Size, nStyle)
                Else
                    fFont = New Font(.Name, 10, nStyle)
                End If
                bBr = New SolidBrush(.Colour)
            End With
        Catch
            fFont = New Font("Arial", 10, nStyle)
            bBr = New SolidBrush(Color.Black)
        End Try
    End Sub
    ''' <summary>
    ''' Works like the first overload, but the font goes to the caller's fFont; the brush still goes
    ''' to the module's bBr, and nStyle is still the shared module field.
    ''' </summary>
    Public Sub SetColorFont(ByVal index As Integer, ByRef fFont As Font, Optional ByVal bBold As Boolean = False, Optional ByVal bItal As Boolean = False, Optional ByVal bUnderline As Boolean = False)
        Try
            With fntStd(index)
                nStyle = FontStyle.Regular
                If bBold = True Then
                    nStyle = nStyle + 1
                Else
                    If .Bold = True Then nStyle = nStyle + 1
                End If
                If bItal = True Then
                    nStyle = nStyle + 2
                Else
                    If .Italic = True Then nStyle = nStyle + 2
                End If
                If bUnderline = True Then
                    nStyle = nStyle + 4
                Else
                    If .Underline = True Then nStyle = nStyle + 4
                End If
                If .Size > 0 Then
                    fFont = New Font(.Name, .Size, nStyle)
                Else
                    fFont = New Font(.Name, 10, nStyle)
                End If
                bBr = New SolidBrush(.Colour)
            End With
        Catch
            fFont = New Font("Arial", 10, nStyle)
            bBr = New SolidBrush(Color.Black)
        End Try
    End Sub
    ''' <summary>
    ''' Reads every record of one chapter's symptom file into LoadSymptom, cleaning the rubric text,
    ''' and updates the shared nRecordLength from the file size.
    ''' </summary>
    Public Sub RepReader(ByVal nChCode As Integer, ByRef LoadSymptom() As Symptom, Optional ByVal bUser As Boolean = True)
        Dim fData As FileStream
        Dim binRead As BinaryReader
        Dim i, j, k, Cnt, lLast As Integer
        Dim s As String
        Dim bDontLoad As Boolean
        Dim nPos As Integer
        ' The file name is the chapter code padded to five digits, e.g. chapter 38 gives SYM00038.
        ' The .bnu file is preferred and read with fEncU; otherwise the .bin file is read with
        ' fEncA.
        If File.Exists(sAppPath & "Data\SYM" & Format(nChCode, "00000") & ".bnu") Then
            fData = New FileStream(sAppPath & "Data\SYM" & Format(nChCode, "00000") & ".bnu", FileMode.OpenOrCreate, FileAccess.Read)
            binRead = New BinaryReader(fData, fEncU)
            nRecordLength = 486
        Else
            fData = New FileStream(sAppPath & "Data\SYM" & Format(nChCode, "00000") & ".bin", FileMode.OpenOrCreate, FileAccess.Read)
            binRead = New BinaryReader(fData, fEncA)
            nRecordLength = 286
        End If
        ' When bSuppressRubNoRem is set, rubrics without remedies are dropped, except in chapter
        ' 38.
        bDontLoad = bSuppressRubNoRem And (nChCode <> 38)
        Try
            binRead.BaseStream.Seek(0, SeekOrigin.Begin)
            ' The array is sized from a 286-byte estimate; it grows per record if too small and is
            ' trimmed at the end, so the estimate only affects allocation.
            If nRecordLength > 286 Then nRecordLength = 286
            Dim FileSize As Long = binRead.BaseStream.Length
            ReDim LoadSymptom(FileSize / nRecordLength - 1)
            Cnt = -1
            lLast = 0
            Do Until binRead.BaseStream.Position >= FileSize
                Cnt = Cnt + 1
                lLast = lLast + 1
                If Cnt > LoadSymptom.GetUpperBound(0) Then ReDim Preserve LoadSymptom(Cnt)
                LoadSymptom(Cnt).Initialize()
                LoadSymptom(Cnt).lOrdRef = Convert.ToInt64(binRead.ReadUInt32)
                ' The millions part of lOrdRef must equal the chapter code. If it doesn't, the
                ' chapter is forced and the lower six digits are kept, e.g. chapter 12 with
                ' 7000345 stored gives 12000345.
                If LoadSymptom(Cnt).lOrdRef \ 1000000 <> nChCode Then LoadSymptom(Cnt).lOrdRef = Convert.ToInt64(nChCode) * 1000000 + LoadSymptom(Cnt).lOrdRef Mod 1000000
                ' A zero reference is replaced by the chapter code times a million plus the
                ' record's slot, e.g. 12000005 for slot 5.
                If LoadSymptom(Cnt).lOrdRef = 0 Then LoadSymptom(Cnt).lOrdRef = Convert.ToInt64(nChCode) * 1000000 + Cnt
                ' Chapter 38 always uses slot-based references, whatever the file holds; the slot
                ' counts only the records kept so far.
                If nChCode = 38 Then
                    If LoadSymptom(Cnt).lOrdRef <> Convert.ToInt64(nChCode) * 1000000 + Cnt Then
                        LoadSymptom(Cnt).lOrdRef = Convert.ToInt64(nChCode) * 1000000 + Cnt
                    End If
                End If
                Try
                    ' ReadString expects a length-prefixed string; an unreadable one is treated as
                    ' empty, which later drops the record.
                    s = binRead.ReadString
                Catch ex As Exception
                    s = ""
                End Try
                ' Text after the first NUL is discarded; otherwise surrounding spaces are trimmed.
                nPos = s.IndexOf(Chr(0))
                If nPos >= 0 Then
                    s = s.Substring(0, nPos)
                Else
                    s = s.Trim
                End If
                ' A chapter group is the code divided by 100, e.g. chapter 1705 falls in group 17.
                Select Case nChCode \ 100
                    ' These groups hold two languages separated by "/". When nLangNum is 2 the
                    ' second part is taken if there is one; any other setting takes the first
                    ' part.
                    Case 17, 61
                        Select Case nLangNum
                            Case 1
                                s = s.Split("/"c)(0).Trim
                            Case 2
                                If s.Contains("/") Then s = s.Split("/"c)(1).Trim Else s = s.Trim
                            Case Else
                                s = s.Split("/"c)(0).Trim
                        End Select
                    Case 18
                        s = s.Replace(";;", ";")
                    ' Strips the "allgemeine arzneien" segment in several capitalisations; the
                    ' lower-case check only matches when the phrase is not at the very start of
                    ' the text.
                    Case 14, 16, 23
                        If s.ToLower.IndexOf("allgemeine arzneien") > 0 Then
                            If s.IndexOf("; allgemeine arzneien") > 0 Then
                                s = s.Replace("; allgemeine arzneien", "")
                            ElseIf s.IndexOf("; Allgemeine Arzneien") > 0 Then
                                s = s.Replace("; Allgemeine Arzneien", "")
                            ElseIf s.IndexOf("; allgemeine arzneien;") > 0 Then
                                s = s.Replace("; allgemeine arzneien;", ";")
                            ElseIf s.IndexOf("; allgemeine Arzneien") > 0 Then
                                s = s.Replace("; allgemeine Arzneien", "")
                            End If
                        End If
                    Case 15
                End Select
                ' In chapters 900 and up, when bSuppressForward is set, a "(see ...)"
                ' cross-reference is cut out, e.g. "Head, pain (see Vertigo)" becomes "Head,
                ' pain".
                If bSuppressForward And nChCode >= 900 Then
                    j = s.ToLower.IndexOf("(see")
                    If j > -1 Then
                        i = s.IndexOf(")", j)
                        ' With no closing bracket, everything from "(see" onwards is dropped.
                        If i = -1 Then
                            s = s.Substring(0, j).Trim
                        Else
                            ' A bracket opened inside the reference means the first ")" closes
                            ' that inner bracket, so the cut runs to the next ")", or to the end
                            ' if there is none.
                            If (s.IndexOf("(", j + 1) > -1) And (s.IndexOf("(", j + 1) < i) Then
                                If s.IndexOf(")", i + 1) > -1 Then
                                    s = s.Substring(0, j).Trim & s.Substring(s.IndexOf(")", i + 1) + 1).Trim
                                Else
                                    s = s.Substring(0, j).Trim
                                End If
                            Else
                                If i < s.Length Then
                                    s = s.Substring(0, j).Trim & s.Substring(i + 1).Trim
                                Else
                                    s = s.Substring(0, j).Trim & s.Substring(i).Trim
                                End If
                            End If
                        End If
                    End If
                End If
                LoadSymptom(Cnt).strRubric = s
                ' With preprocess set, BreakSymptom splits the rubric into sNode levels, given the
                ' previous record's nodes; the first record has no predecessor.
                If preprocess Then
                    If Cnt > 0 Then
                        BreakSymptom(s, LoadSymptom(Cnt).sNode, LoadSymptom(Cnt - 1).sNode, Cnt, nChCode)
                    Else
                        BreakSymptom(s, LoadSymptom(Cnt).sNode, Nothing, Cnt, nChCode)
                    End If
                End If
                ' The numeric fields follow the string in a fixed order. They are read even for
                ' records about to be dropped, so the stream stays aligned with the next record.
                LoadSymptom(Cnt).iBkPt = binRead.ReadInt32
                LoadSymptom(Cnt).iBkSrc = binRead.ReadInt32
                LoadSymptom(Cnt).lRemAdd = binRead.ReadInt32
                LoadSymptom(Cnt).iNumRem = binRead.ReadInt32
                LoadSymptom(Cnt).lCrossRef = binRead.ReadInt32
                For j = 0 To 10
                    LoadSymptom(Cnt).lthemes(j) = binRead.ReadInt32
                Next
                LoadSymptom(Cnt).lAudRef = binRead.ReadInt32
                LoadSymptom(Cnt).lBmpRef = binRead.ReadInt32
                LoadSymptom(Cnt).lVidRef = binRead.ReadInt32
                LoadSymptom(Cnt).isrch = binRead.ReadInt32
                ' Dropping a record only steps Cnt back, so the next record overwrites its slot.
                ' Rubrics of one character or fewer are always dropped.
                If bDontLoad And LoadSymptom(Cnt).lCrossRef = 0 Then
                    Cnt = Cnt - 1
                ElseIf s.Length <= 1 Then
                    Cnt = Cnt - 1
                End If
            Loop
            ' Trims unused slots; when nothing was kept, the result is one initialized empty
            ' symptom rather than an empty array.
            If (Cnt < LoadSymptom.GetUpperBound(0)) And (Cnt >= 0) Then
                ReDim Preserve LoadSymptom(Cnt)
            ElseIf Cnt = -1 Then
                ReDim LoadSymptom(0)
                LoadSymptom(0).Initialize()
            End If
            ' lLast counts every record read, dropped ones included, so this is the average number
            ' of bytes per record, e.g. 28600 bytes over 100 records gives 286.
            If (nChCode <> 38) And (lLast > 0) Then nRecordLength = binRead.BaseStream.Length / lLast
        Catch ex As System.Exception
            ' A read error is reported with the file name, and LoadSymptom keeps what was read up
            ' to that point.
            MsgBox(ex.Message & Chr(13) & fData.Name, 0, "Repertory Reader")
        Finally
            binRead.Close()
            fData.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Folds node levels of a loaded chapter, one run of equal first nodes at a time. In a run
    ''' whose members all share the second node, that node is merged into the first. A lone rubric
    ''' has all its levels joined into the first node.
    ''' </summary>
    Friend Sub RationaliseRubricNodes(chCode As Integer, ByRef LoadRecSymptom() As Symptom)
        Dim i, j, starti As Integer
        Dim s As String
        For i = 0 To LoadRecSymptom.GetUpperBound(0)
            ' A trailing comma is removed only from the first node of the run's first entry,
            ' before comparing; all comparisons ignore case.
            If LoadRecSymptom(i).sNode(0).EndsWith(",") Then
                LoadRecSymptom(i).sNode(0) = LoadRecSymptom(i).sNode(0).Substring(0, LoadRecSymptom(i).sNode(0).Length - 1)
            End If
            starti = i + 1
            ' starti stops at the first entry whose first node differs, so entries i to starti-1
            ' form the run.
            Do While starti <= LoadRecSymptom.GetUpperBound(0) AndAlso String.Compare(LoadRecSymptom(i).sNode(0), LoadRecSymptom(starti).sNode(0), True) = 0
                starti = starti + 1
                If starti > LoadRecSymptom.GetUpperBound(0) Then Exit Do
            Loop
            If starti - i > 1 Then
                j = i + 1
                ' Finds how far the second node stays equal from i on. The run is merged only if
                ' the second node is equal throughout and changes exactly at starti.
                Do While String.Compare(LoadRecSymptom(i).sNode(1), LoadRecSymptom(j).sNode(1), True) = 0
                    j = j + 1
                    If j > LoadRecSymptom.GetUpperBound(0) Then Exit Do
                Loop
                If j - i > 1 And j = starti Then
                    ' E.g. {"Head","pain","morning"} becomes {"Head, pain","morning"} for every
                    ' member, and the last level is emptied.
                    For j = i To starti - 1
                        LoadRecSymptom(j).sNode(0) = LoadRecSymptom(j).sNode(0) & ", " & LoadRecSymptom(j).sNode(1)
                        LoadRecSymptom(j).sNode(1) = LoadRecSymptom(j).sNode(2)
                        LoadRecSymptom(j).sNode(2) = LoadRecSymptom(j).sNode(3)
                        LoadRecSymptom(j).sNode(3) = LoadRecSymptom(j).sNode(4)
                        LoadRecSymptom(j).sNode(4) = ""
                    Next
                End If
            ElseIf starti - i = 1 And LoadRecSymptom(i).sNode(1).Length > 0 Then
                ' Groups 39 and 40 join levels with a bare space. Elsewhere a comma is added only
                ' when the first node's last character is in ValidChars; e.g. if it is, "Head"
                ' with "pain" and "morning" gives "Head, pain, morning".
                If chCode \ 100 = 39 Or chCode \ 100 = 40 Then
                    s = ""
                ElseIf ValidChars.IndexOf(LoadRecSymptom(i).sNode(0).Substring(LoadRecSymptom(i).sNode(0).Length - 1, 1)) > -1 Then
                    s = ","
                Else
                    s = ""
                End If
                LoadRecSymptom(i).sNode(0) = LoadRecSymptom(i).sNode(0) & s & " " & LoadRecSymptom(i).sNode(1)
                LoadRecSymptom(i).sNode(1) = ""
                If LoadRecSymptom(i).sNode(2).Length > 0 Then
                    LoadRecSymptom(i).sNode(0) = LoadRecSymptom(i).sNode(0) & s & " " & LoadRecSymptom(i).sNode(2)
                    LoadRecSymptom(i).sNode(2) = ""
                End If
                If LoadRecSymptom(i).sNode(3).Length > 0 Then
                    LoadRecSymptom(i).sNode(0) = LoadRecSymptom(i).sNode(0) & s & " " & LoadRecSymptom(i).sNode(3)
                    LoadRecSymptom(i).sNode(3) = ""
                End If
                If LoadRecSymptom(i).sNode(4).Length > 0 Then
                    LoadRecSymptom(i).sNode(0) = LoadRecSymptom(i).sNode(0) & s & " " & LoadRecSymptom(i).sNode(4)
                    LoadRecSymptom(i).sNode(4) = ""
                End If
            End If
            ' Jumps to the end of the run, so the loop's Next continues at starti, the first entry
            ' of the next run.
            i = starti - 1
            If i > LoadRecSymptom.GetUpperBound(0) Then Exit For
        Next
    End Sub
End Module
