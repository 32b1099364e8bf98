' Searches sorted in-memory string lists by exact key or by prefix, and runs a dictionary word
' search that fills the search tree. The Find functions share one pattern: a case-insensitive
' binary search lands on any matching entry, and a backward walk then moves to the first entry of
' the run of equal ones. Each function assumes its list is sorted in the order its comparison
' uses. SearchDict uses FindExactXRef to add cross-reference synonyms to the query, searches the
' loaded index line by line, and removes hits found by "not" lines. It then groups the remaining
' hits under chapter nodes named from ReadChapSearch. Option Compare Text makes the string = tests
' in this module ignore case.
Option Compare Text
Option Explicit On
Imports System.IO
Partial Module modSearch
    Private sCurSearch As String
    Private nCurPos As Int16
    Private nNodeCount As Int16
    Private schapter As String = ""

    ''' <summary>
    ''' Returns the lowest index in aAthIndex whose entry equals Searched ignoring case, or -1.
    ''' Example: with entries aconite, apis, Apis, arnica and Searched "apis", the first probe is
    ''' (0+3)\2=1, which matches. The walk then tests index 0, which differs, so 1 is returned. Had
    ''' the probe landed on 2, the walk would have stepped back to 1.
    ''' </summary>
    Function FindlstIndex(ByRef Searched As String) As Integer

        Dim imin As Integer
        Dim imax As Integer
        Dim imid As Integer
        Dim ires As Integer
        Dim s As String

        imin = 0
        ' An empty list gives imax = -1, so the loop is skipped and -1 is returned.
        imax = modDeclare.aAthIndex.Count - 1
        Do While imin <= imax
            imid = (imin + imax) \ 2
            ' Only -1, 0 and 1 move the search; any other comparison result is logged with the
            ' function name.
            Select Case System.String.Compare(CStr(modDeclare.aAthIndex(imid)), Searched, True)
                Case 0
                    Exit Do
                Case -1
                    imin = imid + 1
                Case 1
                    imax = imid - 1
                Case Else
                    modMain.LogData("FindlstIndex")
            End Select
        Loop
        ' If the loop ends with imin > imax, no entry matched; otherwise imid still holds the
        ' matching probe.
        If imin > imax Then Return -1
        ' The walk stops one step past the first match, hence the +1 on return; a run starting at
        ' index 0 ends the walk at -1 and returns 0.
        Do While imid >= 0
            If System.String.Compare(CStr(modDeclare.aAthIndex(imid)), Searched, True) = 0 Then
                imid -= 1
            Else
                Exit Do
            End If
        Loop

        Return imid + 1
    End Function
    ''' <summary>
    ''' Prefix variant: returns the lowest index whose first Len(Searched) characters equal Searched
    ''' ignoring case, or -1. Entries shorter than the prefix cannot be cut with Substring, so the
    ''' search then steps imin forward by one instead of halving.
    ''' </summary>
    Function FindPartiallstIndex(ByRef Searched As String) As Integer

        Dim imin As Integer
        Dim imax As Integer
        Dim imid As Integer
        Dim ires As Integer
        Dim s As String
        Dim l As Integer

        imin = 0
        imax = modDeclare.aAthIndex.Count - 1
        l = Searched.Length
        Do While imin <= imax
            imid = (imin + imax) \ 2
            If CStr(modDeclare.aAthIndex(imid)).Length >= l Then
                ires = System.String.Compare(CStr(modDeclare.aAthIndex(imid)).Substring(0, l), Searched, True)
                Select Case ires
                    Case 0
                        Exit Do
                    Case -1
                        imin = imid + 1
                    Case 1
                        imax = imid - 1
                    Case Else
                        modMain.LogData("FindPartiallistIndex")
                End Select
            Else
                imin += 1
            End If
        Loop
        If imin > imax Then Return -1
        ' The walk stops at the first shorter entry as well as at the first differing prefix, so
        ' the matches are taken to form one contiguous run in the sorted list.
        Do While imid >= 0
            If CStr(modDeclare.aAthIndex(imid)).Length >= Searched.Length Then
                If System.String.Compare(CStr(modDeclare.aAthIndex(imid)).Substring(0, l), Searched, True) = 0 Then
                    imid -= 1
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop

        Return imid + 1

    End Function
    ''' <summary>
    ''' Same exact-match search as FindlstIndex but over aMMIndex, with each entry trimmed before
    ''' comparing so padded entries still match; Searched itself is not trimmed.
    ''' </summary>
    Function FindlstMMIndex(ByRef Searched As String) As Integer

        Dim imin As Integer
        Dim imax As Integer
        Dim imid As Integer
        Dim ires As Integer
        Dim s As String

        imin = 0
        imax = modDeclare.aMMIndex.Count - 1
        Do While imin <= imax
            imid = (imin + imax) \ 2
            Select Case System.String.Compare(CStr(modDeclare.aMMIndex(imid)).Trim(), Searched, True)
                Case 0
                    Exit Do
                Case -1
                    imin = imid + 1
                Case 1
                    imax = imid - 1
                Case Else
                    modMain.LogData("FindlstMMIndex")
            End Select
        Loop
        If imin > imax Then Return -1
        Do While imid >= 0
            If System.String.Compare(CStr(modDeclare.aMMIndex(imid)).Trim(), Searched, True) = 0 Then
                imid -= 1
            Else
                Exit Do
            End If
        Loop

        Return imid + 1
    End Function
    ''' <summary>
    ''' Prefix search over aMMIndex built like FindPartiallstIndex; unlike FindlstMMIndex, entries
    ''' are compared untrimmed here.
    ''' </summary>
    Function FindPartiallstMMIndex(ByRef Searched As String) As Integer

        Dim imin As Integer
        Dim imax As Integer
        Dim imid As Integer
        Dim ires As Integer
        Dim s As String
        Dim l As Integer

        imin = 0
        imax = modDeclare.aMMIndex.Count - 1
        l = Searched.Length
        Do While imin <= imax
            imid = (imin + imax) \ 2
            If CStr(modDeclare.aMMIndex(imid)).Length >= l Then
                ires = System.String.Compare(CStr(modDeclare.aMMIndex(imid)).Substring(0, l), Searched, True)
                Select Case ires
                    Case 0
                        Exit Do
                    Case -1
                        imin = imid + 1
                    Case 1
                        imax = imid - 1
                    Case Else
                        modMain.LogData("FindPartiallstMMIndex")
                End Select
            Else
                imin += 1
            End If
        Loop
        If imin > imax Then Return -1
        Do While imid >= 0
            If CStr(modDeclare.aMMIndex(imid)).Length >= Searched.Length Then
                If System.String.Compare(CStr(modDeclare.aMMIndex(imid)).Substring(0, l), Searched, True) = 0 Then
                    imid -= 1
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop

        Return imid + 1

    End Function
    ''' <summary>
    ''' Finds an entry of fMMIndex that starts with Searched, between StartingIndex and Endingindex;
    ''' an Endingindex of 0 or less means the last entry. A hit from the MMIndexFinder comparer is
    ''' returned at once, without walking back over equal entries, so that path can return a later
    ''' index than the search below would.
    ''' </summary>
    Function FindMMPartialarr(ByRef fMMIndex As ArrayList, ByRef Searched As String, Optional ByRef StartingIndex As Integer = 0, Optional ByRef Endingindex As Integer = 0) As Integer

        Dim imin As Integer
        Dim imax As Integer
        Dim imid As Integer
        Dim ires As Integer
        Dim s As String
        Dim sComp As String
        Dim l As Integer

        ' ArrayList.BinarySearch returns a negative complement when nothing matches, so only
        ' results of 0 or more are taken; it always covers the whole list, whatever StartingIndex
        ' is.
        imid = fMMIndex.BinarySearch(Searched, New ClsCompare.MMIndexFinder)
        If imid > -1 Then
            Return imid
        End If

        ' StartingIndex is an Integer, so IsNothing is False for it and imin is simply
        ' StartingIndex.
        imin = CInt(IIf(IsNothing(StartingIndex), 0, StartingIndex))
        imax = CInt(IIf(Endingindex <= 0, fMMIndex.Count - 1, Endingindex))
        l = Len(Searched)
        Do While imin <= imax
            imid = (imin + imax) \ 2
            ' Entries shorter than Searched are compared whole, so "ac" against "aco" compares as
            ' less and moves the search right.
            If (CStr(fMMIndex(imid)).Length >= l) Then

                sComp = CStr(fMMIndex(imid)).Substring(0, l)

            Else

                sComp = CStr(fMMIndex(imid))

            End If
            ires = System.String.Compare(sComp, Searched, True)
            Select Case ires
                Case 0
                    Exit Do
                Case -1
                    imin = imid + 1
                Case 1
                    imax = imid - 1
            End Select
        Loop
        If imin > imax Then Return -1
        ' This walk keeps stepping back while the previous entry compares equal or greater and
        ' stops only on a result of exactly -1. It relies on the sort order to keep earlier
        ' entries from comparing greater.
        Do While imid > 0
            If (CStr(fMMIndex(imid - 1)).Length >= l) Then

                sComp = CStr(fMMIndex(imid - 1)).Substring(0, l)

            Else

                sComp = CStr(fMMIndex(imid - 1))

            End If
            ires = System.String.Compare(sComp, Searched, True)
            If ires = -1 Then
                Exit Do
            Else
                imid -= 1
            End If
        Loop

        Return imid

    End Function

    ''' <summary>
    ''' Prefix search over fMMIndex built like FindMMPartialarr, but using the AthIndexFinder
    ''' comparer and no ending bound. Before comparing, it folds lower-case ä, ö and ü in each entry
    ''' to a, o and u, so an entry beginning "bö" matches Searched "bo". Searched itself is not
    ''' folded.
    ''' </summary>
    Function FindAthPartialarr(ByRef fMMIndex As ArrayList, ByRef Searched As String, Optional ByRef StartingIndex As Integer = 0) As Integer

        Dim imin As Integer
        Dim imax As Integer
        Dim imid As Integer
        Dim ires As Integer
        Dim s As String
        Dim sComp As String
        Dim l As Integer

        imin = CInt(IIf(IsNothing(StartingIndex), 0, StartingIndex))
        imax = fMMIndex.Count - 1
        l = Len(Searched)

        imid = fMMIndex.BinarySearch(Searched, New ClsCompare.AthIndexFinder)
        If imid > -1 Then
            Return imid
        End If

        Do While imin <= imax
            imid = (imin + imax) \ 2

            If (CStr(fMMIndex(imid)).Length >= l) Then

                sComp = CStr(fMMIndex(imid)).Substring(0, l)

            Else

                sComp = CStr(fMMIndex(imid))

            End If
            ' String.Replace is ordinal, so only the lower-case umlauts change; each replacement
            ' is one character for one, so the compared length stays l.
            sComp = sComp.Replace("ä", "a").Replace("ö", "o").Replace("ü", "u")
            ires = System.String.Compare(sComp, Searched, True)
            Select Case ires
                Case 0
                    Exit Do
                ' Signs are tested here instead of exact -1 and 1, so any negative or positive
                ' comparison result moves the bounds.
                Case Is < 0
                    imin = imid + 1
                Case Is > 0
                    imax = imid - 1
            End Select
        Loop
        If imin > imax Then Return -1
        Do While imid > 0
            If (CStr(fMMIndex(imid - 1)).Length >= l) Then

                sComp = CStr(fMMIndex(imid - 1)).Substring(0, l)

            Else

                sComp = CStr(fMMIndex(imid - 1))

            End If
            sComp = sComp.Replace("ä", "a").Replace("ö", "o").Replace("ü", "u")
            ' Steps back while the previous entry's folded prefix is not less than Searched.
            If System.String.Compare(sComp, Searched, True) < 0 Then
                Exit Do
            Else
                imid -= 1
            End If
        Loop

        Return imid

    End Function
    ''' <summary>
    ''' Binary search over the Symptom array by rubric prefix. Returns the lowest index whose
    ''' strRubric, lower-cased and cut to Len(Searched) characters, equals lower-cased Searched, or
    ''' -1. Left returns a shorter rubric whole, so it compares as a shorter string instead of
    ''' failing. The array must be sorted by rubric in the same text order.
    ''' </summary>
    Function FindRubricPartial(ByRef Control() As modDeclare.Symptom, ByRef Searched As String, Optional ByRef StartingIndex As Integer = 0) As Integer

        Dim ind As Integer
        Dim imin As Integer
        Dim imax As Integer
        Dim imid As Integer
        Dim Index As Integer
        Dim i As Integer
        Dim l As Integer
        Dim s As String
        Dim ires As Integer

        ind = -1
        ' StartingIndex is an Integer, so IsNothing is False and the search starts at
        ' StartingIndex.
        imin = CInt(IIf(IsNothing(StartingIndex), 0, StartingIndex))
        imax = UBound(Control)
        l = Len(Searched)
        Do While imin <= imax
            imid = (imin + imax) \ 2
            ' slightly faster
            Select Case StrComp(Left(Control(imid).strRubric.ToLower, l), Searched.ToLower, CompareMethod.Text)
                Case 0
                    Exit Do
                Case -1
                    imin = imid + 1
                Case 1
                    imax = imid - 1
            End Select
        Loop
        If imin > imax Then Return ind
        ' Steps back while the previous rubric shares the prefix; this can move below
        ' StartingIndex when StartingIndex lies inside the run.
        Do While imid > 0
            If StrComp(Left(Control(imid - 1).strRubric.ToLower, l), Searched.ToLower, CompareMethod.Text) = 0 Then
                imid -= 1
            Else
                Exit Do
            End If
        Loop
        ind = imid
        Return ind

    End Function
    ''' <summary>
    ''' Linear version of FindRubricPartial: scans forward from StartingIndex for the first rubric
    ''' that starts with Searched, ignoring case, skipping rubrics shorter than Searched. It then
    ''' steps back over directly preceding rubrics with the same prefix.
    ''' </summary>
    Function FindRubricPartialSeq(ByRef Control() As modDeclare.Symptom, ByRef Searched As String, Optional ByRef StartingIndex As Integer = 0) As Integer

        Dim ind As Integer
        Dim imin As Integer
        Dim imax As Integer
        Dim imid As Integer
        Dim Index As Integer
        Dim i As Integer
        Dim l As Integer
        Dim s As String
        Dim ires As Integer

        ind = -1
        imin = CInt(IIf(IsNothing(StartingIndex), 0, StartingIndex))
        imax = UBound(Control)
        l = Len(Searched)
        ' Exit For leaves imid on the matching element; without a match the loop ends with imid at
        ' UBound(Control) + 1.
        For imid = imin To imax
            If Control(imid).strRubric.Length >= l Then
                ires = System.String.Compare(Control(imid).strRubric.Substring(0, l), Searched, True)
                If ires = 0 Then
                    Exit For
                End If
            End If
        Next imid
        ' The empty Then branch lets the loop go on while Control(imid - 1) matches, and Exit For
        ' leaves imid on the first element of the run. If the run reaches the start of the array,
        ' the loop ends with imid at 0, so imid - 1 never goes below 0.
        For imid = imid To 1 Step -1
            If Control(imid - 1).strRubric.Length >= l AndAlso System.String.Compare(Control(imid - 1).strRubric.Substring(0, l), Searched, True) = 0 Then
            Else
                Exit For
            End If
        Next imid
        ind = imid
        Return ind

    End Function
    ''' <summary>
    ''' Exact lookup in aCross, whose rows are comma-separated with the key in the first field.
    ''' Returns the lowest index of a row whose key equals Searched ignoring case, or -1; for a row
    ''' "sad,unhappy,gloomy", Searched "Sad" compares 0. aCross must be sorted by that first field.
    ''' </summary>
    Function FindExactXRef(ByRef Searched As String) As Integer

        Dim imin As Integer
        Dim imax As Integer
        Dim imid As Integer
        Dim iRet As Integer
        Dim T As Integer = System.Environment.TickCount

        iRet = -1
        imin = 0
        imax = modDeclare.aCross.Count - 1
        Do While imin <= imax
            imid = (imin + imax) \ 2
            Select Case System.String.Compare(modDeclare.aCross(imid).Split(","c)(0), Searched, True)
                Case 0
                    Exit Do
                Case -1
                    imin = imid + 1
                Case 1
                    imax = imid - 1
            End Select
        Loop
        If imin > imax Then Return iRet
        Do While imid > 0
            If System.String.Compare(modDeclare.aCross(imid - 1).Split(","c)(0), Searched, True) = 0 Then
                imid -= 1
            Else
                Exit Do
            End If
        Loop
        iRet = imid
        Return iRet

    End Function


    ''' <summary>
    ''' Searches the dictionary for sSearch, querying each carriage-return-separated line on its
    ''' own; a line starting with "not" lists words whose hits are removed from the rest. Hits
    ''' collect in srchLookup as SLU records of book, chapter, section, paragraph, sentence and
    ''' word. They are sorted and shown in TvwMMSearch under a Dictionary root with one child per
    ''' chapter. srchHit reports whether any hit remained; errors are swallowed, and Finally
    ''' restores the arrow cursor.
    ''' </summary>
    Sub SearchDict(ByVal sSearch As String, ByRef sExc As String, ByRef bIncSyn As Boolean, ByRef srchHit As Boolean)

        Dim nWordNo As Integer 'Current word to be processed
        Dim j As Integer 'Counters
        Dim nWordCount As Integer 'Number of words in search string
        Dim Bok, Chap, Sec, Par, Sent, n As Integer
        Dim nd As TreeNode, no As TreeNode
        Dim t As TreeView = fDRAVIRIO.TvwMMSearch
        Dim i, k As Integer
        Dim m As String
        Dim sasearch As String()
        Dim sluBuf As SLU
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' The Diction index is loaded only when a different index was last added; sAddedIndex
            ' records the current one, so repeated dictionary searches skip the reload.
            If System.String.Compare(sAddedIndex, "Diction") <> 0 Then
                LoadSearchIndices("Diction")
                SetActiveIndex("Diction")
                sAddedIndex = "Diction"
            End If
            ' The previous results are cleared even when the new search finds nothing.
            t.BeginUpdate()
            t.Nodes.Clear()
            t.EndUpdate()
            m = sSearch
            ' m keeps the original text with its carriage returns and commas, because sSearch
            ' below has commas turned into spaces and synonyms added.
            m = sSearch 'need complete string in case thesaurus, to show highlighted
            srchLookup.Clear()
            nWordNo = -1
            sSearch = sSearch.Replace(",", " ")
            sSearch = sSearch.Trim
            '*****BUild Search string With all synonyms*****
            'This slows the search down, therefore need to weight identicals higher
            If bIncSyn Then
                sasearch = m.Split(Chr(13))
                For nWordNo = 0 To sasearch.GetUpperBound(0)
                    For j = 0 To sasearch(nWordNo).Split(" "c).GetUpperBound(0)
                        If sasearch(nWordNo).Split(" "c)(j).Length > 2 Then
                            k = FindExactXRef(sasearch(nWordNo).Split(" "c)(j).ToLower)
                            If k > -1 Then
                                For i = 0 To aCross(k).Split(","c).GetUpperBound(0)
                                    AddWordtoSearchstring(sSearch, sasearch(nWordNo).Split(" "c)(j).ToLower, aCross(k).Split(","c)(i).ToLower)
                                Next i
                            End If
                        End If
                    Next j
                Next nWordNo

            End If

            sMMSearchString = sSearch
            i = SetIndexFilePath((sAppPath & "Index\"))
            Dim m_array As String()
            m_array = sSearch.Split(Chr(13))
            nWordNo = -1
            j = -1
            Dim Str As String
            Dim fcount As Integer
            Dim srchlookupTmp As New ArrayList
            For fcount = 0 To m_array.GetUpperBound(0)
                ' A line that contains a line feed is taken to start with the second half of a CR
                ' LF pair, and its first character is dropped.
                If m_array(fcount).IndexOf(Chr(10)) >= 0 Then
                    m_array(fcount) = m_array(fcount).Substring(1)
                End If
                ' Under Option Compare Text this test ignores case, so "NOT" and "Not" also start
                ' an exclusion line; Substring(3) then cuts those three letters.
                If m_array(fcount).Split(" "c)(0) = "not" Then
                    Str = m_array(fcount).Substring(3).Trim
                    nWordNo = Str.Split(" "c).GetUpperBound(0)
                    ' Each word is queried alone first, and words with no hits are blanked so the
                    ' combined query below uses only words that have hits. RemoveWordAt blanks
                    ' instead of deleting, so word positions and the bound nWordNo stay valid
                    ' during the loop. FreeSearchResult releases each single-word result before
                    ' the next query.
                    For j = 0 To nWordNo
                        If SearchIndexRemoveDuplicatesMem(Str.Split(" "c)(j), False, False, False, 0) = 0 Then
                            Str = RemoveWordAt(Str, j)
                        End If
                        FreeSearchResult()
                    Next
                    ' Blanked words leave double spaces, and one Replace pass turns each pair into
                    ' one, so "a  c" becomes "a c".
                    Str = Str.Replace("  ", " ")
                    Try
                        j = SearchIndexRemoveDuplicatesMem(Str, False, False, False, 0)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try
                    If j > 0 Then
                        Try
                            ' Hits of an exclusion line go to srchlookupTmp instead of srchLookup;
                            ' an error while reading results silently ends the collection and
                            ' keeps what was read.
                            Do While GetNextSearchResult(Bok, Chap, Sec, Par, Sent, n)
                                With sluBuf
                                    .nBk = Bok
                                    .nCh = Chap
                                    .nSc = Sec
                                    .nPar = Par
                                    .nSn = Sent
                                    .nW = n
                                    .sWord = ""
                                End With
                                srchlookupTmp.Add(sluBuf)
                            Loop
                        Catch ex As Exception
                        End Try
                    End If

                Else
                    Str = m_array(fcount).Trim
                    nWordNo = Str.Split(" "c).GetUpperBound(0)
                    For j = 0 To nWordNo
                        If SearchIndexRemoveDuplicatesMem(Str.Split(" "c)(j), False, False, False, 0) = 0 Then
                            Str = RemoveWordAt(Str, j)
                        End If
                        FreeSearchResult()
                    Next
                    Str = Str.Replace("  ", " ")
                    Try
                        j = SearchIndexRemoveDuplicatesMem(Str, False, False, False, 0)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try
                    If j > 0 Then
                        Try
                            ' Both branches add the same way, so the hits of every non-exclusion
                            ' line accumulate in srchLookup whatever the line's position.
                            If fcount = 0 Then

                                Do While GetNextSearchResult(Bok, Chap, Sec, Par, Sent, n)
                                    With sluBuf
                                        .nBk = Bok
                                        .nCh = Chap
                                        .nSc = Sec
                                        .nPar = Par
                                        .nSn = Sent
                                        .nW = n
                                        .sWord = ""

                                    End With
                                    srchLookup.Add(sluBuf)
                                Loop

                            Else
                                Do While GetNextSearchResult(Bok, Chap, Sec, Par, Sent, n)
                                    With sluBuf
                                        .nBk = Bok
                                        .nCh = Chap
                                        .nSc = Sec
                                        .nPar = Par
                                        .nSn = Sent
                                        .nW = n
                                        .sWord = ""
                                    End With
                                    srchLookup.Add(sluBuf)
                                Loop
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
                ' Releases the combined query result before the next line is searched.
                FreeSearchResult()
            Next fcount

            ' Hits are sorted before the tree is built, so each chapter node's index list below is
            ' in SLUComparer order.
            srchLookup.Sort(New ClsCompare.SLUComparer)

            ' Removes from srchLookup every hit that a "not" line also found, looping over the
            ' shorter of the two lists. The backward loop keeps RemoveAt from shifting entries not
            ' yet visited. In the other branch, IndexOf removes only the first equal entry for
            ' each excluded hit.
            If srchlookupTmp.Count > 0 Then
                If srchlookupTmp.Count > srchLookup.Count Then
                    For fcount = srchLookup.Count - 1 To 0 Step -1
                        i = srchlookupTmp.IndexOf(srchLookup(fcount))
                        If i > -1 Then
                            srchLookup.RemoveAt(fcount)


                        End If
                    Next
                Else
                    For fcount = 0 To srchlookupTmp.Count - 1
                        i = srchLookup.IndexOf(srchlookupTmp(fcount))
                        If i > -1 Then
                            srchLookup.RemoveAt(i)
                        End If
                    Next
                End If
                nWordNo = -1
            End If
            If srchLookup.Count > 0 Then

                While IsNothing(srchLookup(0))
                    srchLookup.RemoveAt(0)
                End While
            End If
            '******PUT OUT TREEVIEW*******
            With t

                ' Tags hold six semicolon fields: name, book 1000, index name, 1, hit indexes and
                ' -1; the root starts with hit index 0.
                nd = .Nodes.Add(GetLocalString("Dictionary"))
                nd.Tag = "Dictionary" & ";" & "1000" & ";" & "Diction" & ";" & "1" & ";" & "0" & ";" & "-1"
                If srchLookup.Count > 0 Then
                    .BeginUpdate()
                    ' Refills achap so that index n holds the name of chapter n.
                    ReadChapSearch(sAppPath & "Books\Diction.nma", achap)
                    For i = 0 To srchLookup.Count - 1
                        With CType(srchLookup(i), SLU)
                            ' Only hits from book 1000 get a node; other hits stay in srchLookup
                            ' without one.
                            If .nBk = 1000 Then
                                ' Chapters inside achap are labelled with their name, others with
                                ' their number; if Diction.nma is missing, achap holds only the
                                ' blank entry, so chapter 4 appears as "4".
                                If .nCh < achap.Count Then
                                    no = Find2ndNode(nd, achap(.nCh))
                                    If IsNothing(no) Then
                                        no = nd.Nodes.Add(achap(.nCh))
                                        ' A new chapter node stores the hit's position i in
                                        ' srchLookup in field 4.
                                        no.Tag = "Dictionary" & ";" & "1000" & ";" & "Diction" & ";" & "1" & ";" & i & ";" & "-1"
                                    Else
                                        ' An existing chapter node keeps fields 0 to 3 and appends
                                        ' ":" and i to field 4, so hits at positions 2, 5 and 9
                                        ' give "2:5:9", and the Tag ends in ";-1" again.
                                        no.Tag = no.Tag.Split(";")(0) & ";" & no.Tag.Split(";")(1) & ";" & no.Tag.Split(";")(2) & ";" & no.Tag.Split(";")(3) & ";" & no.Tag.Split(";")(4) & ":" & i & ";" & "-1"
                                    End If
                                Else
                                    ' standard treestructure
                                    no = Find2ndNode(nd, CStr(.nCh))
                                    If IsNothing(no) Then
                                        no = nd.Nodes.Add(CStr(.nCh))
                                        no.Tag = "Dictionary" & ";" & "1000" & ";" & "Diction" & ";" & "1" & ";" & i & ";" & "-1"
                                    Else
                                        no.Tag = no.Tag.Split(";")(0) & ";" & no.Tag.Split(";")(1) & ";" & no.Tag.Split(";")(2) & ";" & no.Tag.Split(";")(3) & ";" & no.Tag.Split(";")(4) & ":" & i & ";" & "-1"
                                    End If
                                End If
                            End If
                        End With
                    Next i
                    .EndUpdate()
                End If

            End With
            t.Refresh()

            If srchLookup.Count > 0 Then
                srchHit = True
                Dim mtv As TreeView = t
                mtv.Refresh()
                ' Only when the tree has a chapter node besides the root does the code pick a node
                ' and call the form's AfterSelect handler directly, as a click would.
                If mtv.GetNodeCount(True) > 1 Then
                    Try
                        If Not IsNothing(mtv.Nodes.Item(0)) Then
                            mtv.SelectedNode = mtv.Nodes.Item(0)

                            If mtv.SelectedNode.GetNodeCount(False) > 0 Then
                                mtv.SelectedNode = mtv.SelectedNode.FirstNode
                            End If

                            ' Field 1 is compared numerically with -1 through late binding; nodes
                            ' built here hold "1000" there, so the first chapter node, which has
                            ' no children, is passed to the handler.
                            If mtv.SelectedNode.Tag.split(";")(1) = -1 Then
                                fDRAVIRIO.TvwMMSearch_AfterSelect(fDRAVIRIO.TvwMMSearch, New TreeViewEventArgs(mtv.SelectedNode))
                            Else
                                If mtv.SelectedNode.GetNodeCount(False) > 0 AndAlso mtv.SelectedNode.FirstNode.Tag.split(";")(1) = -1 Then
                                    fDRAVIRIO.TvwMMSearch_AfterSelect(fDRAVIRIO.TvwMMSearch, New TreeViewEventArgs(mtv.SelectedNode.FirstNode))
                                ElseIf mtv.SelectedNode.GetNodeCount(False) = 0 Then
                                    fDRAVIRIO.TvwMMSearch_AfterSelect(fDRAVIRIO.TvwMMSearch, New TreeViewEventArgs(mtv.SelectedNode))
                                Else
                                    fDRAVIRIO.TvwMMSearch_AfterSelect(fDRAVIRIO.TvwMMSearch, New TreeViewEventArgs(mtv.SelectedNode.Nodes(0)))
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' If that fails, the root's first child is tried, then whatever node is
                        ' currently selected.
                        Try
                            fDRAVIRIO.TvwMMSearch_AfterSelect(fDRAVIRIO.TvwMMSearch, New TreeViewEventArgs(mtv.Nodes(0).FirstNode))
                        Catch ex2 As Exception
                            fDRAVIRIO.TvwMMSearch_AfterSelect(fDRAVIRIO.TvwMMSearch, New TreeViewEventArgs(mtv.SelectedNode))
                        End Try
                    End Try
                End If
            Else
                srchHit = False
            End If
        Catch ex As Exception
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
        End Try

    End Sub


    ''' <summary>
    ''' Blanks the word at index and keeps the other words in place, so "a b c" with index 1 gives
    ''' "a  c"; an index beyond the last word throws.
    ''' </summary>
    Private Function RemoveWordAt(ByVal s As String, ByVal index As Integer) As String
        Dim w As String() = s.Split(" "c)
        w(index) = ""
        Return String.Join(" ", w)
    End Function

    ''' <summary>
    ''' Replaces achap with a new list filled from a .nma file of length-prefixed strings, read by
    ''' BinaryReader.ReadString in the fEnc encoding and passed through Capitalise. Element 0 is a
    ''' blank placeholder, so chapter number n maps to achap(n).
    ''' </summary>
    Sub ReadChapSearch(ByRef FileName As String, ByRef achap As System.Collections.Generic.List(Of String))

        Try
            achap = New System.Collections.Generic.List(Of String) From {
                ""
            } 'Note index starts at 1 as chapter no is stored in word

            Dim sChap As String


            ' The file is read only when ".nma" occurs after the first character of the name and
            ' the file exists; otherwise achap holds just the blank entry.
            If (FileName.IndexOf(".nma") > 0) Then
                If File.Exists(FileName) Then
                    Using fs_chap As New FileStream(FileName, FileMode.Open, FileAccess.Read)
                    Using br_chap As New BinaryReader(fs_chap, fEnc)

                    ' Reading goes on until the position reaches the stream length, so a truncated
                    ' last string throws and ends in the Catch below.
                    Do While br_chap.BaseStream.Position < br_chap.BaseStream.Length
                        sChap = br_chap.ReadString()
                        achap.Add(Capitalise(sChap))

                    Loop

                    br_chap.Close()
                    fs_chap.Close()
                    End Using
                    End Using

                End If
            End If
        Catch ex As Exception
            ' The logged count includes the placeholder, so "RCS: 1" means no names were read.
            LogData("RCS: " & achap.Count.ToString)
        End Try

    End Sub


End Module
