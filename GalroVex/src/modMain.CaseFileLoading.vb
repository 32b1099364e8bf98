' Restores a saved case file into the module's shared clip state. It closes the open clip and
' repertory windows, finds the file (falling back to the Documents folder), and reads the binary
' layout that the header string selects. Every layout reads in the same order: one window per case
' built from gaCBSet, a ClipSymp symptom grid, a ClipData grid, the ClipRem remedy list, and an
' optional combined section held in aCombinedSymp and aCombinedData. As symptoms are read, each
' rubric is checked against the repertory that RepReader loads and its key is added to
' anRubrictoClip, and polarity links are filled in when the BGGP option is listed. Option Compare
' Text makes the = tests on header text case-insensitive; the String.Compare calls are not
' affected by it.
Option Compare Text

Imports System.IO

Partial Module modMain

    ''' <summary>
    ''' Loads the case at FileName and replaces the clip state with what the file holds. Nothing is
    ''' returned. The result is the refilled globals ClipSymp, ClipData, ClipRem, aCombinedSymp and
    ''' aCombinedData, new keys added to anRubrictoClip, a fresh set of FrmClip windows in
    ''' cClipForm, and the Repertorise menu enabled. A missing file shows a message and returns
    ''' after the old windows are closed. A read error part-way through leaves the globals partly
    ''' filled, because the outer Catch discards it.
    ''' </summary>
    Public Sub LoadFile(ByVal FileName As String)

        ' nScale caches the repertory key last passed to RepReader, so a run of symptoms from one
        ' repertory loads it only once. It starts at 0, so a symptom whose key is 0 never triggers
        ' a load. In the headerless layout lOrdRef is reused as the position of the first NUL
        ' character in a fixed-width string.
        Dim iCases, iSymps, lOrdRef, nAdd, nClip, nIndex1, nIndex2, nSearch, nLimit, nScale, j, i As Integer
        Dim fs As FileStream = Nothing
        Dim br As BinaryReader = Nothing
        Dim sVersion As String
        ' s records whether the file had a combined section after the remedy list; bc makes sure
        ' the message about a missing combined section is shown at most once per load.
        Dim s, bc As Boolean
        Dim sSymp As String, nLen As Short
        Dim c As FrmClip
        Dim r As FrmRepert
        ' aSymptoV43 holds the rubric list most recently loaded by RepReader. It is searched by
        ' text when a saved rubric no longer matches the text at its stored position.
        Dim aSymptoV43() As Symptom
        ' arr is the key pair that is looked up in anRubrictoClip and appended to it; both fields
        ' are overwritten before every use.
        Dim arr As CBRubs
        Dim os As Symptom
        Dim bHighlight As Boolean
        ' oNewClip holds one combined-data record at a time in the grid-style layouts. It is
        ' copied into aCombinedData only when it wins the first-non-empty-Book test.
        Dim oNewClip As ClipItem

        ' The Catch at the end has no body, so any exception from here on ends the load without a
        ' message. This covers a truncated file, a count rejected by CountInStream and an index
        ' outside a grid. Finally still closes the reader and stream.
        Try


            ' Each open clip window is closed and removed by its key, which is "C" followed by its
            ' clipindex; for example, window 3 is stored under "C3".
            For Each c In cClipForm
                j = c.clipindex
                c.Close()
                cClipForm.Remove("C" & j)
            Next
            ' Anything still in the collection after the keyed removals, such as a window whose
            ' key does not match its clipindex, is removed by position. VB collections start at 1,
            ' so removing item 1 repeatedly empties the collection.
            Do While cClipForm.Count > 0
                cClipForm.Remove(1)
            Loop

            ' Repertory windows use the same scheme with an "R" prefix, so they are discarded too
            ' before the new case is loaded.
            For Each r In cRepertForm
                j = r.clipindex
                r.Close()
                cRepertForm.Remove("R" & j)
            Next
            Do While cRepertForm.Count > 0
                cRepertForm.Remove(1)
            Loop

            ' Stays True when the given path exists as it is; otherwise the fallback below decides
            ' it.
            Dim bFileExists As Boolean = True
            ' When the saved path no longer exists, the bare file name is tried in the user's
            ' Documents folder first, and then FindCalveviosFile searches from there. Its result
            ' is put directly in front of the file name, and an empty result means not found.
            If Not File.Exists(FileName) Then
                bFileExists = False
                Dim p As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                Dim fn As String = Path.GetFileName(FileName)
                If Not File.Exists(p & Path.DirectorySeparatorChar & fn) Then
                    Dim f As String = FindCalveviosFile(p, fn)
                    bFileExists = f.Length > 0
                    FileName = f & fn
                Else
                    bFileExists = True
                    FileName = p & Path.DirectorySeparatorChar & fn
                End If
            End If

            ' When no file was found the user sees two localized strings around SaveFileName, not
            ' the FileName that was searched, and the method returns. The windows were already
            ' closed at this point, and no file data has been touched.
            If Not bFileExists Then MsgBox(LocGetStr(ELocGuruStringID.Hardcode178_str) & vbCr & SaveFileName _
                & vbCr & LocGetStr(ELocGuruStringID.hardcode179_str)) : Exit Sub
            ' Every qItem highlight is cleared before reading, so afterwards only symptoms from
            ' this file can have set it again (the 17/61 test in the 22- and 21-character
            ' layouts).
            For Each bk In qItem
                bk.Highlight = False
            Next

            ' The reader decodes every length-prefixed string and every ReadChars call with fEnc,
            ' so rubric text reads back correctly only if the file was written with the same
            ' encoding.
            fs = New FileStream(FileName, FileMode.Open)
            br = New BinaryReader(fs, fEnc)
            ' Each layout starts by using up a length-prefixed string and one Int32. The Int32
            ' lands in iSymps, but every branch reads its own counts. The headerless layout
            ' rewinds to position 0 and reads those same bytes again as counts.
            sVersion = br.ReadString
            iSymps = br.ReadInt32

            ' Only the length of the header picks the layout. 22 characters covers the "DRAVIRIO CASE
            ' FILE V4x" family, which is then split by exact text. 21 and 18 are shorter headers (the
            ' "17- and 14-character layouts" below, counted with a four-letter name before DRAVIRIO).
            ' Any other length is read as the headerless layout. Example: "DRAVIRIO CASE FILE V44" is
            ' 8 + 1 + 4 + 1 + 4 + 1 + 3 = 22 characters. A new header with an existing length
            ' lands in that length's branch.
            Select Case sVersion.Length

                ' 22-character headers are followed by two Int32 upper bounds: the highest case
                ' index and the highest symptom index. Each is checked against the bytes left
                ' before anything is sized from it.
                Case 22

                    ' These counts are upper bounds, not sizes. With iCases = 2, the loops below
                    ' run for cases 0, 1 and 2.
                    iCases = CountInStream(br, br.ReadInt32)
                    iSymps = CountInStream(br, br.ReadInt32)

                    ' One FrmClip is created per case and restored from gaCBSet at the same index.
                    ' If one index fails, for example because gaCBSet has fewer entries, the error
                    ' is swallowed: that case gets no window, but its data is still read.
                    For nIndex1 = 0 To iCases
                        Try
                            c = New FrmClip
                            c.clipindex = nIndex1
                            c.Username = gaCBSet(nIndex1).Username
                            c.bShowClipNoRem = gaCBSet(nIndex1).bShowClipNoRem
                            c.Size = gaCBSet(nIndex1).clientsize
                            c.Location = gaCBSet(nIndex1).location
                            c.WindowState = gaCBSet(nIndex1).Windowstate
                            ' Windows are keyed "C" plus the case index, the scheme the closing
                            ' loop at the top relies on when the next file is loaded.
                            cClipForm.Add(c, "C" & nIndex1)
                        Catch
                        End Try
                    Next nIndex1

                    ' The multi-analysis button is enabled only when at least two case windows
                    ' were created.
                    fDRAVIRIO.TsbRepMultiAn.Enabled = cClipForm.Count > 1
                    ' ReDim without Preserve discards the previous grids. Both have 11 case rows
                    ' (0 to 10) and iSymps + 1 columns, so every case index read from the file
                    ' must be 10 or less.
                    ReDim ClipSymp(10, iSymps), ClipData(10, iSymps)
                    ' A one-element array, so the IsNothing test below passes even before
                    ' RepReader has run.
                    ReDim aSymptoV43(0)

                    ' V44 layout: Int64 keys, a drug list after each symptom, and a RuleOut flag
                    ' in each ClipData record.
                    If sVersion.ToUpper = "DRAVIRIO CASE FILE V44" Then

                        ' nAdd is the next free column for this case. It advances only for
                        ' symptoms with text, so blank records are squeezed out of ClipSymp.
                        For nClip = 0 To iCases
                            nAdd = 0
                            For nIndex2 = 0 To iSymps
                                ' Initialize resets the slot first, because a slot is reused
                                ' whenever the previous record was blank.
                                ClipSymp(nClip, nAdd).Initialize()
                                ' lOrdRef is split two ways throughout: lOrdRef \ 1000000 is the
                                ' repertory key, and lOrdRef Mod 1000000 is the position within
                                ' it. Example: 1700000123 gives key 1700 and position 123.
                                ClipSymp(nClip, nAdd).lOrdRef = br.ReadInt64
                                ClipSymp(nClip, nAdd).strRubric = br.ReadString
                                ' nIndex1 is passed here still holding the value the window loop
                                ' left, one past iCases.
                                BreakSymptom(ClipSymp(nClip, nAdd).strRubric, ClipSymp(nClip, nAdd).sNode, Nothing, nIndex1, ClipSymp(nClip, nAdd).lOrdRef \ 1000000)
                                ClipSymp(nClip, nAdd).iBkPt = br.ReadInt32
                                ClipSymp(nClip, nAdd).iBkSrc = br.ReadInt32
                                ClipSymp(nClip, nAdd).lRemAdd = br.ReadInt32
                                ClipSymp(nClip, nAdd).iNumRem = br.ReadInt32
                                ClipSymp(nClip, nAdd).lCrossRef = br.ReadInt32
                                ' Eleven theme values (indexes 0 to 10) are stored per symptom in
                                ' fixed order.
                                For i = 0 To 10
                                    ClipSymp(nClip, nAdd).lthemes(i) = br.ReadInt32
                                Next i
                                ClipSymp(nClip, nAdd).lAudRef = br.ReadInt32
                                ClipSymp(nClip, nAdd).lBmpRef = br.ReadInt32
                                ClipSymp(nClip, nAdd).lVidRef = br.ReadInt32
                                ClipSymp(nClip, nAdd).isrch = br.ReadInt32
                                ClipSymp(nClip, nAdd).bHighlight = br.ReadBoolean
                                ClipSymp(nClip, nAdd).combine = br.ReadString
                                ' Five position values (indexes 0 to 4) follow the combine text.
                                For i = 0 To 4
                                    ClipSymp(nClip, nAdd).lPosn(i) = br.ReadInt32
                                Next i
                                ' nLimit is the number of drug records that follow. Zero or a
                                ' negative value means none are read. Each record is six Int32
                                ' values, 24 bytes.
                                nLimit = br.ReadInt32
                                ' A new list is made for each symptom, so a reused slot never
                                ' keeps the drugs of the blank record it replaces.
                                ClipSymp(nClip, nAdd).uRem = New List(Of modDeclare.Drug)

                                If nLimit > 0 Then
                                    For i = 0 To nLimit - 1
                                        Dim drug As New Drug
                                        drug.iAuCt = br.ReadInt32()
                                        drug.iAuNum = br.ReadInt32()
                                        drug.iCodeRem = br.ReadInt32()
                                        drug.iCodeSrc = br.ReadInt32()
                                        drug.iLibCt = br.ReadInt32()
                                        drug.iLibNum = br.ReadInt32()
                                        ClipSymp(nClip, nAdd).uRem.Add(drug)
                                    Next i
                                End If

                                ' A blank rubric is read in full, but its slot is given back. nAdd
                                ' -= 1 here and nAdd += 1 below leave nAdd unchanged, so the next
                                ' record overwrites the slot. Example: the records A, blank, B
                                ' fill columns 0 and 1 only.
                                If Len(ClipSymp(nClip, nAdd).strRubric) = 0 Then
                                    nAdd -= 1
                                Else
                                    ' lOrdRefAdd is never read from the file in this method, so
                                    ' the second half of the key is whatever Initialize left in
                                    ' the slot.
                                    arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                    arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                    ' Only keys not yet in anRubrictoClip are resolved. A key
                                    ' already listed skips the repertory lookup and goes straight
                                    ' to the polarity step.
                                    nSearch = anRubrictoClip.IndexOf(arr)
                                    If nSearch = -1 Then
                                        ' RepReader and RationaliseRubricNodes run only when the
                                        ' repertory key differs from the last one loaded. nScale
                                        ' is then updated, so the next symptom with the same key
                                        ' reuses aSymptoV43.
                                        If nScale <> ClipSymp(nClip, nAdd).lOrdRef \ 1000000 Then
                                            RepReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43, True)
                                            RationaliseRubricNodes(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43)
                                            nScale = ClipSymp(nClip, nAdd).lOrdRef \ 1000000
                                        End If
                                        ' Errors during resolution are swallowed, for example a
                                        ' position beyond the loaded repertory. In that case no
                                        ' key is recorded for the symptom.
                                        Try
                                            If Not IsNothing(aSymptoV43) Then
                                                ' GetRepertory is given the position first, then the
                                                ' key. If the text at the saved position still
                                                ' equals the saved rubric, ignoring case, the saved
                                                ' key is recorded as it is; otherwise the loaded
                                                ' list is searched by text.
                                                If String.Compare(GetRepertory(ClipSymp(nClip, nAdd).lOrdRef _
                                                Mod 1000000, ClipSymp(nClip, nAdd).lOrdRef \ 1000000, True).strRubric, ClipSymp(nClip, nAdd).strRubric, True) <> 0 Then
                                                    ' A linear search for the first rubric with equal
                                                    ' text, ignoring case. On a hit, that entry's own
                                                    ' key pair is recorded and the loop exits early,
                                                    ' leaving j at the hit's index.
                                                    For j = 0 To aSymptoV43.GetUpperBound(0)
                                                        If String.Compare(aSymptoV43(j).strRubric, ClipSymp(nClip, nAdd).strRubric, True) = 0 Then
                                                            arr.lOrdref = aSymptoV43(j).lOrdRef
                                                            arr.nAdd = aSymptoV43(j).lOrdRefAdd
                                                            anRubrictoClip.Add(arr)
                                                            Exit For
                                                        End If
                                                    Next j
                                                    arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                                    arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                                    ' j equals the upper bound + 1 only when the loop
                                                    ' ran to the end without a hit, and then the saved
                                                    ' key is recorded instead. Example: three entries
                                                    ' (upper bound 2) and no match leave j = 3; a match
                                                    ' at index 1 leaves j = 1 and nothing more is added.
                                                    If j = aSymptoV43.GetUpperBound(0) + 1 Then anRubrictoClip.Add(arr)
                                                Else
                                                    arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                                    arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                                    anRubrictoClip.Add(arr)
                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try

                                    End If
                                    ' Polarity links are attached only when gnMMExtra contains
                                    ' BGGP.
                                    If gnMMExtra.IndexOf("BGGP") > -1 Then
                                        ' pol starts with one default element, so BinarySearch
                                        ' still has an array to search when no polarity file
                                        ' exists for this repertory.
                                        Dim pol(0) As Polarities
                                        ' The file name is the repertory key padded to five
                                        ' digits; for example, key 42 looks for SDP00042 under
                                        ' Data. When the file exists it is read, then sorted with
                                        ' PolSorter, which BinarySearch with PolFinder requires.
                                        If FileExists(sAppPath & "Data\SDP" & Format(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, "00000")) Then
                                            PolarityReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, pol, True)
                                            Array.Sort(pol, New PolSorter)
                                        End If
                                        ' BinarySearch returns a non-negative index only for an
                                        ' exact match on lOrdRef. A miss gives a negative number,
                                        ' and no link is made.
                                        nSearch = Array.BinarySearch(pol, ClipSymp(nClip, nAdd).lOrdRef, New PolFinder)
                                        If nSearch > -1 Then
                                            ' The target nTo is split the same way as lOrdRef, but
                                            ' one is added to the position. Example: nTo = 3000250
                                            ' asks for position 251 of key 3.
                                            os = GetRepertory(pol(nSearch).nTo Mod 1000000 + 1, pol(nSearch).nTo _
                                            \ 1000000, True)
                                            ClipSymp(nClip, nAdd).oPol = os
                                            ' oRem is sized to lCrossRef entries, and each entry j
                                            ' is filled from GetRemedies with the target's
                                            ' iNumRem, j and key. An lCrossRef of 0 gives an empty
                                            ' array, and the loop does not run.
                                            ReDim ClipSymp(nClip, nAdd).oRem(os.lCrossRef - 1)
                                            For j = 0 To os.lCrossRef - 1
                                                ClipSymp(nClip, nAdd).oRem(j) = GetRemedies(os.iNumRem, j, os.lOrdRef _
                                                \ 1000000, False)
                                            Next j
                                        End If
                                    End If
                                    ' Symptoms whose lOrdRef \ 100000000 is 17 or 61 set the qItem
                                    ' highlight at lOrdRef Mod 1000000. Example: 1700000123 gives
                                    ' 17, so qItem(123) is set. An index outside qItem is
                                    ' swallowed by the Try.
                                    Try
                                        If ClipSymp(nClip, nAdd).lOrdRef \ 100000000 = 17 OrElse ClipSymp(nClip, nAdd).lOrdRef _
                              \ 100000000 = 61 Then qItem(ClipSymp(nClip, nAdd).lOrdRef Mod 1000000).Highlight = True
                                    Catch ex As Exception
                                    End Try
                                End If
                                nAdd += 1
                            Next nIndex2
                        Next nClip

                        ' The ClipData grid carries its own bounds: the highest case index, then
                        ' the highest symptom index. Unlike ClipSymp, its records are stored at
                        ' their file position, blank ones included.
                        nIndex1 = br.ReadInt32
                        iSymps = br.ReadInt32

                        For nClip = 0 To nIndex1
                            For nIndex2 = 0 To iSymps
                                ' Each V44 record is an Int32 counter, then Book and Chapter
                                ' strings, first and last remedy as Int32, an Int16 weight, three
                                ' Booleans (Elim, Caus, RuleOut) and a Single.
                                ClipData(nClip, nIndex2).Counter = br.ReadInt32
                                ClipData(nClip, nIndex2).Book = br.ReadString
                                ClipData(nClip, nIndex2).Chapter = br.ReadString
                                ClipData(nClip, nIndex2).Firstrem = br.ReadInt32
                                ClipData(nClip, nIndex2).Lastrem = br.ReadInt32
                                ClipData(nClip, nIndex2).Weight = br.ReadInt16
                                ClipData(nClip, nIndex2).Elim = br.ReadBoolean
                                ClipData(nClip, nIndex2).Caus = br.ReadBoolean
                                ClipData(nClip, nIndex2).RuleOut = br.ReadBoolean
                                ClipData(nClip, nIndex2).Y = br.ReadSingle
                            Next nIndex2
                        Next nClip

                        ' The highest remedy index comes next, and after the bytes-left check
                        ' ClipRem gets that index + 1 entries. A negative value gives an empty
                        ' array, and no remedies are read.
                        iCases = br.ReadInt32
                        ReDim ClipRem(CountInStream(br, iCases))

                        ' Inside the V44 branch this test always holds, because the header has
                        ' already matched. Remedies are therefore read with six Int32 fields each,
                        ' 24 bytes per entry.
                        If String.Compare(sVersion.ToUpper, "DRAVIRIO CASE FILE V44") = 0 Then
                            For nIndex1 = 0 To ClipRem.GetUpperBound(0)
                                ClipRem(nIndex1).iAuCt = br.ReadInt32
                                ClipRem(nIndex1).iAuNum = br.ReadInt32
                                ClipRem(nIndex1).iCodeRem = br.ReadInt32
                                ClipRem(nIndex1).iCodeSrc = br.ReadInt32
                                ClipRem(nIndex1).iLibCt = br.ReadInt32
                                ClipRem(nIndex1).iLibNum = br.ReadInt32
                            Next nIndex1
                        Else
                            For nIndex1 = 0 To UBound(ClipRem)
                                ClipRem(nIndex1).iCodeRem = br.ReadInt32
                                ClipRem(nIndex1).iCodeSrc = br.ReadInt32
                            Next nIndex1
                        End If

                        ' FilterOutNullEntries runs once the symptom, data and remedy tables are
                        ' complete, before the combined section is read.
                        FilterOutNullEntries()

                        ' The combined section is optional. It is read only if bytes remain after
                        ' the remedy list, and s keeps the outcome for the clean-up loop at
                        ' Finished.
                        If br.BaseStream.Position < br.BaseStream.Length Then
                            s = True
                            nIndex1 = br.ReadInt32
                            ' A count below 1 means the section is present but empty. One-element
                            ' arrays are kept, and nothing more is read.
                            If nIndex1 < 1 Then
                                ReDim aCombinedSymp(0)
                                ReDim aCombinedData(0)
                            Else
                                ' Counts above five million are not read. Control jumps to
                                ' Finished with s still True, so the combined arrays keep whatever
                                ' they held before this load and no combine text is cleared.
                                If nIndex1 > 5000000 Then
                                    GoTo Finished
                                End If
                                ' After the bytes-left check the array gets count + 1 slots, and
                                ' the loop below fills indexes 0 to count.
                                ReDim aCombinedSymp(CountInStream(br, nIndex1))
                                ' VB evaluates the For bound once, before the first pass, so
                                ' reusing nIndex1 as the counter still runs up to the count read
                                ' above.
                                For nIndex1 = 0 To nIndex1
                                    aCombinedSymp(nIndex1).Initialize()
                                    ' Combined records follow the same field order as ClipSymp
                                    ' records in this layout, drug list included. Blank rubrics
                                    ' are kept here, not squeezed out.
                                    aCombinedSymp(nIndex1).lOrdRef = br.ReadInt64
                                    aCombinedSymp(nIndex1).strRubric = br.ReadString
                                    BreakSymptom(aCombinedSymp(nIndex1).strRubric, aCombinedSymp(nIndex1).sNode, Nothing,
                                    nIndex1, aCombinedSymp(nIndex1).lOrdRef \ 1000000)
                                    aCombinedSymp(nIndex1).iBkPt = br.ReadInt32
                                    aCombinedSymp(nIndex1).iBkSrc = br.ReadInt32
                                    aCombinedSymp(nIndex1).lRemAdd = br.ReadInt32
                                    aCombinedSymp(nIndex1).iNumRem = br.ReadInt32
                                    aCombinedSymp(nIndex1).lCrossRef = br.ReadInt32
                                    For i = 0 To 10
                                        aCombinedSymp(nIndex1).lthemes(i) = br.ReadInt32
                                    Next i
                                    aCombinedSymp(nIndex1).lAudRef = br.ReadInt32
                                    aCombinedSymp(nIndex1).lBmpRef = br.ReadInt32
                                    aCombinedSymp(nIndex1).lVidRef = br.ReadInt32
                                    aCombinedSymp(nIndex1).isrch = br.ReadInt32
                                    aCombinedSymp(nIndex1).bHighlight = br.ReadBoolean
                                    aCombinedSymp(nIndex1).combine = br.ReadString
                                    For i = 0 To 4
                                        aCombinedSymp(nIndex1).lPosn(i) = br.ReadInt32
                                    Next i
                                    ' The drug list has the same shape as for case symptoms:
                                    ' nLimit records of six Int32 values, none when nLimit is zero
                                    ' or less.
                                    nLimit = br.ReadInt32
                                    aCombinedSymp(nIndex1).uRem = New List(Of modDeclare.Drug)

                                    If nLimit > 0 Then
                                        For i = 0 To nLimit - 1
                                            Dim drug As New Drug
                                            drug.iAuCt = br.ReadInt32()
                                            drug.iAuNum = br.ReadInt32()
                                            drug.iCodeRem = br.ReadInt32()
                                            drug.iCodeSrc = br.ReadInt32()
                                            drug.iLibCt = br.ReadInt32()
                                            drug.iLibNum = br.ReadInt32()
                                            aCombinedSymp(nIndex1).uRem.Add(drug)
                                        Next i
                                    End If
                                Next nIndex1
                                ' The first Int32 only moves the stream forward, because the loop
                                ' overwrites nIndex1. The second is the highest index of
                                ' aCombinedData.
                                nIndex1 = br.ReadInt32
                                iSymps = br.ReadInt32
                                ReDim aCombinedData(CountInStream(br, iSymps))
                                For nIndex1 = 0 To aCombinedData.GetUpperBound(0)
                                    ' Same record shape as ClipData in V44, RuleOut included.
                                    aCombinedData(nIndex1).Counter = br.ReadInt32
                                    aCombinedData(nIndex1).Book = br.ReadString
                                    aCombinedData(nIndex1).Chapter = br.ReadString
                                    aCombinedData(nIndex1).Firstrem = br.ReadInt32
                                    aCombinedData(nIndex1).Lastrem = br.ReadInt32
                                    aCombinedData(nIndex1).Weight = br.ReadInt16
                                    aCombinedData(nIndex1).Elim = br.ReadBoolean
                                    aCombinedData(nIndex1).Caus = br.ReadBoolean
                                    aCombinedData(nIndex1).RuleOut = br.ReadBoolean
                                    aCombinedData(nIndex1).Y = br.ReadSingle
                                Next nIndex1
                            End If
                        Else
                            s = False
                            ' The file ended right after the remedies, so both combined arrays are
                            ' reset to one empty element.
                            ReDim aCombinedSymp(0), aCombinedData(0)
                        End If
Finished:
                        iCases = -1
                        ' Clean-up for every way out of the combined section. When the file had no
                        ' combined section (s False), the user is told once and every combine
                        ' string in ClipSymp is emptied, so no symptom keeps combine text while
                        ' the combined arrays are empty.
                        For nIndex1 = 0 To ClipSymp.GetUpperBound(0)
                            For nIndex2 = 0 To ClipSymp.GetUpperBound(1)
                                If Not s Then
                                    If Not bc Then
                                        ' bc is False only on the first pass, so the message
                                        ' appears once per load however many slots are cleared.
                                        MsgBox(LocGetStr(ELocGuruStringID.Hardcode177_str))
                                        bc = True
                                    End If
                                    ' Len treats an unset string as 0, so only slots that have
                                    ' text are touched.
                                    If Len(ClipSymp(nIndex1, nIndex2).combine) > 0 Then ClipSymp(nIndex1, nIndex2).combine = ""
                                End If
                            Next nIndex2
                        Next nIndex1

                    ElseIf sVersion.ToUpper = "DRAVIRIO CASE FILE V43" Then

                        ' V43 layout: the same as V44 up to the ClipData record, which has no
                        ' RuleOut flag, so each record is one byte shorter.
                        For nClip = 0 To iCases
                            nAdd = 0
                            For nIndex2 = 0 To iSymps
                                ClipSymp(nClip, nAdd).Initialize()
                                ' Keys are Int64 as in V44. The key resolution, polarity links and
                                ' highlighting below follow the same steps as in the V44 branch.
                                ClipSymp(nClip, nAdd).lOrdRef = br.ReadInt64
                                ClipSymp(nClip, nAdd).strRubric = br.ReadString
                                BreakSymptom(ClipSymp(nClip, nAdd).strRubric, ClipSymp(nClip, nAdd).sNode, Nothing, nIndex1, ClipSymp(nClip, nAdd).lOrdRef \ 1000000)
                                ClipSymp(nClip, nAdd).iBkPt = br.ReadInt32
                                ClipSymp(nClip, nAdd).iBkSrc = br.ReadInt32
                                ClipSymp(nClip, nAdd).lRemAdd = br.ReadInt32
                                ClipSymp(nClip, nAdd).iNumRem = br.ReadInt32
                                ClipSymp(nClip, nAdd).lCrossRef = br.ReadInt32
                                For i = 0 To 10
                                    ClipSymp(nClip, nAdd).lthemes(i) = br.ReadInt32
                                Next i
                                ClipSymp(nClip, nAdd).lAudRef = br.ReadInt32
                                ClipSymp(nClip, nAdd).lBmpRef = br.ReadInt32
                                ClipSymp(nClip, nAdd).lVidRef = br.ReadInt32
                                ClipSymp(nClip, nAdd).isrch = br.ReadInt32
                                ClipSymp(nClip, nAdd).bHighlight = br.ReadBoolean
                                ClipSymp(nClip, nAdd).combine = br.ReadString
                                For i = 0 To 4
                                    ClipSymp(nClip, nAdd).lPosn(i) = br.ReadInt32
                                Next i
                                ' V43 also stores a drug list after each symptom: a count, then
                                ' six Int32 values per drug.
                                nLimit = br.ReadInt32
                                ClipSymp(nClip, nAdd).uRem = New List(Of modDeclare.Drug)

                                If nLimit > 0 Then
                                    For i = 0 To nLimit - 1
                                        Dim drug As New Drug
                                        drug.iAuCt = br.ReadInt32()
                                        drug.iAuNum = br.ReadInt32()
                                        drug.iCodeRem = br.ReadInt32()
                                        drug.iCodeSrc = br.ReadInt32()
                                        drug.iLibCt = br.ReadInt32()
                                        drug.iLibNum = br.ReadInt32()
                                        ClipSymp(nClip, nAdd).uRem.Add(drug)
                                    Next i
                                End If

                                ' Blank rubrics give their slot back here, exactly as in V44.
                                If Len(ClipSymp(nClip, nAdd).strRubric) = 0 Then
                                    nAdd -= 1
                                Else
                                    arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                    arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                    nSearch = anRubrictoClip.IndexOf(arr)
                                    If nSearch = -1 Then
                                        If nScale <> ClipSymp(nClip, nAdd).lOrdRef \ 1000000 Then
                                            RepReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43, True)
                                            RationaliseRubricNodes(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43)
                                            nScale = ClipSymp(nClip, nAdd).lOrdRef \ 1000000
                                        End If
                                        Try
                                            If Not IsNothing(aSymptoV43) Then
                                                If String.Compare(GetRepertory(ClipSymp(nClip, nAdd).lOrdRef _
                                                Mod 1000000, ClipSymp(nClip, nAdd).lOrdRef \ 1000000, True).strRubric, ClipSymp(nClip, nAdd).strRubric, True) <> 0 Then
                                                    For j = 0 To aSymptoV43.GetUpperBound(0)
                                                        If String.Compare(aSymptoV43(j).strRubric, ClipSymp(nClip, nAdd).strRubric, True) = 0 Then
                                                            arr.lOrdref = aSymptoV43(j).lOrdRef
                                                            arr.nAdd = aSymptoV43(j).lOrdRefAdd
                                                            anRubrictoClip.Add(arr)
                                                            Exit For
                                                        End If
                                                    Next j
                                                    arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                                    arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                                    If j = aSymptoV43.GetUpperBound(0) + 1 Then anRubrictoClip.Add(arr)
                                                Else
                                                    arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                                    arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                                    anRubrictoClip.Add(arr)
                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try

                                    End If
                                    If gnMMExtra.IndexOf("BGGP") > -1 Then
                                        Dim pol(0) As Polarities
                                        If FileExists(sAppPath & "Data\SDP" & Format(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, "00000")) Then
                                            PolarityReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, pol, True)
                                            Array.Sort(pol, New PolSorter)
                                        End If
                                        nSearch = Array.BinarySearch(pol, ClipSymp(nClip, nAdd).lOrdRef, New PolFinder)
                                        If nSearch > -1 Then
                                            os = GetRepertory(pol(nSearch).nTo Mod 1000000 + 1, pol(nSearch).nTo _
                                            \ 1000000, True)
                                            ClipSymp(nClip, nAdd).oPol = os
                                            ReDim ClipSymp(nClip, nAdd).oRem(os.lCrossRef - 1)
                                            For j = 0 To os.lCrossRef - 1
                                                ClipSymp(nClip, nAdd).oRem(j) = GetRemedies(os.iNumRem, j, os.lOrdRef _
                                                \ 1000000, False)
                                            Next j
                                        End If
                                    End If
                                    Try
                                        If ClipSymp(nClip, nAdd).lOrdRef \ 100000000 = 17 OrElse ClipSymp(nClip, nAdd).lOrdRef _
                              \ 100000000 = 61 Then qItem(ClipSymp(nClip, nAdd).lOrdRef Mod 1000000).Highlight = True
                                    Catch ex As Exception
                                    End Try
                                End If
                                nAdd += 1
                            Next nIndex2
                        Next nClip

                        ' ClipData bounds are read separately from the symptom bounds, as in V44.
                        nIndex1 = br.ReadInt32
                        iSymps = br.ReadInt32

                        For nClip = 0 To nIndex1
                            For nIndex2 = 0 To iSymps
                                ClipData(nClip, nIndex2).Counter = br.ReadInt32
                                ClipData(nClip, nIndex2).Book = br.ReadString
                                ClipData(nClip, nIndex2).Chapter = br.ReadString
                                ClipData(nClip, nIndex2).Firstrem = br.ReadInt32
                                ClipData(nClip, nIndex2).Lastrem = br.ReadInt32
                                ClipData(nClip, nIndex2).Weight = br.ReadInt16
                                ClipData(nClip, nIndex2).Elim = br.ReadBoolean
                                ClipData(nClip, nIndex2).Caus = br.ReadBoolean
                                ' There is no RuleOut byte here, so Caus is followed directly by
                                ' the Single.
                                ClipData(nClip, nIndex2).Y = br.ReadSingle
                            Next nIndex2
                        Next nClip

                        iCases = br.ReadInt32
                        ReDim ClipRem(CountInStream(br, iCases))

                        ' Always true inside this branch, so each remedy is read with six Int32
                        ' fields.
                        If String.Compare(sVersion.ToUpper, "DRAVIRIO CASE FILE V43") = 0 Then
                            For nIndex1 = 0 To ClipRem.GetUpperBound(0)
                                ClipRem(nIndex1).iAuCt = br.ReadInt32
                                ClipRem(nIndex1).iAuNum = br.ReadInt32
                                ClipRem(nIndex1).iCodeRem = br.ReadInt32
                                ClipRem(nIndex1).iCodeSrc = br.ReadInt32
                                ClipRem(nIndex1).iLibCt = br.ReadInt32
                                ClipRem(nIndex1).iLibNum = br.ReadInt32
                            Next nIndex1
                        Else
                            For nIndex1 = 0 To UBound(ClipRem)
                                ClipRem(nIndex1).iCodeRem = br.ReadInt32
                                ClipRem(nIndex1).iCodeSrc = br.ReadInt32
                            Next nIndex1
                        End If

                        FilterOutNullEntries()

                        ' Same optional combined section as V44, ending at Finished2.
                        If br.BaseStream.Position < br.BaseStream.Length Then
                            s = True
                            nIndex1 = br.ReadInt32
                            If nIndex1 < 1 Then
                                ReDim aCombinedSymp(0)
                                ReDim aCombinedData(0)
                            Else
                                ' The same five-million limit applies here, jumping to Finished2
                                ' with s still True.
                                If nIndex1 > 5000000 Then
                                    GoTo Finished2
                                End If
                                ' After the bytes-left check, aCombinedSymp has count + 1 slots.
                                ReDim aCombinedSymp(CountInStream(br, nIndex1))
                                For nIndex1 = 0 To nIndex1
                                    aCombinedSymp(nIndex1).Initialize()
                                    ' Combined symptoms in V43 use Int64 keys and carry a drug
                                    ' list, like the case symptoms.
                                    aCombinedSymp(nIndex1).lOrdRef = br.ReadInt64
                                    aCombinedSymp(nIndex1).strRubric = br.ReadString
                                    BreakSymptom(aCombinedSymp(nIndex1).strRubric, aCombinedSymp(nIndex1).sNode, Nothing,
                                    nIndex1, aCombinedSymp(nIndex1).lOrdRef \ 1000000)
                                    aCombinedSymp(nIndex1).iBkPt = br.ReadInt32
                                    aCombinedSymp(nIndex1).iBkSrc = br.ReadInt32
                                    aCombinedSymp(nIndex1).lRemAdd = br.ReadInt32
                                    aCombinedSymp(nIndex1).iNumRem = br.ReadInt32
                                    aCombinedSymp(nIndex1).lCrossRef = br.ReadInt32
                                    For i = 0 To 10
                                        aCombinedSymp(nIndex1).lthemes(i) = br.ReadInt32
                                    Next i
                                    aCombinedSymp(nIndex1).lAudRef = br.ReadInt32
                                    aCombinedSymp(nIndex1).lBmpRef = br.ReadInt32
                                    aCombinedSymp(nIndex1).lVidRef = br.ReadInt32
                                    aCombinedSymp(nIndex1).isrch = br.ReadInt32
                                    aCombinedSymp(nIndex1).bHighlight = br.ReadBoolean
                                    aCombinedSymp(nIndex1).combine = br.ReadString
                                    For i = 0 To 4
                                        aCombinedSymp(nIndex1).lPosn(i) = br.ReadInt32
                                    Next i
                                    nLimit = br.ReadInt32
                                    aCombinedSymp(nIndex1).uRem = New List(Of modDeclare.Drug)

                                    If nLimit > 0 Then
                                        For i = 0 To nLimit - 1
                                            Dim drug As New Drug
                                            drug.iAuCt = br.ReadInt32()
                                            drug.iAuNum = br.ReadInt32()
                                            drug.iCodeRem = br.ReadInt32()
                                            drug.iCodeSrc = br.ReadInt32()
                                            drug.iLibCt = br.ReadInt32()
                                            drug.iLibNum = br.ReadInt32()
                                            aCombinedSymp(nIndex1).uRem.Add(drug)
                                        Next i
                                    End If
                                Next nIndex1
                                ' The first Int32 is discarded by the loop below; the second is
                                ' the highest index of aCombinedData.
                                nIndex1 = br.ReadInt32
                                iSymps = br.ReadInt32
                                ReDim aCombinedData(CountInStream(br, iSymps))
                                For nIndex1 = 0 To aCombinedData.GetUpperBound(0)
                                    aCombinedData(nIndex1).Counter = br.ReadInt32
                                    aCombinedData(nIndex1).Book = br.ReadString
                                    aCombinedData(nIndex1).Chapter = br.ReadString
                                    aCombinedData(nIndex1).Firstrem = br.ReadInt32
                                    aCombinedData(nIndex1).Lastrem = br.ReadInt32
                                    aCombinedData(nIndex1).Weight = br.ReadInt16
                                    aCombinedData(nIndex1).Elim = br.ReadBoolean
                                    aCombinedData(nIndex1).Caus = br.ReadBoolean
                                    ' Combined-data records in V43 also lack RuleOut and end with
                                    ' the Single.
                                    aCombinedData(nIndex1).Y = br.ReadSingle
                                Next nIndex1
                            End If
                        Else
                            s = False
                            ReDim aCombinedSymp(0), aCombinedData(0)
                        End If
Finished2:
                        iCases = -1
                        ' Same clean-up as at Finished: with no combined section, one message is
                        ' shown and all combine text is cleared.
                        For nIndex1 = 0 To ClipSymp.GetUpperBound(0)
                            For nIndex2 = 0 To ClipSymp.GetUpperBound(1)
                                If Not s Then
                                    If Not bc Then
                                        MsgBox(LocGetStr(ELocGuruStringID.Hardcode177_str))
                                        bc = True
                                    End If
                                    If Len(ClipSymp(nIndex1, nIndex2).combine) > 0 Then ClipSymp(nIndex1, nIndex2).combine = ""
                                End If
                            Next nIndex2
                        Next nIndex1

                    ElseIf sVersion.ToUpper = "DRAVIRIO CASE FILE V41" OrElse _
                    sVersion.ToUpper = "DRAVIRIO CASE FILE V42" Then
                        ' V41 and V42 differ only in the width of the ClipSymp key. Neither stores
                        ' a drug list after a symptom.
                        For nClip = 0 To iCases
                            nAdd = 0
                            For nIndex2 = 0 To iSymps
                                ClipSymp(nClip, nAdd).Initialize()
                                If sVersion.ToUpper = "DRAVIRIO CASE FILE V41" Then
                                    ' V41 stores an unsigned four-byte key, widened to Int64 with
                                    ' no change in value.
                                    ClipSymp(nClip, nAdd).lOrdRef = Convert.ToInt64(br.ReadUInt32)
                                ElseIf sVersion.ToUpper = "DRAVIRIO CASE FILE V42" Then
                                    ' V42 stores an unsigned eight-byte key. A value above
                                    ' Int64.MaxValue would overflow on assignment and end the load
                                    ' through the outer Catch.
                                    ClipSymp(nClip, nAdd).lOrdRef = br.ReadUInt64
                                End If
                                ClipSymp(nClip, nAdd).strRubric = br.ReadString
                                BreakSymptom(ClipSymp(nClip, nAdd).strRubric, ClipSymp(nClip, nAdd).sNode, Nothing, nIndex1, ClipSymp(nClip, nAdd).lOrdRef \ 1000000)
                                ClipSymp(nClip, nAdd).iBkPt = br.ReadInt32
                                ClipSymp(nClip, nAdd).iBkSrc = br.ReadInt32
                                ClipSymp(nClip, nAdd).lRemAdd = br.ReadInt32
                                ClipSymp(nClip, nAdd).iNumRem = br.ReadInt32
                                ClipSymp(nClip, nAdd).lCrossRef = br.ReadInt32
                                For i = 0 To 10
                                    ClipSymp(nClip, nAdd).lthemes(i) = br.ReadInt32
                                Next i
                                ClipSymp(nClip, nAdd).lAudRef = br.ReadInt32
                                ClipSymp(nClip, nAdd).lBmpRef = br.ReadInt32
                                ClipSymp(nClip, nAdd).lVidRef = br.ReadInt32
                                ClipSymp(nClip, nAdd).isrch = br.ReadInt32
                                ClipSymp(nClip, nAdd).bHighlight = br.ReadBoolean
                                ClipSymp(nClip, nAdd).combine = br.ReadString
                                For i = 0 To 4
                                    ClipSymp(nClip, nAdd).lPosn(i) = br.ReadInt32
                                Next i
                                ' In this layout the record ends after the five positions. Blank
                                ' rubrics are squeezed out as in V44.
                                If Len(ClipSymp(nClip, nAdd).strRubric) = 0 Then
                                    nAdd -= 1
                                Else
                                    arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                    arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                    nSearch = anRubrictoClip.IndexOf(arr)
                                    ' Keys not yet listed are resolved against the repertory with
                                    ' the same text test and fallback as in V44.
                                    If nSearch = -1 Then
                                        If nScale <> ClipSymp(nClip, nAdd).lOrdRef \ 1000000 Then
                                            RepReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43, True)
                                            RationaliseRubricNodes(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43)
                                            nScale = ClipSymp(nClip, nAdd).lOrdRef \ 1000000
                                        End If
                                        Try
                                            If Not IsNothing(aSymptoV43) Then
                                                If String.Compare(GetRepertory(ClipSymp(nClip, nAdd).lOrdRef _
                                                Mod 1000000, ClipSymp(nClip, nAdd).lOrdRef \ 1000000, True).strRubric, ClipSymp(nClip, nAdd).strRubric, True) <> 0 Then
                                                    For j = 0 To aSymptoV43.GetUpperBound(0)
                                                        If String.Compare(aSymptoV43(j).strRubric, ClipSymp(nClip, nAdd).strRubric, True) = 0 Then
                                                            arr.lOrdref = aSymptoV43(j).lOrdRef
                                                            arr.nAdd = aSymptoV43(j).lOrdRefAdd
                                                            anRubrictoClip.Add(arr)
                                                            Exit For
                                                        End If
                                                    Next j
                                                    arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                                    arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                                    If j = aSymptoV43.GetUpperBound(0) + 1 Then anRubrictoClip.Add(arr)
                                                Else
                                                    arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                                    arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                                    anRubrictoClip.Add(arr)
                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    ' Polarity links are attached under BGGP exactly as in the V44
                                    ' branch.
                                    If gnMMExtra.IndexOf("BGGP") > -1 Then
                                        Dim pol(0) As Polarities
                                        If FileExists(sAppPath & "Data\SDP" & Format(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, "00000")) Then
                                            PolarityReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, pol, True)
                                            Array.Sort(pol, New PolSorter)
                                        End If
                                        nSearch = Array.BinarySearch(pol, ClipSymp(nClip, nAdd).lOrdRef, New PolFinder)
                                        If nSearch > -1 Then
                                            os = GetRepertory(pol(nSearch).nTo Mod 1000000 + 1, pol(nSearch).nTo _
                                            \ 1000000, True)
                                            ClipSymp(nClip, nAdd).oPol = os
                                            ReDim ClipSymp(nClip, nAdd).oRem(os.lCrossRef - 1)
                                            For j = 0 To os.lCrossRef - 1
                                                ClipSymp(nClip, nAdd).oRem(j) = GetRemedies(os.iNumRem, j, os.lOrdRef _
                                                \ 1000000, False)
                                            Next j
                                        End If
                                    End If
                                    ' The same 17/61 highlight rule as in V44, with index errors
                                    ' swallowed.
                                    Try
                                        If ClipSymp(nClip, nAdd).lOrdRef \ 100000000 = 17 OrElse ClipSymp(nClip, nAdd).lOrdRef _
                              \ 100000000 = 61 Then qItem(ClipSymp(nClip, nAdd).lOrdRef Mod 1000000).Highlight = True
                                    Catch ex As Exception
                                    End Try
                                End If
                                nAdd += 1
                            Next nIndex2
                        Next nClip
                        ' Highest case index, then highest symptom index, for the ClipData grid.
                        nIndex1 = br.ReadInt32
                        iSymps = br.ReadInt32
                        For nClip = 0 To nIndex1
                            For nIndex2 = 0 To iSymps
                                ClipData(nClip, nIndex2).Counter = br.ReadInt32
                                ClipData(nClip, nIndex2).Book = br.ReadString
                                ClipData(nClip, nIndex2).Chapter = br.ReadString
                                ClipData(nClip, nIndex2).Firstrem = br.ReadInt32
                                ClipData(nClip, nIndex2).Lastrem = br.ReadInt32
                                ClipData(nClip, nIndex2).Weight = br.ReadInt16
                                ClipData(nClip, nIndex2).Elim = br.ReadBoolean
                                ClipData(nClip, nIndex2).Caus = br.ReadBoolean
                                ' ClipData records in V41/V42 have an Int32 counter and no RuleOut
                                ' flag.
                                ClipData(nClip, nIndex2).Y = br.ReadSingle
                            Next nIndex2
                        Next nClip

                        iCases = br.ReadInt32
                        ReDim ClipRem(CountInStream(br, iCases))
                        ' Only V41 or V42 reach this branch, so this test always holds and
                        ' remedies have six fields.
                        If String.Compare(sVersion.ToUpper, "DRAVIRIO CASE FILE V41") = 0 OrElse String.Compare(sVersion.ToUpper, "DRAVIRIO CASE FILE V42") = 0 Then
                            For nIndex1 = 0 To ClipRem.GetUpperBound(0)
                                ClipRem(nIndex1).iAuCt = br.ReadInt32
                                ClipRem(nIndex1).iAuNum = br.ReadInt32
                                ClipRem(nIndex1).iCodeRem = br.ReadInt32
                                ClipRem(nIndex1).iCodeSrc = br.ReadInt32
                                ClipRem(nIndex1).iLibCt = br.ReadInt32
                                ClipRem(nIndex1).iLibNum = br.ReadInt32
                            Next nIndex1
                        Else
                            For nIndex1 = 0 To UBound(ClipRem)
                                ClipRem(nIndex1).iCodeRem = br.ReadInt32
                                ClipRem(nIndex1).iCodeSrc = br.ReadInt32
                            Next nIndex1
                        End If

                        FilterOutNullEntries()

                        ' The combined section is read only if bytes remain, as in the other
                        ' layouts.
                        If br.BaseStream.Position < br.BaseStream.Length Then
                            s = True
                            nIndex1 = br.ReadInt32
                            If nIndex1 < 1 Then
                                ReDim aCombinedSymp(0)
                                ReDim aCombinedData(0)
                            Else
                                If nIndex1 > 5000000 Then
                                    GoTo Finished11
                                End If
                                ReDim aCombinedSymp(CountInStream(br, nIndex1))
                                For nIndex1 = 0 To nIndex1
                                    aCombinedSymp(nIndex1).Initialize()
                                    ' Combined symptoms in this branch are read with four-byte
                                    ' unsigned keys for both V41 and V42, and they carry no drug
                                    ' list.
                                    aCombinedSymp(nIndex1).lOrdRef = Convert.ToInt64(br.ReadUInt32)
                                    aCombinedSymp(nIndex1).strRubric = br.ReadString
                                    BreakSymptom(aCombinedSymp(nIndex1).strRubric, aCombinedSymp(nIndex1).sNode, Nothing,
                                    nIndex1, aCombinedSymp(nIndex1).lOrdRef \ 1000000)
                                    aCombinedSymp(nIndex1).iBkPt = br.ReadInt32
                                    aCombinedSymp(nIndex1).iBkSrc = br.ReadInt32
                                    aCombinedSymp(nIndex1).lRemAdd = br.ReadInt32
                                    aCombinedSymp(nIndex1).iNumRem = br.ReadInt32
                                    aCombinedSymp(nIndex1).lCrossRef = br.ReadInt32
                                    For i = 0 To 10
                                        aCombinedSymp(nIndex1).lthemes(i) = br.ReadInt32
                                    Next i
                                    aCombinedSymp(nIndex1).lAudRef = br.ReadInt32
                                    aCombinedSymp(nIndex1).lBmpRef = br.ReadInt32
                                    aCombinedSymp(nIndex1).lVidRef = br.ReadInt32
                                    aCombinedSymp(nIndex1).isrch = br.ReadInt32
                                    aCombinedSymp(nIndex1).bHighlight = br.ReadBoolean
                                    aCombinedSymp(nIndex1).combine = br.ReadString
                                    For i = 0 To 4
                                        aCombinedSymp(nIndex1).lPosn(i) = br.ReadInt32
                                    Next i
                                Next nIndex1
                                ' The first Int32 is discarded; the second sizes aCombinedData.
                                nIndex1 = br.ReadInt32
                                iSymps = br.ReadInt32
                                ReDim aCombinedData(CountInStream(br, iSymps))
                                For nIndex1 = 0 To aCombinedData.GetUpperBound(0)
                                    aCombinedData(nIndex1).Counter = br.ReadInt32
                                    aCombinedData(nIndex1).Book = br.ReadString
                                    aCombinedData(nIndex1).Chapter = br.ReadString
                                    aCombinedData(nIndex1).Firstrem = br.ReadInt32
                                    aCombinedData(nIndex1).Lastrem = br.ReadInt32
                                    aCombinedData(nIndex1).Weight = br.ReadInt16
                                    aCombinedData(nIndex1).Elim = br.ReadBoolean
                                    aCombinedData(nIndex1).Caus = br.ReadBoolean
                                    ' Combined-data records match the ClipData shape of this
                                    ' branch: no RuleOut.
                                    aCombinedData(nIndex1).Y = br.ReadSingle
                                Next nIndex1
                            End If
                        Else
                            s = False
                            ReDim aCombinedSymp(0), aCombinedData(0)
                        End If
Finished11:
                        iCases = -1
                        ' Same clean-up as at Finished, with one message and all combine text
                        ' cleared when there was no combined section.
                        For nIndex1 = 0 To ClipSymp.GetUpperBound(0)
                            For nIndex2 = 0 To ClipSymp.GetUpperBound(1)
                                If Not s Then
                                    If Not bc Then
                                        MsgBox(LocGetStr(ELocGuruStringID.Hardcode177_str))
                                        bc = True
                                    End If
                                    If Len(ClipSymp(nIndex1, nIndex2).combine) > 0 Then ClipSymp(nIndex1, nIndex2).combine = ""
                                End If
                            Next nIndex2
                        Next nIndex1
                    Else
                        ' Any other 22-character header: Int64 keys as in V43 and V44, but no drug
                        ' list, and ClipData has no RuleOut.
                        For nClip = 0 To iCases
                            nAdd = 0
                            For nIndex2 = 0 To iSymps
                                ClipSymp(nClip, nAdd).Initialize()
                                ClipSymp(nClip, nAdd).lOrdRef = br.ReadInt64
                                ClipSymp(nClip, nAdd).strRubric = br.ReadString
                                BreakSymptom(ClipSymp(nClip, nAdd).strRubric, ClipSymp(nClip, nAdd).sNode, Nothing, nIndex1, ClipSymp(nClip, nAdd).lOrdRef \ 1000000)
                                ClipSymp(nClip, nAdd).iBkPt = br.ReadInt32
                                ClipSymp(nClip, nAdd).iBkSrc = br.ReadInt32
                                ClipSymp(nClip, nAdd).lRemAdd = br.ReadInt32
                                ClipSymp(nClip, nAdd).iNumRem = br.ReadInt32
                                ClipSymp(nClip, nAdd).lCrossRef = br.ReadInt32
                                For i = 0 To 10
                                    ClipSymp(nClip, nAdd).lthemes(i) = br.ReadInt32
                                Next i
                                ClipSymp(nClip, nAdd).lAudRef = br.ReadInt32
                                ClipSymp(nClip, nAdd).lBmpRef = br.ReadInt32
                                ClipSymp(nClip, nAdd).lVidRef = br.ReadInt32
                                ClipSymp(nClip, nAdd).isrch = br.ReadInt32
                                ClipSymp(nClip, nAdd).bHighlight = br.ReadBoolean
                                ClipSymp(nClip, nAdd).combine = br.ReadString
                                For i = 0 To 4
                                    ClipSymp(nClip, nAdd).lPosn(i) = br.ReadInt32
                                Next i
                                ' Blank rubrics are squeezed out here too, by giving back the
                                ' slot.
                                If Len(ClipSymp(nClip, nAdd).strRubric) = 0 Then
                                    nAdd -= 1
                                Else
                                    arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                    arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                    nSearch = anRubrictoClip.IndexOf(arr)
                                    If nSearch = -1 Then
                                        ' The repertory is reloaded only when the key changes,
                                        ' through the same nScale cache.
                                        If nScale <> ClipSymp(nClip, nAdd).lOrdRef \ 1000000 Then
                                            RepReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43, True)
                                            RationaliseRubricNodes(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43)
                                            nScale = ClipSymp(nClip, nAdd).lOrdRef \ 1000000
                                        End If
                                        Try
                                            If Not IsNothing(aSymptoV43) Then
                                                If String.Compare(GetRepertory(ClipSymp(nClip, nAdd).lOrdRef _
                                                Mod 1000000, ClipSymp(nClip, nAdd).lOrdRef \ 1000000, True).strRubric, ClipSymp(nClip, nAdd).strRubric, True) <> 0 Then
                                                    For j = 0 To aSymptoV43.GetUpperBound(0)
                                                        If String.Compare(aSymptoV43(j).strRubric, ClipSymp(nClip, nAdd).strRubric, True) = 0 Then
                                                            arr.lOrdref = aSymptoV43(j).lOrdRef
                                                            arr.nAdd = aSymptoV43(j).lOrdRefAdd
                                                            anRubrictoClip.Add(arr)
                                                            Exit For
                                                        End If
                                                    Next j
                                                    arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                                    arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                                    If j = aSymptoV43.GetUpperBound(0) + 1 Then anRubrictoClip.Add(arr)
                                                Else
                                                    arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                                    arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                                    anRubrictoClip.Add(arr)
                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    ' The BGGP polarity step is the same as in the V44 branch.
                                    If gnMMExtra.IndexOf("BGGP") > -1 Then
                                        Dim pol(0) As Polarities
                                        If FileExists(sAppPath & "Data\SDP" & Format(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, "00000")) Then
                                            PolarityReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, pol, True)
                                            Array.Sort(pol, New PolSorter)
                                        End If
                                        nSearch = Array.BinarySearch(pol, ClipSymp(nClip, nAdd).lOrdRef, New PolFinder)
                                        If nSearch > -1 Then
                                            os = GetRepertory(pol(nSearch).nTo Mod 1000000 + 1, pol(nSearch).nTo _
                                            \ 1000000, True)
                                            ClipSymp(nClip, nAdd).oPol = os
                                            ReDim ClipSymp(nClip, nAdd).oRem(os.lCrossRef - 1)
                                            For j = 0 To os.lCrossRef - 1
                                                ClipSymp(nClip, nAdd).oRem(j) = GetRemedies(os.iNumRem, j, os.lOrdRef _
                                                \ 1000000, False)
                                            Next j
                                        End If
                                    End If
                                    Try
                                        If ClipSymp(nClip, nAdd).lOrdRef \ 100000000 = 17 OrElse ClipSymp(nClip, nAdd).lOrdRef _
                                  \ 100000000 = 61 Then qItem(ClipSymp(nClip, nAdd).lOrdRef Mod 1000000).Highlight = True
                                    Catch ex As Exception
                                    End Try
                                End If
                                nAdd += 1
                            Next nIndex2
                        Next nClip
                        ' ClipData bounds come from the file, and records keep their raw
                        ' positions.
                        nIndex1 = br.ReadInt32
                        iSymps = br.ReadInt32
                        For nClip = 0 To nIndex1
                            For nIndex2 = 0 To iSymps
                                ClipData(nClip, nIndex2).Counter = br.ReadInt32
                                ClipData(nClip, nIndex2).Book = br.ReadString
                                ClipData(nClip, nIndex2).Chapter = br.ReadString
                                ClipData(nClip, nIndex2).Firstrem = br.ReadInt32
                                ClipData(nClip, nIndex2).Lastrem = br.ReadInt32
                                ClipData(nClip, nIndex2).Weight = br.ReadInt16
                                ClipData(nClip, nIndex2).Elim = br.ReadBoolean
                                ClipData(nClip, nIndex2).Caus = br.ReadBoolean
                                ClipData(nClip, nIndex2).Y = br.ReadSingle
                            Next nIndex2
                        Next nClip

                        iCases = br.ReadInt32
                        ReDim ClipRem(CountInStream(br, iCases))
                        ' No header that reaches this branch is V41 or V42, so this test is false.
                        ' Each remedy is read as two Int32 fields, code and source.
                        If String.Compare(sVersion.ToUpper, "DRAVIRIO CASE FILE V41") = 0 OrElse String.Compare(sVersion.ToUpper, "DRAVIRIO CASE FILE V42") = 0 Then
                            For nIndex1 = 0 To ClipRem.GetUpperBound(0)
                                ClipRem(nIndex1).iAuCt = br.ReadInt32
                                ClipRem(nIndex1).iAuNum = br.ReadInt32
                                ClipRem(nIndex1).iCodeRem = br.ReadInt32
                                ClipRem(nIndex1).iCodeSrc = br.ReadInt32
                                ClipRem(nIndex1).iLibCt = br.ReadInt32
                                ClipRem(nIndex1).iLibNum = br.ReadInt32
                            Next nIndex1
                        Else
                            For nIndex1 = 0 To UBound(ClipRem)
                                ClipRem(nIndex1).iCodeRem = br.ReadInt32
                                ClipRem(nIndex1).iCodeSrc = br.ReadInt32
                            Next nIndex1
                        End If

                        FilterOutNullEntries()

                        ' The combined section is read only if bytes remain after the remedies.
                        If br.BaseStream.Position < br.BaseStream.Length Then
                            s = True
                            nIndex1 = br.ReadInt32
                            If nIndex1 < 1 Then
                                ReDim aCombinedSymp(0)
                                ReDim aCombinedData(0)
                            Else
                                If nIndex1 > 5000000 Then
                                    GoTo Finished1
                                End If
                                ReDim aCombinedSymp(CountInStream(br, nIndex1))
                                For nIndex1 = 0 To nIndex1
                                    aCombinedSymp(nIndex1).Initialize()
                                    ' Combined keys are Int64 here, and the records carry no drug
                                    ' list.
                                    aCombinedSymp(nIndex1).lOrdRef = br.ReadInt64
                                    aCombinedSymp(nIndex1).strRubric = br.ReadString
                                    BreakSymptom(aCombinedSymp(nIndex1).strRubric, aCombinedSymp(nIndex1).sNode, Nothing,
                                    nIndex1, aCombinedSymp(nIndex1).lOrdRef \ 1000000)
                                    aCombinedSymp(nIndex1).iBkPt = br.ReadInt32
                                    aCombinedSymp(nIndex1).iBkSrc = br.ReadInt32
                                    aCombinedSymp(nIndex1).lRemAdd = br.ReadInt32
                                    aCombinedSymp(nIndex1).iNumRem = br.ReadInt32
                                    aCombinedSymp(nIndex1).lCrossRef = br.ReadInt32
                                    For i = 0 To 10
                                        aCombinedSymp(nIndex1).lthemes(i) = br.ReadInt32
                                    Next i
                                    aCombinedSymp(nIndex1).lAudRef = br.ReadInt32
                                    aCombinedSymp(nIndex1).lBmpRef = br.ReadInt32
                                    aCombinedSymp(nIndex1).lVidRef = br.ReadInt32
                                    aCombinedSymp(nIndex1).isrch = br.ReadInt32
                                    aCombinedSymp(nIndex1).bHighlight = br.ReadBoolean
                                    aCombinedSymp(nIndex1).combine = br.ReadString
                                    For i = 0 To 4
                                        aCombinedSymp(nIndex1).lPosn(i) = br.ReadInt32
                                    Next i
                                Next nIndex1
                                ' The first Int32 is discarded; the second sizes aCombinedData.
                                nIndex1 = br.ReadInt32
                                iSymps = br.ReadInt32
                                ReDim aCombinedData(CountInStream(br, iSymps))
                                For nIndex1 = 0 To aCombinedData.GetUpperBound(0)
                                    aCombinedData(nIndex1).Counter = br.ReadInt32
                                    aCombinedData(nIndex1).Book = br.ReadString
                                    aCombinedData(nIndex1).Chapter = br.ReadString
                                    aCombinedData(nIndex1).Firstrem = br.ReadInt32
                                    aCombinedData(nIndex1).Lastrem = br.ReadInt32
                                    aCombinedData(nIndex1).Weight = br.ReadInt16
                                    aCombinedData(nIndex1).Elim = br.ReadBoolean
                                    aCombinedData(nIndex1).Caus = br.ReadBoolean
                                    aCombinedData(nIndex1).Y = br.ReadSingle
                                Next nIndex1
                            End If
                        Else
                            s = False
                            ReDim aCombinedSymp(0), aCombinedData(0)
                        End If
Finished1:
                        iCases = -1
                        ' Same clean-up as at Finished for a file with no combined section.
                        For nIndex1 = 0 To ClipSymp.GetUpperBound(0)
                            For nIndex2 = 0 To ClipSymp.GetUpperBound(1)
                                If Not s Then
                                    If Not bc Then
                                        MsgBox(LocGetStr(ELocGuruStringID.Hardcode177_str))
                                        bc = True
                                    End If
                                    If Len(ClipSymp(nIndex1, nIndex2).combine) > 0 Then ClipSymp(nIndex1, nIndex2).combine = ""
                                End If
                            Next nIndex2
                        Next nIndex1
                    End If

                ' 21-character headers: the same outer order as above, with four-byte unsigned
                ' keys, no drug list, no RuleOut, and a ClipData counter stored as Int16.
                Case 21

                    iCases = CountInStream(br, br.ReadInt32)
                    iSymps = CountInStream(br, br.ReadInt32)

                    For nIndex1 = 0 To iCases
                        Try
                            c = New FrmClip
                            c.clipindex = nIndex1
                            c.Username = gaCBSet(nIndex1).Username
                            c.bShowClipNoRem = gaCBSet(nIndex1).bShowClipNoRem
                            c.Size = gaCBSet(nIndex1).clientsize
                            c.Location = gaCBSet(nIndex1).location
                            c.WindowState = gaCBSet(nIndex1).Windowstate
                            cClipForm.Add(c, "C" & nIndex1)
                        Catch
                        End Try
                    Next nIndex1

                    fDRAVIRIO.TsbRepMultiAn.Enabled = cClipForm.Count > 1
                    ReDim ClipSymp(10, iSymps), ClipData(10, iSymps)
                    ' A one-element placeholder, so the IsNothing test passes before the first
                    ' RepReader call.
                    ReDim aSymptoV43(0)
                    For nClip = 0 To iCases
                        nAdd = 0
                        For nIndex2 = 0 To iSymps
                            ClipSymp(nClip, nAdd).Initialize()
                            ' The unsigned four-byte key is widened to Int64; the key and position
                            ' split is the same as in the other layouts.
                            ClipSymp(nClip, nAdd).lOrdRef = Convert.ToInt64(br.ReadUInt32)
                            ClipSymp(nClip, nAdd).strRubric = br.ReadString
                            BreakSymptom(ClipSymp(nClip, nAdd).strRubric, ClipSymp(nClip, nAdd).sNode, Nothing, nIndex1, ClipSymp(nClip, nAdd).lOrdRef \ 1000000)
                            ClipSymp(nClip, nAdd).iBkPt = br.ReadInt32
                            ClipSymp(nClip, nAdd).iBkSrc = br.ReadInt32
                            ClipSymp(nClip, nAdd).lRemAdd = br.ReadInt32
                            ClipSymp(nClip, nAdd).iNumRem = br.ReadInt32
                            ClipSymp(nClip, nAdd).lCrossRef = br.ReadInt32
                            For i = 0 To 10
                                ClipSymp(nClip, nAdd).lthemes(i) = br.ReadInt32
                            Next i
                            ClipSymp(nClip, nAdd).lAudRef = br.ReadInt32
                            ClipSymp(nClip, nAdd).lBmpRef = br.ReadInt32
                            ClipSymp(nClip, nAdd).lVidRef = br.ReadInt32
                            ClipSymp(nClip, nAdd).isrch = br.ReadInt32
                            ClipSymp(nClip, nAdd).bHighlight = br.ReadBoolean
                            ClipSymp(nClip, nAdd).combine = br.ReadString
                            For i = 0 To 4
                                ClipSymp(nClip, nAdd).lPosn(i) = br.ReadInt32
                            Next i
                            ' Blank rubrics give their slot back as in the 22-character layouts.
                            If Len(ClipSymp(nClip, nAdd).strRubric) = 0 Then
                                nAdd -= 1
                            Else
                                arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                nSearch = anRubrictoClip.IndexOf(arr)
                                ' Keys not yet in anRubrictoClip are resolved with the cached
                                ' repertory and the text-search fallback.
                                If nSearch = -1 Then
                                    If nScale <> ClipSymp(nClip, nAdd).lOrdRef \ 1000000 Then
                                        RepReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43, True)
                                        RationaliseRubricNodes(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43)
                                        nScale = ClipSymp(nClip, nAdd).lOrdRef \ 1000000
                                    End If
                                    Try
                                        If Not IsNothing(aSymptoV43) Then
                                            If String.Compare(GetRepertory(ClipSymp(nClip, nAdd).lOrdRef _
                                            Mod 1000000, ClipSymp(nClip, nAdd).lOrdRef \ 1000000, True).strRubric, ClipSymp(nClip, nAdd).strRubric, True) <> 0 Then
                                                For j = 0 To aSymptoV43.GetUpperBound(0)
                                                    If String.Compare(aSymptoV43(j).strRubric, ClipSymp(nClip, nAdd).strRubric, True) = 0 Then
                                                        arr.lOrdref = aSymptoV43(j).lOrdRef
                                                        arr.nAdd = aSymptoV43(j).lOrdRefAdd
                                                        anRubrictoClip.Add(arr)
                                                        Exit For
                                                    End If
                                                Next j
                                                arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                                arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                                If j = aSymptoV43.GetUpperBound(0) + 1 Then anRubrictoClip.Add(arr)
                                            Else
                                                arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                                arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                                anRubrictoClip.Add(arr)
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                ' Polarity links are attached under BGGP as in the 22-character
                                ' layouts.
                                If gnMMExtra.IndexOf("BGGP") > -1 Then
                                    Dim pol(0) As Polarities
                                    If FileExists(sAppPath & "Data\SDP" & Format(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, "00000")) Then
                                        PolarityReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, pol, True)
                                        Array.Sort(pol, New PolSorter)
                                    End If
                                    nSearch = Array.BinarySearch(pol, ClipSymp(nClip, nAdd).lOrdRef, New PolFinder)
                                    If nSearch > -1 Then
                                        os = GetRepertory(pol(nSearch).nTo Mod 1000000 + 1, pol(nSearch).nTo _
                                        \ 1000000, True)
                                        ClipSymp(nClip, nAdd).oPol = os
                                        ReDim ClipSymp(nClip, nAdd).oRem(os.lCrossRef - 1)
                                        For j = 0 To os.lCrossRef - 1
                                            ClipSymp(nClip, nAdd).oRem(j) = GetRemedies(os.iNumRem, j, os.lOrdRef _
                                            \ 1000000, False)
                                        Next j
                                    End If
                                End If
                                Try
                                    ' The 17/61 highlight rule on qItem also applies in this
                                    ' layout.
                                    If ClipSymp(nClip, nAdd).lOrdRef \ 100000000 = 17 OrElse ClipSymp(nClip, nAdd).lOrdRef _
                              \ 100000000 = 61 Then qItem(ClipSymp(nClip, nAdd).lOrdRef Mod 1000000).Highlight = True
                                Catch ex As Exception
                                End Try
                            End If
                            nAdd += 1
                        Next nIndex2
                    Next nClip
                    nIndex1 = br.ReadInt32
                    iSymps = br.ReadInt32
                    For nClip = 0 To nIndex1
                        For nIndex2 = 0 To iSymps
                            ' The counter is two bytes here, not four as in the 22-character
                            ' layouts, so every later field of the record starts two bytes
                            ' earlier.
                            ClipData(nClip, nIndex2).Counter = br.ReadInt16
                            ClipData(nClip, nIndex2).Book = br.ReadString
                            ClipData(nClip, nIndex2).Chapter = br.ReadString
                            ClipData(nClip, nIndex2).Firstrem = br.ReadInt32
                            ClipData(nClip, nIndex2).Lastrem = br.ReadInt32
                            ClipData(nClip, nIndex2).Weight = br.ReadInt16
                            ClipData(nClip, nIndex2).Elim = br.ReadBoolean
                            ClipData(nClip, nIndex2).Caus = br.ReadBoolean
                            ClipData(nClip, nIndex2).Y = br.ReadSingle
                        Next nIndex2
                    Next nClip

                    ' Highest remedy index, checked against the bytes left before ClipRem is sized
                    ' to index + 1 entries.
                    iCases = br.ReadInt32
                    ReDim ClipRem(CountInStream(br, iCases))
                    ' String.Compare without ignoreCase is case-sensitive. Only the exact text
                    ' "DRAVIRIO Case file v4" gets six-field remedies; any other 17-character header
                    ' is read with two fields per remedy.
                    If String.Compare(sVersion, "DRAVIRIO Case file v4") = 0 Then
                        For nIndex1 = 0 To ClipRem.GetUpperBound(0)
                            ClipRem(nIndex1).iAuCt = br.ReadInt32
                            ClipRem(nIndex1).iAuNum = br.ReadInt32
                            ClipRem(nIndex1).iCodeRem = br.ReadInt32
                            ClipRem(nIndex1).iCodeSrc = br.ReadInt32
                            ClipRem(nIndex1).iLibCt = br.ReadInt32
                            ClipRem(nIndex1).iLibNum = br.ReadInt32
                        Next nIndex1
                    Else
                        For nIndex1 = 0 To UBound(ClipRem)
                            ClipRem(nIndex1).iCodeRem = br.ReadInt32
                            ClipRem(nIndex1).iCodeSrc = br.ReadInt32
                        Next nIndex1
                    End If

                    FilterOutNullEntries()

                    ' The combined section is read only if bytes remain after the remedies.
                    If br.BaseStream.Position < br.BaseStream.Length Then
                        s = True
                        nIndex1 = br.ReadInt32
                        If nIndex1 < 1 Then
                            ReDim aCombinedSymp(0)
                            ReDim aCombinedData(0)
                        Else
                            ' Counts above five million jump to Finished111 and leave the combined
                            ' arrays as they were.
                            If nIndex1 > 5000000 Then
                                GoTo Finished111
                            End If
                            ReDim aCombinedSymp(CountInStream(br, nIndex1))
                            For nIndex1 = 0 To nIndex1
                                aCombinedSymp(nIndex1).Initialize()
                                ' Combined symptoms also use four-byte unsigned keys and carry no
                                ' drug list.
                                aCombinedSymp(nIndex1).lOrdRef = Convert.ToInt64(br.ReadUInt32)
                                aCombinedSymp(nIndex1).strRubric = br.ReadString
                                BreakSymptom(aCombinedSymp(nIndex1).strRubric, aCombinedSymp(nIndex1).sNode, Nothing, nIndex1, aCombinedSymp(nIndex1).lOrdRef \ 1000000)
                                aCombinedSymp(nIndex1).iBkPt = br.ReadInt32
                                aCombinedSymp(nIndex1).iBkSrc = br.ReadInt32
                                aCombinedSymp(nIndex1).lRemAdd = br.ReadInt32
                                aCombinedSymp(nIndex1).iNumRem = br.ReadInt32
                                aCombinedSymp(nIndex1).lCrossRef = br.ReadInt32
                                For i = 0 To 10
                                    aCombinedSymp(nIndex1).lthemes(i) = br.ReadInt32
                                Next i
                                aCombinedSymp(nIndex1).lAudRef = br.ReadInt32
                                aCombinedSymp(nIndex1).lBmpRef = br.ReadInt32
                                aCombinedSymp(nIndex1).lVidRef = br.ReadInt32
                                aCombinedSymp(nIndex1).isrch = br.ReadInt32
                                aCombinedSymp(nIndex1).bHighlight = br.ReadBoolean
                                aCombinedSymp(nIndex1).combine = br.ReadString
                                For i = 0 To 4
                                    aCombinedSymp(nIndex1).lPosn(i) = br.ReadInt32
                                Next i
                            Next nIndex1
                            ' The first Int32 is discarded; the second sizes aCombinedData.
                            nIndex1 = br.ReadInt32
                            iSymps = br.ReadInt32
                            ReDim aCombinedData(CountInStream(br, iSymps))
                            For nIndex1 = 0 To aCombinedData.GetUpperBound(0)
                                ' The combined-data counter is also Int16 in this layout.
                                aCombinedData(nIndex1).Counter = br.ReadInt16
                                aCombinedData(nIndex1).Book = br.ReadString
                                aCombinedData(nIndex1).Chapter = br.ReadString
                                aCombinedData(nIndex1).Firstrem = br.ReadInt32
                                aCombinedData(nIndex1).Lastrem = br.ReadInt32
                                aCombinedData(nIndex1).Weight = br.ReadInt16
                                aCombinedData(nIndex1).Elim = br.ReadBoolean
                                aCombinedData(nIndex1).Caus = br.ReadBoolean
                                aCombinedData(nIndex1).Y = br.ReadSingle
                            Next nIndex1
                        End If
                    Else
                        s = False
                        ReDim aCombinedSymp(0), aCombinedData(0)
                    End If
Finished111:
                    iCases = -1
                    ' Same clean-up as at Finished: one message, then all combine text cleared
                    ' when the file had no combined section.
                    For nIndex1 = 0 To ClipSymp.GetUpperBound(0)
                        For nIndex2 = 0 To ClipSymp.GetUpperBound(1)
                            If Not s Then
                                If Not bc Then
                                    MsgBox(LocGetStr(ELocGuruStringID.Hardcode177_str))
                                    bc = True
                                End If
                                If Len(ClipSymp(nIndex1, nIndex2).combine) > 0 Then ClipSymp(nIndex1, nIndex2).combine = ""
                            End If
                        Next nIndex2
                    Next nIndex1

                ' 18-character headers: four-byte keys, no drug list, two-field remedies, and a
                ' combined-data section stored as a full grid rather than a flat list. This layout
                ' does no qItem highlighting.
                Case 18

                    iCases = CountInStream(br, br.ReadInt32)
                    iSymps = CountInStream(br, br.ReadInt32)

                    For nIndex1 = 0 To iCases
                        Try
                            c = New FrmClip
                            c.clipindex = nIndex1
                            c.Username = gaCBSet(nIndex1).Username
                            c.bShowClipNoRem = gaCBSet(nIndex1).bShowClipNoRem
                            c.Size = gaCBSet(nIndex1).clientsize
                            c.Location = gaCBSet(nIndex1).location
                            c.WindowState = gaCBSet(nIndex1).Windowstate
                            cClipForm.Add(c, "C" & nIndex1)
                        Catch
                        End Try
                    Next nIndex1
                    fDRAVIRIO.TsbRepMultiAn.Enabled = cClipForm.Count > 1
                    ' Grids are sized as in the other layouts, 11 case rows by iSymps + 1 columns.
                    ' aSymptoV43 is not preset here; it is cleared before each lookup below.
                    ReDim ClipSymp(10, iSymps), ClipData(10, iSymps)
                    For nClip = 0 To iCases
                        nAdd = 0
                        For nIndex2 = 0 To iSymps
                            ClipSymp(nClip, nAdd).Initialize()
                            ClipSymp(nClip, nAdd).lOrdRef = Convert.ToInt64(br.ReadUInt32)
                            ClipSymp(nClip, nAdd).strRubric = br.ReadString
                            BreakSymptom(ClipSymp(nClip, nAdd).strRubric, ClipSymp(nClip, nAdd).sNode, Nothing, nIndex1, ClipSymp(nClip, nAdd).lOrdRef \ 1000000)
                            ClipSymp(nClip, nAdd).iBkPt = br.ReadInt32
                            ClipSymp(nClip, nAdd).iBkSrc = br.ReadInt32
                            ClipSymp(nClip, nAdd).lRemAdd = br.ReadInt32
                            ClipSymp(nClip, nAdd).iNumRem = br.ReadInt32
                            ClipSymp(nClip, nAdd).lCrossRef = br.ReadInt32
                            For i = 0 To 10
                                ClipSymp(nClip, nAdd).lthemes(i) = br.ReadInt32
                            Next i
                            ClipSymp(nClip, nAdd).lAudRef = br.ReadInt32
                            ClipSymp(nClip, nAdd).lBmpRef = br.ReadInt32
                            ClipSymp(nClip, nAdd).lVidRef = br.ReadInt32
                            ClipSymp(nClip, nAdd).isrch = br.ReadInt32
                            ClipSymp(nClip, nAdd).bHighlight = br.ReadBoolean
                            ClipSymp(nClip, nAdd).combine = br.ReadString
                            For i = 0 To 4
                                ClipSymp(nClip, nAdd).lPosn(i) = br.ReadInt32
                            Next i
                            ' Blank rubrics give their slot back, so ClipSymp columns hold only
                            ' symptoms with text.
                            If Len(ClipSymp(nClip, nAdd).strRubric) = 0 Then
                                nAdd -= 1
                            Else
                                arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                nSearch = anRubrictoClip.IndexOf(arr)
                                If nSearch = -1 Then
                                    ' aSymptoV43 is cleared before the key check. When the
                                    ' repertory key equals nScale and RepReader is skipped, the
                                    ' IsNothing test below fails and the key is not recorded for
                                    ' this symptom.
                                    aSymptoV43 = Nothing
                                    If nScale <> ClipSymp(nClip, nAdd).lOrdRef \ 1000000 Then
                                        RepReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43, True)
                                        RationaliseRubricNodes(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43)
                                        nScale = ClipSymp(nClip, nAdd).lOrdRef \ 1000000
                                    End If
                                    Try
                                        If Not IsNothing(aSymptoV43) Then
                                            If String.Compare(GetRepertory(ClipSymp(nClip, nAdd).lOrdRef _
                                            Mod 1000000, ClipSymp(nClip, nAdd).lOrdRef \ 1000000, True).strRubric, ClipSymp(nClip, nAdd).strRubric, True) <> 0 Then
                                                For j = 0 To aSymptoV43.GetUpperBound(0)
                                                    If String.Compare(aSymptoV43(j).strRubric, ClipSymp(nClip, nAdd).strRubric, True) = 0 Then
                                                        arr.lOrdref = aSymptoV43(j).lOrdRef
                                                        arr.nAdd = aSymptoV43(j).lOrdRefAdd
                                                        anRubrictoClip.Add(arr)
                                                        Exit For
                                                    End If
                                                Next j
                                                arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                                arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                                If j = aSymptoV43.GetUpperBound(0) + 1 Then anRubrictoClip.Add(arr)
                                            Else
                                                arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                                arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                                anRubrictoClip.Add(arr)
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                ' The BGGP polarity step is the same as in the other layouts.
                                If gnMMExtra.IndexOf("BGGP") > -1 Then
                                    Dim pol(0) As Polarities
                                    If FileExists(sAppPath & "Data\SDP" & Format(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, "00000")) Then
                                        PolarityReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, pol, True)
                                        Array.Sort(pol, New PolSorter)
                                    End If
                                    nSearch = Array.BinarySearch(pol, ClipSymp(nClip, nAdd).lOrdRef, New PolFinder)
                                    If nSearch > -1 Then
                                        os = GetRepertory(pol(nSearch).nTo Mod 1000000 + 1, pol(nSearch).nTo _
                                        \ 1000000, True)
                                        ClipSymp(nClip, nAdd).oPol = os
                                        ReDim ClipSymp(nClip, nAdd).oRem(os.lCrossRef - 1)
                                        For j = 0 To os.lCrossRef - 1
                                            ClipSymp(nClip, nAdd).oRem(j) = GetRemedies(os.iNumRem, j, os.lOrdRef _
                                            \ 1000000, False)
                                        Next j
                                    End If
                                End If
                            End If
                            nAdd += 1
                        Next nIndex2
                    Next nClip
                    nIndex1 = br.ReadInt32
                    iSymps = br.ReadInt32
                    For nClip = 0 To nIndex1
                        For nIndex2 = 0 To iSymps
                            ' The ClipData counter is Int16 here, and there is no RuleOut flag.
                            ClipData(nClip, nIndex2).Counter = br.ReadInt16
                            ClipData(nClip, nIndex2).Book = br.ReadString
                            ClipData(nClip, nIndex2).Chapter = br.ReadString
                            ClipData(nClip, nIndex2).Firstrem = br.ReadInt32
                            ClipData(nClip, nIndex2).Lastrem = br.ReadInt32
                            ClipData(nClip, nIndex2).Weight = br.ReadInt16
                            ClipData(nClip, nIndex2).Elim = br.ReadBoolean
                            ClipData(nClip, nIndex2).Caus = br.ReadBoolean
                            ClipData(nClip, nIndex2).Y = br.ReadSingle
                        Next nIndex2
                    Next nClip

                    ' Highest remedy index, checked against the bytes left; a negative value
                    ' leaves ClipRem empty.
                    iCases = br.ReadInt32
                    ReDim ClipRem(CountInStream(br, iCases))
                    ' Only code and source are stored for each remedy in this layout, so the
                    ' author and library fields stay unset.
                    For nIndex1 = 0 To UBound(ClipRem)
                        ClipRem(nIndex1).iCodeRem = br.ReadInt32
                        ClipRem(nIndex1).iCodeSrc = br.ReadInt32
                    Next nIndex1

                    FilterOutNullEntries()

                    ' The combined section is read only if bytes remain after the remedies.
                    If br.BaseStream.Position < br.BaseStream.Length Then
                        s = True
                        nIndex1 = br.ReadInt32
                        If nIndex1 < 1 Then
                            ReDim aCombinedSymp(0)
                            ReDim aCombinedData(0)
                        Else
                            If nIndex1 > 5000000 Then
                                GoTo Finished12
                            End If
                            ' After the bytes-left check, aCombinedSymp has count + 1 slots,
                            ' filled from index 0.
                            ReDim aCombinedSymp(CountInStream(br, nIndex1))
                            For nIndex1 = 0 To nIndex1
                                aCombinedSymp(nIndex1).Initialize()
                                ' Combined symptoms use four-byte unsigned keys and carry no drug
                                ' list.
                                aCombinedSymp(nIndex1).lOrdRef = Convert.ToInt64(br.ReadUInt32)
                                aCombinedSymp(nIndex1).strRubric = br.ReadString
                                BreakSymptom(aCombinedSymp(nIndex1).strRubric, aCombinedSymp(nIndex1).sNode, Nothing, nIndex1, aCombinedSymp(nIndex1).lOrdRef \ 1000000)
                                aCombinedSymp(nIndex1).iBkPt = br.ReadInt32
                                aCombinedSymp(nIndex1).iBkSrc = br.ReadInt32
                                aCombinedSymp(nIndex1).lRemAdd = br.ReadInt32
                                aCombinedSymp(nIndex1).iNumRem = br.ReadInt32
                                aCombinedSymp(nIndex1).lCrossRef = br.ReadInt32
                                For i = 0 To 10
                                    aCombinedSymp(nIndex1).lthemes(i) = br.ReadInt32
                                Next i
                                aCombinedSymp(nIndex1).lAudRef = br.ReadInt32
                                aCombinedSymp(nIndex1).lBmpRef = br.ReadInt32
                                aCombinedSymp(nIndex1).lVidRef = br.ReadInt32
                                aCombinedSymp(nIndex1).isrch = br.ReadInt32
                                aCombinedSymp(nIndex1).bHighlight = br.ReadBoolean
                                aCombinedSymp(nIndex1).combine = br.ReadString
                                For i = 0 To 4
                                    aCombinedSymp(nIndex1).lPosn(i) = br.ReadInt32
                                Next i
                            Next nIndex1
                            ' Here the first Int32 is the highest case index of a grid and the
                            ' second its highest symptom index. aCombinedData is sized by the
                            ' symptom bound only.
                            nIndex1 = br.ReadInt32
                            iSymps = br.ReadInt32
                            ReDim aCombinedData(CountInStream(br, iSymps))
                            ' The grid is folded into one row. For each symptom column, the first
                            ' record with a non-empty Book is kept, and later ones are read and
                            ' dropped. Example: if case 0 has an empty Book at column 2 and case 1
                            ' has text there, column 2 keeps case 1's record.
                            For nIndex1 = 0 To nIndex1
                                For nIndex2 = 0 To iSymps
                                    oNewClip.Counter = br.ReadInt16
                                    oNewClip.Book = br.ReadString
                                    oNewClip.Chapter = br.ReadString
                                    oNewClip.Firstrem = br.ReadInt32
                                    oNewClip.Lastrem = br.ReadInt32
                                    oNewClip.Weight = br.ReadInt16
                                    oNewClip.Elim = br.ReadBoolean
                                    oNewClip.Caus = br.ReadBoolean
                                    oNewClip.Y = br.ReadSingle
                                    ' And, unlike AndAlso, evaluates both sides. Len of an unset
                                    ' Book is 0, so a slot counts as free until a record with text
                                    ' has been stored in it.
                                    If oNewClip.Book.Length > 0 And Len(aCombinedData(nIndex2).Book) = 0 Then aCombinedData(nIndex2) = oNewClip
                                Next nIndex2
                            Next nIndex1
                        End If
                    Else
                        s = False
                        ReDim aCombinedSymp(0), aCombinedData(0)
                    End If
Finished12:
                    iCases = -1
                    ' Same clean-up as at Finished for a file with no combined section.
                    For nIndex1 = 0 To ClipSymp.GetUpperBound(0)
                        For nIndex2 = 0 To ClipSymp.GetUpperBound(1)
                            If Not s Then
                                If Not bc Then
                                    MsgBox(LocGetStr(ELocGuruStringID.Hardcode177_str))
                                    bc = True
                                End If
                                If Len(ClipSymp(nIndex1, nIndex2).combine) > 0 Then ClipSymp(nIndex1, nIndex2).combine = ""
                            End If
                        Next nIndex2
                    Next nIndex1

                ' Any other header length is taken as the headerless layout.
                Case Else

                    ' The stream is rewound, so the bytes first read as a header and an Int32 are
                    ' read again here as the two counts.
                    br.BaseStream.Position = 0
                    iCases = CountInStream(br, br.ReadInt32)
                    iSymps = CountInStream(br, br.ReadInt32)

                    For nIndex1 = 0 To iCases
                        Try
                            c = New FrmClip
                            c.clipindex = nIndex1
                            c.Username = gaCBSet(nIndex1).Username
                            c.bShowClipNoRem = gaCBSet(nIndex1).bShowClipNoRem
                            c.Size = gaCBSet(nIndex1).clientsize
                            c.Location = gaCBSet(nIndex1).location
                            c.WindowState = gaCBSet(nIndex1).Windowstate
                            cClipForm.Add(c, "C" & nIndex1)
                        Catch
                        End Try
                    Next nIndex1
                    fDRAVIRIO.TsbRepMultiAn.Enabled = cClipForm.Count > 1
                    ReDim ClipSymp(10, iSymps), ClipData(10, iSymps)
                    For nClip = 0 To iCases
                        nAdd = 0
                        For nIndex2 = 0 To iSymps
                            ClipSymp(nClip, nAdd).Initialize()
                            ' Keys are Int32 in this layout and go through the same key and
                            ' position split.
                            ClipSymp(nClip, nAdd).lOrdRef = br.ReadInt32
                            ' Strings here are an Int16 character count followed by that many
                            ' characters. The text is cut at the first NUL, or trimmed if there is
                            ' none. Example: "Fever" stored in ten characters as "Fever" plus five
                            ' NULs gives InStr = 6 and Substring(0, 5) = "Fever".
                            nLen = br.ReadInt16
                            sSymp = New String(br.ReadChars(nLen))
                            lOrdRef = InStr(sSymp, Chr(0), CompareMethod.Text)
                            If lOrdRef > 0 Then
                                ClipSymp(nClip, nAdd).strRubric = sSymp.Substring(0, lOrdRef - 1)
                            Else
                                ClipSymp(nClip, nAdd).strRubric = sSymp.Trim
                            End If
                            BreakSymptom(ClipSymp(nClip, nAdd).strRubric, ClipSymp(nClip, nAdd).sNode, Nothing, nIndex1, ClipSymp(nClip, nAdd).lOrdRef \ 1000000)
                            ClipSymp(nClip, nAdd).iBkPt = br.ReadInt32
                            ClipSymp(nClip, nAdd).iBkSrc = br.ReadInt32
                            ClipSymp(nClip, nAdd).lRemAdd = br.ReadInt32
                            ClipSymp(nClip, nAdd).iNumRem = br.ReadInt32
                            ClipSymp(nClip, nAdd).lCrossRef = br.ReadInt32
                            For i = 0 To 10
                                ClipSymp(nClip, nAdd).lthemes(i) = br.ReadInt32
                            Next i
                            ClipSymp(nClip, nAdd).lAudRef = br.ReadInt32
                            ClipSymp(nClip, nAdd).lBmpRef = br.ReadInt32
                            ClipSymp(nClip, nAdd).lVidRef = br.ReadInt32
                            ClipSymp(nClip, nAdd).isrch = br.ReadInt32
                            ' Booleans are stored as Int16, and any negative value counts as True,
                            ' matching the -1 that classic VB writes for True. A failed read here
                            ' is swallowed.
                            Try
                                ClipSymp(nClip, nAdd).bHighlight = br.ReadInt16 < 0
                            Catch
                            End Try
                            ' The combine text uses the same fixed-width, NUL-cut format as the
                            ' rubric.
                            nLen = br.ReadInt16
                            sSymp = New String(br.ReadChars(nLen))
                            lOrdRef = InStr(sSymp, Chr(0), CompareMethod.Text)
                            If lOrdRef > 0 Then
                                ClipSymp(nClip, nAdd).combine = sSymp.Substring(0, lOrdRef - 1)
                            Else
                                ClipSymp(nClip, nAdd).combine = sSymp.Trim
                            End If
                            For i = 0 To 4
                                ClipSymp(nClip, nAdd).lPosn(i) = br.ReadInt32
                            Next i
                            ' Blank rubrics give their slot back as in the other layouts.
                            If Len(ClipSymp(nClip, nAdd).strRubric) = 0 Then
                                nAdd -= 1
                            Else
                                arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                nSearch = anRubrictoClip.IndexOf(arr)
                                If nSearch = -1 Then
                                    ' Cleared before the key check, as in the 18-character layout,
                                    ' so a repeated repertory key skips resolution.
                                    aSymptoV43 = Nothing
                                    If nScale <> ClipSymp(nClip, nAdd).lOrdRef \ 1000000 Then
                                        RepReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43, True)
                                        RationaliseRubricNodes(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, aSymptoV43)
                                        nScale = ClipSymp(nClip, nAdd).lOrdRef \ 1000000
                                    End If
                                    Try
                                        If Not IsNothing(aSymptoV43) Then
                                            If String.Compare(GetRepertory(ClipSymp(nClip, nAdd).lOrdRef _
                                            Mod 1000000, ClipSymp(nClip, nAdd).lOrdRef \ 1000000, True).strRubric, ClipSymp(nClip, nAdd).strRubric, True) <> 0 Then
                                                For j = 0 To aSymptoV43.GetUpperBound(0)
                                                    If String.Compare(aSymptoV43(j).strRubric, ClipSymp(nClip, nAdd).strRubric, True) = 0 Then
                                                        arr.lOrdref = aSymptoV43(j).lOrdRef
                                                        arr.nAdd = aSymptoV43(j).lOrdRefAdd
                                                        anRubrictoClip.Add(arr)
                                                        Exit For
                                                    End If
                                                Next j
                                                arr.lOrdref = ClipSymp(nClip, nAdd).lOrdRef
                                                arr.nAdd = ClipSymp(nClip, nAdd).lOrdRefAdd
                                                If j = aSymptoV43.GetUpperBound(0) + 1 Then anRubrictoClip.Add(arr)
                                            Else
                                                ' arr still holds the saved key set before IndexOf,
                                                ' so here the saved key is recorded unchanged.
                                                anRubrictoClip.Add(arr)
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                ' The BGGP polarity step is the same as in the other layouts; this
                                ' layout does no qItem highlighting.
                                If gnMMExtra.IndexOf("BGGP") > -1 Then
                                    Dim pol(0) As Polarities
                                    If FileExists(sAppPath & "Data\SDP" & Format(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, "00000")) Then
                                        PolarityReader(ClipSymp(nClip, nAdd).lOrdRef \ 1000000, pol, True)
                                        Array.Sort(pol, New PolSorter)
                                    End If
                                    nSearch = Array.BinarySearch(pol, ClipSymp(nClip, nAdd).lOrdRef, New PolFinder)
                                    If nSearch > -1 Then
                                        os = GetRepertory(pol(nSearch).nTo Mod 1000000 + 1, pol(nSearch).nTo _
                                        \ 1000000, True)
                                        ClipSymp(nClip, nAdd).oPol = os
                                        ReDim ClipSymp(nClip, nAdd).oRem(os.lCrossRef - 1)
                                        For j = 0 To os.lCrossRef - 1
                                            ClipSymp(nClip, nAdd).oRem(j) = GetRemedies(os.iNumRem, j, os.lOrdRef _
                                            \ 1000000, False)
                                        Next j
                                    End If
                                End If
                            End If
                            nAdd += 1
                        Next nIndex2
                    Next nClip
                    nIndex1 = br.ReadInt32
                    iSymps = br.ReadInt32
                    For nClip = 0 To nIndex1
                        For nIndex2 = 0 To iSymps
                            ' ClipData records hold an Int16 counter, fixed-width Book and Chapter
                            ' kept exactly as read (NULs and padding included), Int16-coded flags
                            ' and a Single.
                            ClipData(nClip, nIndex2).Counter = br.ReadInt16
                            nLen = br.ReadInt16
                            sSymp = New String(br.ReadChars(nLen))
                            ClipData(nClip, nIndex2).Book = sSymp
                            nLen = br.ReadInt16
                            sSymp = New String(br.ReadChars(nLen))
                            ClipData(nClip, nIndex2).Chapter = sSymp
                            ClipData(nClip, nIndex2).Firstrem = br.ReadInt32
                            ClipData(nClip, nIndex2).Lastrem = br.ReadInt32
                            ClipData(nClip, nIndex2).Weight = br.ReadInt16
                            ClipData(nClip, nIndex2).Elim = br.ReadInt16 < 0
                            ClipData(nClip, nIndex2).Caus = br.ReadInt16 < 0
                            ' The third flag is not stored in ClipData. When True it sets the
                            ' highlight on the ClipSymp slot at the same raw position.
                            bHighlight = br.ReadInt16 < 0
                            ClipData(nClip, nIndex2).Y = br.ReadSingle
                            If bHighlight Then ClipSymp(nClip, nIndex2).bHighlight = True
                        Next nIndex2
                    Next nClip

                    ' Highest remedy index, then two Int32 fields per remedy: code and source.
                    iCases = br.ReadInt32
                    ReDim ClipRem(CountInStream(br, iCases))
                    For nIndex1 = 0 To UBound(ClipRem)
                        ClipRem(nIndex1).iCodeRem = br.ReadInt32
                        ClipRem(nIndex1).iCodeSrc = br.ReadInt32
                    Next nIndex1

                    FilterOutNullEntries()

                    ' The combined section is read only if bytes remain after the remedies.
                    If br.BaseStream.Position < br.BaseStream.Length Then
                        s = True
                        nIndex1 = br.ReadInt32
                        If nIndex1 < 1 Then
                            ReDim aCombinedSymp(0)
                            ReDim aCombinedData(0)
                        Else
                            ' Counts above five million jump to Finished10 and leave the combined
                            ' arrays as they were.
                            If nIndex1 > 5000000 Then
                                GoTo Finished10
                            End If
                            ReDim aCombinedSymp(CountInStream(br, nIndex1))
                            For nIndex1 = 0 To nIndex1
                                aCombinedSymp(nIndex1).Initialize()
                                ' Combined symptoms use the same Int32 key and fixed-width strings
                                ' as the case symptoms.
                                aCombinedSymp(nIndex1).lOrdRef = br.ReadInt32
                                nLen = br.ReadInt16
                                sSymp = New String(br.ReadChars(nLen))
                                lOrdRef = InStr(sSymp, Chr(0), CompareMethod.Text)
                                If lOrdRef > 0 Then
                                    aCombinedSymp(nIndex1).strRubric = sSymp.Substring(0, lOrdRef - 1)
                                Else
                                    aCombinedSymp(nIndex1).strRubric = sSymp.Trim
                                End If
                                BreakSymptom(aCombinedSymp(nIndex1).strRubric, aCombinedSymp(nIndex1).sNode, Nothing,
                                nIndex1, aCombinedSymp(nIndex1).lOrdRef \ 1000000)
                                aCombinedSymp(nIndex1).iBkPt = br.ReadInt32
                                aCombinedSymp(nIndex1).iBkSrc = br.ReadInt32
                                aCombinedSymp(nIndex1).lRemAdd = br.ReadInt32
                                aCombinedSymp(nIndex1).iNumRem = br.ReadInt32
                                aCombinedSymp(nIndex1).lCrossRef = br.ReadInt32
                                For i = 0 To 10
                                    aCombinedSymp(nIndex1).lthemes(i) = br.ReadInt32
                                Next i
                                aCombinedSymp(nIndex1).lAudRef = br.ReadInt32
                                aCombinedSymp(nIndex1).lBmpRef = br.ReadInt32
                                aCombinedSymp(nIndex1).lVidRef = br.ReadInt32
                                aCombinedSymp(nIndex1).isrch = br.ReadInt32
                                ' An Int16 flag, where a negative value means highlighted.
                                aCombinedSymp(nIndex1).bHighlight = br.ReadInt16 < 0
                                nLen = br.ReadInt16
                                sSymp = New String(br.ReadChars(nLen))
                                lOrdRef = InStr(sSymp, Chr(0), CompareMethod.Text)
                                If lOrdRef > 0 Then
                                    aCombinedSymp(nIndex1).combine = sSymp.Substring(0, lOrdRef - 1)
                                Else
                                    aCombinedSymp(nIndex1).combine = sSymp.Trim
                                End If
                                For i = 0 To 4
                                    aCombinedSymp(nIndex1).lPosn(i) = br.ReadInt32
                                Next i
                            Next nIndex1
                            ' The combined data is a grid again: highest case index, then highest
                            ' symptom index, with aCombinedData sized by the symptom bound.
                            nIndex1 = br.ReadInt32
                            iSymps = br.ReadInt32
                            ReDim aCombinedData(CountInStream(br, iSymps))
                            For nIndex1 = 0 To nIndex1
                                For nIndex2 = 0 To iSymps
                                    oNewClip.Counter = br.ReadInt16
                                    ' Unlike the case data, combined-data Book and Chapter are
                                    ' length-prefixed strings, and the flags are one-byte
                                    ' Booleans.
                                    oNewClip.Book = br.ReadString
                                    oNewClip.Chapter = br.ReadString
                                    oNewClip.Firstrem = br.ReadInt32
                                    oNewClip.Lastrem = br.ReadInt32
                                    oNewClip.Weight = br.ReadInt16
                                    oNewClip.Elim = br.ReadBoolean
                                    oNewClip.Caus = br.ReadBoolean
                                    bHighlight = br.ReadBoolean
                                    oNewClip.Y = br.ReadSingle
                                    ' The highlight flag is applied to aCombinedSymp at the grid's
                                    ' current case index, not at the symptom column.
                                    If bHighlight Then aCombinedSymp(nIndex1).bHighlight = True
                                    ' The same first-non-empty-Book rule as in the 18-character
                                    ' layout folds the grid into one row.
                                    If oNewClip.Book.Length > 0 And Len(aCombinedData(nIndex2).Book) = 0 Then aCombinedData(nIndex2) = oNewClip
                                Next nIndex2
                            Next nIndex1
                        End If
                    Else
                        s = False
                        ReDim aCombinedSymp(0), aCombinedData(0)
                    End If
Finished10:
                    iCases = -1
                    ' Same clean-up as at Finished for a file with no combined section.
                    For nIndex1 = 0 To ClipSymp.GetUpperBound(0)
                        For nIndex2 = 0 To ClipSymp.GetUpperBound(1)
                            If Not s Then
                                If Not bc Then
                                    MsgBox(LocGetStr(ELocGuruStringID.Hardcode177_str))
                                    bc = True
                                End If
                                If Len(ClipSymp(nIndex1, nIndex2).combine) > 0 Then ClipSymp(nIndex1, nIndex2).combine = ""
                            End If
                        Next nIndex2
                    Next nIndex1
            End Select

            ' Reached only when the whole layout was read without an exception, so Repertorise is
            ' enabled only after a complete load.
            fDRAVIRIO.TsddRepertorise.Enabled = True

        Catch ex As Exception
        Finally
            ' Closing the reader also closes the stream it wraps, so the second Close has no
            ' further effect. Both are guarded because either may still be Nothing if opening
            ' failed.
            If Not IsNothing(br) Then br.Close()
            If Not IsNothing(fs) Then fs.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Returns nCount unchanged when it does not exceed the bytes left in the stream; otherwise it
    ''' throws EndOfStreamException, which LoadFile's outer Catch turns into a silent abort. The
    ''' bound is in bytes, not records, so it rejects only counts that could not fit even at one
    ''' byte per record. Example: length 1000 and position 940 leave 60 bytes; 60 passes and 61
    ''' throws. A negative count always passes.
    ''' </summary>
    Private Function CountInStream(ByVal br As BinaryReader, ByVal nCount As Integer) As Integer
        If nCount > br.BaseStream.Length - br.BaseStream.Position Then Throw New EndOfStreamException()
        Return nCount
    End Function


End Module
