' Builds the module-level SrchSymp array of rubrics (Symptom values) that a search shows. It does
' this either by fetching each srchLookup entry from the user or main repertory, or by filtering a
' previously stored Symptom array. It also offers helpers that test rubric text against the search
' terms and that load .ix1 search index files. Chapter and book filters read lOrdRef: lOrdRef \
' 1000000 gives the chapter code and lOrdRef \ 100000000 the book, so 512004567 is chapter 512 in
' book 5. Whenever a Refill routine rebuilds SrchSymp, it shrinks it to the rubrics kept, or to
' one initialized element when none survive. The shared flags bSuppressRubNoRemSrchByAll, bRepFC
' and bSyn change which rubrics count, and Option Compare Text makes the = and <> string
' comparisons here ignore case.
Option Compare Text

Imports System.IO
Imports System.IO.Compression
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Math

Partial Module modSearch
    ''' <summary> Validates Search Rubric against search string_
    ''' </summary>
    Public Function ValidRubric(ByVal r As Symptom, ByVal lRepSearchString As List(Of String), ByVal nMatches As Integer) As Boolean
        ' Checks whether rubric r matches enough search terms. Each term, widened with its
        ' cross-reference synonyms when bSyn is set, scores one hit if r contains any of them. The
        ' result is True when hits equal nMatches, or when an "or"/"oder" word has been seen and
        ' at least one term hit. Example: terms {"head","or","pain"} with nMatches 3: "head" hits
        ' (nm=1), "or" sets bOR, "pain" misses but nm>0 with bOR ends the loop, so True.
        Dim xr_id As Integer

        Dim nm As Integer = 0
        ' Once set, bOR stays True for the rest of the terms, so a single "or" anywhere lets any
        ' one hit satisfy the rubric, including a hit on a term before it.
        Dim bOR As Boolean = False
        For Each s As String In lRepSearchString
            ' The connector words set bOR and are never counted as hits themselves.
            If s.ToLower = "or" OrElse s.ToLower = "oder" Then
                bOR = True
            Else
                Dim lst As New List(Of String)
                lst.Add(s)

                'crossrefs
                If bSyn Then
                    ' Only a non-negative result is treated as an index into aCross.
                    xr_id = FindExactXRef(s)
                    If xr_id > -1 Then
                        ' The cross-reference row is a comma-separated list; each entry is
                        ' lower-cased and added once, but not trimmed, so a space after a comma
                        ' stays part of the entry.
                        Dim sRefBrk() As String = aCross(xr_id).Split(CChar(","))
                        For Each Entry As String In sRefBrk
                            If Not lst.Contains(Entry.ToLower) Then
                                lst.Add(Entry.ToLower)
                            End If
                        Next
                    End If
                End If

                ' One hit per search term, however many of its synonyms match.
                If r.ContainsAny(lst) Then
                    nm += 1
                    If nm >= nMatches Then Exit For
                End If

                ' The second exit covers OR searches: after an "or" word, the first term examined
                ' while nm > 0 ends the scan.
                If nm >= nMatches OrElse (nm > 0 AndAlso bOR) Then
                    Exit For
                End If
            End If
        Next
        ' With nMatches 0 the loop stops after the first term that is not a connector: a
        ' non-matching term gives nm=0 and True, a matching one nm=1 and False.
        If nm = nMatches OrElse (nm > 0 AndAlso bOR = True) Then Return True Else Return False
    End Function


    ''' <summary>Populates the search rubric array, which stores the rubrics which meet search criteria.
    ''' </summary>
    ''' <param name="nChCode"></param>
    ''' <remarks>When new search index is loaded, 0 is submitted</remarks>
    Public Sub RefillSrchSympArray(ByVal nChCode As Integer)

        ' Builds SrchSymp from srchLookup. With nChCode ≥ 0 only entries whose chapter nCh equals
        ' nChCode are used. Each is loaded, swapped for a nearby rubric that actually shows a
        ' search word when needed, re-tagged with the chapter and gathered in al, which is sorted
        ' and copied into SrchSymp. With nChCode < 0 all entries are used when the selected tree
        ' node is the "Whole Repertory" item. Errors are swallowed, so a failure can leave
        ' SrchSymp unchanged or partly filled.
        Dim s, t, nTmp As Integer
        Dim al, alTmp As ArrayList
        Dim r As Symptom
        Dim sl As SLU
        Dim lOrd As Long
        Try
            If nChCode > -1 Then
                If srchLookup.Count > 0 Then
                    ' Sized to the worst case, one slot per lookup entry, then trimmed after the
                    ' loop.
                    ReDim SrchSymp(srchLookup.Count - 1)  'for storaging all valid repertory entries for search index
                    al = New ArrayList
                    alTmp = New ArrayList
                    t = -1
                    If Not IsNothing(srchLookup(0)) Then
                        For nTmp = 0 To srchLookup.Count - 1
                            sl = CType(srchLookup(nTmp), SLU)
                            If nChCode.CompareTo(sl.nCh) = 0 Then
                                ' alTmp remembers lookup entries already handled, so an entry
                                ' equal to an earlier one is loaded only once.
                                If Not alTmp.Contains(sl) Then
                                    t += 1
                                    Try
                                        ' User-added entries (nUserAdd = 1) come only from the
                                        ' user repertory. Other entries prefer a user-repertory
                                        ' version when it has rubric text, and otherwise read the
                                        ' main repertory at position nSc + 1. BreakSymptom runs
                                        ' only on user-repertory rubrics.
                                        If sl.nUserAdd = 1 Then
                                            r = GetUserRepertory(CType(srchLookup(nTmp), SLU)) 'check user repertory
                                            BreakSymptom(r.strRubric, r.sNode, Nothing, 0, sl.nCh) 'build separate nodes
                                        Else
                                            r = GetUserRepertory(CType(srchLookup(nTmp), SLU))
                                            If IsNothing(r) OrElse IsNothing(r.strRubric) Then
                                                r = GetRepertory(CType(srchLookup(nTmp), SLU).nSc + 1, CType(srchLookup(nTmp), SLU).nCh, False)
                                            Else
                                                BreakSymptom(r.strRubric, r.sNode, Nothing, 0, sl.nCh) 'build separate nodes
                                            End If
                                        End If

                                        ' rLookup keeps the rubric found for the entry so it can
                                        ' be restored if no neighbour contains a search word.
                                        Dim rLookup As Symptom = r
                                        ' The entry's own rubric sits at nSc + 1, so this walks
                                        ' backwards from nSc to nSc - 5, then forwards from nSc +
                                        ' 2 to nSc + 10; once r contains a hit word, later
                                        ' iterations leave it alone. Example: nSc 40 reads
                                        ' positions 40 down to 35, then 42 to 50, keeping the
                                        ' first rubric that hits.
                                        For s = sl.nSc To sl.nSc - 5 Step -1 'Get previous rubrics until match found
                                            If Not ContainsHitWord(r) Then
                                                r = GetRepertory(s, CType(srchLookup(nTmp), SLU).nCh, False)
                                            End If
                                        Next

                                        For s = sl.nSc + 2 To sl.nSc + 10 'Get subsequent rubrics until match found
                                            If Not ContainsHitWord(r) Then
                                                r = GetRepertory(s, CType(srchLookup(nTmp), SLU).nCh, False)
                                            End If
                                        Next
                                        ' If none of the 15 neighbours matches, the original
                                        ' rubric is kept instead of the last one read.
                                        If Not ContainsHitWord(r) Then r = rLookup
                                        ' lOrd holds the lOrdRef of the previous entry handled, so
                                        ' this compares each rubric with the one just before it.
                                        If t > 0 Then
                                            If r.lOrdRef = lOrd Then
                                                t -= 1
                                            End If
                                        End If

                                        ' Forces the chapter part of lOrdRef to the lookup entry's
                                        ' chapter while keeping the low six digits: lOrdRef
                                        ' 3004567 with nCh 5 becomes 5 * 1000000 + 4567 = 5004567.
                                        If r.lOrdRef \ 1000000 <> sl.nCh Then r.lOrdRef = sl.nCh * 1000000 + r.lOrdRef Mod 1000000

                                        ' When bSuppressRubNoRemSrchByAll is set, only rubrics
                                        ' with a cross-reference (lCrossRef > 0) or at least one
                                        ' remedy in uRem are kept.
                                        If Not bSuppressRubNoRemSrchByAll Then
                                            al.Add(r)
                                        Else
                                            If r.lCrossRef > 0 OrElse (Not IsNothing(r.uRem) AndAlso r.uRem.Count > 0) Then
                                                al.Add(r)
                                            Else
                                                t -= 1
                                            End If
                                        End If

                                    Catch ex As Exception
                                        ' A failed load or lookup drops only this entry; the loop
                                        ' continues with the next one.
                                        t -= 1
                                    End Try

                                    ' Records the entry as handled and keeps its lOrdRef for the
                                    ' comparison with the next entry.
                                    lOrd = r.lOrdRef
                                    alTmp.Add(sl)
                                End If
                            End If
                        Next
                    End If
                    ' The copy restarts the counter; SrchSymp is filled from al, so al.Count
                    ' decides the final size.
                    t = -1
                    ' Sorted with OrdRefSorter before copying, so this branch's output order no
                    ' longer follows srchLookup.
                    al.Sort(New OrdRefSorter)
                    For Each o As Symptom In al
                        r = o
                        t += 1
                        SrchSymp(t) = r
                    Next

                    ' An empty result still leaves SrchSymp with one initialized element, so this
                    ' path never produces a zero-length array.
                    If al.Count > 0 Then
                        ReDim Preserve SrchSymp(al.Count - 1)
                    Else
                        ReDim SrchSymp(0)
                        SrchSymp(0).Initialize()
                    End If
                End If
            Else 'nChCode < 0
                ' Negative codes take their context from the Tag of the node selected in
                ' TreeView5; no selection throws, the outer Catch swallows it, and SrchSymp stays
                ' as it was.
                Dim rd As RepData = CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData)
                ' If nChCode = where the button was selected from
                'rd.Bookcode = -1 ("Whole Repertory") and -99 ("Indexes")
                If rd.Bookcode = -1 Then
                    ' Unlike the chapter branch, entries go straight into SrchSymp with no
                    ' neighbour search, duplicate check or sorting; a rejected entry decrements t
                    ' so the next entry overwrites its slot. Example: entries A, B, C with C
                    ' rejected leave C in slot 2 while t is 1, and ReDim Preserve SrchSymp(1)
                    ' drops it.
                    If srchLookup.Count > 0 Then
                        ReDim SrchSymp(srchLookup.Count - 1)  'for storaging all valid repertory entries for search index
                        t = -1
                        If Not IsNothing(srchLookup(0)) Then
                            For s = 0 To srchLookup.Count - 1
                                t += 1
                                Try
                                    If CType(srchLookup(s), SLU).nUserAdd = 1 Then
                                        SrchSymp(t) = GetUserRepertory(CType(srchLookup(s), SLU)) 'check user repertory
                                        BreakSymptom(SrchSymp(t).strRubric, SrchSymp(t).sNode, Nothing, 0, CType(srchLookup(s), SLU).nCh) 'build separate nodes
                                    Else
                                        SrchSymp(t) = GetUserRepertory(CType(srchLookup(s), SLU))
                                        If IsNothing(SrchSymp(t)) OrElse IsNothing(SrchSymp(t).strRubric) Then
                                            SrchSymp(t) = GetRepertory(CType(srchLookup(s), SLU).nSc + 1, CType(srchLookup(s), SLU).nCh, False)
                                        Else
                                            BreakSymptom(SrchSymp(t).strRubric, SrchSymp(t).sNode, Nothing, 0, CType(srchLookup(s), SLU).nCh) 'build separate nodes
                                        End If
                                    End If

                                    If SrchSymp(t).lOrdRef \ 1000000 <> CType(srchLookup(s), SLU).nCh Then SrchSymp(t).lOrdRef = CType(srchLookup(s), SLU).nCh * 1000000L + SrchSymp(t).lOrdRef Mod 1000000

                                    ' Rubrics with neither a cross reference nor a remedy are
                                    ' dropped.
                                    If bSuppressRubNoRemSrchByAll Then
                                        ' Continue For skips the chapter-name test for a dropped
                                        ' rubric; the t decrement alone removes it.
                                        If SrchSymp(t).lCrossRef = 0 AndAlso (IsNothing(SrchSymp(t).uRem) OrElse SrchSymp(t).uRem.Count = 0) Then
                                            t -= 1
                                            Continue For
                                        End If
                                    End If

                                    ' With bRepFC set, the rubric's chapter code is looked up in
                                    ' dvChapter and the rubric is kept only when that chapter's
                                    ' name equals schapter, ignoring case; a code missing from
                                    ' dvChapter also drops it.
                                    If bRepFC Then
                                        nTmp = dvChapter.Find(SrchSymp(t).lOrdRef \ 1000000)
                                        If nTmp > -1 Then
                                            If String.Compare(CStr(dvChapter(nTmp)(sChapterName)), schapter, True) <> 0 Then
                                                t -= 1
                                            End If
                                        Else
                                            t -= 1
                                        End If
                                    End If
                                Catch ex As Exception
                                    t -= 1
                                End Try
                            Next
                        End If
                        ' t is the index of the last accepted rubric, so ReDim Preserve
                        ' SrchSymp(t) keeps exactly t + 1 entries; t = -1 means nothing was
                        ' accepted.
                        If t >= 0 Then
                            ReDim Preserve SrchSymp(t)
                        Else
                            ReDim SrchSymp(0)
                            SrchSymp(0).Initialize()
                        End If

                    End If

                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Populates the search rubric array, which stores the rubrics which meet search criteria based on selection method.
    ''' </summary>
    ''' <param name="nChCode"></param>
    ''' <param name="SrchSympStore"></param>
    ''' <remarks>Stored repertory is used</remarks>
    Public Sub RefillSrchSympArray(ByVal nChCode As Integer, ByVal SrchSympStore() As Symptom)

        ' Filters an already built Symptom array instead of reading the repertory. With nChCode ≥
        ' 0 only rubrics whose lOrdRef \ 1000000 equals nChCode are copied; with a negative code
        ' every rubric is. A Nothing store leaves SrchSymp untouched. Suppression here tests
        ' lCrossRef only; remedies are not checked.
        Dim t, s As Integer

        If nChCode > -1 Then
            If Not IsNothing(SrchSympStore) Then
                ReDim SrchSymp(SrchSympStore.GetUpperBound(0)) 'for storaging all valid repertory entries for search index
                t = -1
                For s = 0 To SrchSympStore.GetUpperBound(0)
                    ' Example: lOrdRef 512004567 gives 512, so it is copied only for nChCode 512.
                    If nChCode = SrchSympStore(s).lOrdRef \ 1000000 Then
                        t += 1
                        ' A suppressed rubric's slot is reused by the next match, and any leftover
                        ' past t is cut off by the final ReDim Preserve.
                        SrchSymp(t).Initialize()
                        SrchSymp(t) = SrchSympStore(s)
                        If bSuppressRubNoRemSrchByAll Then
                            If SrchSymp(t).lCrossRef = 0 Then
                                t -= 1 'supresses rubrics that aren't crossrefs, or don't have remedies
                            End If
                        End If
                    End If
                Next
                If t >= 0 Then
                    ReDim Preserve SrchSymp(t)
                Else
                    ReDim SrchSymp(0)
                    SrchSymp(0).Initialize()
                End If
            End If
        Else 'nChCode < 0
            'If nChCode = where the button was selected from
            'rd.Bookcode = -1 ("Whole Repertory") and -99 ("Indexes")
            If Not IsNothing(SrchSympStore) Then
                ' This branch does not consult the tree selection, unlike the lookup-based
                ' overload.
                ReDim SrchSymp(SrchSympStore.GetUpperBound(0)) 'for storaging all valid repertory entries for search index
                t = -1
                For s = 0 To SrchSympStore.GetUpperBound(0)
                    t += 1
                    SrchSymp(t).Initialize()
                    SrchSymp(t) = SrchSympStore(s)

                    If bSuppressRubNoRemSrchByAll Then
                        If SrchSymp(t).lCrossRef = 0 Then
                            t -= 1 'supresses rubrics that aren't crossrefs, or don't have remedies
                        End If
                    End If
                Next

                If t >= 0 Then
                    ReDim Preserve SrchSymp(t)
                Else
                    ReDim SrchSymp(0)
                    SrchSymp(0).Initialize()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Book-level counterpart of RefillSrchSympArray. With nBk ≥ 0, entries are matched on sl.nBk
    ''' and loaded as in the chapter version, but without the neighbour search, the alTmp check or
    ''' sorting, so SrchSymp keeps srchLookup order. A rubric whose lOrdRef equals the previous
    ''' entry's is skipped through SkipIt. With a negative nBk and "Whole Repertory" selected,
    ''' entries are read from the main repertory only. Exceptions are swallowed.
    ''' </summary>
    Public Sub RefillSrchSympArrayBk(ByVal nBk As Integer)
        Try
            Dim r As Symptom
            Dim nTmp As Integer
            Dim s, t As Integer
            Dim al As ArrayList
            Dim sl As SLU 'used to access srch table values
            Dim lOrd As Long
            If nBk > -1 Then
                If srchLookup.Count > 0 Then
                    ReDim SrchSymp(srchLookup.Count - 1)  'for storaging all valid repertory entries for search index
                    al = New ArrayList
                    t = -1
                    If Not IsNothing(srchLookup(0)) Then
                        For nTmp = 0 To srchLookup.Count - 1
                            sl = CType(srchLookup(nTmp), SLU)

                            If nBk.CompareTo(sl.nBk) = 0 Then
                                t += 1
                                Try
                                    If sl.nUserAdd = 1 Then
                                        r = GetUserRepertory(CType(srchLookup(nTmp), SLU)) 'check user repertory
                                        BreakSymptom(r.strRubric, r.sNode, Nothing, 0, sl.nCh) 'build separate nodes
                                    Else
                                        r = GetUserRepertory(CType(srchLookup(nTmp), SLU))
                                        If IsNothing(r) OrElse IsNothing(r.strRubric) Then
                                            r = GetRepertory(CType(srchLookup(nTmp), SLU).nSc + 1, CType(srchLookup(nTmp), SLU).nCh, False)
                                        Else
                                            BreakSymptom(r.strRubric, r.sNode, Nothing, 0, sl.nCh) 'build separate nodes
                                        End If
                                    End If
                                    ' Only consecutive duplicates are caught; a rubric reappearing
                                    ' after a different one is added again. Example: lOrdRefs 7,
                                    ' 7, 8, 7 yield 7, 8, 7.
                                    If t > 0 Then
                                        If r.lOrdRef = lOrd Then
                                            t -= 1
                                            GoTo SkipIt
                                        End If
                                    End If

                                    If r.lOrdRef \ 1000000 <> sl.nCh Then r.lOrdRef = sl.nCh * 1000000 + r.lOrdRef Mod 1000000

                                    If Not bSuppressRubNoRemSrchByAll Then
                                        al.Add(r)
                                    Else
                                        If r.lCrossRef > 0 OrElse (Not IsNothing(r.uRem) AndAlso r.uRem.Count > 0) Then
                                            al.Add(r)
                                        Else
                                            t -= 1
                                        End If
                                    End If
                                Catch ex As Exception
                                    t -= 1
                                End Try
' Reached after a normal pass and after a skip; lOrd is updated so the next entry is compared with
' this rubric.
SkipIt:
                                lOrd = r.lOrdRef
                            End If
                        Next
                    End If
                    ' SrchSymp is filled from al, so its final size is al.Count.
                    t = -1
                    For Each o As Symptom In al
                        r = o
                        t += 1
                        SrchSymp(t) = r
                    Next

                    If al.Count > 0 Then
                        ReDim Preserve SrchSymp(al.Count - 1)
                    Else
                        ReDim SrchSymp(0)
                        SrchSymp(0).Initialize()
                    End If
                End If
            Else 'nBk < 0
                Dim rd As RepData = CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData)
                ' If nBk = where the button was selected from
                'rd.Bookcode = -1 ("Whole Repertory") and -99 ("Indexes")
                If rd.Bookcode = -1 Then
                    If srchLookup.Count > 0 Then
                        ReDim SrchSymp(srchLookup.Count - 1)  'for storaging all valid repertory entries for search index
                        t = -1
                        If Not IsNothing(srchLookup(0)) Then
                            For s = 0 To srchLookup.Count - 1
                                t += 1
                                Try
                                    ' This path ignores the user repertory and reads position nSc
                                    ' + 1 of the main repertory.
                                    SrchSymp(t) = GetRepertory(CType(srchLookup(s), SLU).nSc + 1, CType(srchLookup(s), SLU).nCh, False)

                                    If SrchSymp(t).lOrdRef \ 1000000 <> CType(srchLookup(s), SLU).nCh Then SrchSymp(t).lOrdRef = CType(srchLookup(s), SLU).nCh * 1000000L + SrchSymp(t).lOrdRef Mod 1000000

                                    ' Only lCrossRef is tested here, so a rubric with remedies but
                                    ' no cross-reference is still dropped.
                                    If bSuppressRubNoRemSrchByAll Then
                                        If SrchSymp(t).lCrossRef = 0 Then
                                            t -= 1
                                            Continue For
                                        End If
                                    End If

                                    ' Same chapter-name filter as in RefillSrchSympArray.
                                    If bRepFC Then
                                        nTmp = dvChapter.Find(SrchSymp(t).lOrdRef \ 1000000)
                                        If nTmp > -1 Then
                                            If String.Compare(CStr(dvChapter(nTmp)(sChapterName)), schapter, True) <> 0 Then
                                                t -= 1
                                            End If
                                        Else
                                            t -= 1
                                        End If
                                    End If
                                Catch ex As Exception
                                    t -= 1
                                End Try
                            Next
                        End If
                        If t >= 0 Then
                            ReDim Preserve SrchSymp(t)
                        Else
                            ReDim SrchSymp(0)
                            SrchSymp(0).Initialize()
                        End If

                    End If

                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Store-based book filter: the book is lOrdRef \ 100000000, so lOrdRef 512004567 belongs to
    ''' book 5. Otherwise it behaves like the store-based RefillSrchSympArray, including leaving
    ''' SrchSymp untouched for a Nothing store.
    ''' </summary>
    Public Sub RefillSrchSympArrayBk(ByVal nBk As Integer, ByVal SrchSympStore() As Symptom)
        Dim t, s As Integer
        If nBk > -1 Then
            If Not IsNothing(SrchSympStore) Then
                ReDim SrchSymp(SrchSympStore.GetUpperBound(0)) 'for storaging all valid repertory entries for search index
                t = -1
                For s = 0 To SrchSympStore.GetUpperBound(0)
                    ' Integer division discards the chapter and position digits, leaving only the
                    ' book number.
                    If nBk = SrchSympStore(s).lOrdRef \ 100000000 Then
                        t += 1
                        SrchSymp(t).Initialize()
                        SrchSymp(t) = SrchSympStore(s)
                        If bSuppressRubNoRemSrchByAll Then
                            If SrchSymp(t).lCrossRef = 0 Then
                                t -= 1 'supresses rubrics that aren't crossrefs, or don't have remedies
                            End If
                        End If
                    End If
                Next
                If t >= 0 Then
                    ReDim Preserve SrchSymp(t)
                Else
                    ReDim SrchSymp(0)
                    SrchSymp(0).Initialize()
                End If
            End If
        Else 'nBk < 0
            If Not IsNothing(SrchSympStore) Then
                ReDim SrchSymp(SrchSympStore.GetUpperBound(0)) 'for storaging all valid repertory entries for search index
                t = -1
                For s = 0 To SrchSympStore.GetUpperBound(0)
                    t += 1
                    SrchSymp(t).Initialize()
                    SrchSymp(t) = SrchSympStore(s)

                    If bSuppressRubNoRemSrchByAll Then
                        If SrchSymp(t).lCrossRef = 0 Then
                            t -= 1 'supresses rubrics that aren't crossrefs, or don't have remedies
                        End If
                    End If
                Next

                If t >= 0 Then
                    ReDim Preserve SrchSymp(t)
                Else
                    ReDim SrchSymp(0)
                    SrchSymp(0).Initialize()
                End If
            End If
        End If
    End Sub

    ''' <summary> Serves to find and denote the rubrics, when found, for the Index function
    ''' </summary>
    Public Function ContainsHitWord(ByVal ss As Symptom) As Boolean

        ' Tells whether the rubric text contains any search term as a substring, ignoring case;
        ' the neighbour search in RefillSrchSympArray uses it to pick a rubric. A rubric without
        ' text never matches, while an empty search term matches every rubric that has text.
        If IsNothing(ss.strRubric) Then Return False
        For Each s As String In sRepSearchString
            If ss.strRubric.ToLower.Contains(s.ToLower) Then Return True
        Next
        Return False
    End Function

    ''' <summary>Loads all search index files for optimum results
    ''' </summary>
    Public Sub LoadSearchIndices()
        ' Loads every .ix1 index under sAppPath\Index\ that is not loaded yet. A failure on one
        ' file is ignored so the rest still load. Any other error shows a message naming the
        ' folder and, when possible, the current file. GC.Collect runs afterwards in every case.
        Dim sPath As String = ""
        ' Starts as a one-element array so the Catch block can still read it if Directory.GetFiles
        ' throws, for instance for a missing Index folder.
        Dim sFiles() As String = {""}

        Dim i As Integer
        Try
            sPath = sAppPath & "Index\"
            'make sure all index files are loaded at start up in order to improve searches
            sFiles = Directory.GetFiles(sPath, "*.ix1")
            For i = 0 To sFiles.GetUpperBound(0)
                ' GetFileNameWithoutExtension already removes the final ".ix1"; the Replace calls,
                ' which are case-sensitive, also strip a further ".ix1" or ".IX1" inside the name,
                ' as in "a.ix1.ix1".
                sFiles(i) = IO.Path.GetFileNameWithoutExtension(sFiles(i))
                sFiles(i) = sFiles(i).Replace(".ix1", "")
                sFiles(i) = sFiles(i).Replace(".IX1", "")
                Try
                    If Not ContainsIndex(sFiles(i)) Then
                        AddIndex(sPath, sFiles(i))
                    End If
                Catch
                End Try
            Next

        Catch ex As Exception
            Dim err As New Text.StringBuilder
            err.Append(sPath & vbCrLf)
            err.Append(sFiles.GetUpperBound(0) & " indices" & vbCrLf)
            ' After a completed loop i is one past the last index, so the name is added only when
            ' i still points inside sFiles.
            If Not i > sFiles.GetUpperBound(0) Then
                err.Append(sFiles(i) & vbCrLf)
            End If
            MessageBox.Show(err.ToString, "Load Search Indices")
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Loads one named index from sAppPath\Index\ if it is not already loaded. On a first failure
    ''' it spins for about 2000 ms in a busy loop that occupies the calling thread, then tries once
    ''' more. If that also fails, it shows a message naming the index.
    ''' </summary>
    Public Sub LoadSearchIndices(ByVal sIndex As String)
        If Not ContainsIndex(sIndex) Then
            Try
                AddIndex(sAppPath & "Index\", sIndex)
            Catch ex1 As Exception
                Try
                    'if error most likely due to threading collision, try to add again with slight delay
                    Dim start As Integer = Environment.TickCount
                    ' Environment.TickCount counts milliseconds, so this waits about two seconds
                    ' without yielding.
                    Do Until Environment.TickCount - start >= 2000
                    Loop
                    AddIndex(sAppPath & "Index\", sIndex)
                Catch ex2 As Exception
                    MessageBox.Show("There is a problem loading the index file " & sIndex)
                End Try
            End Try
        End If
    End Sub

End Module
