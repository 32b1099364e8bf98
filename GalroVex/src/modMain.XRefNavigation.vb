' Reads cross-reference records and navigates to a chosen cross-referenced rubric, and also keeps
' the recent case-file list and searches directories for a file. RepReadXRef finds one 20-byte
' record for an ordref in a per-book binary file. ShowXRefList builds the shared asList from
' tXRefData and aXRefPtr, shows an FrmXRef picker and stores the chosen ordref in nXRRub. MoveXRef
' must run after it with the index it returned, because it reads asList(nSelected).nIndex and
' nXRRub to select the chapter node, load the display and reach the rubric. Before navigating,
' MoveXRef pushes the current position onto a four-slot oldHyperC history and rebuilds the Back
' menu from it.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Module modMain

    ''' <summary>
    ''' Finds the record whose chapter code and symptom ref match an ordref. It tries the record's
    ''' own slot first, then a binary search keyed on chapter, then a linear scan. A missing file,
    ''' no match or any exception gives the default XRefData, so callers must test the fields rather
    ''' than expect an error.
    ''' </summary>
    Function RepReadXRef(ByVal nOrdref As Long) As modDeclare.XRefData
        Dim fsXRef As FileStream = Nothing, brXRef As BinaryReader = Nothing
        Try
            ' The ordref packs book, chapter and symptom: for 312045678, nBook = 3, loRc = 312
            ' (book and chapter together) and loSr = 45678.
            Dim nBook As Integer = CInt(nOrdref \ 100000000)
            Dim loRc As Integer = CInt(nOrdref \ 1000000)
            Dim loSr As Integer = CInt(nOrdref Mod 1000000)
            Dim lEntriesCount, LowIndex, MidIdx, nLength As Integer
            Dim trycour, return_val, HighIndex As Integer
            Dim xRec As modDeclare.XRefData

            ' Each book has its own file: book 3 gives Format(300, "00000") = "00300", so the name
            ' is sxr00300.wcx under Data.
            If File.Exists(sAppPath & "Data\" & "sxr" & Format(nBook * 100, "00000") & ".wcx") Then
                fsXRef = New FileStream(sAppPath & "Data\" & "sxr" & Format(nBook * 100, "00000") & ".wcx", FileMode.Open, FileAccess.Read)
            Else
                Exit Function
            End If

            brXRef = New BinaryReader(fsXRef, fEnc)
            ' This holds the file length in bytes, not a record count; each record is 20 bytes,
            ' five Int32 fields in the order read below.
            lEntriesCount = CInt(brXRef.BaseStream.Length)
            ' Symptom ref n is first looked for at byte n * 20, and that slot exists only if it
            ' ends inside the file: loSr 45678 needs at least 913580 bytes.
            If (loSr + 1) * 20 > lEntriesCount Then
                ' No record at that slot; the search below looks for it.
            Else
                brXRef.BaseStream.Position = (loSr * 20)
                xRec.nChapter = brXRef.ReadInt32
                xRec.nSymRef = brXRef.ReadInt32
                xRec.nRefNo = brXRef.ReadInt32
                xRec.nRecNo = brXRef.ReadInt32
                xRec.nEntries = brXRef.ReadInt32
                ' Chapter codes are compared with the book included, so a stored code whose
                ' hundreds differ from nBook keeps only its last two digits under this book: for
                ' book 3, a stored 12 becomes 312.
                If xRec.nChapter \ 100 <> nBook Then xRec.nChapter = (nBook * 100) + xRec.nChapter Mod 100
            End If
            nLength = 20

            ' A direct hit on both fields ends the lookup without searching.
            If (xRec.nSymRef - loSr = 0 And xRec.nChapter - loRc = 0) Then
                RepReadXRef = xRec
                Exit Function
            End If
            trycour = 1
            MidIdx = 1
            LowIndex = 0
            Dim idxJump As Long = brXRef.BaseStream.Length
            ' Upper bound of the search, in records. CInt rounds the division, so it can be one
            ' past the last slot: 1000 bytes gives 50 while the slots run 0 to 49. The end-of-file
            ' check inside the loop stops a read past the end.
            HighIndex = CInt(idxJump / nLength)
            While brXRef.BaseStream.Position < idxJump
                ' An empty range means the chapter is absent, and the default record is returned.
                If LowIndex > HighIndex Then
                    Exit Function
                End If
                ' The binary search compares chapter codes only, so it needs records ordered by
                ' chapter. It stops on any record of the wanted chapter, not necessarily the
                ' wanted symptom.
                MidIdx = (LowIndex + HighIndex) \ 2
                If idxJump < (MidIdx + 1) * 20 Then Exit While
                brXRef.BaseStream.Position = MidIdx * 20
                xRec.nChapter = brXRef.ReadInt32
                xRec.nSymRef = brXRef.ReadInt32
                xRec.nRefNo = brXRef.ReadInt32
                xRec.nRecNo = brXRef.ReadInt32
                xRec.nEntries = brXRef.ReadInt32
                If xRec.nChapter \ 100 <> nBook Then xRec.nChapter = (nBook * 100) + xRec.nChapter Mod 100
                return_val = xRec.nChapter - loRc
                If return_val = 0 Then
                    Exit While
                ElseIf return_val < 0 Then
                    LowIndex = MidIdx + 1
                ElseIf return_val > 0 Then
                    HighIndex = MidIdx - 1
                End If
                trycour += 1
            End While

            ' The search may land directly on the wanted symptom; otherwise MidIdx sits somewhere
            ' inside the chapter's run of records.
            If (xRec.nSymRef - loSr) = 0 Then
                RepReadXRef = xRec
                Exit Function
            End If

            ' Walks back to the start of the chapter's run. While records belong to this chapter
            ' or a later one it steps back; on the first record of an earlier chapter it steps
            ' forward one and stops.
            While True
                If LowIndex > HighIndex Then Exit Function
                brXRef.BaseStream.Position = MidIdx * 20
                xRec.nChapter = brXRef.ReadInt32
                xRec.nSymRef = brXRef.ReadInt32
                xRec.nRefNo = brXRef.ReadInt32
                xRec.nRecNo = brXRef.ReadInt32
                xRec.nEntries = brXRef.ReadInt32
                If xRec.nChapter \ 100 <> nBook Then xRec.nChapter = (nBook * 100) + xRec.nChapter Mod 100
                return_val = xRec.nChapter - loRc
                If return_val = 0 Then
                    MidIdx -= 1
                ElseIf return_val > 0 Then
                    MidIdx -= 1
                ElseIf return_val < 0 Then
                    MidIdx += 1
                    Exit While
                End If
                ' The backward walk stops at slot 1 rather than going below it.
                If MidIdx < 1 Then
                    MidIdx = 1
                    Exit While
                End If
                ' Stops the walk if the next slot would run past the end of the file.
                If idxJump < (MidIdx + 1) * 20 Then Exit While
            End While

            ' Scans forward from the chapter start until the symptom ref matches, a later chapter
            ' begins or the file ends. Every exit without a match returns the default record.
            While True
                If LowIndex > HighIndex Then Return Nothing
                brXRef.BaseStream.Position = MidIdx * 20
                xRec.nChapter = brXRef.ReadInt32
                xRec.nSymRef = brXRef.ReadInt32
                xRec.nRefNo = brXRef.ReadInt32
                xRec.nRecNo = brXRef.ReadInt32
                xRec.nEntries = brXRef.ReadInt32
                If xRec.nChapter \ 100 <> nBook Then xRec.nChapter = (nBook * 100) + xRec.nChapter Mod 100
                If (xRec.nChapter - loRc > 0) Then Exit While

                If (xRec.nSymRef - loSr <> 0) Then
                    MidIdx += 1
                    If idxJump < (MidIdx + 1) * 20 Then Exit While
                Else
                    Return xRec
                End If
            End While
            Return Nothing
        Catch ex As Exception
        Finally
            ' The empty Catch swallows exceptions, so the function then returns the default
            ' XRefData. The stream and the reader are closed here whether or not the lookup
            ' succeeded.
            If Not (IsNothing(fsXRef)) Then fsXRef.Close()
            If Not (IsNothing(brXRef)) Then brXRef.Close()
        End Try
    End Function

    ''' <summary>
    ''' Collects the rubrics reached by the cross-references of tXRefData(a) and shows them in an
    ''' FrmXRef picker placed near (X, Y) on the main panel. It returns the chosen asList index, or
    ''' -1 when nothing is chosen. It also sets nXRRub to the chosen rubric's ordref, or -1, for
    ''' MoveXRef to use.
    ''' </summary>
    Function ShowXRefList(ByVal a As Long, ByVal pSymptomstrRubric As String, ByVal pSymptomlOrdref As Long, ByVal X As Single, ByVal Y As Single) As Integer
        Dim c, myCount As Integer, b, locOD As Integer, thisCh, nId As Integer
        Dim tSy As Symptom, xSy() As Symptom, s, s1 As String, x1 As Integer
        Dim fXRefList As New FrmXRef()
        Try
            b = -1
            ' The entry count of the starting record is passed to GetXRef together with the
            ' symptom's ordref.
            locOD = tXRefData(a).nEntries
            GetXRef(pSymptomlOrdref, locOD, tXRefData)
            ReDim asList(0)
            myCount = -1
            ' Index 0 of aXRefPtr is not used, so the dialog is built only when there is an entry
            ' from index 1 on.
            If (aXRefPtr.GetUpperBound(0) > 0) Then
                ReDim xSy(0)
                With fXRefList
                    .Button1.Visible = True
                    .Text = GetLocalString("Cross References")
                    .lOrdRef = pSymptomlOrdref
                    .sRubric = pSymptomstrRubric
                    ' s1 is the rubric's own "(see ...)" target minus its last two characters:
                    ' "Pain (see Head)." gives "Head)." and then "Head". An empty s1 matches any
                    ' rubric in the chapter search below.
                    If pSymptomstrRubric.ToLower.IndexOf("(see ") > -1 Then s1 = pSymptomstrRubric.Substring(pSymptomstrRubric.ToLower.IndexOf("(see ") + 5) Else s1 = ""
                    If s1.Length > 2 Then s1 = s1.Substring(0, s1.Length - 2)
                    ' tXRefData must hold this ordref's book before reference numbers are matched
                    ' against it, so a different book is loaded first.
                    If (pSymptomlOrdref \ 100000000) <> nLoadedBook Then LoadXRef(CInt((pSymptomlOrdref \ 100000000)), tXRefData)
                    For a = 1 To aXRefPtr.GetUpperBound(0)
                        For c = 1 To tXRefData.GetUpperBound(0)
                            ' Each reference number is matched against tXRefData entries from
                            ' index 1. The first entry whose rubric yields a usable name ends the
                            ' inner loop, so each reference adds at most one list line.
                            If tXRefData(c).nRefNo = aXRefPtr(CInt(a)) Then
                                ' nSymRef is passed plus one to GetRepertory together with the
                                ' stored chapter.
                                tSy = GetRepertory(tXRefData(c).nSymRef + 1, tXRefData(c).nChapter, True)
                                ' A rubric containing "-1" or "1-" is replaced: the whole chapter
                                ' is read and rationalised, and the first rubric whose text
                                ' contains s1, ignoring case, is taken instead.
                                If tSy.strRubric.IndexOf("-1") > -1 Or tSy.strRubric.IndexOf("1-") > -1 Then
                                    RepReader(tXRefData(c).nChapter, xSy, True)
                                    RationaliseRubricNodes(tXRefData(c).nChapter, xSy)
                                    For x1 = 0 To xSy.GetUpperBound(0)
                                        If xSy(x1).strRubric.ToLower.IndexOf(s1.ToLower) > -1 Then
                                            tSy = xSy(x1)
                                            Exit For
                                        End If
                                    Next x1
                                End If
                                ' Only a rubric free of both markers is listed. If the chapter
                                ' search found none, this entry is skipped and the next tXRefData
                                ' entry with the same reference number is tried.
                                If tSy.strRubric.IndexOf("-1") = -1 And tSy.strRubric.IndexOf("1-") = -1 Then
                                    myCount = myCount + 1
                                    ReDim Preserve asList(myCount)
                                    s = tSy.strRubric
                                    ' The display name drops the rubric's own "(" & sSee part and
                                    ' two more characters, the same trimming applied to s1 above.
                                    thisCh = s.ToLower.IndexOf("(" & sSee.ToLower)
                                    If thisCh > -1 Then
                                        s = s.Substring(0, thisCh)
                                        If s.Length > 2 Then s = s.Substring(0, s.Length - 2)
                                    End If
                                    ' A rubric from a chapter other than the loaded one gets that
                                    ' chapter's name as a prefix, taken from column 2 of the
                                    ' dvChapter row found by its key.
                                    If (tSy.lOrdRef \ 1000000) <> nLoadedChapter Then
                                        nId = dvChapter.Find((tSy.lOrdRef \ 1000000))
                                        If nId > -1 Then s = CStr(dvChapter(nId).Item(2)) & "; " & s
                                    End If
                                    asList(myCount).sName = s
                                    asList(myCount).nCount = tSy.lCrossRef
                                    asList(myCount).lOrdref = tSy.lOrdRef
                                    ' nIndex is the tXRefData position; MoveXRef reads it back to
                                    ' find the chapter and symptom slot.
                                    asList(myCount).nIndex = c
                                    Exit For
                                End If
                            End If
                        Next c
                    Next a
                    Cursor.Current = Cursors.Default
                    ' The a and c loop variables are reused as screen coordinates. The form is
                    ' pulled left to stay inside DeskTopRct: a = 900 with width 300 on a 1024-wide
                    ' desktop becomes 724.
                    a = X + fDRAVIRIO.Panel1.Left
                    If (a + .Width) > DeskTopRct.Width Then a = DeskTopRct.Width - .Width
                    c = Y + 1 + fDRAVIRIO.Panel1.Top
                    .SetBounds(CInt(a), c, .Width, .Height)
                    .VScroll1.Value = 0
                    ' myCount is the last list index, so 10 entries give myCount = 9 and a scroll
                    ' maximum of 5; six entries or fewer give no scrolling range.
                    If (myCount - 5) > 0 Then
                        .VScroll1.Maximum = myCount - 4
                    Else
                        .VScroll1.Maximum = 0
                    End If
                    .Command2.Visible = False
                    .Button1.SetBounds(.Command2.Left, 0, 0, 0, BoundsSpecified.X)
                    Try
                        ' An empty list skips the dialog and reports no choice.
                        If myCount = -1 Then .nSelected = -1 Else .ShowDialog()
                    Catch ex As Exception
                        ' The function result has not been assigned yet, so leaving here returns 0
                        ' rather than b.
                        Exit Function
                    End Try
                    b = .nSelected
                    ' nXRRub carries the chosen ordref to MoveXRef, with -1 marking no choice.
                    If .nSelected > -1 Then nXRRub = asList(CInt(.nSelected)).lOrdref Else nXRRub = -1
                    .Close()
                End With
                fXRefList.Hide()
                fDRAVIRIO.TsbUndo.Enabled = True
            End If
        Catch ex As Exception
        Finally
            ' Runs on every path through the Try, including the early exit above, so the form is
            ' disposed.
            fXRefList.Hide()
            fXRefList.Dispose()
        End Try
        ' b stays -1 when aXRefPtr has no entry past index 0, or when an exception occurs before
        ' the selection is read.
        ShowXRefList = b
    End Function

    ''' <summary>
    ''' Navigates the main form to the cross-reference chosen in ShowXRefList, after pushing the
    ''' current position onto the Back history. nSelected must index the current asList, and nXRRub
    ''' must already hold the target ordref.
    ''' </summary>
    Sub MoveXRef(ByVal nSelected As Integer, ByVal strRubric As String) 'XREF
        Dim a, b, c, d, index As Integer, mnuItem As MenuItem
        If nSelected = -1 Then Exit Sub
        With fDRAVIRIO
            ' Slot 3 is dropped and slots 0 to 2 move up one, freeing slot 0 for the current
            ' position; four positions are kept.
            For a = 3 To 1 Step -1
                oldHyperC(a).topMarker = oldHyperC(a - 1).topMarker
                oldHyperC(a).pos = oldHyperC(a - 1).pos
                oldHyperC(a).sText = oldHyperC(a - 1).sText
                oldHyperC(a).rubMarker = oldHyperC(a - 1).rubMarker
            Next a
            ' In compressed mode slot 0 keeps its previous top marker, which was also copied into
            ' slot 1.
            If booCompressRubric Then

            Else
                oldHyperC(0).topMarker = intFirst
            End If
            oldHyperC(0).pos = .TreeView1.SelectedNode
            oldHyperC(0).rubMarker = -1
            ' The last highlighted rubric in the visible range intFirst..intLast becomes the
            ' rubric marker; with none highlighted it stays -1.
            For a = intFirst To intLast
                If recSymptom(a).bHighlight Then
                    oldHyperC(0).rubMarker = a
                End If
            Next a

            oldHyperC(0).sText = strRubric

            ' The Back menu is rebuilt with one item per history slot, in order. Each item is
            ' enabled only when its slot has a saved tree node, and each has its own index
            ' handler.
            .MnuRBBack.MenuItems.Clear()
            mnuItem = New MenuItem()
            mnuItem.Enabled = Not IsNothing(oldHyperC(0).pos)
            With mnuItem
                If .Enabled Then .Text = oldHyperC(0).sText
                AddHandler .Click, AddressOf fDRAVIRIO.MnuRBBackIndex1_Click
                fDRAVIRIO.MnuRBBack.MenuItems.Add(mnuItem)
            End With
            mnuItem = New MenuItem()
            mnuItem.Enabled = Not IsNothing(oldHyperC(1).pos)
            With mnuItem
                If .Enabled Then .Text = oldHyperC(1).sText
                AddHandler .Click, AddressOf fDRAVIRIO.MnuRBBackIndex2_Click
                fDRAVIRIO.MnuRBBack.MenuItems.Add(mnuItem)
            End With
            mnuItem = New MenuItem()
            mnuItem.Enabled = Not IsNothing(oldHyperC(2).pos)
            With mnuItem
                If .Enabled Then .Text = oldHyperC(2).sText
                AddHandler .Click, AddressOf fDRAVIRIO.MnuRBBackIndex3_Click
                fDRAVIRIO.MnuRBBack.MenuItems.Add(mnuItem)
            End With
            mnuItem = New MenuItem()
            mnuItem.Enabled = Not IsNothing(oldHyperC(3).pos)
            With mnuItem
                If .Enabled Then .Text = oldHyperC(3).sText
                AddHandler .Click, AddressOf fDRAVIRIO.MnuRBBackIndex4_Click
                fDRAVIRIO.MnuRBBack.MenuItems.Add(mnuItem)
            End With
            ' Only the top-level node of the loaded book is searched, for a child whose
            ' ChapterCode equals the target chapter. That child is selected, the display is loaded
            ' if the chapter differs, and both loops end.
            d = nLoadedBook
            If nTabCtlIndex <> 1 Then .TabControl2.SelectedIndex = 0
            For a = 0 To .TreeView1.GetNodeCount(False) - 1
                Dim rp As RepData = .TreeView1.Nodes(a).Tag
                c = rp.Bookcode
                If c = d Then
                    If nLoadedBook <> c Then LoadXRef(c, tXRefData)
                    ' Checks that asList(nSelected).nIndex, taken from tXRefData when the list was
                    ' built, still lies within the array.
                    If tXRefData.GetUpperBound(0) >= asList(nSelected).nIndex Then
                        b = 0
                        While b < .TreeView1.Nodes(a).GetNodeCount(False)
                            Dim tSymptom = tXRefData(asList(nSelected).nIndex).nChapter
                            Dim nsp As RepData = .TreeView1.Nodes(a).Nodes(b).Tag
                            If tSymptom = nsp.ChapterCode Then
                                .TreeView1.SelectedNode = .TreeView1.Nodes(a).Nodes(b)
                                If nLoadedChapter <> tXRefData(asList(nSelected).nIndex).nChapter Then .LoadDisplay(CInt(tXRefData(asList(nSelected).nIndex).nChapter))
                                Exit For
                            End If
                            b += 1
                        End While
                    End If
                End If
            Next a
            ' Uncompressed view: the chapter is reloaded and the vertical scrollbar is set to the
            ' target rubric's row.
            If Not booCompressRubric Then
                booCompressRubric = False
                booCompressRubHigh = False
                .FilterRubricData(0)
                .LoadDisplay(CInt(tXRefData(asList(nSelected).nIndex).nChapter))
                ReDim intPage(0)
                ' The stored nSymRef is tried first as the row; if that row does not hold nXRRub,
                ' recSymptom is searched by ordref.
                If tXRefData(asList(nSelected).nIndex).nSymRef <= recSymptom.GetUpperBound(0) Then
                    If recSymptom(CInt(tXRefData(asList(nSelected).nIndex).nSymRef)).lOrdRef = nXRRub Then
                        If tXRefData(asList(nSelected).nIndex).nSymRef <= .VScrollBar1.Maximum Then .VScrollBar1.Value = CInt(tXRefData(asList(nSelected).nIndex).nSymRef)
                    Else
                        Dim compObj1001 As IComparer = New ClsCompare.SymptomOrdRefComparer
                        ' Array.BinarySearch with SymptomOrdRefComparer needs recSymptom ordered
                        ' by lOrdRef. A negative result means no exact match and leads to the walk
                        ' from nSymRef.
                        index = Array.BinarySearch(recSymptom, nXRRub, compObj1001)
                        If index >= 0 Then
                            If index <= .VScrollBar1.Maximum Then .VScrollBar1.Value = index
                        Else
                            If tXRefData(asList(nSelected).nIndex).nSymRef <= .VScrollBar1.Maximum Then
                                Dim lIndex As Long = tXRefData(asList(nSelected).nIndex).nSymRef
                                ' Step down and then up from nSymRef. The view ends on the first
                                ' rubric whose ordref is not below nXRRub, or at an end of the array.
                                While lIndex > 0 AndAlso recSymptom(CInt(lIndex)).lOrdRef > nXRRub
                                    lIndex = lIndex - 1
                                End While
                                While lIndex < recSymptom.GetUpperBound(0) AndAlso recSymptom(CInt(lIndex)).lOrdRef < nXRRub
                                    lIndex = lIndex + 1
                                End While
                                .VScrollBar1.Value = CInt(lIndex)
                            End If
                        End If
                    End If
                Else
                    ' When nSymRef lies past the end of recSymptom, the binary search is the only
                    ' lookup, and nSymRef is the last resort for the scroll value.
                    Dim compObj1002 As IComparer = New ClsCompare.SymptomOrdRefComparer
                    index = Array.BinarySearch(recSymptom, nXRRub, compObj1002)
                    If index >= 0 Then
                        If index <= .VScrollBar1.Maximum Then .VScrollBar1.Value = index
                    Else
                        If tXRefData(asList(nSelected).nIndex).nSymRef <= .VScrollBar1.Maximum Then .VScrollBar1.Value = CInt(tXRefData(asList(nSelected).nIndex).nSymRef)
                    End If
                End If
                .PicDisplay.Refresh()
            Else
                ' Compressed view: the explorer tree is reloaded, and the chapter data too if it
                ' differs, and the rubric is then selected in the hierarchy instead of by
                ' scrolling.
                If tXRefData.GetUpperBound(0) >= asList(nSelected).nIndex Then
                    Dim compObj2001 As IComparer = New ClsCompare.SymptomOrdRefComparer
                    Dim nIdx As Integer
                    If tXRefData(asList(nSelected).nIndex).nSymRef <= LoadRecSymptom.GetUpperBound(0) Then
                        If nLoadedChapter <> tXRefData(asList(nSelected).nIndex).nChapter Then .LoadData(tXRefData(asList(nSelected).nIndex).nChapter)
                        .LoadtvExplorer()
                        If recSymptom(CInt(tXRefData(asList(nSelected).nIndex).nSymRef)).lOrdRef = nXRRub Then
                            .FindRubricinHierarchXRef(recSymptom(CInt(tXRefData(asList(nSelected).nIndex).nSymRef)))
                        Else
                            index = Array.BinarySearch(recSymptom, nXRRub, compObj2001)
                            If index >= 0 Then
                                .FindRubricinHierarchXRef(recSymptom(index))
                            Else
                                ' When neither the slot nor the binary search finds nXRRub, a
                                ' linear scan runs. If it runs off the end, a is the upper bound
                                ' plus one, and nSymRef is used instead.
                                nIdx = recSymptom.GetUpperBound(0)
                                For a = 0 To nIdx
                                    If recSymptom(a).lOrdRef = nXRRub Then Exit For
                                Next a
                                If a > recSymptom.GetUpperBound(0) Then a = CInt(tXRefData(asList(nSelected).nIndex).nSymRef)
                                .FindRubricinHierarchXRef(recSymptom(a))
                            End If
                        End If
                    Else
                        ' Here nSymRef lies past LoadRecSymptom. The rubric is found by binary
                        ' search, else by nSymRef if that fits recSymptom; otherwise nothing is
                        ' selected.
                        index = Array.BinarySearch(recSymptom, nXRRub, compObj2001)
                        If index >= 0 Then
                            .FindRubricinHierarchXRef(recSymptom(index))
                        ElseIf tXRefData(asList(nSelected).nIndex).nSymRef <= recSymptom.GetUpperBound(0) Then
                            .FindRubricinHierarchXRef(recSymptom(CInt(tXRefData(asList(nSelected).nIndex).nSymRef)))
                        End If
                    End If
                End If
                .PnlExplorer.Refresh()
                .PnlExpNode.Refresh()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Records the current SaveFileName: it sets SaveDir and the window title from it, deletes the
    ''' temporary file and adds the name to a recent-files list of at most ten entries, which backs
    ''' MenuItem13.
    ''' </summary>
    Public Sub UpdateCaseFile() 'IS
        Dim a As Integer, s As String
        Dim aMenuItem As MenuItem
        aMenuItem = Nothing
        With fDRAVIRIO
            ' Everything from the first null character on is dropped, so a null-padded name yields
            ' a usable path.
            If InStr(SaveFileName, vbNullChar, CompareMethod.Text) > 0 Then SaveFileName = SaveFileName.Substring(0, SaveFileName.IndexOf(ControlChars.NullChar))
            s = System.IO.Path.GetDirectoryName(SaveFileName)
            If Not s.EndsWith("\") Then s = s & "\"
            ' SaveDir changes only when the directory exists, and the next line makes it end in a
            ' backslash either way.
            If Len(Dir(s, FileAttribute.Directory)) > 0 And Len(s) > 0 Then SaveDir = s
            If Not SaveDir.EndsWith("\") Then SaveDir = SaveDir & "\"
            If IO.File.Exists(TempSaveDir & sTempFile) Then IO.File.Delete(TempSaveDir & sTempFile)

            .PicClips.Refresh()
            .Text = "Main - " & Dir(SaveFileName)
            ' InStr is one-based, so a match at Len - 3 means the title ends in .cdt: "Main -
            ' a.cdt" has length 12 and its match at 9, leaving "Main - a".
            If InStr(.Text, ".cdt", CompareMethod.Text) = Len(.Text) - 3 Then .Text = .Text.Substring(0, Len(.Text) - 4)
            For a = 0 To sOpenFileList.Count - 1
                ' A file already in the list, compared case-insensitively, leaves both the list
                ' and the menu unchanged. SaveDir ends in "\", a chosen name may have "/" (Linux).
                If (StrComp((SaveDir & sOpenFileList(a)).Replace("/", "\"), SaveFileName.Replace("/", "\"), CompareMethod.Text) = 0) Then
                    Exit Sub
                End If
            Next a
            'do the list
            a = sOpenFileList.Count
            ' Trimming to nine before adding keeps at most ten names, dropping the oldest from the
            ' front; this runs only for a name not already listed.
            While sOpenFileList.Count > 9
                sOpenFileList.RemoveAt(0)
            End While
            ' Names are stored relative to SaveDir: with SaveDir C:\Cases\ (9 characters),
            ' C:\Cases\smith.cdt is stored as smith.cdt.
            sOpenFileList.Add(Mid(SaveFileName, Len(SaveDir) + 1))
            ' The menu is rebuilt from the list in order, each item opening its case through
            ' OpenNamedcase.
            .MenuItem13.MenuItems.Clear()
            For a = 0 To sOpenFileList.Count - 1
                aMenuItem = New MenuItem()
                aMenuItem.Text = sOpenFileList(a)
                aMenuItem.Visible = True
                AddHandler aMenuItem.Click, AddressOf .OpenNamedcase
                .MenuItem13.MenuItems.Add(aMenuItem)
            Next a
        End With
    End Sub

    ''' <summary>
    ''' Depth-first search below sDir for a directory that directly contains sfile; sDir itself is
    ''' not checked. Each subdirectory is tested before its own subtree, and the first hit in
    ''' GetDirectories order is returned, with "" meaning none. Exceptions from listing a directory
    ''' pass to the caller.
    ''' </summary>
    Function FindCalveviosFile(ByVal sDir As String, ByVal sfile As String) As String
        Dim a = IO.Directory.GetDirectories(sDir)
        For Each directory As String In a
            If IO.File.Exists(directory & IO.Path.DirectorySeparatorChar & sfile) Then
                Return directory
            End If
            Dim s As String = FindCalveviosFile(directory, sfile)
            If s.Length > 0 Then Return s
        Next
        Return ""
    End Function
End Module
