' Splits one line of symptom text into at most five parts and writes them into a five-slot output
' array, with the split rule picked by a chapter number. The chapter, or the global bNewCombined
' flag, selects the delimiters. Some branches then rejoin a parenthesised qualifier into the first
' part. After that, a "(see" cross-reference pulls every later part into its slot. For some
' chapters with a nonzero Index, leading parts that match a reference row (arrText1) are copied
' from that row instead of the fresh split. NewRubric checks one row of the global ClipSymp table
' for a symptom with the same rubric and order reference.
Option Compare Text
Option Strict Off
Option Explicit On

Imports OxyPlot
Imports OxyPlot.Series
Imports OxyPlot.Axes
Imports PVS.MediaPlayer
Imports System.Runtime.InteropServices
Imports TVision2
Imports C1.C1Zip
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Data.Linq.Mapping
Imports System.Data.Linq.SqlClient

Partial Module modMain
    '==================================================================================================================================================================================================================
    Public Sub BreakSymptom(ByVal txtString As String, ByRef arrText() As String, ByVal arrText1() As String, ByVal Index As Integer, Optional ByVal nChapter As Integer = Nothing)
        'I only need to break out the misc remedy ala .Misc
        'so I will make one temp string and break it apart into 5 strings
        'then reseposition into the final output string
        On Error GoTo ErrHand
        ' Working result with five slots (0 to 4); slot 4 collects every fragment beyond the
        ' fourth, so the output always has exactly five parts.
        Dim arrBrk(4) As String
        Dim tempString As String
        Dim sString As String
        Dim strFrag() As String
        Dim sPos As Integer
        Dim arDelimiter As Char()
        Dim i As Integer
        Dim j As Integer
        Dim tString As String
        Dim tLen As Integer
        Dim bolSpec As Boolean
        Dim nStart As Integer
        Dim nSel As Integer

        tempString = ""
        sString = ""
        tLen = 0

        ' When nChapter is omitted it is 0, so bolSpec is True only when 38 is passed explicitly.
        bolSpec = nChapter = 38

        txtString = txtString.Trim

        nStart = 0

        ' Under the combined mode, chapters 66 to 104 bypass the chapter Select and split only on
        ' semicolons and colons. Commas, periods and spaces therefore stay inside each part.
        If bNewCombined And nChapter > 65 And nChapter < 105 Then
            nStart = -1
            sString = txtString
            tString = ";:"
            arDelimiter = tString.ToCharArray

            ' A run of delimiters such as ";;" or ";:" yields empty fragments; the loop below
            ' pushes them to the end of the array.
            strFrag = txtString.Split(arDelimiter)
            ' this array sits and loops over the array since a test
            'positions .Misc Cases and needs to be trimmed of extra spaces
            For i = 0 To strFrag.GetUpperBound(0) - 1
                ' An empty fragment is removed by shifting everything after it one place left, and
                ' a blank is put in the last slot. The array keeps its length, so empties collect
                ' at the tail and still count in GetUpperBound. Example: "a;;b:c" splits to
                ' a,"",b,c and compacts to a,b,c,"".
                If strFrag(i).Length = 0 Then
                    For j = i To strFrag.GetUpperBound(0) - 1
                        strFrag(j) = strFrag(j + 1)
                        If strFrag(j + 1).Length > 0 Then i -= 1
                    Next
                    ' The shift leaves the last element duplicated, so it is blanked to keep the
                    ' number of non-empty fragments unchanged.
                    strFrag(strFrag.GetUpperBound(0)) = ""
                    ' i is stepped back once for each non-empty fragment moved, so the slot just
                    ' filled is checked again. The floor at 0 keeps the next index from going
                    ' negative.
                    If i < 0 Then i = 0
                End If
            Next
            'if the splits created less strings than 5 as a minimum, then...
            'if the splits created more strings than 5 then
            'put the first 4 strings first
            'and add the remaining strings in the array to #5
            If strFrag.GetUpperBound(0) >= arrBrk.GetUpperBound(0) - (nStart + 1) Then
                ' With nStart = -1 the offset nStart + 1 is 0, so fragments 0 to 4 land directly
                ' in slots 0 to 4.
                For i = 0 To arrBrk.GetUpperBound(0) - (nStart + 1)
                    arrBrk(i + nStart + 1) = strFrag(i)
                Next

                ' Starts at 5 (4 - (-1)). Each later fragment, including blanks pushed to the
                ' tail, is appended to slot 4 after a space; the trailing spaces this leaves are
                ' trimmed when the output is written.
                For i = arrBrk.GetUpperBound(0) - nStart To strFrag.GetUpperBound(0) 'we should have from 1 to end counting all spaces and dots and commas
                    arrBrk(arrBrk.GetUpperBound(0)) = arrBrk(arrBrk.GetUpperBound(0)) & " " & strFrag(i)
                Next
            Else
                ' Fewer than five fragments: they fill the leading slots and the rest are set to
                ' "", so no slot is left Nothing.
                For i = 0 To strFrag.GetUpperBound(0)
                    arrBrk(i + nStart + 1) = strFrag(i)
                Next
                For i = strFrag.GetUpperBound(0) + 1 To arrBrk.GetUpperBound(0)
                    arrBrk(i) = ""
                Next
            End If
        Else
            ' Chapters below 66, including 0 when nChapter is omitted, select as -100, so nSel \
            ' 100 is -1 and falls to Case Else. Otherwise the case is the chapter's hundreds, e.g.
            ' 1342 gives case 13.
            If nChapter < 66 Then nSel = -100 Else nSel = nChapter
            ' The cases are tested in order, so 27 is caught before Is > 22. Chapters 66 to 99
            ' give 0 and, like negative values, fall to Case Else.
            Select Case nSel \ 100

                ' Chapters 500 to 799 split on commas, periods, colons, ampersands and spaces,
                ' which separates individual words; semicolons stay inside fragments.
                Case 5, 7
                    tString = ",.:& "

                    arDelimiter = tString.ToCharArray

                    strFrag = txtString.Split(arDelimiter)

                    For i = 0 To strFrag.GetUpperBound(0) - 1
                        If strFrag(i).Length = 0 Then
                            For j = i To strFrag.GetUpperBound(0) - 1
                                strFrag(j) = strFrag(j + 1)
                                If strFrag(j + 1).Length > 0 Then i -= 1
                            Next
                            strFrag(strFrag.GetUpperBound(0)) = ""
                            If i < 0 Then i = 0
                        End If
                    Next
                    ' Five or more fragments: the first five fill the slots and the remainder is
                    ' joined onto slot 4 with spaces. Example: seven words give slots 0 to 3 one
                    ' word each and slot 4 the last three words.
                    If strFrag.GetUpperBound(0) >= arrBrk.GetUpperBound(0) Then
                        For i = 0 To arrBrk.GetUpperBound(0)
                            arrBrk(i) = strFrag(i)
                        Next

                        For i = arrBrk.GetUpperBound(0) + 1 To strFrag.GetUpperBound(0)
                            arrBrk(arrBrk.GetUpperBound(0)) = arrBrk(arrBrk.GetUpperBound(0)) & " " & strFrag(i)
                        Next
                    Else
                        For i = 0 To strFrag.GetUpperBound(0)
                            arrBrk(i) = strFrag(i)
                        Next
                        For i = strFrag.GetUpperBound(0) + 1 To arrBrk.GetUpperBound(0)
                            arrBrk(i) = ""
                        Next
                    End If
                ' Chapters 2700 to 2799 use only the semicolon as a delimiter, so colons stay
                ' inside the parts; otherwise this matches the combined-mode split.
                Case 27
                    nStart = -1
                    sString = txtString
                    tString = ";"
                    arDelimiter = tString.ToCharArray

                    strFrag = txtString.Split(arDelimiter)
                    ' this array sits and loops over the array since a test
                    'positions .Misc Cases and needs to be trimmed of extra spaces
                    For i = 0 To strFrag.GetUpperBound(0) - 1
                        If strFrag(i).Length = 0 Then
                            For j = i To strFrag.GetUpperBound(0) - 1
                                strFrag(j) = strFrag(j + 1)
                                If strFrag(j + 1).Length > 0 Then i -= 1
                            Next
                            strFrag(strFrag.GetUpperBound(0)) = ""
                            If i < 0 Then i = 0
                        End If
                    Next
                    'if the splits created less strings than 5 as a minimum, then...
                    'if the splits created more strings than 5 then
                    'put the first 4 strings first
                    'and add the remaining strings in the array to #5
                    If strFrag.GetUpperBound(0) >= arrBrk.GetUpperBound(0) - (nStart + 1) Then
                        For i = 0 To arrBrk.GetUpperBound(0) - (nStart + 1)
                            arrBrk(i + nStart + 1) = strFrag(i)
                        Next

                        For i = arrBrk.GetUpperBound(0) - nStart To strFrag.GetUpperBound(0) 'we should have from 1 to end counting all spaces and dots and commas
                            arrBrk(arrBrk.GetUpperBound(0)) = arrBrk(arrBrk.GetUpperBound(0)) & " " & strFrag(i)
                        Next
                    Else
                        For i = 0 To strFrag.GetUpperBound(0)
                            arrBrk(i + nStart + 1) = strFrag(i)
                        Next
                        For i = strFrag.GetUpperBound(0) + 1 To arrBrk.GetUpperBound(0)
                            arrBrk(i) = ""
                        Next
                    End If
                ' These hundreds split on semicolons and colons, the same rule as the
                ' combined-mode branch above.
                Case 9, 10, 12 To 14, 16, 19 To 22, Is > 22
                    nStart = -1
                    sString = txtString
                    tString = ";:"
                    arDelimiter = tString.ToCharArray

                    strFrag = txtString.Split(arDelimiter)
                    ' this array sits and loops over the array since a test
                    'positions .Misc Cases and needs to be trimmed of extra spaces
                    For i = 0 To strFrag.GetUpperBound(0) - 1
                        If strFrag(i).Length = 0 Then
                            For j = i To strFrag.GetUpperBound(0) - 1
                                strFrag(j) = strFrag(j + 1)
                                If strFrag(j + 1).Length > 0 Then i -= 1
                            Next
                            strFrag(strFrag.GetUpperBound(0)) = ""
                            If i < 0 Then i = 0
                        End If
                    Next
                    'if the splits created less strings than 5 as a minimum, then...
                    'if the splits created more strings than 5 then
                    'put the first 4 strings first
                    'and add the remaining strings in the array to #5
                    If strFrag.GetUpperBound(0) >= arrBrk.GetUpperBound(0) - (nStart + 1) Then
                        For i = 0 To arrBrk.GetUpperBound(0) - (nStart + 1)
                            arrBrk(i + nStart + 1) = strFrag(i)
                        Next

                        For i = arrBrk.GetUpperBound(0) - nStart To strFrag.GetUpperBound(0) 'we should have from 1 to end counting all spaces and dots and commas
                            arrBrk(arrBrk.GetUpperBound(0)) = arrBrk(arrBrk.GetUpperBound(0)) & " " & strFrag(i)
                        Next
                    Else
                        For i = 0 To strFrag.GetUpperBound(0)
                            arrBrk(i + nStart + 1) = strFrag(i)
                        Next
                        For i = strFrag.GetUpperBound(0) + 1 To arrBrk.GetUpperBound(0)
                            arrBrk(i) = ""
                        Next
                    End If
                    'this section handles TEXTBOX 11 and 18
                Case 11, 18
                    ' With Option Strict Off, the one-character string is passed as the semicolon
                    ' char. No empty fragments are removed here, so ";;" leaves an empty part in
                    ' its place.
                    strFrag = txtString.Split(";")
                    ' Five or fewer fragments are copied as they are, and the remaining slots are
                    ' blanked.
                    If strFrag.GetUpperBound(0) <= 4 Then
                        For i = 0 To strFrag.GetUpperBound(0)
                            arrBrk(i) = strFrag(i)
                        Next
                        ' i is left at one past the last copied fragment, so this loop blanks only
                        ' the slots that were not filled.
                        For i = i To 4
                            arrBrk(i) = ""
                        Next
                    Else 'we have more symptoms, array is 5, 4th element is ALL others. if any
                        ' Six or more fragments: the first four fill slots 0 to 3, and i ends at 4
                        ' for the loop that builds slot 4.
                        For i = 0 To arrBrk.GetUpperBound(0) - 1
                            arrBrk(i) = strFrag(i)
                        Next
                        arrBrk(arrBrk.GetUpperBound(0)) = ""
                        For i = i To strFrag.GetUpperBound(0)
                            ' Fragments 4 onward are joined with a trailing space and stray
                            ' semicolons are removed. Example: "a;b;c;d;e;f" gives a, b, c, d and
                            ' "e f".
                            arrBrk(arrBrk.GetUpperBound(0)) = arrBrk(arrBrk.GetUpperBound(0)) & strFrag(i).Replace(Chr(59), "") & " "
                        Next
                        arrBrk(arrBrk.GetUpperBound(0)) = arrBrk(arrBrk.GetUpperBound(0)).TrimEnd()
                    End If
                ' Same delimiters as Case Else's default set, including the semicolon. Every space
                ' also starts a new fragment, followed by the parenthesis rejoin.
                Case 6
                    arDelimiter = ",.:&; ".ToCharArray

                    strFrag = txtString.Split(arDelimiter)
                    For i = 0 To strFrag.GetUpperBound(0) - 1
                        strFrag(i) = strFrag(i).Replace(",", "")
                        If strFrag(i).Length = 0 Then
                            For j = i To strFrag.GetUpperBound(0) - 1
                                strFrag(j) = strFrag(j + 1)
                                If strFrag(j + 1).Length > 0 Then i -= 1
                            Next
                            strFrag(strFrag.GetUpperBound(0)) = ""
                            If i < 0 Then i = 0
                        End If
                    Next
                    ' A parenthesised qualifier right after the first word is folded back into
                    ' fragment 0. A "(see" reference is left alone so the cross-reference rule
                    ' below can handle it.
                    If strFrag.GetUpperBound(0) > 0 Then
                        If strFrag(1).IndexOf("(") = 0 And strFrag(1).ToLower.IndexOf("(see") = -1 Then
                            strFrag(0) = strFrag(0) & " " & strFrag(1)
                            strFrag(1) = ""
                            For i = 2 To strFrag.GetUpperBound(0)
                                ' On every later fragment containing ")", fragments 1 up to that
                                ' one are appended to fragment 0 and blanked. Example: "Pain (left
                                ' side) head" leaves "Pain (left" and "side)" joined in fragment 0
                                ' and "head" next.
                                If strFrag(i).IndexOf(")") > -1 Then
                                    For j = 1 To i
                                        strFrag(0) = strFrag(0) & " " & strFrag(j)
                                        strFrag(j) = ""
                                    Next
                                End If
                            Next
                            ' The rejoin leaves blanks in the middle, so the same compaction runs
                            ' again before the fragments are placed.
                            For i = 0 To strFrag.GetUpperBound(0) - 1
                                If strFrag(i).Length = 0 Then
                                    For j = i To strFrag.GetUpperBound(0) - 1
                                        strFrag(j) = strFrag(j + 1)
                                        If strFrag(j + 1).Length > 0 Then i -= 1
                                    Next
                                    strFrag(strFrag.GetUpperBound(0)) = ""
                                    If i < 0 Then i = 0
                                End If
                            Next
                        End If
                    End If
                    ' Slots are filled as in the other branches, with any semicolon removed from
                    ' each slot and from slot 4 after each fragment is appended.
                    If strFrag.GetUpperBound(0) >= arrBrk.GetUpperBound(0) Then
                        For i = 0 To arrBrk.GetUpperBound(0)
                            arrBrk(i) = strFrag(i)
                            If arrBrk(i).IndexOf(";") > -1 Then arrBrk(i) = arrBrk(i).Replace(";", "")
                        Next

                        For i = arrBrk.GetUpperBound(0) + 1 To strFrag.GetUpperBound(0)
                            arrBrk(arrBrk.GetUpperBound(0)) = arrBrk(arrBrk.GetUpperBound(0)) & " " & strFrag(i)
                            If arrBrk(arrBrk.GetUpperBound(0)).IndexOf(";") > -1 Then arrBrk(arrBrk.GetUpperBound(0)) = arrBrk(arrBrk.GetUpperBound(0)).Replace(";", "")
                        Next
                    Else
                        For i = 0 To strFrag.GetUpperBound(0)
                            arrBrk(i) = strFrag(i)
                            If arrBrk(i).IndexOf(";") > -1 Then arrBrk(i) = arrBrk(i).Replace(";", "")
                        Next
                        For i = strFrag.GetUpperBound(0) + 1 To arrBrk.GetUpperBound(0)
                            arrBrk(i) = ""
                        Next
                    End If
                ' Without the semicolon-only option, the delimiters exclude ";", so semicolons
                ' stay inside the parts and no parenthesis rejoin is done.
                Case 15
                    If bolSpec Then
                        If txtString.IndexOf(";") > -1 Then
                            arDelimiter = ";".ToCharArray
                        Else
                            arDelimiter = ",.:& ".ToCharArray
                        End If
                    Else
                        arDelimiter = ",.:& ".ToCharArray
                    End If

                    strFrag = txtString.Split(arDelimiter)
                    For i = 0 To strFrag.GetUpperBound(0) - 1
                        strFrag(i) = strFrag(i).Replace(",", "")
                        If strFrag(i).Length = 0 Then
                            For j = i To strFrag.GetUpperBound(0) - 1
                                strFrag(j) = strFrag(j + 1)
                                If strFrag(j + 1).Length > 0 Then i -= 1
                            Next
                            strFrag(strFrag.GetUpperBound(0)) = ""
                            If i < 0 Then i = 0
                        End If
                    Next
                    If strFrag.GetUpperBound(0) >= arrBrk.GetUpperBound(0) Then
                        For i = 0 To arrBrk.GetUpperBound(0)
                            arrBrk(i) = strFrag(i)
                        Next

                        For i = arrBrk.GetUpperBound(0) + 1 To strFrag.GetUpperBound(0)
                            arrBrk(arrBrk.GetUpperBound(0)) = arrBrk(arrBrk.GetUpperBound(0)) & " " & strFrag(i)
                        Next
                    Else
                        For i = 0 To strFrag.GetUpperBound(0)
                            arrBrk(i) = strFrag(i)
                        Next
                        For i = strFrag.GetUpperBound(0) + 1 To arrBrk.GetUpperBound(0)
                            arrBrk(i) = ""
                        Next
                    End If
                ' Chapters 0 to 65, chapters 66 to 99, and hundreds 0 to 4, 8 and 17 land here.
                Case Else
                    ' For chapter 38, text that contains a semicolon is split only on semicolons,
                    ' so each phrase stays whole. Text without one is split into words but keeps
                    ' any semicolons.
                    If bolSpec Then
                        If txtString.IndexOf(";") > -1 Then
                            tString = ";"
                            arDelimiter = tString.ToCharArray
                        Else
                            tString = ",.:& "
                            arDelimiter = tString.ToCharArray
                        End If
                    Else
                        ' The default set adds the semicolon to the word delimiters.
                        tString = ",.:;& "
                        arDelimiter = tString.ToCharArray
                    End If

                    strFrag = txtString.Split(arDelimiter)
                    For i = 0 To strFrag.GetUpperBound(0) - 1
                        strFrag(i) = strFrag(i).Replace(",", "")
                        If strFrag(i).Length = 0 Then
                            For j = i To strFrag.GetUpperBound(0) - 1
                                strFrag(j) = strFrag(j + 1)
                                If strFrag(j + 1).Length > 0 Then i -= 1
                            Next
                            strFrag(strFrag.GetUpperBound(0)) = ""
                            If i < 0 Then i = 0
                        End If
                    Next

                    ' This is the same parenthesised-qualifier rejoin as in Case 6, followed by a
                    ' second compaction pass.
                    If strFrag.GetUpperBound(0) > 0 Then
                        If strFrag(1).IndexOf("(") = 0 And strFrag(1).ToLower.IndexOf("(see") = -1 Then
                            strFrag(0) = strFrag(0) & " " & strFrag(1)
                            strFrag(1) = ""
                            For i = 2 To strFrag.GetUpperBound(0)
                                If strFrag(i).IndexOf(")") > -1 Then
                                    For j = 1 To i
                                        strFrag(0) = strFrag(0) & " " & strFrag(j)
                                        strFrag(j) = ""
                                    Next
                                End If
                            Next
                            For i = 0 To strFrag.GetUpperBound(0) - 1
                                If strFrag(i).Length = 0 Then
                                    For j = i To strFrag.GetUpperBound(0) - 1
                                        strFrag(j) = strFrag(j + 1)
                                        If strFrag(j + 1).Length > 0 Then i -= 1
                                    Next
                                    strFrag(strFrag.GetUpperBound(0)) = ""
                                    If i < 0 Then i = 0
                                End If
                            Next
                        End If
                    End If

                    If strFrag.GetUpperBound(0) >= arrBrk.GetUpperBound(0) Then
                        For i = 0 To arrBrk.GetUpperBound(0)
                            arrBrk(i) = strFrag(i)
                        Next

                        For i = arrBrk.GetUpperBound(0) + 1 To strFrag.GetUpperBound(0)
                            arrBrk(arrBrk.GetUpperBound(0)) = arrBrk(arrBrk.GetUpperBound(0)) & " " & strFrag(i)
                        Next
                    Else
                        For i = 0 To strFrag.GetUpperBound(0)
                            arrBrk(i) = strFrag(i)
                        Next
                        For i = strFrag.GetUpperBound(0) + 1 To arrBrk.GetUpperBound(0)
                            arrBrk(i) = ""
                        Next
                    End If
            End Select ' \ 100 of Chapter code

        End If 'NewCombined
        ' Slot 0 is never checked. The first of slots 1 to 4 that holds "(see", in any letter
        ' case, absorbs every later slot, so a cross-reference and its target stay together.
        For i = 1 To 4
            If Not IsNothing(arrBrk(i)) Then
                ' Collapses doubled semicolons that the semicolon-free splits can leave inside a
                ' part.
                If arrBrk(i).IndexOf(";;") > -1 Then arrBrk(i) = arrBrk(i).Replace(";;", ";")
                tLen = arrBrk(i).ToLower.IndexOf("(see", 0)
                If tLen > -1 Then

                    ' The concatenation treats a Nothing slot as empty, and the absorbed slots are
                    ' then blanked so their text is not output twice.
                    For j = i + 1 To 4
                        arrBrk(i) = arrBrk(i) & " " & arrBrk(j)

                    Next
                    For j = i + 1 To 4
                        arrBrk(j) = ""

                    Next
                    Exit For
                End If
            End If
        Next
        ' For Index 0, or chapters 5, 7 and 9 and up, the fresh split is copied straight to the
        ' output with no comparison to arrText1.
        If Index = 0 Or nChapter = 5 Or nChapter = 7 Or nChapter >= 9 Then 'this case handles MiscRead  ' strip out all but [] tagged items
            ' ReDim Preserve only grows the caller's array here, so existing entries keep their
            ' values.
            If 4 > arrText.GetUpperBound(0) Then ReDim Preserve arrText(4)
            For i = 0 To 4
                ' Nothing and empty slots both become "", and the other parts are trimmed of the
                ' padding spaces added while joining.
                If i <= arrBrk.GetUpperBound(0) And Not IsNothing(arrBrk(i)) Then
                    If arrBrk(i).Length > 0 Then
                        arrText(i) = arrBrk(i).Trim
                    Else
                        arrText(i) = ""
                    End If
                Else
                    arrText(i) = ""
                End If
            Next
        ElseIf Index > arrText.GetUpperBound(0) Then
            ' When Index is past the end of the output array, it is resized to five slots and
            ' filled from the split.
            ReDim Preserve arrText(4)
            arrText(4) = arrBrk(4).Trim
            arrText(3) = arrBrk(3).Trim
            arrText(2) = arrBrk(2).Trim
            arrText(1) = arrBrk(1).Trim
            arrText(0) = arrBrk(0).Trim
        Else
            ' The reference row's first part must begin txtString as a whole word: either it is
            ' the whole text, or the next character is not a letter, space, apostrophe or hyphen.
            ' Example: "Head" matches "Head, pain" but not "Headache". Under Option Compare Text
            ' the Like match ignores case.
            If Not IsNothing(arrText1) AndAlso txtString.IndexOf(arrText1(0)) = 0 AndAlso (txtString.Length = arrText1(0).Length OrElse txtString.Substring(txtString.IndexOf(arrText1(0)) + arrText1(0).Length, 1) Like "[!a-zA-Z '-]") Then
                sString = arrText1(0)
                ' An empty next part in the reference row ends the match. Slot 0 keeps the
                ' reference wording and slots 1 to 4 come from the split.
                If arrText1(1).Length = 0 Then
                    arrText(4) = arrBrk(4).Trim
                    arrText(3) = arrBrk(3).Trim
                    arrText(2) = arrBrk(2).Trim
                    arrText(1) = arrBrk(1).Trim
                    arrText(0) = arrText1(0).Trim
                Else
                    ' The deeper levels compare the value already in the caller's arrText slot
                    ' (not the new split) with the reference, ignoring case. They also check that
                    ' the reference part ends at a word boundary where it occurs in txtString.
                    If String.Compare(arrText(1), arrText1(1), True) = 0 AndAlso (txtString.Length = arrText1(1).Length Or Mid(txtString, InStr(txtString, arrText1(1)) + Len(arrText1(1)), 1) Like "[!a-zA-Z ']") Then
                        sString = sString & " " & arrText1(1)
                        ' Each matched level copies that reference part; the first empty reference
                        ' part or mismatch hands all later slots to the split. Example: reference
                        ' Head,pain,"" with arrText(1) "pain" and text "Head, pain, dull" gives
                        ' Head, pain, dull, "", "".
                        If arrText1(2).Length = 0 Then
                            arrText(4) = arrBrk(4).Trim
                            arrText(3) = arrBrk(3).Trim
                            arrText(2) = arrBrk(2).Trim
                            arrText(1) = arrText1(1).Trim
                            arrText(0) = arrText1(0).Trim
                        Else
                            ' The third level follows the same pattern as the second.
                            If String.Compare(arrText(2), arrText1(2), True) = 0 AndAlso (txtString.Length = arrText1(2).Length Or Mid(txtString, InStr(txtString, arrText1(2)) + Len(arrText1(2)), 1) Like "[!a-zA-Z ']") Then
                                sString = sString & " " & arrText1(2)
                                If arrText1(3).Length = 0 Then
                                    arrText(4) = arrBrk(4).Trim
                                    arrText(3) = arrBrk(3).Trim
                                    arrText(2) = arrText1(2).Trim
                                    arrText(1) = arrText1(1).Trim
                                    arrText(0) = arrText1(0).Trim
                                Else
                                    If String.Compare(arrText(3), arrText1(3), True) = 0 AndAlso (txtString.Length = arrText1(3).Length Or Mid(txtString, InStr(txtString, arrText1(3)) + Len(arrText1(3)), 1) Like "[!a-zA-Z ']") Then
                                        sString = sString & " " & arrText1(3)
                                        If arrText1(4).Length = 0 Then
                                            arrText(4) = arrBrk(4).Trim
                                            arrText(3) = arrText1(3).Trim
                                            arrText(2) = arrText1(2).Trim
                                            arrText(1) = arrText1(1).Trim
                                            arrText(0) = arrText1(0).Trim
                                        Else
                                            ' Slot 4 always comes from the split, so a match on
                                            ' the fourth reference part changes only sString. Both
                                            ' outcomes of this test write the same output.
                                            If String.Compare(arrText(4), arrText1(4), True) = 0 AndAlso (txtString.Length = arrText1(4).Length Or Mid(txtString, InStr(txtString, arrText1(4)) + Len(arrText1(4)), 1) Like "[!a-zA-Z ']") Then
                                                sString = sString & " " & arrText1(4)
                                                arrText(4) = arrBrk(4).Trim
                                                arrText(3) = arrText1(3).Trim
                                                arrText(2) = arrText1(2).Trim
                                                arrText(1) = arrText1(1).Trim
                                                arrText(0) = arrText1(0).Trim
                                            Else
                                                ' On a mismatch at the fourth level, slots 0 to 3
                                                ' still come from the reference row.
                                                arrText(4) = arrBrk(4).Trim
                                                arrText(3) = arrText1(3).Trim
                                                arrText(2) = arrText1(2).Trim
                                                arrText(1) = arrText1(1).Trim
                                                arrText(0) = arrText1(0).Trim
                                            End If
                                        End If
                                    Else
                                        arrText(4) = arrBrk(4).Trim
                                        arrText(3) = arrBrk(3).Trim
                                        arrText(2) = arrText1(2).Trim
                                        arrText(1) = arrText1(1).Trim
                                        arrText(0) = arrText1(0).Trim
                                    End If
                                End If
                            Else
                                arrText(4) = arrBrk(4).Trim
                                arrText(3) = arrBrk(3).Trim
                                arrText(2) = arrBrk(2).Trim
                                arrText(1) = arrText1(1).Trim
                                arrText(0) = arrText1(0).Trim
                            End If
                        End If
                    Else
                        arrText(4) = arrBrk(4).Trim
                        arrText(3) = arrBrk(3).Trim
                        arrText(2) = arrBrk(2).Trim
                        arrText(1) = arrBrk(1).Trim
                        arrText(0) = arrText1(0).Trim
                    End If
                End If
            Else
                ' When the first reference part does not lead the text, or arrText1 is Nothing,
                ' the output is the plain split.
                arrText(4) = arrBrk(4).Trim
                arrText(3) = arrBrk(3).Trim
                arrText(2) = arrBrk(2).Trim
                arrText(1) = arrBrk(1).Trim
                arrText(0) = arrBrk(0).Trim
            End If

        End If
        arrBrk = Nothing

        ' This runs over every slot of the caller's array, not just the first five, so callers
        ' never see a Nothing entry. It also covers any slot left unassigned because an error
        ' skipped its statement.
        For i = 0 To arrText.GetUpperBound(0)
            If IsNothing(arrText(i)) Then arrText(i) = ""
        Next

        Exit Sub
' Any runtime error, such as an index beyond a short array, skips the failing statement and
' continues, so the output can be partly filled. The loop above then blanks anything left Nothing.
ErrHand:
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns False if row f.clipindex of ClipSymp already holds an entry with the same rubric
    ''' text and the same lOrdRef; returns True otherwise.
    ''' </summary>
    Public Function NewRubric(ByVal rSymptom As Symptom, ByVal f As FrmClip) As Boolean


        ' The loop covers every column of the second dimension, so empty columns in the row are
        ' compared too.
        For i = 0 To ClipSymp.GetUpperBound(1)
            ' StrComp with CompareMethod.Text ignores case, so rubrics differing only in case
            ' count as duplicates; both conditions are evaluated because And does not
            ' short-circuit.
            If StrComp(ClipSymp(f.clipindex, i).strRubric, rSymptom.strRubric, CompareMethod.Text) = 0 And ClipSymp(f.clipindex, i).lOrdRef = rSymptom.lOrdRef Then
                Return False
            End If
        Next i
        Return True
    End Function

End Module
