Option Compare Text

''' <summary>
''' Option Compare Text makes the =, &lt; and &gt; operators on strings in this module
''' case-insensitive, in line with the vbTextCompare calls. In these comparisons a Nothing string
''' compares equal to "".
''' </summary>
Module ModSort

    ' This procedure accepts the array, index and sort order and sorts
    ' the array in ascending order
    '
    '
    ' Unfortunately, Shell sorts are not stable. When duplicate keys are encountered,
    ' they end up in the same order in which they occurred in the original array--unless
    ' they happens to be moved by going through swap operations with other keys.
    ' To make a stable sort, an extra index must be maintained,

    Public Sub SortStrArrayShell(ByVal strArray(,) As String, _
            ByVal intOrder As Integer, _
            Optional ByVal varStrPosOffset As Integer = 0, _
            Optional ByVal varStrOffsetLen As Integer = 0)

        ' Input Params: strArray 1. Array to be sorted
        '               varStrPosOffset = the start position in the string array that you
        '                                 want to sort on.(OPTIONAL PARAMATER)
        '               varStrOffsetLen = the lenght of the substring used for the
        '                                 sort. Only appliable when varStrPosOffset
        '                                 <> 0

        On Error Resume Next
        ' Sorts the rows (second dimension) of a two-field string array by field 0 in ascending
        ' order, and field 1 travels with its row. From here on, run-time errors are skipped and
        ' execution continues at the next statement, so nothing is raised to the caller.
        Dim intLoop As Integer
        Dim intLoop1 As Integer
        Dim strTemp As String
        Dim strTemp2 As String
        Dim intTemp As Integer
        Dim intNumElements As Integer
        Dim intMaxNum As Integer
        Dim intMinNum As Integer
        Dim intJumpVal As Integer
        Dim binStrOffsetIsPresent As Boolean
        Dim intFirstOffset As Integer
        Dim intLenStrOffset As Integer

        ' is this a standard sort or a string portion sort??
        If varStrPosOffset = 0 Then
            binStrOffsetIsPresent = False
        Else
            ' check for valid offset start index
            intFirstOffset = varStrPosOffset
            ' An offset of 1 or below uses the whole-string comparison, and varStrOffsetLen is
            ' then ignored.
            If varStrPosOffset < 2 Then
                binStrOffsetIsPresent = False
            Else
                binStrOffsetIsPresent = True
                ' if offset length is 0 then set it to the end
                ' of the string
                If varStrOffsetLen = 0 Then
                    ' The default length is taken from the row 1 string for all rows. For example,
                    ' if that string is 12 characters long and the offset is 5, characters 5 to 12
                    ' are compared.
                    intLenStrOffset = Len(strArray(0, 1)) - intFirstOffset + 1
                Else
                    intLenStrOffset = varStrOffsetLen
                End If
            End If
        End If

        ' get the array bounderies
        intMinNum = LBound(strArray, 2)
        intMaxNum = UBound(strArray, 2)

        intNumElements = intMaxNum - intMinNum + 1

        ' Find intJumpVal so that it is no more than 1/2 of our array.
        ' This is equivalent to the largest power of 2 <= (number of row_no).
        intJumpVal = 1
        While intJumpVal <= intNumElements
            intJumpVal = intJumpVal * 2
        End While
        ' Worked gaps: for 10 rows the doubling stops at 16, so the first gap is 16 \ 2 - 1 = 7,
        ' then (7 - 1) / 2 = 3, then 1, then 0. Every gap has the form 2^k - 1, so the / 2 at the
        ' end of each pass is always exact. With 0 rows the gap starts at -1 and with 1 row it
        ' starts at 0, so no pass runs and the array is left as it was.
        intJumpVal = (intJumpVal \ 2) - 1

        ' Now we can do our Shell Sort...
        While intJumpVal > 0
            ' first row_no that's out of order indicates our search range.
            ' Loop through the array
            For intLoop = intMinNum + intJumpVal To intMaxNum
                ' Loop back through the sorted section of the array until
                ' row_nos are all in order.
                intLoop1 = intLoop
                Do While intLoop1 >= intMinNum + intJumpVal
                    ' Get an index for easier reading
                    intTemp = intLoop1 - intJumpVal

                    ' Check FIRST IDX - is the next one smaller?  If it is, move it up.
                    ' has a partial string sort been requested
                    If binStrOffsetIsPresent = True Then
                        ' Mid on a string shorter than the offset returns "" or whatever is left,
                        ' so short strings sort ahead of longer ones here.
                        If StrComp(Mid(strArray(0, intTemp), _
                            intFirstOffset, _
                            intLenStrOffset), _
                            Mid(strArray(0, intLoop1), _
                            intFirstOffset, _
                            intLenStrOffset), vbTextCompare) >= 0 Then
                            ' Only fields 0 and 1 are swapped. Any further field in the first
                            ' dimension stays at its position and does not follow its row.
                            strTemp = strArray(0, intLoop1)
                            strArray(0, intLoop1) = strArray(0, intTemp)
                            strArray(0, intTemp) = strTemp

                            strTemp2 = strArray(1, intLoop1)
                            strArray(1, intLoop1) = strArray(1, intTemp)
                            strArray(1, intTemp) = strTemp2
                            intLoop1 = intTemp
                        Else
                            Exit Do
                        End If
                    Else
                        ' NO SUPER OPTIONS REQUESTED
                        If StrComp(UCase(strArray(0, intTemp)), _
                            UCase(strArray(0, intLoop1)), _
                            vbBinaryCompare) >= 0 Then
                            strTemp = strArray(0, intLoop1)
                            strArray(0, intLoop1) = strArray(0, intTemp)
                            strArray(0, intTemp) = strTemp

                            strTemp2 = strArray(1, intLoop1)
                            strArray(1, intLoop1) = strArray(1, intTemp)
                            strArray(1, intTemp) = strTemp2
                            intLoop1 = intTemp
                        Else
                            Exit Do
                        End If
                    End If
                Loop
            Next
            ' Computes the new JumpVal to start the next pass.
            intJumpVal = (intJumpVal - 1) / 2
        End While

    End Sub

    ''' <summary>
    ''' Sorts an Integer array laid out as fields by rows: the first dimension holds the fields and
    ''' the second holds the rows. Every field of a row moves together. With intOrder -1 and no
    ''' offset, rows go by index1 high to low, ties go by index2 high to low, and remaining ties go
    ''' by name in ascending order. Any other intOrder sorts by index1 ascending only, and ties are
    ''' not broken. When the name tie-break is reached, field 1 of each row must be a valid
    ''' second-dimension index into repsort.
    ''' </summary>
    Public Sub SortLngArrayShellIndex(
         ByRef strArray(,) As Integer,
         ByVal index1 As Integer,
         ByVal index2 As Integer,
         ByVal intOrder As Integer,
         ByVal clipindex As Integer,
         ByVal repsort(,) As String,
         Optional ByVal varStrPosOffset As Integer = 0,
         Optional ByVal varStrOffsetLen As Integer = 0)

        ' This procedure accepts the array, index and sort order and sorts
        ' the array by the specified index in ascending or descending order
        '
        ' Unfortunately, Shell sorts are not stable. When duplicate keys are encountered,
        ' they end up in the same order in which they occurred in the original array--unless
        ' they happens to be moved by going through swap operations with other keys.
        ' To make a stable sort, an extra index must be maintained,

        ' Input Params: strArray 1. Array to be sorted
        '               intOrder = 1 sorts in ascending order
        '               intOrder = -1 sort in descending order
        '               varStrPosOffset = the start position in the string array that you
        '                                 want to sort on.(OPTIONAL PARAMATER)
        '               varStrOffsetLen = the lenght of the substring used for the
        '                                 sort. Only appliable when varStrPosOffset
        '                                 <> 0

        Dim intLoop As Integer
        Dim intLoop1 As Integer
        Dim intTemp As Integer
        Dim intNumElements As Integer
        Dim intMaxNum As Integer
        Dim intMinNum As Integer
        Dim intJumpVal As Integer
        Dim binStrOffsetIsPresent As Boolean
        Dim intFirstOffset As Integer
        Dim intLenStrOffset As Integer
        Dim uBounds As Integer = strArray.GetUpperBound(0)
        Dim datTemp(2) As Integer
        Dim dattemp2(2) As Integer


        ' From here on, any run-time error, such as an index outside repsort, is skipped and
        ' execution continues at the next statement. A failed comparison neither stops the sort
        ' nor reaches the caller.
        On Error Resume Next
        ' The row buffer is sized to the first dimension so the For p loops can carry every field
        ' of a row through a swap.
        ReDim datTemp(uBounds)
        ReDim dattemp2(uBounds)

        ' is this a standard sort or a string portion sort??
        If varStrPosOffset = 0 Then
            binStrOffsetIsPresent = False
        Else
            ' check for valid offset start index
            intFirstOffset = varStrPosOffset
            If varStrPosOffset < 2 Then
                binStrOffsetIsPresent = False
            Else
                binStrOffsetIsPresent = True
                ' if offset length is 0 then set it to the end
                ' of the string
                If varStrOffsetLen = 0 Then
                    intLenStrOffset = Len(strArray(0, 1)) - intFirstOffset + 1
                Else
                    intLenStrOffset = varStrOffsetLen
                End If
            End If
        End If
        ' get the array bounderies
        intMinNum = LBound(strArray, 2)
        intMaxNum = UBound(strArray, 2)

        intNumElements = intMaxNum - intMinNum + 1

        ' Find intJumpVal so that it is no more than 1/2 of our array.
        ' This is equivalent to the largest power of 2 <= (number of row_no).
        intJumpVal = 1
        While intJumpVal <= intNumElements
            intJumpVal = intJumpVal * 2
        End While
        ' Same gap sequence as in SortStrArrayShell: 2^k - 1 values that step down to 1.
        intJumpVal = (intJumpVal \ 2) - 1

        ' Now we can do our Shell Sort...
        While intJumpVal > 0
            ' first row_no that's out of order indicates our search range.
            ' Loop through the array
            For intLoop = intMinNum + intJumpVal To intMaxNum
                ' Loop back through the sorted section of the array until
                ' row_nos are all in order.
                intLoop1 = intLoop
                ' The loop stops at the first position whose earlier row is already in order. This
                ' keeps each pass an insertion sort over rows that are one gap apart.
                Do While intLoop1 >= intMinNum + intJumpVal
                    ' Get an index for easier reading
                    intTemp = intLoop1 - intJumpVal

                    ' Check FIRST IDX - is the next one smaller?  If it is, move it up.
                    If intOrder = -1 Then
                        ' ORDER IS DESCENDING

                        ' has a partial string sort been requested
                        If binStrOffsetIsPresent = True Then
                            ' The offset arguments only choose this branch; the integers are
                            ' compared directly either way. The difference from the branch below
                            ' is that a tie on index2 is not broken by name here.
                            If strArray(index1, intTemp) < strArray(index1, intLoop1) Then
                                For p As Integer = 0 To uBounds
                                    datTemp(p) = strArray(p, intLoop1)
                                    strArray(p, intLoop1) = strArray(p, intTemp)
                                    strArray(p, intTemp) = datTemp(p)
                                Next
                                intLoop1 = intTemp
                            ElseIf strArray(index1, intTemp) = strArray(index1, intLoop1) Then
                                If strArray(index2, intTemp) < strArray(index2, intLoop1) Then
                                    For p As Integer = 0 To uBounds
                                        datTemp(p) = strArray(p, intLoop1)
                                        strArray(p, intLoop1) = strArray(p, intTemp)
                                        strArray(p, intTemp) = datTemp(p)
                                    Next
                                    intLoop1 = intTemp
                                Else
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        Else
                            ' NO SUPER OPTIONS REQUESTED
                            If strArray(index1, intTemp) < strArray(index1, intLoop1) Then
                                For p As Integer = 0 To uBounds
                                    datTemp(p) = strArray(p, intLoop1)
                                    strArray(p, intLoop1) = strArray(p, intTemp)
                                    strArray(p, intTemp) = datTemp(p)
                                Next
                                intLoop1 = intTemp
                            ElseIf strArray(index1, intTemp) = strArray(index1, intLoop1) Then
                                If strArray(index2, intTemp) < strArray(index2, intLoop1) Then
                                    For p As Integer = 0 To uBounds
                                        datTemp(p) = strArray(p, intLoop1)
                                        strArray(p, intLoop1) = strArray(p, intTemp)
                                        strArray(p, intTemp) = datTemp(p)
                                    Next
                                    intLoop1 = intTemp
                                ElseIf strArray(index2, intTemp) = strArray(index2, intLoop1) Then
                                    ' The name is read from repsort(0, field 1 of the row). Only
                                    ' the shorter of the two lengths is compared, so a name that
                                    ' is a prefix of the other counts as equal. For example, "Abc"
                                    ' and "Abcde" are compared over 3 characters and tie.
                                    If Len(repsort(0, strArray(1, intTemp))) < Len(repsort(0, strArray(1, intLoop1))) Then
                                        intNumElements = Len(repsort(0, strArray(1, intTemp)))
                                    Else
                                        intNumElements = Len(repsort(0, strArray(1, intLoop1)))
                                    End If
                                    ' A result of >= 0 also moves rows whose names are equal, so
                                    ' the backward walk keeps going past a run of matching names.
                                    If StrComp(Left(repsort(0, strArray(1, intTemp)), intNumElements), Left(repsort(0, strArray(1, intLoop1)), intNumElements), vbTextCompare) >= 0 Then
                                        For p As Integer = 0 To uBounds
                                            datTemp(p) = strArray(p, intLoop1)
                                            strArray(p, intLoop1) = strArray(p, intTemp)
                                            strArray(p, intTemp) = datTemp(p)
                                        Next
                                        intLoop1 = intTemp
                                    Else
                                        Exit Do
                                    End If
                                Else
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        End If
                    Else
                        ' Order is ASCENDING
                        ' has a partial string sort been requested
                        If binStrOffsetIsPresent = True Then
                            If strArray(index1, intTemp) > strArray(index1, intLoop1) Then
                                For p As Integer = 0 To uBounds
                                    datTemp(p) = strArray(p, intLoop1)
                                    strArray(p, intLoop1) = strArray(p, intTemp)
                                    strArray(p, intTemp) = datTemp(p)
                                Next
                                intLoop1 = intTemp
                            Else
                                Exit Do
                            End If
                        Else
                            ' NO SUPER OPTIONS REQUESTED
                            If strArray(index1, intTemp) > strArray(index1, intLoop1) Then
                                For p As Integer = 0 To uBounds
                                    datTemp(p) = strArray(p, intLoop1)
                                    strArray(p, intLoop1) = strArray(p, intTemp)
                                    strArray(p, intTemp) = datTemp(p)
                                Next
                                intLoop1 = intTemp
                            Else
                                Exit Do
                            End If
                        End If
                    End If
                Loop
            Next
            ' Computes the new JumpVal to start the next pass.
            intJumpVal = (intJumpVal - 1) / 2
        End While

    End Sub

    ''' <summary>
    ''' Same layout and bounds as SortLngArrayShellIndex. With intOrder -1 and no offset, the sign
    ''' of index1 is the primary key: rows with index1 above zero come before rows with zero or
    ''' less, and the size of index1 is not compared. Any other intOrder sorts by index1 ascending.
    ''' </summary>
    Public Sub MoveToEnd(strArray(,) As Integer, _
     ByVal index1 As Integer, _
     ByVal index2 As Integer, _
     ByVal intOrder As Integer, _
     ByVal clipindex As Integer, _
     ByVal repsort(,) As String, _
    Optional ByVal varStrPosOffset As Integer = 0,
    Optional ByVal varStrOffsetLen As Integer = 0)

        ' This procedure accepts the array, index and sort order and sorts
        ' the array by the specified index in ascending or descending order
        '
        ' Unfortunately, Shell sorts are not stable. When duplicate keys are encountered,
        ' they end up in the same order in which they occurred in the original array--unless
        ' they happens to be moved by going through swap operations with other keys.
        ' To make a stable sort, an extra index must be maintained,

        ' Input Params: strArray 1. Array to be sorted
        '               intOrder = 1 sorts in ascending order
        '               intOrder = -1 sort in descending order
        '               varStrPosOffset = the start position in the string array that you
        '                                 want to sort on.(OPTIONAL PARAMATER)
        '               varStrOffsetLen = the lenght of the substring used for the
        '                                 sort. Only appliable when varStrPosOffset
        '                                 <> 0

        Dim intLoop As Integer
        Dim intLoop1 As Integer
        Dim intTemp As Integer

        Dim intNumElements As Integer
        Dim intMaxNum As Integer
        Dim intMinNum As Integer
        Dim intJumpVal As Integer
        Dim binStrOffsetIsPresent As Boolean
        Dim intFirstOffset As Integer
        Dim intLenStrOffset As Integer
        Dim uBounds As Integer = strArray.GetUpperBound(0)
        Dim datTemp() As Integer
        Dim dattemp2() As Integer

        On Error Resume Next
        ReDim datTemp(uBounds)
        ReDim dattemp2(uBounds)

        ' is this a standard sort or a string portion sort??
        If varStrPosOffset = 0 Then
            binStrOffsetIsPresent = False
        Else
            ' check for valid offset start index
            intFirstOffset = varStrPosOffset
            If varStrPosOffset < 2 Then
                binStrOffsetIsPresent = False
            Else
                binStrOffsetIsPresent = True
                ' if offset length is 0 then set it to the end
                ' of the string
                If varStrOffsetLen = 0 Then
                    intLenStrOffset = Len(strArray(0, 1)) - intFirstOffset + 1
                Else
                    intLenStrOffset = varStrOffsetLen
                End If
            End If
        End If

        ' get the array bounderies
        intMinNum = LBound(strArray, 2)
        intMaxNum = UBound(strArray, 2)

        intNumElements = intMaxNum - intMinNum + 1

        ' Find intJumpVal so that it is no more than 1/2 of our array.
        ' This is equivalent to the largest power of 2 <= (number of row_no).
        intJumpVal = 1
        While intJumpVal <= intNumElements
            intJumpVal = intJumpVal * 2
        End While
        intJumpVal = (intJumpVal \ 2) - 1

        ' Now we can do our Shell Sort...
        While intJumpVal > 0
            ' first row_no that's out of order indicates our search range.
            ' Loop through the array
            For intLoop = intMinNum + intJumpVal To intMaxNum
                ' Loop back through the sorted section of the array until
                ' row_nos are all in order.
                intLoop1 = intLoop
                Do While intLoop1 >= intMinNum + intJumpVal
                    ' Get an index for easier reading
                    intTemp = intLoop1 - intJumpVal

                    ' Check FIRST IDX - is the next one smaller?  If it is, move it up.
                    If intOrder = -1 Then
                        ' ORDER IS DESCENDING

                        ' has a partial string sort been requested
                        If binStrOffsetIsPresent = True Then
                            If strArray(index1, intTemp) < strArray(index1, intLoop1) Then
                                For p As Integer = 0 To uBounds
                                    datTemp(p) = strArray(p, intLoop1)
                                    strArray(p, intLoop1) = strArray(p, intTemp)
                                    strArray(p, intTemp) = datTemp(p)
                                Next
                                intLoop1 = intTemp
                            ElseIf strArray(index1, intTemp) = strArray(index1, intLoop1) Then
                                If strArray(index2, intTemp) < strArray(index2, intLoop1) Then
                                    For p As Integer = 0 To uBounds
                                        datTemp(p) = strArray(p, intLoop1)
                                        strArray(p, intLoop1) = strArray(p, intTemp)
                                        strArray(p, intTemp) = datTemp(p)
                                    Next
                                    intLoop1 = intTemp
                                Else
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        Else
                            ' NO SUPER OPTIONS REQUESTED
                            If strArray(index1, intTemp) <= 0 And strArray(index1, intLoop1) > 0 Then
                                For p As Integer = 0 To uBounds
                                    datTemp(p) = strArray(p, intLoop1)
                                    strArray(p, intLoop1) = strArray(p, intTemp)
                                    strArray(p, intTemp) = datTemp(p)
                                Next
                                intLoop1 = intTemp
                            ElseIf (strArray(index1, intTemp) > 0) = (strArray(index1, intLoop1) > 0) Then
                                If Len(repsort(0, strArray(1, intTemp))) > Len(repsort(0, strArray(1, intLoop1))) Then
                                    intNumElements = Len(repsort(0, strArray(1, intTemp)))
                                Else
                                    intNumElements = Len(repsort(0, strArray(1, intLoop1)))
                                End If
                                ' The move also needs the upper row's index2 to be above zero. A
                                ' row whose index2 is zero or less is therefore never pushed down
                                ' by the name rule.
                                If StrComp(Left(repsort(0, strArray(1, intTemp)), intNumElements), Left(repsort(0, strArray(1, intLoop1)), intNumElements), vbTextCompare) >= 0 And strArray(index2, intTemp) > 0 Then
                                    For p As Integer = 0 To uBounds
                                        datTemp(p) = strArray(p, intLoop1)
                                        strArray(p, intLoop1) = strArray(p, intTemp)
                                        strArray(p, intTemp) = datTemp(p)
                                    Next
                                    intLoop1 = intTemp
                                Else
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        End If
                    Else
                        ' Order is ASCENDING
                        ' has a partial string sort been requested
                        If binStrOffsetIsPresent = True Then
                            If strArray(index1, intTemp) > strArray(index1, intLoop1) Then
                                For p As Integer = 0 To uBounds
                                    datTemp(p) = strArray(p, intLoop1)
                                    strArray(p, intLoop1) = strArray(p, intTemp)
                                    strArray(p, intTemp) = datTemp(p)
                                Next
                                intLoop1 = intTemp
                            Else
                                Exit Do
                            End If
                        Else
                            ' NO SUPER OPTIONS REQUESTED
                            If strArray(index1, intTemp) > strArray(index1, intLoop1) Then
                                For p As Integer = 0 To uBounds
                                    datTemp(p) = strArray(p, intLoop1)
                                    strArray(p, intLoop1) = strArray(p, intTemp)
                                    strArray(p, intTemp) = datTemp(p)
                                Next
                                intLoop1 = intTemp
                            Else
                                Exit Do
                            End If
                        End If
                    End If
                Loop
            Next
            ' Computes the new JumpVal to start the next pass.
            intJumpVal = (intJumpVal - 1) / 2
        End While

    End Sub
    ''' <summary>
    ''' Rebuilds the array so that the rows are grouped by the number in field 1, largest first, and
    ''' by the field 0 code in ascending order within each group. Rows whose field 1 is not numeric
    ''' are dropped. The new array keeps the original size, so the slots left over at the end hold
    ''' Nothing.
    ''' </summary>
    Public Sub MoveToEndStr(ByRef strarray(,) As String, ByVal intorder As Integer)

        Dim newstrarray(,) As String
        Dim lngloop As Integer
        Dim lngloop1 As Integer
        Dim Sremnum As Integer
        Dim newrowindex As Integer
        Dim Sremnumarray As New ArrayList
        Dim sremcodearray As New ArrayList
        ReDim newstrarray(strarray.GetUpperBound(0), strarray.GetUpperBound(1))
        For lngloop = 0 To strarray.GetUpperBound(1) ' Unique Srem numbers into array
            If IsNumeric(strarray(1, lngloop)) = True Then
                Sremnum = strarray(1, lngloop)
                If Sremnumarray.IndexOf(Sremnum) = -1 Then Sremnumarray.Add(Sremnum)
            End If
        Next
        Sremnumarray.Sort()
        newrowindex = -1
        ' Rows with duplicate codes are kept. Each group needs one full scan of the array, so the
        ' work is the number of distinct values times the number of rows.
        For lngloop = Sremnumarray.Count - 1 To 0 Step -1 ' Srem nums to be in reverse order
            sremcodearray.Clear()
            For lngloop1 = 0 To strarray.GetUpperBound(1)
                If IsNumeric(strarray(1, lngloop1)) AndAlso CInt(strarray(1, lngloop1)) = Sremnumarray(lngloop) Then sremcodearray.Add(strarray(0, lngloop1))
            Next
            ' ArrayList.Sort uses the default comparer, so codes are ordered by culture-sensitive
            ' string comparison, not by character code.
            sremcodearray.Sort()
            For lngloop1 = 0 To sremcodearray.Count - 1
                newrowindex += 1
                newstrarray(0, newrowindex) = sremcodearray(lngloop1)
                ' Field 1 is rewritten from the parsed Integer, so "07" comes back as "7".
                newstrarray(1, newrowindex) = Sremnumarray(lngloop)
            Next
        Next
        ' Only the caller's variable is redirected. Any other reference to the old array still
        ' sees the old rows.
        strarray = newstrarray

    End Sub
    ''' <summary>
    ''' Returns a new list grouped by Count, highest first, with SRem in ascending order inside each
    ''' group. Duplicate SRem values inside a group are kept as separate entries.
    ''' </summary>
    Public Sub MoveToEndStr(ByRef strarray As List(Of RCRemedy), ByVal intorder As Integer)

        Dim newstrarray As New List(Of RCRemedy)
        Dim lngloop As Integer
        Dim lngloop1 As Integer
        Dim symptomCount As Integer
        Dim symptomCountarray As New List(Of Integer)
        Dim sremcodearray As New List(Of String)
        Dim remedy As RCRemedy

        For lngloop = 0 To strarray.Count - 1 ' Unique Srem numbers into array
            symptomCount = strarray(lngloop).Count
            If symptomCountarray.IndexOf(symptomCount) = -1 Then symptomCountarray.Add(symptomCount)
        Next
        symptomCountarray.Sort()
        For lngloop = symptomCountarray.Count - 1 To 0 Step -1 ' Srem nums to be in reverse order
            sremcodearray.Clear()
            For lngloop1 = 0 To strarray.Count - 1
                If strarray(lngloop1).Count = symptomCountarray(lngloop) Then sremcodearray.Add(strarray(lngloop1).SRem)
            Next
            sremcodearray.Sort()
            For lngloop1 = 0 To sremcodearray.Count - 1
                ' Each output entry is a new RCRemedy with only SRem, Count and Size assigned.
                ' Anything else held by the input objects is not copied across.
                remedy = New RCRemedy()
                remedy.SRem = sremcodearray(lngloop1)
                remedy.Count = symptomCountarray(lngloop)
                ' Size comes from the first entry in the whole list with an equal SRem. If two
                ' entries share an SRem, both output entries get that first Size.
                remedy.Size = GetSize(strarray, sremcodearray(lngloop1))
                newstrarray.Add(remedy)
            Next
        Next
        ' The caller's variable now refers to the new list, and the input objects are not part of
        ' it.
        strarray = newstrarray

    End Sub
    ''' <summary>
    ''' Linear search in which the first match wins and 0 is returned when nothing matches.
    ''' CompareTo is a culture-sensitive comparison, and every SRem in the list must be set, because
    ''' it is called on each one and there is no error handler here.
    ''' </summary>
    Private Function GetSize(ByVal strarray As List(Of RCRemedy), ByVal sRem As String) As Integer
        For Each remedy As RCRemedy In strarray
            If remedy.SRem.CompareTo(sRem) = 0 Then
                Return remedy.Size
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Orders the symptoms by strRubric using the case-insensitive &lt; and &gt; operators;
    ''' intOrder -1 gives Z to A. An empty or Nothing strRubric compares as "", so it ends up first
    ''' in ascending order and last in descending order. The array is passed ByVal, but elements are
    ''' swapped inside the caller's array, so the caller sees the new order.
    ''' </summary>
    Public Sub MoveToEndRub(ByVal strRubricArray() As Symptom, _
                            ByVal intOrder As Integer)

        ' This procedure accepts the drug array and sort order and sorts
        ' the array so the drugs without remedy names are moved to
        ' the bottom, or top, depending on the sort order
        ' depending on the sort order
        '
        '
        ' Unfortunately, Shell sorts are not stable. When duplicate keys are encountered,
        ' they end up in the same order in which they occurred in the original array--unless
        ' they happens to be moved by going through swap operations with other keys.
        ' To make a stable sort, an extra index must be maintained,

        ' Input Params: strRubricArray 1. Array to be converted
        '               intOrder = 1 sorts in ascending order
        '               intOrder = -1 sort in descending order
        On Error Resume Next
        Dim intLoop As Integer
        Dim intLoop1 As Integer
        Dim strTemp As Symptom
        Dim intTemp As Integer
        Dim intNumElements As Integer
        Dim intMaxNum As Integer
        Dim intMinNum As Integer
        Dim intJumpVal As Integer
        Dim binStrOffsetIsPresent As Boolean

        binStrOffsetIsPresent = False
        ' get the array boundaries
        intMinNum = LBound(strRubricArray)
        intMaxNum = UBound(strRubricArray)

        intNumElements = intMaxNum - intMinNum + 1

        ' Find intJumpVal so that it is no more than 1/2 of our array.
        ' This is equivalent to the largest power of 2 <= (number of elements).
        intJumpVal = 1
        While intJumpVal <= intNumElements
            intJumpVal = intJumpVal * 2
        End While
        intJumpVal = (intJumpVal \ 2) - 1

        ' Now we can do our Shell Sort...
        While intJumpVal > 0
            ' first element that's out of order indicates our search range.
            ' Loop through the array
            For intLoop = intMinNum + intJumpVal To intMaxNum
                ' Loop back through the sorted section of the array until
                ' elements are all in order.
                intLoop1 = intLoop
                Do While intLoop1 >= intMinNum + intJumpVal
                    ' Get an index for easier reading
                    intTemp = intLoop1 - intJumpVal

                    ' Check FIRST IDX - is the next one smaller?  If it is, move it up.
                    If intOrder = -1 Then
                        ' ORDER IS DESCENDING
                        ' has a partial string sort been requested
                        If binStrOffsetIsPresent = True Then
                            If strRubricArray(intTemp).strRubric < _
                                strRubricArray(intLoop1).strRubric Then
                                strTemp = strRubricArray(intLoop1)
                                strRubricArray(intLoop1) = strRubricArray(intTemp)
                                strRubricArray(intTemp) = strTemp
                                intLoop1 = intTemp
                            ElseIf strRubricArray(intTemp).strRubric = _
                                strRubricArray(intLoop1).strRubric Then
                                If strRubricArray(intTemp).strRubric < _
                                    strRubricArray(intLoop1).strRubric Then
                                    strTemp = strRubricArray(intLoop1)
                                    strRubricArray(intLoop1) = strRubricArray(intTemp)
                                    strRubricArray(intTemp) = strTemp
                                    intLoop1 = intTemp
                                Else
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        Else
                            ' NO SUPER OPTIONS REQUESTED
                            If strRubricArray(intTemp).strRubric < _
                                strRubricArray(intLoop1).strRubric Then
                                strTemp = strRubricArray(intLoop1)
                                strRubricArray(intLoop1) = strRubricArray(intTemp)
                                strRubricArray(intTemp) = strTemp
                                ' For equal rubrics, Left with the longer length returns both
                                ' strings whole. The StrComp result is then 0, so equal rubrics
                                ' are moved as well.
                                intLoop1 = intTemp
                            ElseIf strRubricArray(intTemp).strRubric = _
                                strRubricArray(intLoop1).strRubric Then
                                ' RESOLVE TIES IF REQUESTED
                                If Len(strRubricArray(intTemp).strRubric) > _
                                    Len(strRubricArray(intLoop1).strRubric) Then
                                    intNumElements = Len(strRubricArray(intTemp).strRubric)
                                Else
                                    intNumElements = Len(strRubricArray(intLoop1).strRubric)
                                End If
                                If StrComp(Left(strRubricArray(intTemp).strRubric, intNumElements), _
                                    Left(strRubricArray(intLoop1).strRubric, intNumElements), vbTextCompare) >= 0 Then
                                    strTemp = strRubricArray(intLoop1)
                                    strRubricArray(intLoop1) = strRubricArray(intTemp)
                                    strRubricArray(intTemp) = strTemp
                                    intLoop1 = intTemp
                                Else
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        End If
                    Else
                        ' Order is ASCENDING
                        ' has a partial string sort been requested
                        If binStrOffsetIsPresent = True Then
                            If strRubricArray(intTemp).strRubric > _
                                strRubricArray(intLoop1).strRubric Then
                                strTemp = strRubricArray(intLoop1)
                                strRubricArray(intLoop1) = strRubricArray(intTemp)
                                strRubricArray(intTemp) = strTemp
                                intLoop1 = intTemp
                            Else
                                Exit Do
                            End If
                        Else
                            ' NO SUPER OPTIONS REQUESTED
                            If strRubricArray(intTemp).strRubric > _
                                strRubricArray(intLoop1).strRubric Then
                                strTemp = strRubricArray(intLoop1)
                                strRubricArray(intLoop1) = strRubricArray(intTemp)
                                strRubricArray(intTemp) = strTemp
                                intLoop1 = intTemp
                            Else
                                Exit Do
                            End If
                        End If
                    End If
                Loop
            Next
            ' Computes the new JumpVal to start the next pass.
            intJumpVal = (intJumpVal - 1) / 2
        End While

    End Sub

    ''' <summary>
    ''' Same ordering as MoveToEndRub, but with explicit StrComp text comparisons. StrComp returns
    ''' only -1, 0 or 1, so the tests on -1 and 1 cover every unequal case.
    ''' </summary>
    Public Sub MoveToEndRub2(ByVal strRubricArray() As Symptom, _
                            ByVal intOrder As Integer)

        ' This procedure accepts the drug array and sort order and sorts
        ' the array so the drugs without remedy names are moved to
        ' the bottom, or top, depending on the sort order
        ' depending on the sort order
        '
        '
        ' Unfortunately, Shell sorts are not stable. When duplicate keys are encountered,
        ' they end up in the same order in which they occurred in the original array--unless
        ' they happens to be moved by going through swap operations with other keys.
        ' To make a stable sort, an extra index must be maintained,

        ' Input Params: strRubricArray 1. Array to be converted
        '               intOrder = 1 sorts in ascending order
        '               intOrder = -1 sort in descending order
        On Error Resume Next
        Dim intLoop As Integer
        Dim intLoop1 As Integer
        Dim strTemp As Symptom
        Dim intTemp As Integer
        Dim intNumElements As Integer
        Dim intMaxNum As Integer
        Dim intMinNum As Integer
        Dim intJumpVal As Integer
        Dim binStrOffsetIsPresent As Boolean

        binStrOffsetIsPresent = False
        ' get the array boundaries
        intMinNum = LBound(strRubricArray)
        intMaxNum = UBound(strRubricArray)

        intNumElements = intMaxNum - intMinNum + 1

        ' Find intJumpVal so that it is no more than 1/2 of our array.
        ' This is equivalent to the largest power of 2 <= (number of elements).
        intJumpVal = 1
        While intJumpVal <= intNumElements
            intJumpVal = intJumpVal * 2
        End While
        intJumpVal = (intJumpVal \ 2) - 1

        ' Now we can do our Shell Sort...
        While intJumpVal > 0
            ' first element that's out of order indicates our search range.
            ' Loop through the array
            For intLoop = intMinNum + intJumpVal To intMaxNum
                ' Loop back through the sorted section of the array until
                ' elements are all in order.
                intLoop1 = intLoop
                Do While intLoop1 >= intMinNum + intJumpVal
                    ' Get an index for easier reading
                    intTemp = intLoop1 - intJumpVal

                    ' Check FIRST IDX - is the next one smaller?  If it is, move it up.
                    If intOrder = -1 Then
                        ' ORDER IS DESCENDING
                        ' has a partial string sort been requested
                        If binStrOffsetIsPresent = True Then
                            If StrComp(strRubricArray(intTemp).strRubric, _
                                strRubricArray(intLoop1).strRubric, vbTextCompare) = -1 Then
                                strTemp = strRubricArray(intLoop1)
                                strRubricArray(intLoop1) = strRubricArray(intTemp)
                                strRubricArray(intTemp) = strTemp
                                intLoop1 = intTemp
                            ElseIf StrComp(strRubricArray(intTemp).strRubric, strRubricArray(intLoop1).strRubric, vbTextCompare) = 1 Then
                                If StrComp(strRubricArray(intTemp).strRubric, _
                                    strRubricArray(intLoop1).strRubric, vbTextCompare) = -1 Then
                                    strTemp = strRubricArray(intLoop1)
                                    strRubricArray(intLoop1) = strRubricArray(intTemp)
                                    strRubricArray(intTemp) = strTemp
                                    intLoop1 = intTemp
                                Else
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        Else
                            ' NO SUPER OPTIONS REQUESTED
                            If StrComp(strRubricArray(intTemp).strRubric, _
                                strRubricArray(intLoop1).strRubric, vbTextCompare) = -1 Then
                                strTemp = strRubricArray(intLoop1)
                                strRubricArray(intLoop1) = strRubricArray(intTemp)
                                strRubricArray(intTemp) = strTemp
                                intLoop1 = intTemp
                            ElseIf StrComp(strRubricArray(intTemp).strRubric, _
                                strRubricArray(intLoop1).strRubric, vbTextCompare) = 0 Then
                                ' RESOLVE TIES IF REQUESTED
                                If Len(strRubricArray(intTemp).strRubric) > _
                                    Len(strRubricArray(intLoop1).strRubric) Then
                                    intNumElements = Len(strRubricArray(intTemp).strRubric)
                                Else
                                    intNumElements = Len(strRubricArray(intLoop1).strRubric)
                                End If
                                If StrComp(Left(strRubricArray(intTemp).strRubric, intNumElements), _
                                    Left(strRubricArray(intLoop1).strRubric, intNumElements), vbTextCompare) >= 0 Then
                                    strTemp = strRubricArray(intLoop1)
                                    strRubricArray(intLoop1) = strRubricArray(intTemp)
                                    strRubricArray(intTemp) = strTemp
                                    intLoop1 = intTemp
                                Else
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        End If
                    Else
                        ' Order is ASCENDING
                        ' has a partial string sort been requested
                        If binStrOffsetIsPresent = True Then
                            If StrComp(strRubricArray(intTemp).strRubric, _
                                strRubricArray(intLoop1).strRubric, vbTextCompare) = 1 Then
                                strTemp = strRubricArray(intLoop1)
                                strRubricArray(intLoop1) = strRubricArray(intTemp)
                                strRubricArray(intTemp) = strTemp
                                intLoop1 = intTemp
                            Else
                                Exit Do
                            End If
                        Else
                            ' NO SUPER OPTIONS REQUESTED
                            If StrComp(strRubricArray(intTemp).strRubric, strRubricArray(intLoop1).strRubric, vbTextCompare) = 1 Then
                                strTemp = strRubricArray(intLoop1)
                                strRubricArray(intLoop1) = strRubricArray(intTemp)
                                strRubricArray(intTemp) = strTemp
                                intLoop1 = intTemp
                            Else
                                Exit Do
                            End If
                        End If
                    End If
                Loop
            Next
            ' Computes the new JumpVal to start the next pass.
            intJumpVal = (intJumpVal - 1) / 2
        End While

    End Sub

    ''' <summary>
    ''' Sorts the drugs by their remedy abbreviation, with intOrder -1 giving Z to A. With nFirst 0
    ''' the whole array is sorted. With nFirst 2 or more, only positions nFirst to nLast move and
    ''' everything outside that range stays in place. Elements are swapped in the caller's array.
    ''' </summary>
    Public Sub MoveToEndRem(ByVal strRemArray() As Drug, _
                            ByVal intOrder As Integer, _
                            Optional ByVal nFirst As Integer = 0, _
                            Optional ByVal nLast As Integer = 0)

        ' This procedure accepts the Rubric array, sort order, First and Last
        ' index in the array to be affected. It sorts the array
        ' so the elements outside of range are moved to the top or bottom.

        ' Unfortunately, Shell sorts are not stable. When duplicate keys are encountered,
        ' they end up in the same order in which they occurred in the original array--unless
        ' they happens to be moved by going through swap operations with other keys.

        On Error Resume Next
        Dim intLoop As Integer
        Dim intLoop1 As Integer
        Dim strTemp As Drug
        Dim intTemp As Integer
        Dim intNumElements As Integer
        Dim intMaxNum As Integer
        Dim intMinNum As Integer
        Dim intJumpVal As Integer
        Dim binStrOffsetIsPresent As Boolean
        Dim MyTable As DataTable
        Dim MyView As DataView

        If nFirst = 0 Then
            binStrOffsetIsPresent = False
            ' get the array boundaries
            intMinNum = LBound(strRemArray)
            intMaxNum = UBound(strRemArray)
        Else
            ' With nFirst 1 the start is 1, but nLast is used exactly as passed: it is neither
            ' defaulted nor limited. With the default nLast of 0 the range is empty, and nothing
            ' is sorted.
            If nFirst < 2 Then
                binStrOffsetIsPresent = False
            Else
                binStrOffsetIsPresent = True
                ' An nLast of 0 means the last element. A larger value is cut to the upper bound
                ' so the loops stay inside the array.
                If nLast = 0 Then
                    nLast = strRemArray.GetUpperBound(0)
                Else
                    If nLast > strRemArray.GetUpperBound(0) Then
                        nLast = strRemArray.GetUpperBound(0)
                    End If
                End If
            End If

            intMinNum = nFirst
            intMaxNum = nLast

        End If

        intNumElements = intMaxNum - intMinNum + 1

        ' Find intJumpVal so that it is no more than 1/2 of our array.
        ' This is equivalent to the largest power of 2 <= (number of elements).
        intJumpVal = 1
        While intJumpVal <= intNumElements
            intJumpVal = intJumpVal * 2
        End While
        intJumpVal = (intJumpVal \ 2) - 1

        ' Select Data From the Remedies Table
        OledbCommand1 = New OleDb.OleDbCommand("SELECT * From Remedies;", OledbConnection1)
        MyTable = New DataTable
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        ' The whole Remedies table is read again on every call, and nothing is cached. Each
        ' comparison below calls Remedyname two or more times, and each call is a binary search on
        ' this view.
        OledbDataAdapter1.Fill(MyTable)
        MyView = New DataView(MyTable)
        ' DataView.Find searches the sort column, so this Sort must stay on Remedy_Number for
        ' Remedyname to match codes. Find on a view with no Sort throws.
        MyView.Sort = "Remedy_Number"
        ' Now we can do our Shell Sort...
        If MyView.Count > 0 Then
            While intJumpVal > 0
                ' first row_no that's out of order indicates our search range.
                ' Loop through the array
                For intLoop = intMinNum + intJumpVal To intMaxNum
                    ' Loop back through the sorted section of the array until
                    ' row_nos are all in order.
                    intLoop1 = intLoop
                    Do While intLoop1 >= intMinNum + intJumpVal
                        ' Get an index for easier reading
                        intTemp = intLoop1 - intJumpVal

                        ' Check FIRST IDX - is the next one smaller?  If it is, move it up.
                        If intOrder = -1 Then
                            ' ORDER IS DESCENDING
                            ' has a partial string sort been requested
                            If binStrOffsetIsPresent = True Then
                                ' The offset branch sorts by the same abbreviation as the branch
                                ' below. It only differs in how equal names are handled.
                                If StrComp(Remedyname(MyView, strRemArray(intTemp).iCodeRem), _
                                    Remedyname(MyView, strRemArray(intLoop1).iCodeRem), vbTextCompare) < 0 Then
                                    strTemp = strRemArray(intLoop1)
                                    strRemArray(intLoop1) = strRemArray(intTemp)
                                    strRemArray(intTemp) = strTemp
                                    intLoop1 = intTemp
                                ElseIf Remedyname(MyView, strRemArray(intTemp).iCodeRem) = _
                                    Remedyname(MyView, strRemArray(intLoop1).iCodeRem) Then
                                    If StrComp(Remedyname(MyView, strRemArray(intTemp).iCodeRem), _
                                        Remedyname(MyView, strRemArray(intLoop1).iCodeRem), vbTextCompare) < 0 Then
                                        strTemp = strRemArray(intLoop1)
                                        strRemArray(intLoop1) = strRemArray(intTemp)
                                        strRemArray(intTemp) = strTemp
                                        intLoop1 = intTemp
                                    Else
                                        Exit Do
                                    End If
                                Else
                                    Exit Do
                                End If
                            Else
                                ' NO SUPER OPTIONS REQUESTED
                                If StrComp(Remedyname(MyView, strRemArray(intTemp).iCodeRem), _
                                    Remedyname(MyView, strRemArray(intLoop1).iCodeRem), vbTextCompare) < 0 Then
                                    strTemp = strRemArray(intLoop1)
                                    strRemArray(intLoop1) = strRemArray(intTemp)
                                    strRemArray(intTemp) = strTemp
                                    intLoop1 = intTemp
                                ElseIf Remedyname(MyView, strRemArray(intTemp).iCodeRem) = _
                                    Remedyname(MyView, strRemArray(intLoop1).iCodeRem) Then
                                    ' RESOLVE TIES IF REQUESTED
                                    If Len(Remedyname(MyView, strRemArray(intTemp).iCodeRem)) > _
                                        Len(Remedyname(MyView, strRemArray(intLoop1).iCodeRem)) Then
                                        intNumElements = Len(Remedyname(MyView, strRemArray(intTemp).iCodeRem))
                                    Else
                                        intNumElements = Len(Remedyname(MyView, strRemArray(intLoop1).iCodeRem))
                                    End If
                                    If StrComp(Left(Remedyname(MyView, strRemArray(intTemp).iCodeRem), intNumElements), _
                                        Left(Remedyname(MyView, strRemArray(intLoop1).iCodeRem), intNumElements), vbTextCompare) > 0 Then
                                        strTemp = strRemArray(intLoop1)
                                        strRemArray(intLoop1) = strRemArray(intTemp)
                                        strRemArray(intTemp) = strTemp
                                        intLoop1 = intTemp
                                    Else
                                        Exit Do
                                    End If
                                Else
                                    Exit Do
                                End If
                            End If
                        Else
                            ' Order is ASCENDING
                            ' has a partial string sort been requested
                            If binStrOffsetIsPresent = True Then
                                If StrComp(Remedyname(MyView, strRemArray(intTemp).iCodeRem), _
                                    Remedyname(MyView, strRemArray(intLoop1).iCodeRem), vbTextCompare) > 0 Then
                                    strTemp = strRemArray(intLoop1)
                                    strRemArray(intLoop1) = strRemArray(intTemp)
                                    strRemArray(intTemp) = strTemp
                                    intLoop1 = intTemp
                                Else
                                    Exit Do
                                End If
                            Else
                                ' NO SUPER OPTIONS REQUESTED
                                If StrComp(Remedyname(MyView, strRemArray(intTemp).iCodeRem), _
                                    Remedyname(MyView, strRemArray(intLoop1).iCodeRem), vbTextCompare) > 0 Then
                                    strTemp = strRemArray(intLoop1)
                                    strRemArray(intLoop1) = strRemArray(intTemp)
                                    strRemArray(intTemp) = strTemp
                                    intLoop1 = intTemp
                                Else
                                    Exit Do
                                End If
                            End If
                        End If
                    Loop
                Next
                ' Computes the new JumpVal to start the next pass.
                intJumpVal = (intJumpVal - 1) / 2
            End While
        End If
        ' OledbConnection1 is not disposed here, so it stays available for later calls.
        If Not IsNothing(MyView) Then MyView.Dispose()
        If Not IsNothing(MyTable) Then MyTable.Dispose()
        If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
        If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

    End Sub
    ''' <summary>
    ''' ArrayList form of MoveToEndRem with the same range rules, using Count - 1 as the upper
    ''' bound. Every element must be a Drug: iCodeRem is read through late binding, and each element
    ''' passes through a Drug variable during a swap.
    ''' </summary>
    Public Sub MoveToEndRem(ByVal strRemArray As ArrayList, _
                            ByVal intOrder As Integer, _
                            Optional ByVal nFirst As Integer = 0, _
                            Optional ByVal nLast As Integer = 0)

        ' This procedure accepts the Rubric array, sort order, First and Last
        ' index in the array to be affected. It sorts the array
        ' so the elements outside of range are moved to the top or bottom.

        ' Unfortunately, Shell sorts are not stable. When duplicate keys are encountered,
        ' they end up in the same order in which they occurred in the original array--unless
        ' they happens to be moved by going through swap operations with other keys.

        On Error Resume Next
        Dim intLoop As Integer
        Dim intLoop1 As Integer
        Dim strTemp As Drug
        Dim intTemp As Integer
        Dim intNumElements As Integer
        Dim intMaxNum As Integer
        Dim intMinNum As Integer
        Dim intJumpVal As Integer
        Dim binStrOffsetIsPresent As Boolean
        Dim MyTable As DataTable
        Dim MyView As DataView

        If nFirst = 0 Then
            binStrOffsetIsPresent = False
            ' get the array boundaries
            intMinNum = 0
            intMaxNum = strRemArray.Count - 1
        Else
            If nFirst < 2 Then
                binStrOffsetIsPresent = False
            Else
                binStrOffsetIsPresent = True
                If nLast = 0 Then
                    nLast = strRemArray.Count - 1
                Else
                    If nLast > strRemArray.Count - 1 Then
                        nLast = strRemArray.Count - 1
                    End If
                End If
            End If

            intMinNum = nFirst
            intMaxNum = nLast

        End If

        intNumElements = intMaxNum - intMinNum + 1

        ' Find intJumpVal so that it is no more than 1/2 of our array.
        ' This is equivalent to the largest power of 2 <= (number of elements).
        intJumpVal = 1
        While intJumpVal <= intNumElements
            intJumpVal = intJumpVal * 2
        End While
        intJumpVal = (intJumpVal \ 2) - 1

        ' Select Data From the Remedies Table
        OledbCommand1 = New OleDb.OleDbCommand("SELECT * From Remedies;", OledbConnection1)
        MyTable = New DataTable
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(MyTable)
        MyView = New DataView(MyTable)
        MyView.Sort = "Remedy_Number"
        ' Now we can do our Shell Sort...
        If MyView.Count > 0 Then
            While intJumpVal > 0
                ' first row_no that's out of order indicates our search range.
                ' Loop through the array
                For intLoop = intMinNum + intJumpVal To intMaxNum
                    ' Loop back through the sorted section of the array until
                    ' row_nos are all in order.
                    intLoop1 = intLoop
                    Do While intLoop1 >= intMinNum + intJumpVal
                        ' Get an index for easier reading
                        intTemp = intLoop1 - intJumpVal

                        ' Check FIRST IDX - is the next one smaller?  If it is, move it up.
                        If intOrder = -1 Then
                            ' ORDER IS DESCENDING
                            ' has a partial string sort been requested
                            If binStrOffsetIsPresent = True Then
                                ' Elements come out of the ArrayList as Object, so iCodeRem is
                                ' resolved at run time. An element of another type raises an
                                ' error, which is skipped by On Error Resume Next.
                                If StrComp(Remedyname(MyView, strRemArray(intTemp).iCodeRem), _
                                    Remedyname(MyView, strRemArray(intLoop1).iCodeRem), vbTextCompare) < 0 Then
                                    strTemp = strRemArray(intLoop1)
                                    strRemArray(intLoop1) = strRemArray(intTemp)
                                    strRemArray(intTemp) = strTemp
                                    intLoop1 = intTemp
                                ElseIf Remedyname(MyView, strRemArray(intTemp).iCodeRem) = _
                                    Remedyname(MyView, strRemArray(intLoop1).iCodeRem) Then
                                    If StrComp(Remedyname(MyView, strRemArray(intTemp).iCodeRem), _
                                        Remedyname(MyView, strRemArray(intLoop1).iCodeRem), vbTextCompare) < 0 Then
                                        strTemp = strRemArray(intLoop1)
                                        strRemArray(intLoop1) = strRemArray(intTemp)
                                        strRemArray(intTemp) = strTemp
                                        intLoop1 = intTemp
                                    Else
                                        Exit Do
                                    End If
                                Else
                                    Exit Do
                                End If
                            Else
                                ' NO SUPER OPTIONS REQUESTED
                                If StrComp(Remedyname(MyView, strRemArray(intTemp).iCodeRem), _
                                    Remedyname(MyView, strRemArray(intLoop1).iCodeRem), vbTextCompare) < 0 Then
                                    strTemp = strRemArray(intLoop1)
                                    strRemArray(intLoop1) = strRemArray(intTemp)
                                    strRemArray(intTemp) = strTemp
                                    intLoop1 = intTemp
                                ElseIf Remedyname(MyView, strRemArray(intTemp).iCodeRem) = _
                                    Remedyname(MyView, strRemArray(intLoop1).iCodeRem) Then
                                    ' RESOLVE TIES IF REQUESTED
                                    If Len(Remedyname(MyView, strRemArray(intTemp).iCodeRem)) > _
                                        Len(Remedyname(MyView, strRemArray(intLoop1).iCodeRem)) Then
                                        intNumElements = Len(Remedyname(MyView, strRemArray(intTemp).iCodeRem))
                                    Else
                                        intNumElements = Len(Remedyname(MyView, strRemArray(intLoop1).iCodeRem))
                                    End If
                                    If StrComp(Left(Remedyname(MyView, strRemArray(intTemp).iCodeRem), intNumElements), _
                                        Left(Remedyname(MyView, strRemArray(intLoop1).iCodeRem), intNumElements), vbTextCompare) > 0 Then
                                        strTemp = strRemArray(intLoop1)
                                        strRemArray(intLoop1) = strRemArray(intTemp)
                                        strRemArray(intTemp) = strTemp
                                        intLoop1 = intTemp
                                    Else
                                        Exit Do
                                    End If
                                Else
                                    Exit Do
                                End If
                            End If
                        Else
                            ' Order is ASCENDING
                            ' has a partial string sort been requested
                            If binStrOffsetIsPresent = True Then
                                If StrComp(Remedyname(MyView, CType(strRemArray(intTemp), Drug).iCodeRem), _
                                    Remedyname(MyView, CType(strRemArray(intLoop1), Drug).iCodeRem), vbTextCompare) > 0 Then
                                    strTemp = strRemArray(intLoop1)
                                    strRemArray(intLoop1) = strRemArray(intTemp)
                                    strRemArray(intTemp) = strTemp
                                    intLoop1 = intTemp
                                Else
                                    Exit Do
                                End If
                            Else
                                ' NO SUPER OPTIONS REQUESTED
                                If StrComp(Remedyname(MyView, CType(strRemArray(intTemp), Drug).iCodeRem), _
                                    Remedyname(MyView, CType(strRemArray(intLoop1), Drug).iCodeRem), vbTextCompare) > 0 Then
                                    strTemp = strRemArray(intLoop1)
                                    strRemArray(intLoop1) = strRemArray(intTemp)
                                    strRemArray(intTemp) = strTemp
                                    intLoop1 = intTemp
                                Else
                                    Exit Do
                                End If
                            End If
                        End If
                    Loop
                Next
                ' Computes the new JumpVal to start the next pass.
                intJumpVal = (intJumpVal - 1) / 2
            End While
        End If
        If Not IsNothing(MyView) Then
            MyView.Dispose()
        End If
        If Not IsNothing(MyTable) Then
            MyTable.Dispose()
        End If
        If Not IsNothing(OledbDataAdapter1) Then
            OledbDataAdapter1.Dispose()
        End If
        If Not IsNothing(OledbCommand1) Then
            OledbCommand1.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Returns the Abbreviation for a remedy code. The view must be sorted on Remedy_Number, and ""
    ''' is returned when no row matches.
    ''' </summary>
    Public Function Remedyname(ByVal dv As DataView, ByVal nCodeRem As Integer) As String
        Dim n As Integer
        ' Only the remainder modulo 10000 is looked up, so 30125 and 125 both find Remedy_Number
        ' 125. VB Mod keeps the sign of the dividend, so -30125 looks up -125. A code with no
        ' matching row gives an empty string. That empty name sorts before every abbreviation in
        ' ascending order and after them in descending order.
        n = dv.Find((nCodeRem Mod 10000))
        If n > -1 Then
            Return dv.Item(n).Item("Abbreviation")
        Else
            Return ""
        End If
    End Function

End Module
