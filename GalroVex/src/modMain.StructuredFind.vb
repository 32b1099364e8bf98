Option Compare Text

Imports PVS.MediaPlayer
Imports C1.C1Zip
Imports System.Runtime.InteropServices

Partial Module modMain

    ''' <summary>
    ''' Finds the next rubric that matches all five search boxes, in recSymptom on the repertory tab
    ''' or in SrchSymp on the symptom tab. It sets intFirst to that rubric and scrolls
    ''' fDRAVIRIO.VScrollBar1 to it. lngSearch is passed ByVal, so the caller sees the result only
    ''' through intFirst and the scroll bar. Srchorder is the Step of every scan loop, so it must be
    ''' 1 or -1.
    ''' </summary>
    Public Sub TextFind(ByVal Index As Integer, ByVal lngSearch As Integer, ByVal Srchorder As Integer, ByVal fs As FrmStrSrch, ByVal bPosition As Boolean, ByVal bIgnoreNoRem As Boolean)
        'PARAMS--------------------------------------------------------------------------------------
        'Index - index of last textbox reached
        'lngSearch - starting position
        'SrchOrder - direction to search (1 = forward, -1 = backwards)
        'fs - the search form holding the five search text boxes
        'bPosition - search rubrics starting with search string if true, else find rubrics containing
        'search string
        '--------------------------------------------------------------------------------------------

        Dim intIndex As Integer 'used as a counter and is an index in the search strings
        Dim intRubIndex As Integer 'used as a counter and is an index in the rubric strings
        Dim intStartAt As Integer 'used to do the normal/reverse search
        Dim intSymptoms As Integer 'holds the number of symptom entries to be checked against
        Dim strSearch As String ' holds the search string
        Dim bPolyflag() As Boolean 'this is used to store the result of each comparison
        Dim intCount As Integer 'this is used as a flag to indicate whether we have a match
        Dim intPosn As Integer
        Dim intPosnLast As Integer
        Dim intStrLen As Integer
        Dim strWord() As String 'holds each word in the rubric when doing full text search
        Dim intWordMatch As Integer
        Dim Sep() As Char
        Dim subComp As New ClsCompare.SymptomComparer 'this is used to sort the rubrics in same manner as Binary Search requires
        Dim intWord As Integer
        Dim nWordCount As Integer
        Dim strText As String

        Dim strSrch() As String 'array of search strings
        Sep = " ;".ToCharArray

        Cursor.Current = Cursors.WaitCursor

        'define the # of potential search text boxes
        nWordCount = -1

        ' nWordCount is always 4 here: five boxes, indexes 0 to 4. Every array and loop below uses
        ' that bound.
        If nWordCount = -1 Then nWordCount = 4 'five search boxes: indexes 0 to 4

        'if index is less than zero set it to zero
        If Index < 0 Then Index = 0

        'get last non-empty search box
        While Len(FsText(fs, Index)) = 0
            Index = Index - 1
            If Index < 0 Then Exit While
        End While
        ' FsText returns "" above index 4, so an oversized Index walks down too. When every box is
        ' empty, Index ends at 0.
        If Index < 0 Then Index = 0

        ReDim bPolyflag(nWordCount)
        ReDim strSrch(nWordCount)

        'load the strSrch with the search strings
        For intIndex = 0 To nWordCount
            strSrch(intIndex) = FsText(fs, intIndex)
        Next intIndex

        If nTabCtlIndex = eTabCtl.REPERT Then 'if repertory form

            intFirst = -1
            'this affects how the search is done - if searching forwards then
            'the last item searched will be the last item available
            'if searching backwards then the last item searched will be
            'the first item in the index
            If Srchorder = 1 Then 'forward in time
                intStartAt = lngSearch
                intSymptoms = recSymptom.GetUpperBound(0)
            Else
                intStartAt = lngSearch
                intSymptoms = 0
                If intSymptoms < 0 Then intSymptoms = recSymptom.GetUpperBound(0)
                ' A backward search with a negative start begins at the last record and runs down
                ' to 0.
                If intStartAt < 0 Then intStartAt = recSymptom.GetUpperBound(0)
            End If

            If bPosition = True Then
                'search rubrics starting with the string,

                intPosnLast = 1

                'first check if direct hit
                'this is only if we are going forward as it will always find the first hit going backwards
                Try
                    ' BinarySearch on recSymptom is valid only while the array is sorted in the
                    ' order SymptomComparer defines. A miss returns a negative number, which skips
                    ' the sequential search below and leaves the scan starting at 0. An exception
                    ' leaves intStartAt at 0.
                    If intStartAt = 0 Then
                        intStartAt = Array.BinarySearch(recSymptom, strSrch(0), subComp)
                        If intStartAt >= 0 Then
                            ' GetFirstEntry returns the rubric just before the first one starting
                            ' with strSrch(0), so the scan begins one entry early. That entry is
                            ' tested like any other.
                            intStartAt = GetFirstEntry(recSymptom, strSrch(0), intStartAt)
                        End If
                    End If
                Catch ex As Exception
                    'ignore error
                End Try

                ' search from start, maybe too slow.
                If intStartAt = 0 Then intStartAt = FindRubricPartialSeq(recSymptom, fs.Text0.Text, 0)
                If intStartAt < 0 Then intStartAt = 0
                ' Past the last rubric no rubric starts with box 0, so a backward search has none to scan.
                If Srchorder < 0 AndAlso intStartAt > recSymptom.GetUpperBound(0) Then intStartAt = -1

                'intstartat is the index of the symptom record to be checked
                For intIndex = intStartAt To intSymptoms Step Srchorder
                    intPosnLast = 0 'set position marker - searching from beginning of search text

                    'set search flag to zero
                    For intCount = 0 To nWordCount
                        bPolyflag(intCount) = False
                    Next intCount
                    'load the local string with the search rubric
                    strText = recSymptom(intIndex).strRubric

                    ' Only the first "(" and the first ")" are used, and only when ")" comes after
                    ' "(". The space after ")" is kept, so the words on both sides stay apart. Any
                    ' text after "(see" is never matched.
                    If (strText.IndexOf(")") > strText.IndexOf("(")) And (strText.IndexOf("(") > -1) Then
                        strText = strText.Substring(0, strText.IndexOf("(")).Trim & strText.Substring(strText.IndexOf(")") + 1).TrimEnd
                    End If

                    'split rubric into words, To get First word only simply strip off all following words
                    If strText.ToLower.IndexOf("(see") > -1 Then
                        'we only need to check the part of the rubric that comes before this statement;
                        strWord = strText.Substring(0, strText.ToLower.IndexOf("(see")).Trim.Split(Sep)
                    Else : strWord = strText.Split(Sep)
                    End If

                    ' Splitting on " ;" leaves empty entries for adjacent separators: "HEAD; PAIN"
                    ' gives "HEAD", "", "PAIN". Only non-empty words are kept, so word positions
                    ' line up with box positions.
                    Dim arw(0) As String
                    intWord = -1
                    For intRubIndex = 0 To strWord.GetUpperBound(0)
                        'make array of words
                        If strWord(intRubIndex).Length > 0 Then
                            intWord = intWord + 1
                            ReDim Preserve arw(intWord)
                            arw(intWord) = strWord(intRubIndex)
                        End If
                    Next

                    ' This pads with Nothing up to five entries, or drops words after the fifth,
                    ' so strWord always has indexes 0 to nWordCount.
                    ReDim Preserve arw(nWordCount)
                    strWord = arw

                    'intcount is the number of search words that matched
                    intCount = 0
                    ' Box k is compared only with word k of the rubric, as a case-insensitive
                    ' prefix. Boxes "hea" and "pain" match "Head pain" but not "Pain head". An
                    ' empty box always passes, and the first failing box ends the check.
                    For intWord = 0 To nWordCount
                        'setup local str
                        strSearch = strSrch(intWord)
                        'assign search string length
                        intStrLen = strSearch.Length
                        If intStrLen = 0 Then
                            'length of search text = 0
                            bPolyflag(intWord) = True
                            intCount = intCount + 1
                        Else
                            'this is normal text search
                            'Check if word exists and if so compare.
                            If intWord <= strWord.GetUpperBound(0) Then
                                ' intstrLen is the length of the search string 1,2,3,etc
                                If Not IsNothing(strWord(intWord)) Then
                                    ' Slots padded by the ReDim above are Nothing when the rubric
                                    ' has fewer than five words.
                                    If strWord(intWord).Length >= intStrLen Then
                                        If String.Compare(strWord(intWord).Substring(0, intStrLen), strSearch, True) = 0 Then
                                            bPolyflag(intWord) = True
                                            intCount = intCount + 1
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        If bPolyflag(intWord) = False Then
                            Exit For
                        End If
                    Next intWord
                    If intCount = nWordCount + 1 Then
                        ' With bIgnoreNoRem set, only rubrics whose lCrossRef is above 0 end the
                        ' scan. This branch has no RubCrossRef fallback.
                        If bIgnoreNoRem = False Or recSymptom(intIndex).lCrossRef > 0 Then
                            intFirst = intIndex
                            Exit For
                        End If
                    End If
                Next intIndex

            Else

                'search for text contained within the rubric
                intPosnLast = 1

                'first check if direct hit
                'this is only if we are going forward as it will always find the first hit going backwards
                Try
                    If intStartAt = 0 Then
                        intStartAt = Array.BinarySearch(recSymptom, strSrch(0), subComp)
                        ' A miss is forced to 0, so GetFirstEntry is then called from 0. It
                        ' returns 0 when rubric 0 sorts before the text, which triggers the
                        ' sequential search. It returns -1 otherwise, which skips that search and
                        ' starts at 0.
                        If intStartAt < 0 Then intStartAt = 0
                        If intStartAt >= 0 Then
                            intStartAt = GetFirstEntry(recSymptom, strSrch(0), intStartAt)
                        End If
                    End If
                Catch ex As Exception
                    'ignore
                End Try

                ' might be too slow!
                If intStartAt = 0 Then intStartAt = FindRubricPartialSeq(recSymptom, strSrch(0), 0)

                If intStartAt < 0 Then intStartAt = 0
                If Srchorder < 0 AndAlso intStartAt > recSymptom.GetUpperBound(0) Then intStartAt = -1

                For intIndex = intStartAt To intSymptoms Step Srchorder

                    intPosnLast = 0
                    Dim strcomparer As New ClsCompare.StrSrchComparer

                    'set search flag to zero
                    For intCount = 0 To nWordCount
                        bPolyflag(intCount) = False
                    Next intCount
                    strText = recSymptom(intIndex).strRubric

                    If (strText.IndexOf(")") > strText.IndexOf("(")) And (strText.IndexOf("(") > -1) Then
                        strText = strText.Substring(0, strText.IndexOf("(")).Trim & strText.Substring(strText.IndexOf(")") + 1).TrimEnd
                    End If

                    'split rubric into words, To get First word only simply strip off all following words
                    If strText.ToLower.IndexOf("(see") > -1 Then
                        'we only need to check the part of the rubric that comes before this statement;
                        strWord = strText.Substring(0, strText.ToLower.IndexOf("(see")).Trim.Split(Sep)
                    Else : strWord = strText.Split(Sep)
                    End If

                    ' BinarySearch below needs strWord sorted in an order consistent with
                    ' StrSrchComparer. Array.Sort uses the default comparer, so the two orders
                    ' must agree. Empty entries from adjacent separators are kept here.
                    Array.Sort(strWord)

                    'loop through each search text box
                    For intCount = 0 To nWordCount
                        strSearch = strSrch(intCount)

                        If strSearch.Length = 0 Then
                            bPolyflag(intCount) = True
                        Else
                            ' Word order does not matter in this branch. A box matches if
                            ' StrSrchComparer finds it among any of the rubric's words.
                            If Array.BinarySearch(strWord, strSearch, strcomparer) > -1 Then
                                bPolyflag(intCount) = True
                                intWordMatch = intWordMatch + 1
                            End If
                        End If
                        If bPolyflag(intCount) = False Then Exit For
                    Next intCount

                    intCount = 0
                    For intWord = 0 To nWordCount
                        If bPolyflag(intWord) = True Then intCount = intCount + 1
                    Next intWord

                    If intCount = nWordCount + 1 Then
                        If bIgnoreNoRem = False Or recSymptom(intIndex).lCrossRef > 0 Then
                            intFirst = intIndex
                            Exit For
                        End If

                        ' A rubric without its own cross reference still counts if RubCrossRef
                        ' accepts its lOrdRef cut to the low six digits: 2001234 Mod 1000000 =
                        ' 1234. This is tried only when tXRefData has more than one element.
                        If bIgnoreNoRem = True And recSymptom(intIndex).lCrossRef = 0 Then
                            If tXRefData.GetUpperBound(0) > 0 Then
                                If RubCrossRef(recSymptom(intIndex).lOrdRef Mod 1000000) = True Then
                                    intFirst = intIndex
                                    Exit For
                                End If
                            End If
                        End If
                    End If

                Next intIndex

                ' intFirst stays -1 until a rubric is accepted, so this substring fallback runs only
                ' when the word search found nothing.
                If intFirst < 0 Then
                    intPosnLast = 1
                    For intIndex = intStartAt To intSymptoms Step Srchorder
                        intPosnLast = 0
                        For intCount = 0 To nWordCount
                            bPolyflag(intCount) = False
                        Next intCount
                        For intCount = 0 To nWordCount
                            strSearch = strSrch(intCount)
                            If strSearch.Length = 0 Then
                                bPolyflag(intCount) = True
                            Else
                                ' InStr is 1-based. intPosnLast is reset per rubric but not per
                                ' box, so each later box must be found to the right of where the
                                ' previous box matched; the boxes must appear in order.
                                intPosn = InStr(intPosnLast + 1, recSymptom(intIndex).strRubric.ToUpper, strSearch.ToUpper)
                                While intPosn > intPosnLast
                                    ' A hit at position 1 is taken for any box. A later hit is
                                    ' taken for the boxes after the first, where it starts a
                                    ' word.
                                    If intPosn = 1 Then
                                        intPosnLast = intPosn
                                        bPolyflag(intCount) = True
                                        Exit While
                                    Else
                                        If intPosn > 1 And intCount > 0 Then
                                            ' Substring(intPosn - 2, 1) is the character just
                                            ' before the 1-based hit, so the hit must start a
                                            ' word. HEAD in "PAIN, HEAD" passes because a space
                                            ' comes before it; in "FOREHEAD" it fails because E
                                            ' comes before it. Option Compare Text makes this Like
                                            ' test case-insensitive.
                                            If recSymptom(intIndex).strRubric.Substring(intPosn - 2, 1) Like "[!a-zA-Z]" Then
                                                intPosnLast = intPosn
                                                bPolyflag(intCount) = True
                                                Exit While
                                            End If
                                        End If
                                    End If
                                    ' A rejected hit moves intPosnLast on, so InStr looks for the
                                    ' next occurrence. The loop ends when InStr returns 0.
                                    intPosnLast = intPosn
                                    intPosn = InStr(intPosnLast + 1, recSymptom(intIndex).strRubric.ToUpper, strSearch.ToUpper)
                                End While
                            End If
                            If bPolyflag(intCount) = False Then
                                Exit For
                            End If
                        Next intCount

                        intCount = 0
                        For intWord = 0 To nWordCount
                            If bPolyflag(intWord) = True Then intCount = intCount + 1
                        Next intWord

                        If intCount = nWordCount + 1 Then

                            If bIgnoreNoRem = False Or recSymptom(intIndex).lCrossRef > 0 Then
                                intFirst = intIndex
                                Exit For
                            End If

                            If bIgnoreNoRem = True And recSymptom(intIndex).lCrossRef = 0 Then
                                If tXRefData.GetUpperBound(0) > 0 Then
                                    If RubCrossRef(recSymptom(intIndex).lOrdRef Mod 1000000) = True Then
                                        intFirst = intIndex
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next intIndex
                End If
            End If

            'check if a match has been found
            If intFirst >= 0 Then
                ' ScrollBar.Value throws outside Minimum..Maximum, so intFirst is clamped to that
                ' range.
                If intFirst <= fDRAVIRIO.VScrollBar1.Maximum Then
                    fDRAVIRIO.VScrollBar1.Value = intFirst
                Else
                    'the position was not found
                    fDRAVIRIO.VScrollBar1.Value = fDRAVIRIO.VScrollBar1.Maximum
                End If
                'set flag to indicate updating text is required
                lngSearch = intFirst
            Else
                ' With no match the view stays put, and intFirst takes the current scroll
                ' position.
                intFirst = fDRAVIRIO.VScrollBar1.Value
                lngSearch = intFirst
            End If

        ElseIf nTabCtlIndex = eTabCtl.SYMPTOM Then 'if symptom form
            intFirst = -1

            If Srchorder = 1 Then 'forward in time
                intStartAt = lngSearch
                intSymptoms = SrchSymp.GetUpperBound(0)
            Else
                intStartAt = lngSearch
                intSymptoms = 0
                If intSymptoms < 0 Then intSymptoms = SrchSymp.GetUpperBound(0)
                If intStartAt < 0 Then intStartAt = SrchSymp.GetUpperBound(0)
            End If

            If bPosition = True Then 'search rubric starting with string

                intPosnLast = 1

                If intStartAt = 0 Then intStartAt = FindRubricPartial(SrchSymp, fs.Text0.Text, 0)

                ' A -1 from FindRubricPartial restarts the scan at 0.
                If intStartAt = -1 Then intStartAt = 0

                For intIndex = intStartAt To intSymptoms Step Srchorder
                    intPosnLast = 0
                    For intCount = 0 To nWordCount
                        bPolyflag(intCount) = False
                    Next intCount
                    strText = SrchSymp(intIndex).strRubric

                    If (strText.IndexOf(")") > strText.IndexOf("(")) And (strText.IndexOf("(") > -1) Then
                        strText = (strText.Substring(0, strText.IndexOf("(")).Trim & strText.Substring(strText.IndexOf(")") + 1).TrimEnd).Trim
                    End If

                    If strText.ToLower.IndexOf("(see") > -1 Then
                        strWord = strText.Substring(0, strText.ToLower.IndexOf("(see")).Trim.Split(Sep)
                    Else : strWord = strText.Split(Sep)
                    End If

                    intCount = 0
                    For intWord = 0 To nWordCount
                        strSearch = strSrch(intWord)
                        intStrLen = strSearch.Length
                        If intStrLen = 0 Then
                            bPolyflag(intWord) = True
                            intCount = intCount + 1
                        Else
                            ' A rubric with fewer words than the box position fails that box.
                            If intWord > strWord.GetUpperBound(0) Then
                            Else
                                ' Unlike the repertory branch, the split result is used directly
                                ' here, so empty entries from adjacent separators take up word
                                ' positions.
                                If strWord(intWord).Length >= intStrLen Then
                                    If String.Compare(strWord(intWord).Substring(0, intStrLen), strSearch, True) = 0 Then
                                        bPolyflag(intWord) = True
                                        intCount = intCount + 1
                                    End If
                                End If
                            End If
                        End If
                        If bPolyflag(intWord) = False Then Exit For
                    Next intWord
                    If intCount = nWordCount + 1 Then
                        If bIgnoreNoRem = False Or SrchSymp(intIndex).lCrossRef > 0 Then
                            intFirst = intIndex
                            Exit For
                        Else
                            If bIgnoreNoRem = True And SrchSymp(intIndex).lCrossRef = 0 Then
                                If tXRefData.GetUpperBound(0) > 0 Then
                                    If RubCrossRef(SrchSymp(intIndex).lOrdRef Mod 1000000) = True Then
                                        intFirst = intIndex
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next intIndex

            Else 'search rubrics containing search text
                intPosnLast = 1

                If intStartAt = 0 Then intStartAt = FindRubricPartial(SrchSymp, FsText(fs, 0), 0)
                If intStartAt = -1 Then intStartAt = 0

                For intIndex = intStartAt To intSymptoms Step Srchorder
                    intPosnLast = 0

                    Dim strcomparer As New ClsCompare.StrSrchComparer
                    For intCount = 0 To nWordCount

                        bPolyflag(intCount) = False

                    Next intCount
                    ' This branch does not strip bracketed text before splitting.
                    If SrchSymp(intIndex).strRubric.ToLower.IndexOf("(see") > -1 Then
                        strWord = SrchSymp(intIndex).strRubric.Substring(0, SrchSymp(intIndex).strRubric.ToLower.IndexOf("(see")).Trim.Split(Sep)
                    Else
                        strWord = SrchSymp(intIndex).strRubric.Split(Sep)
                    End If

                    Array.Sort(strWord)

                    For intCount = 0 To nWordCount
                        strSearch = strSrch(intCount)

                        If strSearch.Length = 0 Then
                            bPolyflag(intCount) = True
                        Else
                            If Array.BinarySearch(strWord, strSearch, strcomparer) > -1 Then
                                bPolyflag(intCount) = True
                                intWordMatch = intWordMatch + 1
                            End If
                        End If
                        If bPolyflag(intCount) = False Then Exit For
                    Next intCount

                    intCount = 0
                    For intWord = 0 To nWordCount
                        If bPolyflag(intWord) = True Then intCount = intCount + 1
                    Next intWord
                    If intCount = nWordCount + 1 Then
                        'if bIgnoreNorem then only rubrics with cross references are considered
                        If bIgnoreNoRem = False Or SrchSymp(intIndex).lCrossRef > 0 Then
                            intFirst = intIndex
                            Exit For
                        Else
                            If bIgnoreNoRem = True And SrchSymp(intIndex).lCrossRef = 0 Then
                                If tXRefData.GetUpperBound(0) > 0 Then
                                    If RubCrossRef(SrchSymp(intIndex).lOrdRef Mod 1000000) = True Then
                                        intFirst = intIndex
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next intIndex
                If intFirst < 0 Then
                    intPosnLast = 1
                    For intIndex = intStartAt To intSymptoms Step Srchorder
                        intPosnLast = 0
                        For intCount = 0 To nWordCount
                            bPolyflag(intCount) = False
                        Next intCount
                        For intCount = 0 To nWordCount
                            strSearch = strSrch(intCount)
                            If strSearch.Length = 0 Then
                                bPolyflag(intCount) = True
                            Else
                                intPosn = InStr(intPosnLast + 1, SrchSymp(intIndex).strRubric.ToUpper, strSearch.ToUpper)
                                While intPosn > intPosnLast
                                    If intPosn = 1 Then
                                        intPosnLast = intPosn
                                        bPolyflag(intCount) = True
                                        Exit While
                                    Else
                                        If intPosn > 1 And intCount > 0 Then
                                            If SrchSymp(intIndex).strRubric.Substring(intPosn - 2, 1) Like "[!a-zA-Z]" Then
                                                intPosnLast = intPosn
                                                bPolyflag(intCount) = True
                                                Exit While
                                            End If
                                        End If
                                    End If
                                    intPosnLast = intPosn
                                    intPosn = InStr(intPosnLast + 1, SrchSymp(intIndex).strRubric.ToUpper, strSearch.ToUpper)
                                End While
                            End If
                            If bPolyflag(intCount) = False Then
                                Exit For
                            End If
                        Next intCount
                        intCount = 0
                        For intWord = 0 To nWordCount
                            If bPolyflag(intWord) = True Then intCount = intCount + 1
                        Next intWord
                        If intCount = nWordCount + 1 Then
                            'if bIgnoreNoRem then only rubrics with cross references are considered
                            If bIgnoreNoRem = False Or SrchSymp(intIndex).lCrossRef > 0 Then
                                intFirst = intIndex
                                Exit For
                            Else
                                If bIgnoreNoRem = True And SrchSymp(intIndex).lCrossRef = 0 Then
                                    If tXRefData.GetUpperBound(0) > 0 Then
                                        If RubCrossRef(SrchSymp(intIndex).lOrdRef Mod 1000000) = True Then
                                            intFirst = intIndex
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next intIndex
                End If
            End If

            If intFirst >= 0 Then
                If intFirst <= fDRAVIRIO.VScrollBar1.Maximum Then
                    fDRAVIRIO.VScrollBar1.Value = intFirst
                Else
                    fDRAVIRIO.VScrollBar1.Value = fDRAVIRIO.VScrollBar1.Maximum
                End If
                lngSearch = intFirst
            Else
                intFirst = fDRAVIRIO.VScrollBar1.Value
                lngSearch = intFirst
            End If

        ElseIf nTabCtlIndex = eTabCtl.MMC Or (nTabCtlIndex = eTabCtl.SYMPTOM And _
            srchIndex = eSrchitem.SEARCH_ORGAN) Then
        End If

        Cursor.Current = Cursors.Default
        bPolyflag = Nothing
        Exit Sub
    End Sub
    Public Function FsText(ByVal fs As FrmStrSrch, ByVal Index As Integer) As String
        Select Case Index
            Case 0
                FsText = fs.Text0.Text
            Case 1
                FsText = fs.Text1.Text
            Case 2
                FsText = fs.Text2.Text
            Case 3
                FsText = fs.Text3.Text
            Case 4
                FsText = fs.Text4.Text
            Case Else
                FsText = ""
        End Select
    End Function
    ''' <summary>
    ''' With sorted data, the result is the nearest index at or below nStart whose first
    ''' sText.Length characters sort before sText, that is one before the first match. It is -1 when
    ''' there is none, including when the matches reach index 0. Example: ABDOMEN, HEAD, HEAD PAIN,
    ''' HEART with sText "head" and nStart 2 gives 0.
    ''' </summary>
    Public Function GetFirstEntry(ByVal rSymptom() As Symptom, ByVal sText As String, ByVal nStart As Integer) As Integer
        'this function moves up a sorted list of rubrics - passed in rSymptom - starting at position
        'nStart to the first rubric starting with sText, this must also be passed

        'if there is no rub starting with the sText then the function returns -1 - this should 'never happen'
        'as this only called when the rub containing sText has been found in the list, this IS
        'checked for anyway inside the function

        Dim nPos As Integer
        Dim nRetVal As Integer = -1
        Dim nLastHit As Integer

        Dim nLen As Integer = sText.Length

        ' An exception, such as nStart past the array end, returns whatever nRetVal held at that
        ' point.
        Try
            For nPos = nStart To 0 Step -1
                ' Rubrics shorter than sText are skipped, which also keeps Substring(0, nLen) from
                ' throwing.
                If rSymptom(nPos).strRubric.Length > nLen - 1 Then
                    If String.Compare(rSymptom(nPos).strRubric.Substring(0, nLen), sText, True) < 0 Then
                        'this rubric sorts before sText
                        nRetVal = nPos
                        Exit For
                    End If
                End If
            Next

            ' This second pass returns an earlier index only if a rubric below nRetVal again
            ' starts with sText, which happens only when the list is out of order.
            For nPos = nRetVal To 0 Step -1
                If rSymptom(nPos).strRubric.Length > nLen - 1 Then
                    If String.Compare(rSymptom(nPos).strRubric.Substring(0, nLen), sText, True) = 0 Then
                        'there is a rubric beginning with sText
                        For nLastHit = nPos To 0 Step -1
                            If rSymptom(nLastHit).strRubric.Length > nLen - 1 Then
                                If String.Compare(rSymptom(nLastHit).strRubric.Substring(0, nLen), sText, True) < 0 Then
                                    Return (nLastHit)
                                End If
                            End If
                        Next
                    End If
                End If
            Next

        Catch ex As Exception

        End Try

        Return nRetVal

    End Function
    Public Sub RebuildToolbar(ByVal ts As ToolStrip)

        Try
            ' Colours the fDRAVIRIO strips directly. Any exception is swallowed.
            fDRAVIRIO.ToolStrip1.BackColor = cBackColorRight
            fDRAVIRIO.ToolStrip2.BackColor = cBackColorRight
            fDRAVIRIO.StatusStrip1.BackColor = cBackColorLeft

            fDRAVIRIO.ToolStrip1.Refresh()
            fDRAVIRIO.ToolStrip2.Refresh()
            fDRAVIRIO.StatusStrip1.Refresh()
            fDRAVIRIO.PicClips.Refresh()
        Catch
        End Try

    End Sub
    Public Sub RebuildTabControl(ByVal tc As TabControl)

        Dim vTab As TabPage
        For Each vTab In tc.TabPages
            ' Every tab page gets the left-hand colour, so the pages match the status strip.
            vTab.BackColor = cBackColorLeft
        Next

    End Sub
    ''' <summary>
    ''' sender is late bound and must expose Width and Height. LinearGradientBrush throws on an
    ''' empty rectangle, so zero-size controls are left unpainted. Vertical mode runs from
    ''' cBackColorLeft at the top to cBackColorRight at the bottom.
    ''' </summary>
    Public Sub ColourBackground(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim r As Rectangle
        Dim b As Drawing2D.LinearGradientBrush = Nothing
        r = New Rectangle(0, 0, sender.Width, sender.Height)

        If r.Width > 0 And r.Height > 0 Then

            b = New Drawing2D.LinearGradientBrush(r, cBackColorLeft, cBackColorRight, _
                Drawing2D.LinearGradientMode.Vertical)

            e.Graphics.FillRectangle(b, r)

        End If

        If Not (IsNothing(b)) Then b.Dispose()

    End Sub
    ''' <summary>
    ''' Same as ColourBackground, but with the foreground colour pair.
    ''' </summary>
    Public Sub Colourhighlight(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim r As Rectangle
        Dim b As Drawing2D.LinearGradientBrush = Nothing

        r = New Rectangle(0, 0, sender.Width, sender.Height)

        If r.Width > 0 And r.Height > 0 Then

            b = New Drawing2D.LinearGradientBrush(r, cForeColorLeft, cForeColorRight, _
                 Drawing2D.LinearGradientMode.Vertical)

            e.Graphics.FillRectangle(b, r)
        End If

        If Not (IsNothing(b)) Then b.Dispose()

    End Sub
    Public Sub ShowRepertorisation(ByVal index As Integer)
        'repertorise a single case
        'lindexchartpicclipped triggers the click event
        'of lRepertClipped so to prevent
        'double showing of FrmRepert we add argument
        'to prevent showing when lindexchartpicclipped
        'repertorises
        Dim frm As FrmRepert = Nothing
        ' nRemHt starts at 0 on each call. The height added below uses whatever value it has after
        ' Repertorise and ResizeRepForm.
        nRemHt = 0

        If cRepertForm.Count = 0 Then

            Dim fr As New FrmRepert
            fr.clipindex = index
            frm = fr
            ' There is one FrmRepert per clip index, keyed "R" & index. Collection.Add throws on a
            ' duplicate key, so an existing form is reused rather than added again.
            cRepertForm.Add(frm, "R" & frm.clipindex)

        Else

            ' If no form matches, For Each leaves frm on the last form in the collection, and the
            ' check below then rejects it.
            For Each frm In cRepertForm
                If frm.clipindex = index Then
                    Exit For
                End If
            Next

            If Not frm.clipindex = index Then
                Dim fr As New FrmRepert
                fr.clipindex = index
                frm = fr
                cRepertForm.Add(frm, "R" & frm.clipindex)
            End If

        End If

        frm.Repertorise(False)
        ResizeRepForm(frm)

        If frm.WindowState = FormWindowState.Minimized Then
            frm.WindowState = FormWindowState.Normal
        End If

        If Not IsNothing(g_aRSSymp) Then
            With frm
                ' For example, nRemHt 3 and UBound(g_aRSSymp) 10 add 120 pixels.
                .Height = .Height + (nRemHt * UBound(g_aRSSymp) * 4)
            End With
        End If

        frm.Refresh()
        ' Calls PicSymp's MouseMove handler once, with no button pressed and at point 0,0, before
        ' the form is shown.
        frm.PicSymp_MouseMove(frm.PicSymp, New MouseEventArgs(MouseButtons.None, 0, 0, 0, 10))
        frm.Show()
        frm.BringToFront()

    End Sub
    Public Sub ShowRepertorisation2(ByVal index As Integer, ByVal sName As String)
        'repertorize multiple cases, triggered when cases
        'are pasted to multirep clips and then click open
        'in the chart view
        If nTabCtlIndex = eTabCtl.REPERT OrElse srchIndex = eSrchitem.SEARCH_RUBRIC Then Else Exit Sub

        ' Reached only on the repertory tab or during a rubric search.
        Dim frm As FrmRepAnalyse = Nothing
        nRemHt = 0

        If cRepAnForm.Count = 0 Then

            'if cRepanform collection has no form
            'instances then add a new form
            frm = New FrmRepAnalyse
            If sName.Length > 0 Then
                frm.Text = GetLocalString("Multianalysis") & " - " & sName
            Else
                frm.Text = GetLocalString("Multianalysis")
            End If

            frm.clipindex = index
            cRepAnForm.Add(frm, "R" & frm.clipindex)

        Else

            'if cRepanform collection has existing form instances
            For Each frm In cRepAnForm
                If frm.clipindex = index Then
                    Exit For
                End If
            Next

            If Not frm.clipindex = index Then
                'if given form instance is not available
                frm = New FrmRepAnalyse
                If sName.Length > 0 Then
                    frm.Text = GetLocalString("Multianalysis") & " - " & sName
                Else
                    frm.Text = GetLocalString("Multianalysis")
                End If
                frm.clipindex = index
                cRepAnForm.Add(frm, "R" & frm.clipindex)
            Else
                'otherwise use the existing repertorise form
                If sName.Length > 0 Then
                    ' The title is set on a reused form too, so it shows the latest sName.
                    frm.Text = GetLocalString("Multianalysis") & " - " & sName
                Else
                    frm.Text = GetLocalString("Multianalysis")
                End If
            End If

        End If

        frm.Repertorise()
        ' After repertorising, the analysis view starts scrolled to the top.
        frm.VScrollBar1.Value = frm.VScrollBar1.Minimum
        frm.Show()

    End Sub
    Public Sub ShowRepertorisation3()
        nRemHt = 0
        ' A new multi-analysis form is created on every call and is not kept in any collection.
        Dim frm As New FrmRepMultiAn
        frm.Show()
    End Sub
    Public Function FieldisValid(ByVal sCodeNum As String, ByVal dr As DataRowView) As Boolean

        ' An empty code number means no field check, so every row passes. Otherwise the column
        ' must be non-zero.
        If Len(sCodeNum) = 0 Then
            FieldisValid = True
        Else
            FieldisValid = dr.Item(sCodeNum) <> 0
        End If

    End Function
    Public Function SaveFile(ByVal sFilter As String, ByVal sTitle As String, ByVal sFile As String, ByVal sBackupFolder As String) As String

        Dim dlg As FileDialog = New SaveFileDialog
        Dim result As System.Windows.Forms.DialogResult

        With dlg
            ' With AddExtension on, a name typed without an extension gets ".cdt". The function
            ' returns "" when the dialog is cancelled.
            .AddExtension = True
            .DefaultExt = ".cdt"
            .Filter = sFilter
            .Title = sTitle
            .FileName = sFile
            .InitialDirectory = sBackupFolder

            result = .ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                SaveFile = .FileName
            Else
                SaveFile = ""
            End If

            .Dispose()
            dlg = Nothing

        End With

    End Function
    ''' <summary>
    ''' Returns "" when the dialog is cancelled.
    ''' </summary>
    Public Function OpenFile(ByVal sFileName As String, ByVal sFilter As String, ByVal sTitle As String, ByVal Initdir As String) As String

        Dim dlg As FileDialog = New OpenFileDialog
        Dim result As System.Windows.Forms.DialogResult

        With dlg
            .DefaultExt = ".cdt"
            .FileName = sFileName
            .Filter = sFilter
            .Title = sTitle
            .InitialDirectory = Initdir
            result = .ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                OpenFile = .FileName
            Else
                OpenFile = ""
            End If
            .Dispose()
            dlg = Nothing
        End With

    End Function
    Public Function UpperLower(ByVal sText As String) As String
        'this function converts a string to Proper Case

        Try
            If IsNothing(sText) Then UpperLower = "" : Exit Function
            If sText.Length = 0 Then UpperLower = sText : Exit Function

            ' Only the first character of the whole string is raised: "hELLO wORLD" gives "Hello
            ' world".
            UpperLower = sText.Substring(0, 1).ToUpper & sText.Substring(1).ToLower

        Catch ex As Exception

            UpperLower = sText

        End Try

    End Function

End Module
