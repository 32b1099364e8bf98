' Builds and maintains the combined search and clipboard state. SetHyper records clickable "see"
' hotspots in drawn text. FindNode, Find2ndNode and FindFirstNode look up TreeView nodes by their
' text. CopyCombineXRefToClipboard appends a "Combined Rubric" entry to each selected clipboard
' book in the shared ClipData, ClipSymp and ClipRem arrays. It fills that entry either from a
' symptom plus its cross-references or from the remedies common to all rubrics already on the
' clipboard. The AddWordtoSearchstring overloads add word-substituted copies of search lines, and
' ReorderArray filters a list into another list's order. Option Compare Text makes every plain =,
' Like and InStr comparison in this file case-insensitive.
Option Compare Text

Partial Module modSearch
#Region "Search etc"
  ''' <summary>
  ''' Adds one Hyper to aHyp for each "see" followed by a non-letter. Each hotspot starts where
  ''' "see" begins and runs to the end of strText, measured with the display font, and nctr is
  ''' stored as its marker.
  ''' </summary>
  Private Sub SetHyper(ByVal strText As String, ByVal X As Single, ByVal Y As Single, ByVal bXRef As Boolean, ByRef aHyp() As Hyper, ByVal nctr As Long)
    ' Set hypertext where see is found.
    Dim b As Integer

    ' Cross-reference lines never get "see" hotspots.
    If bXRef Then
      Exit Sub
    End If

    b = InStr(strText.ToLower, "see", CompareMethod.Text)   ' Gets first instance.
    Do While b > 0
      ' Mid past the end of the string returns "", which does not match a one-character pattern,
      ' so a "see" that ends the string is skipped. Only the following character is checked, not
      ' the preceding one.
      If b > 0 And Mid(strText, b + 3, 1) Like "[!a-zA-Z]" Then ' Not in the middle of a word.
        ReDim Preserve aHyp(aHyp.GetUpperBound(0) + 1)
        With aHyp(aHyp.GetUpperBound(0))
          .Rect.Y = Y
          Using gr As System.Drawing.Graphics = fDRAVIRIO.PicDisplay.CreateGraphics
            ' InStr is 1-based, so Substring(0, b - 1) is the text before "see". For "pain, see
            ' head" at X = 10, the rect starts at 10 plus the width of "pain, ".
            .Rect.X = X + gr.MeasureString(strText.Substring(0, b - 1), fFont).Width
            .Rect.Height = gr.MeasureString(strText, fFont).Height
            .Rect.Width = gr.MeasureString(strText.Substring(b - 1), fFont).Width
          End Using
          .hypertext = strText
          .bXRef = False
          .nMkr = nctr
        End With
      End If
      ' Restarting at b + 1 finds overlapping and later matches without re-finding the same one.
      b = InStr(b + 1, strText.ToLower, "see", CompareMethod.Text)
    Loop
  End Sub
  ''' <summary>
  ''' Linear scan of top-level nodes only. The = is case-insensitive under Option Compare Text, and
  ''' the function returns False when nothing matches.
  ''' </summary>
  Public Function FindNode(ByVal tvw As TreeView, ByVal sNode As String) As Boolean
    ' Zoeken naar de ingevulde string.
    Dim a As Integer
    For a = 0 To tvw.GetNodeCount(False) - 1
      If tvw.Nodes(a).Text = sNode Then
        FindNode = True
        Exit Function
      End If
    Next
  End Function
  ''' <summary>
  ''' Same scan as FindNode, but over the direct children of FirstNode, returning the node itself or
  ''' Nothing.
  ''' </summary>
  Public Function Find2ndNode(ByVal FirstNode As TreeNode, ByVal sNode As String) As TreeNode
    ' Zoeken naar de ingevulde string.
    Dim a As Integer
    For a = 0 To FirstNode.GetNodeCount(False) - 1
      If FirstNode.Nodes(a).Text = sNode Then
        Find2ndNode = FirstNode.Nodes(a)
        Exit Function
      End If
    Next
    Find2ndNode = Nothing
  End Function
  ''' <summary>
  ''' Binary search over the top-level nodes, which must already be sorted by text. It returns the
  ''' index of the first node whose text starts with Searched, or -1 if there is none. For nodes
  ''' Abdomen, Back, Bladder, Blood and Searched "Bl", the search probes Back (&lt;), then Bladder
  ''' (=), then walks back to Back and returns 2.
  ''' </summary>
  Public Function FindFirstNode(ByRef tvw As TreeView, ByRef Searched As String) As Integer
    FindFirstNode = -1
    Dim Current, Top As Integer
    Current = 0
    Top = tvw.GetNodeCount(False) - 1
    Dim Middle As Integer
    Dim TempCmp As Integer
    Dim LSrch As Integer
    LSrch = Searched.Length
    'Search for any entry in array
    Do
      If Current > Top Then
        Exit Function
      Else
        Middle = (Current + Top) \ 2
        ' Only the shorter of the two lengths is compared. A node such as "B" therefore matches a
        ' search for "Bl", because "B" equals the first letter of the search.
        If tvw.Nodes(Middle).Text.Length >= LSrch Then
          TempCmp = StrComp(tvw.Nodes(Middle).Text.Substring(0, LSrch), Searched, CompareMethod.Text)
          Select Case TempCmp
            Case 0
              GoTo FindRest
            Case -1
              Current = Middle + 1
            Case 1
              Top = Middle - 1
          End Select
        Else
          TempCmp = StrComp(tvw.Nodes(Middle).Text, Searched.Substring(0, tvw.Nodes(Middle).Text.Length), CompareMethod.Text)
          Select Case TempCmp
            Case 0
              GoTo FindRest
            Case -1
              Current = Middle + 1
            Case 1
              Top = Middle - 1
          End Select
        End If
      End If
    Loop

' Reached only on a match. Walking left from the hit until a node compares lower gives the first
' of the run of matching nodes.
FindRest:
    'Find first entry in array
    Do While Middle >= 0
      If tvw.Nodes(Middle).Text.Length >= LSrch Then
        If StrComp(tvw.Nodes(Middle).Text.Substring(0, LSrch), Searched, CompareMethod.Text) = -1 Then
          Middle += 1
          Exit Do
        End If
      Else
        If StrComp(tvw.Nodes(Middle).Text, Searched.Substring(0, tvw.Nodes(Middle).Text.Length), CompareMethod.Text) = -1 Then
          Middle += 1
          Exit Do
        End If
      End If
      Middle -= 1
    Loop
    ' Walking past node 0 means every node before the hit matched, so the first index is 0.
    If Middle < 0 Then Middle = 0

    If Middle <= tvw.GetNodeCount(False) - 1 Then FindFirstNode = Middle
  End Function
  ''' <summary>
  ''' srclOrdRef packs chapter * 1000000 + zero-based symptom index. Remedy codes in iCodeRem pack
  ''' grade * 10000 + remedy number, with -1 marking an empty entry.
  ''' </summary>
  Public Sub CopyCombineXRefToClipboard(ByVal srclOrdRef As Long, ByVal sRubric As String)
    Dim a, q, t, ctr As Integer
    Dim g As Integer
    Dim [rem] As Integer
    Dim h As Drug = Nothing
    Dim sTemp As String
    Dim srefind As Integer
    Dim oldrefind As Integer
    Dim firstrem As Integer
    Dim nHighGrade As Integer
    Dim nLowGrade As Integer
    Dim this As Symptom
    Dim oldrefcount As Integer
    Dim msymfound As Integer
    Dim bXRef As Boolean
    Dim bAllXRef As Boolean
    Dim CurrentBook As Integer
    Dim bc As Integer = 0
    Dim sHighGrades(0) As Drug

    ' Copy symptom to clipboard and add all cross-references as well.
    Dim fCombineXRef As New FrmCboRubric

    Try
      fCombineXRef.TxtRubric.Text = sRubric + " " + LocGetStr(ELocGuruStringID.LocGuru_32) ' and all xrefs
      srefind = 0
      fCombineXRef.FraGrade.Visible = True
      fCombineXRef.GroupBox1.Visible = True
      ' The dialog supplies the rubric text, the grade mode (0 forces grade nLowGrade, 1 keeps the
      ' higher grade of duplicates, 2 keeps the lower) and whether to add all cross-references.
      fCombineXRef.ShowDialog()

      System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

      sTemp = fCombineXRef.strRubric
      nHighGrade = fCombineXRef.nGrade
      bAllXRef = fCombineXRef.OptAllRemedy.Checked

      ' The form is only closed here. Its grade check boxes are still read further down, so
      ' Dispose must stay in Finally.
      fCombineXRef.Close()
      ' An empty rubric name cancels the whole operation. Finally still disposes the dialog.
      If Len(sTemp) <= 0 Then Exit Sub

      ' Book numbers come from each aCPHL entry after its first two characters. Book 0 is used
      ' when none are listed, and For Each converts each string to Integer.
      Dim ClbCrList As New ArrayList
      If fDRAVIRIO.aCPHL.Count > 0 Then
        For a = 0 To fDRAVIRIO.aCPHL.Count - 1
          ClbCrList.Add(CStr(fDRAVIRIO.aCPHL(a)).Substring(2))
        Next
      Else
        ClbCrList.Add(0)
      End If

      For Each CurrentBook In ClbCrList
        bc = CurrentBook
        nLowGrade = 1
        For q = 0 To ClipData.GetUpperBound(1)
          If ClipData(CurrentBook, q).Counter = 0 Then Exit For
        Next
        ' q is the first unused slot (Counter = 0) in this book's row. If the row is full, it is
        ' one past the end and the row is widened to hold it.
        [rem] = q
        If [rem] > ClipData.GetUpperBound(1) And ClipData(CurrentBook, ClipData.GetUpperBound(1)).Counter <> 0 Then
          ReDim Preserve ClipData(UBound(ClipData, 1), [rem])
        ElseIf [rem] < 0 Then
          [rem] = 0
        End If
        ClipData(CurrentBook, [rem]).Counter = q + 1
        ClipData(CurrentBook, [rem]).Book = "Combined Rubric"
        ClipData(CurrentBook, [rem]).Chapter = ""

        ' Next column with zero value found
        For [rem] = ClipData.GetUpperBound(1) To 0 Step -1
          If ClipData(CurrentBook, [rem]).Counter <> 0 Then Exit For
        Next
        ' The downward scan gives the last used slot as a fallback. The forward scan then takes
        ' the slot before the first empty one, which is the slot just marked when used slots are
        ' packed from 0.
        ctr = [rem]
        For q = 0 To ClipData.GetUpperBound(1)
          If ClipData(CurrentBook, q).Counter = 0 Then
            ctr = q - 1
            Exit For
          End If
        Next

        ' Redim the symptom/data array for the next line
        If srefind + ctr >= ClipData.GetUpperBound(1) Then
          ' Keeps ClipSymp's second dimension the same size as ClipData's, so index ctr is valid
          ' in both.
          ReDim Preserve ClipData(UBound(ClipData, 1), srefind + ctr)
          ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), ctr + srefind)
        End If

        If ClipRem(0).iCodeRem <> -1 Then
          ReDim Preserve ClipRem(UBound(ClipRem, 1) + 1)
        End If

        ' Current index of remedy array - next empty column.
        [rem] = UBound(ClipRem, 1) + 1
        ' New remedies for this rubric start in a fresh slot past the current end. ClipRem(0)
        ' holding -1 means the remedy array was still empty.
        ReDim Preserve ClipRem([rem])

        ' Remember first_entry.
        ClipData(CurrentBook, ctr).Firstrem = [rem]

        ' Decodes srclOrdRef: 3000125 gives symptom 126 in chapter 3.
        this = GetRepertory(srclOrdRef Mod 1000000 + 1, CInt(srclOrdRef \ 1000000), True)
        For g = 0 To this.lCrossRef - 1
          h = GetRemedies(this.iNumRem, g, CInt(this.lOrdRef \ 1000000), False)
          ' Remedies whose source is in asAuthEx are skipped entirely.
          bXRef = asAuthEx.IndexOf(h.iCodeSrc) > -1
          If bXRef = False Then
            'check previous entries for same remedy
            'check new remedy against list of exclusion sources
            For t = ClipData(CurrentBook, ctr).Firstrem To [rem] - 1
              ' Matching on iCodeRem Mod 10000 treats the same remedy at another grade as a
              ' duplicate. Only the stored grade may change, and no new entry is added.
              If ClipRem(t).iCodeRem Mod 10000 = h.iCodeRem Mod 10000 Then
                If nHighGrade = 1 And ClipRem(t).iCodeRem \ 10000 < h.iCodeRem \ 10000 Then
                  ClipRem(t).iCodeRem = h.iCodeRem \ 10000 * 10000 + h.iCodeRem Mod 10000
                ElseIf nHighGrade = 2 And ClipRem(t).iCodeRem \ 10000 > h.iCodeRem \ 10000 Then
                  ClipRem(t).iCodeRem = h.iCodeRem \ 10000 * 10000 + h.iCodeRem Mod 10000
                End If
                bXRef = True
                Exit For
              End If
            Next
            If bXRef = False Then
              ReDim Preserve ClipRem([rem])
              If h.iCodeRem <> -1 Then
                ' With mode 0 every grade is flattened to nLowGrade, so 30457 (grade 3, remedy
                ' 457) is stored as 10457.
                If nHighGrade = 0 And h.iCodeRem \ 10000 <> nLowGrade Then
                  ClipRem([rem]).iCodeRem = nLowGrade * 10000 + h.iCodeRem Mod 10000
                Else
                  ClipRem([rem]).iCodeRem = h.iCodeRem
                End If
                ClipRem([rem]).iCodeSrc = h.iCodeSrc
              End If
              ' The slot is consumed even when h.iCodeRem is -1, leaving that entry uninitialised.
              [rem] = [rem] + 1
            End If
          End If
        Next g

        'Search for xref's
        If bAllXRef Then
          ' Adds the remedies of every rubric in asList through the same exclusion and duplicate
          ' rules. Here a grade is only taken if its check box is ticked, and grades outside 1–5
          ' always pass.
          For a = 0 To asList.GetUpperBound(0)
            this = GetRepertory(tXRefData(asList(a).nIndex).nSymRef + 1, tXRefData(asList(a).nIndex).nChapter, True)
            For g = 0 To this.lCrossRef - 1
              h = GetRemedies(this.iNumRem, g, CInt(this.lOrdRef \ 1000000), False)
              ' Grade check
              bXRef = False
              Select Case h.iCodeRem \ 10000
                Case 1
                  bXRef = fCombineXRef.ChkGrade1.Checked
                Case 2
                  bXRef = fCombineXRef.ChkGrade2.Checked
                Case 3
                  bXRef = fCombineXRef.ChkGrade3.Checked
                Case 4
                  bXRef = fCombineXRef.ChkGrade4.Checked
                Case 5
                  bXRef = fCombineXRef.ChkGrade5.Checked
                Case Else
                  bXRef = True
              End Select
              If bXRef Then
                bXRef = asAuthEx.IndexOf(h.iCodeSrc) > -1
                If bXRef = False Then
                  'check previous entries for same remedy
                  'check new remedy against list of exclusion sources
                  For t = ClipData(CurrentBook, ctr).Firstrem To [rem] - 1
                    If ClipRem(t).iCodeRem Mod 10000 = h.iCodeRem Mod 10000 Then
                      If nHighGrade = 1 And ClipRem(t).iCodeRem \ 10000 < h.iCodeRem \ 10000 Then
                        ClipRem(t).iCodeRem = h.iCodeRem \ 10000 * 10000 + h.iCodeRem Mod 10000
                      ElseIf nHighGrade = 2 And ClipRem(t).iCodeRem \ 10000 > h.iCodeRem \ 10000 Then
                        ClipRem(t).iCodeRem = h.iCodeRem \ 10000 * 10000 + h.iCodeRem Mod 10000
                      End If
                      bXRef = True
                      Exit For
                    End If
                  Next
                  If bXRef = False Then
                    ReDim Preserve ClipRem([rem])
                    If h.iCodeRem <> -1 Then
                      If nHighGrade = 0 And h.iCodeRem \ 10000 <> nLowGrade Then
                        ClipRem([rem]).iCodeRem = nLowGrade * 10000 + h.iCodeRem Mod 10000
                      Else
                        ClipRem([rem]).iCodeRem = h.iCodeRem
                      End If
                      ClipRem([rem]).iCodeSrc = h.iCodeSrc
                    End If
                    [rem] = [rem] + 1
                  End If
                End If
              End If
            Next g
          Next a
        Else
          'Get the number of rubrics in the clipboard
          oldrefcount = 0
          ' Intersection mode: oldrefcount is the number of named rubrics already in this book,
          ' and a remedy must be found in that many rubrics to be kept.
          For a = 0 To ClipSymp.GetUpperBound(1)
            If Len(ClipSymp(CurrentBook, a).strRubric) > 0 Then oldrefcount = oldrefcount + 1
          Next
          'Now find the one with the fewest allowed entries
          oldrefind = -1
          ' Choosing the rubric with the fewest non-excluded remedies keeps the outer loop of the
          ' intersection as short as possible. oldrefind holds that count and firstrem its slot.
          For srefind = 0 To ClipSymp.GetUpperBound(1)
            If Len(ClipSymp(CurrentBook, srefind).strRubric) > 0 Then
              msymfound = 0
              For [rem] = ClipData(CurrentBook, srefind).Firstrem To ClipData(CurrentBook, srefind).Lastrem
                bXRef = asAuthEx.IndexOf(ClipRem([rem]).iCodeSrc) > -1
                If bXRef = False Then msymfound += 1
              Next
              If oldrefind = -1 Or oldrefind > msymfound Then
                oldrefind = msymfound
                firstrem = srefind
              End If
            End If
          Next srefind

          'Now we've got the array position as firstrem
          msymfound = -1
          ' t starts at 1 for the rubric being scanned and rises by one for each other slot
          ' holding the same remedy number at an allowed grade from a non-excluded source.
          For [rem] = ClipData(CurrentBook, firstrem).Firstrem To ClipData(CurrentBook, firstrem).Lastrem
            t = 1
            For srefind = 0 To ClipData.GetUpperBound(1)
              If srefind <> firstrem Then
                For g = ClipData(CurrentBook, srefind).Firstrem To ClipData(CurrentBook, srefind).Lastrem
                  ' Grade check
                  bXRef = False
                  Select Case ClipRem(g).iCodeRem \ 10000
                    Case 1
                      bXRef = fCombineXRef.ChkGrade1.Checked
                    Case 2
                      bXRef = fCombineXRef.ChkGrade2.Checked
                    Case 3
                      bXRef = fCombineXRef.ChkGrade3.Checked
                    Case 4
                      bXRef = fCombineXRef.ChkGrade4.Checked
                    Case 5
                      bXRef = fCombineXRef.ChkGrade5.Checked
                    Case Else
                      bXRef = True
                  End Select
                  If bXRef Then
                    ' Only the first remedy with the same number is looked at in each slot. If its
                    ' source is excluded, that slot adds nothing to t.
                    If ClipRem([rem]).iCodeRem Mod 10000 = ClipRem(g).iCodeRem Mod 10000 Then
                      bXRef = asAuthEx.IndexOf(ClipRem(g).iCodeSrc) > -1
                      If bXRef = False Then
                        t = t + 1
                      End If
                      Exit For
                    End If
                  End If
                Next
              End If
            Next
            ' Found in every rubric, so the remedy joins the result list with its grade as stored
            ' in the smallest rubric.
            If t = oldrefcount Then
              msymfound = msymfound + 1
              ReDim Preserve sHighGrades(msymfound)
              If ClipRem([rem]).iCodeRem <> -1 Then
                sHighGrades(msymfound) = ClipRem([rem])
              End If
            End If
          Next [rem]


          ' When no remedy is common to all rubrics, the user is told, the row is shrunk to drop
          ' slot ctr, and the whole method ends without touching later books.
          If msymfound = -1 Then
            MessageBox.Show(LocGetStr(ELocGuruStringID.LocGuru_str))
            ReDim Preserve ClipData(UBound(ClipData, 1), ctr - 1)
            ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), ctr - 1)
            Exit Sub
          End If

          [rem] = UBound(ClipRem, 1)
          If ctr > 0 Then
            ' The results are placed after the previous rubric's range when that range reaches the
            ' current end, so the two ranges cannot overlap.
            If ClipData(CurrentBook, ctr - 1).Lastrem >= [rem] Then
              [rem] = ClipData(CurrentBook, ctr - 1).Lastrem + 1
              ReDim Preserve ClipRem([rem])
            End If
          End If

          ReDim Preserve ClipRem(UBound(ClipRem, 1) + msymfound + 1)
          For g = 0 To msymfound
            ClipRem([rem]) = sHighGrades(g)
            ' Mode 0 again flattens grades to nLowGrade as the results are copied.
            If nHighGrade = 0 And sHighGrades(g).iCodeRem \ 10000 <> nLowGrade Then
              ClipRem([rem]).iCodeRem = nLowGrade * 10000 + sHighGrades(g).iCodeRem Mod 10000
            End If
            [rem] = [rem] + 1
          Next
        End If
        ' Closes the range, so Firstrem..Lastrem now bounds this rubric's remedies in ClipRem.
        ClipData(CurrentBook, ctr).Lastrem = [rem] - 1

        If bEqualisation Then
          RepEqualisation(ClipData(CurrentBook, ctr), ClipRem)
        End If
        MoveToEndRem(ClipRem, 0, ClipData(CurrentBook, ctr).Firstrem, ClipData(CurrentBook, ctr).Lastrem)

        ' A global weight of 0 stands for the default weight of 1.
        If nWeight = 0 Then
          ClipData(CurrentBook, ctr).Weight = 1
        Else
          ClipData(CurrentBook, ctr).Weight = nWeight
        End If

        With ClipSymp(CurrentBook, ctr)
          .Initialize()
          .strRubric = sTemp
          ' The remedy count is taken from the closed range, so it includes any slots left empty
          ' above.
          .lCrossRef = ClipData(CurrentBook, ctr).Lastrem - ClipData(CurrentBook, ctr).Firstrem + 1
          .iNumRem = .lCrossRef
          ' Split string to substrings in order to be able to search.
          BreakSymptom(.strRubric, .sNode, Nothing, 0, 0)
          ' Check for combined symptom.
          [rem] = UBound(aCombinedSymp)
          ' A single empty entry means aCombinedSymp holds nothing yet, so the first append goes
          ' to index 0.
          If [rem] = 0 And Len(aCombinedSymp(0).strRubric) = 0 Then [rem] = -1
          ' Every clipboard rubric with the same ordinal as the source symptom is copied into
          ' aCombinedSymp and aCombinedData. Its index is recorded in .combine as a ";"-separated
          ' list, for example "4" then "4;5".
          For a = 0 To ClipData.GetUpperBound(1) - 1
            If ClipSymp(CurrentBook, a).lOrdRef = srclOrdRef Then
              [rem] = [rem] + 1
              ReDim Preserve aCombinedSymp([rem])
              ReDim Preserve aCombinedData([rem])
              aCombinedSymp([rem]) = ClipSymp(CurrentBook, a)
              aCombinedData([rem]) = ClipData(CurrentBook, a)
              If Len(.combine) > 0 Then .combine += ";"
              .combine = .combine + CStr([rem])
            End If
          Next
        End With
      Next  'CurrentBook
      fDRAVIRIO.PicClips.Refresh()

      Dim fClip As FrmClip = Nothing
      ' Only the last processed book (bc) is activated, and then every open clip form is redrawn.
      ActivateClipboard(bc, fClip)
      For Each fClip In cClipForm
        fClip.PicClips.Refresh()
      Next

      sHighGrades = Nothing

    Catch
    Finally
      ' Any error above is swallowed by the empty Catch, but the dialog is always disposed.
      fCombineXRef.Dispose()
    End Try

  End Sub

  ''' <summary>
  ''' For each line containing oldword as a whole space-separated token, a copy is appended with the
  ''' first such token replaced by newword. The match is exact and case-sensitive, because
  ''' Array.IndexOf uses Equals.
  ''' </summary>
  Public Sub AddWordtoSearchstring(ByRef sTB As System.Text.StringBuilder, ByVal oldword As String, ByVal newword As String)
    ' adds the newword once to searchstring, whereever the oldword is found
    Dim i As Integer
    Dim j As Integer
    Dim wordoldpos As Integer
    ' LF is turned into CR before splitting, so CRLF, CR and LF all break lines, and CRLF yields
    ' extra empty lines.
    Dim strline() As String = sTB.ToString.Replace(vbLf, vbCr).Split(vbCr)
    newword = newword.Trim
    Dim words() As String
    Dim sLeft, sRight As String

    For i = 0 To strline.GetUpperBound(0)
      ' split line to words 
      words = strline(i).Split(" ")
      ' look of oldword in line
      wordoldpos = Array.IndexOf(words, oldword)
      ' "pain head" with oldword "head" and newword "skull" produces "pain skull". An empty
      ' newword in mid-line leaves a double space, because only the ends are trimmed.
      If wordoldpos > -1 Then
        ' found so add to all entries
        sLeft = ""
        For j = 0 To wordoldpos - 1
          sLeft = sLeft + " " + words(j)
        Next j
        sLeft = sLeft.Trim
        sRight = ""
        For j = wordoldpos + 1 To words.GetUpperBound(0)
          sRight = sRight + " " + words(j)
        Next j
        sRight = sRight.Trim
        'make  new term 
        If Array.IndexOf(strline, (sLeft + " " + newword + " " + sRight).Trim) = -1 Then
          ' The duplicate test looks only at the lines present on entry, not at lines appended
          ' during this call.
          sTB.Append(vbCrLf + (sLeft + " " + newword + " " + sRight).Trim)
        End If
      End If
    Next i
  End Sub

  ''' <summary>
  ''' String form of the StringBuilder overload with the same matching rules. It appends with CR
  ''' instead of CRLF.
  ''' </summary>
  Public Sub AddWordtoSearchstring(ByRef sSearch As String, ByVal oldword As String, ByVal newword As String)
    ' adds the newword once to searchstring, whereever the oldword is found
    Dim i As Integer
    Dim j As Integer
    Dim wordoldpos As Integer
    Dim strline() As String = sSearch.Replace(vbLf, vbCr).Split(vbCr)
    newword = newword.Trim
    Dim words() As String
    Dim sLeft, sRight As String

    For i = 0 To strline.GetUpperBound(0)
      ' split line to words
      words = strline(i).Split(" ")
      ' look of oldword in line
      wordoldpos = Array.IndexOf(words, oldword)
      If wordoldpos > -1 Then
        ' found so add to all entries
        sLeft = ""
        For j = 0 To wordoldpos - 1
          sLeft = sLeft + " " + words(j)
        Next j
        sLeft = sLeft.Trim
        sRight = ""
        For j = wordoldpos + 1 To words.GetUpperBound(0)
          sRight = sRight + " " + words(j)
        Next j
        sRight = sRight.Trim
        'make  new term
        If Array.IndexOf(strline, (sLeft + " " + newword + " " + sRight).Trim) = -1 Then
          sSearch = sSearch + vbCr + (sLeft + " " + newword + " " + sRight).Trim
        End If
      End If
    Next i
  End Sub
  ''' <summary>
  ''' Matches against a lowercased copy of the lines, so oldword and altOldWord only match when
  ''' given in lower case. The new line is built from that lowercased text but appended to the
  ''' original sSearch.
  ''' </summary>
  Public Sub AddWordtoSearchstring(ByRef sSearch As String, ByVal oldword As String, ByVal newword As String, ByVal altOldWord As String)
    ' adds the newword once to searchstring, whereever the oldword is found
    Dim i As Integer
    Dim j As Integer
    Dim wordoldpos As Integer
    ' Splitting on CR and then removing LF handles CRLF, but a line break made of LF alone is
    ' joined into one line.
    Dim strline() As String = sSearch.ToLower.Split(vbCr)
    Dim words() As String
    Dim sLeft, sRight As String
    For i = 0 To strline.GetUpperBound(0)
      Try
        If strline(i).Contains(vbLf) Then
          strline(i) = strline(i).Replace(vbLf, "")
        End If
      Catch ex As Exception

      End Try
    Next
    newword = newword.Trim

    For i = 0 To strline.GetUpperBound(0)
      ' split line to words
      words = strline(i).Split(" ")
      ' look of oldword in line
      wordoldpos = Array.IndexOf(words, oldword)
      ' altOldWord is tried only when oldword is not in the line.
      If wordoldpos < 0 Then wordoldpos = Array.IndexOf(words, altOldWord)
      If wordoldpos > -1 Then
        ' found so add to all entries
        sLeft = ""
        For j = 0 To wordoldpos - 1
          sLeft = sLeft + " " + words(j)
        Next j
        sLeft = sLeft.Trim
        sRight = ""
        For j = wordoldpos + 1 To words.GetUpperBound(0)
          sRight = sRight + " " + words(j)
        Next j
        sRight = sRight.Trim
        'make  new term
        If Array.IndexOf(strline, (sLeft + " " + newword + " " + sRight).Trim) = -1 Then
          ' A line is added only when newword begins with oldword, as in "ache" to "aches".
          ' newword is compared without lowercasing.
          If newword.IndexOf(oldword) = 0 Then sSearch = sSearch + vbCr + (sLeft + " " + newword + " " + sRight).Trim
        End If
      End If
    Next i
  End Sub
  ''' <summary>
  ''' Leaves in nBk only the values that also occur in aFiles, in aFiles order. For nBk {5,2,9} and
  ''' aFiles {9,7,5,2}, the result is {9,5,2}, and a value repeated in aFiles is repeated in the
  ''' result.
  ''' </summary>
  Public Sub ReorderArray(ByRef nBk As List(Of Integer), ByVal aFiles As List(Of Integer))
    Dim i As Integer
    Dim arrList As New ArrayList
    For i = 0 To aFiles.Count - 1
      If nBk.IndexOf(aFiles(i)) > -1 Then
        arrList.Add(aFiles(i))
      End If
    Next
    ' The caller's list object is emptied and refilled in place rather than replaced.
    nBk.Clear()
    For i = 0 To arrList.Count - 1
      nBk.Add(arrList(i))
    Next
  End Sub
#End Region
End Module
