''' <summary>
''' Supplies IComparer implementations that sort lists of SLU, Symptom, Drug, RemedyList, RepNotes,
''' Polarities and other records, plus matching comparers for binary searching those lists. Sorter
''' comparers receive two elements of the same type. Finder comparers receive a list element as x
''' and a bare search key as y, which is how BinarySearch with an IComparer calls Compare. A finder
''' gives correct results only on a list already ordered by the key it compares. Several comparers
''' for Drug and UserDrug turn iCodeRem Mod 10000 into a name through the shared Remedy list using
''' RLFinder, so Remedy must be sorted by ID first. Some string finders cut the element to the key's
''' length, which turns the search into a prefix match.
''' </summary>
Friend Class ClsCompare
    ''' <summary>
    ''' Orders SLU records by sWord first, then by nBk, nCh, nSc, nPar and nSn, with nW as the last
    ''' tie-breaker, so entries that share a word sit together in that numeric order.
    ''' </summary>
    Friend Class SLUComparer
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim s1 As SLU = DirectCast(x, SLU)
            Dim s2 As SLU = DirectCast(y, SLU)
            ' The word test comes first so that SLUWFinder can binary-search a list sorted with
            ' this comparer; each numeric step returns the raw difference, and only its sign
            ' carries the order.
            If s1.sWord.CompareTo(s2.sWord) <> 0 Then Return s1.sWord.CompareTo(s2.sWord)
            If s1.nBk - s2.nBk <> 0 Then Return s1.nBk - s2.nBk
            If s1.nCh - s2.nCh <> 0 Then Return s1.nCh - s2.nCh
            If s1.nSc - s2.nSc <> 0 Then Return s1.nSc - s2.nSc
            If s1.nPar - s2.nPar <> 0 Then Return s1.nPar - s2.nPar
            If s1.nSn - s2.nSn <> 0 Then Return s1.nSn - s2.nSn
            Return s1.nW.CompareTo(s2.nW)
        End Function

    End Class
    ''' <summary>
    ''' Uses the same numeric key order as SLUComparer but without sWord, giving the order that
    ''' SLUBkFinder and SLURepFinder search against.
    ''' </summary>
    Friend Class SLUBkSorter
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim s1 As SLU = DirectCast(x, SLU)
            Dim s2 As SLU = DirectCast(y, SLU)
            If s1.nBk - s2.nBk <> 0 Then Return s1.nBk - s2.nBk
            If s1.nCh - s2.nCh <> 0 Then Return s1.nCh - s2.nCh
            If s1.nSc - s2.nSc <> 0 Then Return s1.nSc - s2.nSc
            If s1.nPar - s2.nPar <> 0 Then Return s1.nPar - s2.nPar
            If s1.nSn - s2.nSn <> 0 Then Return s1.nSn - s2.nSn
            Return s1.nW.CompareTo(s2.nW)
        End Function
    End Class
    ''' <summary>
    ''' Finder for a list sorted by SLUComparer, where x is the list element and y the word; a hit
    ''' lands on some entry with that word, not necessarily the first one in its run.
    ''' </summary>
    Friend Class SLUWFinder
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim s2 As SLU = DirectCast(x, SLU)
            Dim strSearch As String = CStr(y)
            Return s2.sWord.CompareTo(strSearch)
        End Function
    End Class
    ''' <summary>
    ''' Searches a list sorted by SLUBkSorter for an entry whose nBk equals the Integer key; for
    ''' example, key 5 against an nBk of 7 gives 2, which sends the search to the left.
    ''' </summary>
    Friend Class SLUBkFinder
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim s2 As SLU = DirectCast(x, SLU)
            Dim strSearch As Integer = CInt(y)
            Return s2.nBk - strSearch
        End Function
    End Class
    ''' <summary>
    ''' Takes a full SLU as the probe and applies exactly the SLUBkSorter key order, so an exact
    ''' position can be found in a list sorted by that comparer.
    ''' </summary>
    Friend Class SLURepFinder
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim s1 As SLU = DirectCast(x, SLU)
            Dim s2 As SLU = DirectCast(y, SLU)
            If s1.nBk - s2.nBk <> 0 Then Return s1.nBk - s2.nBk
            If s1.nCh - s2.nCh <> 0 Then Return s1.nCh - s2.nCh
            If s1.nSc - s2.nSc <> 0 Then Return s1.nSc - s2.nSc
            If s1.nPar - s2.nPar <> 0 Then Return s1.nPar - s2.nPar
            If s1.nSn - s2.nSn <> 0 Then Return s1.nSn - s2.nSn
            Return s1.nW.CompareTo(s2.nW)
        End Function
    End Class
    Friend Class AthIndexFinder
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim s1 As String = CStr(x)
            Dim s2 As String = CStr(y)
            ' Compares whole strings after lowercasing both, so "Mind" and "mind" compare equal.
            Return s1.ToLower.CompareTo(s2.ToLower)
        End Function
    End Class
    Friend Class MMIndexFinder
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim s1 As String = CStr(x)
            Dim s2 As String = CStr(y)
            ' Uses the same lowercased whole-string comparison as AthIndexFinder.
            Return s1.ToLower.CompareTo(s2.ToLower)
        End Function
    End Class
    Friend Class SymptomOrdRefComparer
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' Compares the lOrdRef of the Symptom element with a Long key; the list must be
            ' ordered by lOrdRef.
            Dim s1 As Long = DirectCast(x, Symptom).lOrdRef
            Dim s2 As Long = CType(y, Long)
            Return s1.CompareTo(s2)
        End Function
    End Class
    Friend Class SymptomComparer
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim s1 As String = DirectCast(x, Symptom).strRubric.ToLower
            Dim s2 As String = CType(y, String).ToLower
            ' Makes this a prefix match: the rubric is cut to the key's length before comparing,
            ' so with key "head" the rubric "headache" becomes "head" and returns 0, while a
            ' shorter rubric such as "he" stays whole and sorts before the key.
            If s1.Length > s2.Length Then s1 = s1.Substring(0, s2.Length)
            Return s1.CompareTo(s2)
        End Function
    End Class
    Friend Class SymptomNodeComparer
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' Clone gives a separate array, so cutting s1(i) below leaves the Symptom's own sNode
            ' unchanged.
            Dim s1() As String = CType(DirectCast(x, Symptom).sNode.Clone, String())
            ' The key is a path whose levels are separated by "|".
            Dim s2() As String = CType(y, String).Split("|"c)
            Dim i, sz As Integer
            sz = s1.GetUpperBound(0)
            ' Only the levels that both paths have are compared, so a key with fewer levels
            ' matches any node beneath it.
            If sz > s2.GetUpperBound(0) Then sz = s2.GetUpperBound(0)
            For i = 0 To sz
                ' Each level is a lowercased prefix test like SymptomComparer; for key
                ' "Mind|Anger" and sNode {"Mind","Anger, violent"}, the second level is cut to
                ' "Anger" and the result is 0.
                If s1(i).Length > s2(i).Length Then s1(i) = s1(i).Substring(0, s2(i).Length)
                If s1(i).ToLower.CompareTo(s2(i).ToLower) <> 0 Then Return s1(i).ToLower.CompareTo(s2(i).ToLower)
            Next
            ' Reached when every shared level matched.
            Return 0
        End Function
    End Class
    Friend Class DrugFinder
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' Only iCodeRem Mod 10000 is matched, so 31234 yields 1234; a binary search with this
            ' comparer needs the list ordered by that remainder.
            Dim d1 As Integer = DirectCast(x, Drug).iCodeRem Mod 10000
            Dim d2 As Integer = CInt(y)
            Return d1 - d2
        End Function
    End Class
    Friend Class DrugSorter
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' Orders by the full iCodeRem, so the quotient by 10000 dominates and the remainder
            ' only orders codes that have the same quotient.
            Dim d1 As Integer = DirectCast(x, Drug).iCodeRem
            Dim d2 As Integer = DirectCast(y, Drug).iCodeRem
            Return d1 - d2
        End Function
    End Class
    Friend Class StrSrchComparer
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
            Dim s1 As String = CType(x, String)
            Dim s2 As String = CType(y, String)
            If s1.Length > s2.Length Then
                s1 = s1.Substring(0, s2.Length)
            End If
            Return s1.ToLower.CompareTo(s2.ToLower)
        End Function
    End Class
    Friend Class AbbSorter
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
            ' Hyphens become spaces before comparing, so "nat-m" and "nat m" compare equal.
            Dim s1 As String = DirectCast(x, RemSrchRemedy).Abbr.Replace("-", " ")
            Dim s2 As String = DirectCast(y, RemSrchRemedy).Abbr.Replace("-", " ")
            Return s1.CompareTo(s2)
        End Function
    End Class
    Friend Class RLSorter
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
            ' Orders RemedyList by ID, which is the order that RLFinder and every Remedy lookup in
            ' this file rely on.
            Dim r1 As Integer = DirectCast(x, RemedyList).ID
            Dim r2 As Integer = DirectCast(y, RemedyList).ID
            Return r1.CompareTo(r2)
        End Function
    End Class
    Friend Class RLSorterAlpha
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
            ' Compares sRem with String.CompareTo, which follows the current culture and takes
            ' case into account.
            Dim r1 As String = DirectCast(x, RemedyList).sRem
            Dim r2 As String = DirectCast(y, RemedyList).sRem
            Return r1.CompareTo(r2)
        End Function
    End Class
    Friend Class RLFinder
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' Compares element x with an Integer ID key, which lets a Remedy entry be located from
            ' a remedy number.
            Dim r1 As Integer = DirectCast(x, RemedyList).ID
            Dim r2 As Integer = CInt(y)
            Return r1.CompareTo(r2)
        End Function
    End Class
    Friend Class RLFinderAlpha
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim r1 As String = DirectCast(x, RemedyList).sRem
            ' Searches a list ordered by RLSorterAlpha for an exact sRem.
            Dim r2 As String = CStr(y)
            Return r1.CompareTo(r2)
        End Function
    End Class
    Friend Class RLFinderAlphaNoCase
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim r1 As String = DirectCast(x, RemedyList).sRem.ToLower
            ' Both sides are lowercased, so the list must be in an order that agrees with the
            ' lowercased names for the search to land correctly.
            Dim r2 As String = CStr(y.ToLower)
            Return r1.CompareTo(r2)
        End Function
    End Class
    Friend Class RemedyComparerAlpha
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
            ' rC lets the remainder of each Drug's iCodeRem be looked up in Remedy, which must be
            ' sorted by ID.
            Dim rC As New RLFinder
            Dim s1, s2 As String
            ' A negative BinarySearch result means the ID is absent, and the name then becomes "",
            ' which sorts before any non-empty name.
            If Remedy.BinarySearch(CType(x, Drug).iCodeRem Mod 10000, rC) > -1 Then
                ' The same search runs again here to obtain the index.
                s1 = CType(Remedy(Remedy.BinarySearch(CType(x, Drug).iCodeRem Mod 10000, rC)), RemedyList).sRem
            Else
                s1 = ""
            End If
            If Remedy.BinarySearch(CType(y, Drug).iCodeRem Mod 10000, rC) > -1 Then
                s2 = CType(Remedy(Remedy.BinarySearch(CType(y, Drug).iCodeRem Mod 10000, rC)), RemedyList).sRem
            Else
                s2 = ""
            End If
            Return s1.CompareTo(s2)
        End Function
    End Class
    Friend Class RemedyComparerGrade
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
            Dim rC As New RLFinder
            ' The quotient by 10000 is the primary key: iCodeRem 31234 gives 3 and 21234 gives 2.
            Dim h1 As Integer = DirectCast(x, Drug).iCodeRem \ 10000
            Dim h2 As Integer = DirectCast(y, Drug).iCodeRem \ 10000
            Try
                ' Equal quotients fall back to the alphabetical order of the remedy names found
                ' through Remedy.
                If h1 = h2 Then
                    If Remedy.BinarySearch(CType(x, Drug).iCodeRem Mod 10000, rC) > -1 Then
                        If Remedy.BinarySearch(CType(y, Drug).iCodeRem Mod 10000, rC) > -1 Then
                            Dim s1 As String = CType(Remedy(Remedy.BinarySearch(CType(x, Drug).iCodeRem Mod 10000, rC)), RemedyList).sRem
                            Dim s2 As String = CType(Remedy(Remedy.BinarySearch(CType(y, Drug).iCodeRem Mod 10000, rC)), RemedyList).sRem
                            Return s1.CompareTo(s2)
                        Else
                            ' Only x has a name, so it is compared against "" and sorts after y.
                            Return CType(Remedy(Remedy.BinarySearch(CType(x, Drug).iCodeRem Mod 10000, rC)), RemedyList).sRem.CompareTo("")
                        End If
                    Else
                        If Remedy.BinarySearch(CType(y, Drug).iCodeRem Mod 10000, rC) > -1 Then
                            ' Only y has a name, so x sorts first.
                            Return "".CompareTo(CType(Remedy(Remedy.BinarySearch(CType(y, Drug).iCodeRem Mod 10000, rC)), RemedyList).sRem)
                        Else
                            ' Neither ID is in Remedy, so the two count as equal.
                            Return 0
                        End If
                    End If
                Else
                    ' Negating reverses the order so that higher quotients come first: 3 sorts
                    ' before 2.
                    Return 0 - h1.CompareTo(h2)
                End If
            Catch
                ' Any exception during the casts or lookups makes the pair compare equal instead
                ' of stopping the sort.
                Return 0
            End Try
        End Function
    End Class
    Friend Class LetterSort
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
            Dim l1 As String = CStr(x)
            Dim l2 As String = CStr(y)
            ' Plain string comparison that follows the current culture.
            Return l1.CompareTo(l2)
        End Function
    End Class
    Friend Class NRDSort
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
            ' Orders NewRepData by sTextDe.
            Dim l1 As String = DirectCast(x, NewRepData).sTextDe
            Dim l2 As String = DirectCast(y, NewRepData).sTextDe
            Return l1.CompareTo(l2)
        End Function
    End Class
    Friend Class NRDFind
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
            ' Semicolons in the element become commas before comparing, so an element "a; b"
            ' matches the key "a, b"; the key itself is used as given.
            Dim l1 As String = DirectCast(x, NewRepData).sTextDe.Replace(";", ",")
            Dim l2 As String = CStr(y)
            Return l1.CompareTo(l2)
        End Function
    End Class
    Friend Class RepNotesSort
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
            ' Orders by nRubNumber, read as Long.
            Dim l1 As Long = DirectCast(x, RepNotes).nRubNumber
            Dim l2 As Long = DirectCast(y, RepNotes).nRubNumber
            Return l1.CompareTo(l2)
        End Function
    End Class
    Friend Class RepNotesFind
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
            Dim l1 As Long = DirectCast(x, RepNotes).nRubNumber
            ' Finds the element whose nRubNumber equals the Long key in a list sorted by
            ' RepNotesSort.
            Dim l2 As Long = CType(y, Long)
            Return l1.CompareTo(l2)
        End Function
    End Class
    Friend Class VisionarySizeSort
        Implements IComparer

        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim r1 As RCRemedy = CType(x, RCRemedy)
            Dim r2 As RCRemedy = CType(y, RCRemedy)
            ' Sorts by Size ascending; equal sizes are ordered by SRem.
            If r1.Size = r2.Size Then
                Return r1.SRem.CompareTo(r2.SRem)
            Else
                Return r1.Size.CompareTo(r2.Size)
            End If
        End Function
    End Class
End Class
Friend Class HDCompare
    Friend Class HDFinder
        Implements IComparer
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
            ' Compares sNode1 with the key string, taking case into account, so the list must be
            ' ordered by sNode1.
            Dim s1 As String = DirectCast(x, HierData).sNode1
            Dim s2 As String = CStr(y)
            Return s1.CompareTo(s2)
        End Function
    End Class
End Class
Friend Class URxSorter
    Implements IComparer
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements IComparer.Compare
        ' Works like RemedyComparerAlpha but for UserDrug: each iCodeRem Mod 10000 becomes its
        ' Remedy name, or "" when the ID is absent.
        Dim rC As New ClsCompare.RLFinder
        Dim s1 As String = If(Remedy.BinarySearch(CType(x, UserDrug).iCodeRem Mod 10000, rC) > -1, CType(Remedy(Remedy.BinarySearch(CType(x, UserDrug).iCodeRem Mod 10000, rC)), RemedyList).sRem, "")
        Dim s2 As String = If(Remedy.BinarySearch(CType(y, UserDrug).iCodeRem Mod 10000, rC) > -1, CType(Remedy(Remedy.BinarySearch(CType(y, UserDrug).iCodeRem Mod 10000, rC)), RemedyList).sRem, "")
        Return s1.CompareTo(s2)
    End Function
End Class
Friend Class URxFinder
    Implements IComparer
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements IComparer.Compare
        Dim rC As New ClsCompare.RLFinder
        ' Only x's name is looked up through Remedy; it is compared with a name key, so the list
        ' must be in URxSorter order.
        Dim s1 As String = If(Remedy.BinarySearch(CType(x, UserDrug).iCodeRem Mod 10000, rC) > -1, CType(Remedy(Remedy.BinarySearch(CType(x, UserDrug).iCodeRem Mod 10000, rC)), RemedyList).sRem, "")
        Dim s2 As String = CType(y, String)
        Return s1.CompareTo(s2)
    End Function
End Class
Friend Class RxFinder
    Implements IComparer
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements IComparer.Compare
        Dim s1 As String = CType(x, String)
        Dim s2 As String = CType(y, String)
        ' Uses the same case-insensitive prefix match as StrSrchComparer: "Arsenicum" against
        ' "ars" is cut to "Ars" and gives 0.
        If s1.Length > s2.Length Then s1 = s1.Substring(0, s2.Length)
        Return s1.ToLower.CompareTo(s2.ToLower)
    End Function
End Class
Friend Class PolSorter
    Implements IComparer
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements IComparer.Compare
        ' Orders Polarities by nFrom, read as Long.
        Dim l1 As Long = DirectCast(x, Polarities).nFrom
        Dim l2 As Long = DirectCast(y, Polarities).nFrom
        Return l1.CompareTo(l2)
    End Function
End Class
Friend Class PolFinder
    Implements IComparer
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements IComparer.Compare
        Dim s1 As Long = DirectCast(x, Polarities).nFrom
        ' The key is converted with CLng and compared with nFrom, for a list sorted by PolSorter.
        Dim s2 As Long = CLng(y)
        Return s1.CompareTo(s2)
    End Function
End Class
