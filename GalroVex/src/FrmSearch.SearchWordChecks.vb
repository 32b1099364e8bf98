' Handles a search form's list interactions and prepares search input: double-clicks copy tree
' nodes into selection trees, the counting functions estimate how many hits a multi-line search
' text will produce by walking the sorted word lists aAthIndex and aMMIndex by prefix, and the
' scan functions test each word of sMMSearchString against every .ix1 file in the Index folder.
' LstIndex is drawn by hand from whichever of those two lists the tab selects, with VScrollBar1
' giving the first row and nIndex the highlighted one, so the paint, scroll and mouse-up handlers
' must agree on row height. sAddedIndex is shared by both scan functions and remembers the last
' index loaded, so a repeat scan skips reloading it. Option Compare Text makes every = and Like on
' strings in this file case-insensitive, including the tag tests against "Fam" and "King".
Option Compare Text
Imports System.IO
Imports System.Text
Imports C1.C1Zip
Partial Friend Class FrmSearch
	Inherits System.Windows.Forms.Form
	
#Region "Declarations"
	''' <summary>
	''' Copies the double-clicked TreRx node into TvRxSelect; "Fam" and "King" nodes are never
	''' copied, a node with the same text blocks the copy, and a node with the same tag is replaced,
	''' so TvRxSelect holds at most one node per tag value.
	''' </summary>
	Private Sub TreRx_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles TreRx.DoubleClick
		
		Dim i As Integer
		Dim j As Integer
		Dim child As TreeNode
		With TvRxSelect
			
			If CType(TreRx.SelectedNode.Tag, String) = "Fam" Or CType(TreRx.SelectedNode.Tag, String) = "King" Then Exit Sub
			.Enabled = True
			' The tag is read through the late-bound sender, which is TreRx for this handler, and
			' must convert to Integer.
			j = CType(sender.selectednode.Tag, Integer)
			For i = 0 To .GetNodeCount(False) - 1
				If .Nodes(i).Text = TreRx.SelectedNode.Text Then Exit Sub
				If .Nodes(i).Tag = j Then
					' Exit For right after RemoveAt keeps the loop from running on with shifted
					' indexes and a stale upper bound.
					.Nodes.RemoveAt(i)
					Exit For
				End If
			Next i
			' The new node goes at the end, so a replaced entry moves to the bottom of the list.
			child = .Nodes.Add(TreRx.SelectedNode.Text)
			child.Tag = TreRx.SelectedNode.Tag
		End With
	End Sub
	
	''' <summary>
	''' Same copy rule as the TreRx handler, into LstSelect: grouping nodes are ignored, an equal
	''' text stops the copy, and an equal tag is replaced.
	''' </summary>
	Private Sub TreRem_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles TreRem.DoubleClick
		
		Dim i As Integer
		Dim j As Integer
		Dim child As TreeNode
		With LstSelect
			If CType(TreRem.SelectedNode.Tag, String) = "Fam" Or CType(TreRem.SelectedNode.Tag, String) = "King" Then Exit Sub
			.Enabled = True
			j = CInt(TreRem.SelectedNode.Tag)
			For i = 0 To .GetNodeCount(False) - 1
				If .Nodes(i).Text = sender.selectednode.text Then Exit Sub
				If .Nodes(i).Tag = TreRem.SelectedNode.Tag Then
					.Nodes.RemoveAt(i)
					Exit For
				End If
			Next i
			child = .Nodes.Add(TreRem.SelectedNode.Text)
			child.Tag = TreRem.SelectedNode.Tag
		End With
	End Sub
	
	''' <summary>
	''' Same copy rule again, from TreKing into TvKingdoms, comparing the tag objects directly.
	''' </summary>
	Private Sub TreKing_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles TreKing.DoubleClick
		
		Dim i As Integer
		Dim child As TreeNode
		With TvKingdoms
			If CType(TreKing.SelectedNode.Tag, String) = "Fam" Or CType(TreKing.SelectedNode.Tag, String) = "King" Then Exit Sub
			.Enabled = True
			For i = 0 To .GetNodeCount(False) - 1
				If .Nodes(i).Text = TreKing.SelectedNode.Text Then Exit Sub
				If .Nodes(i).Tag = TreKing.SelectedNode.Tag Then
					.Nodes.RemoveAt(i)
					Exit For
				End If
			Next 
			child = .Nodes.Add(TreKing.SelectedNode.Text)
			child.Tag = TreKing.SelectedNode.Tag
		End With
	End Sub
	
	''' <summary>
	''' Accepting every effect on drag-over is what lets a drop land on TvRemedy or TvRemSel; no
	''' data format is checked here.
	''' </summary>
	Private Sub Tv_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles TvRemedy.DragOver, TvRemSel.DragOver
		
		e.Effect = DragDropEffects.All
		
	End Sub
	
	
	''' <summary>
	''' Advances ProgressBar1 by one step and wraps back to Minimum once Maximum is reached, then
	''' shows the position as a whole percentage in LblCompleted.
	''' </summary>
	Public Sub UpdateProgress()
		
		If ProgressBar1.Value = ProgressBar1.Maximum Then
			ProgressBar1.Value = ProgressBar1.Minimum
		Else
			ProgressBar1.PerformStep()
		End If
		
		Dim newmin As Integer = ProgressBar1.Minimum
		Dim current As Double = ProgressBar1.Value - newmin
		Dim max As Double = ProgressBar1.Maximum - newmin
		
		' An empty range, with Maximum equal to Minimum, is set to 1 so the division below cannot
		' divide by zero.
		If max = 0.0# Then max = 1.0#
		
		' The \ operator divides as whole numbers, so percent has no fraction: with Minimum 0,
		' Maximum 200 and Value 50 it gives 5000 \ 200 = 25.
		Dim percent As Double = (current * 100) \ max ' get % complete
		
		LblCompleted.Text = System.Math.Round(percent).ToString & "%" 'display text with percent complete
		
		' Refresh repaints at once, so the bar redraws even while the caller's loop holds the UI
		' thread; doing it only when the percent changes limits the repaints.
		If System.Math.Round(percent) <> lastcompleted Then
			'repaint the progressbar each time percent changes
			Me.ProgressBar1.Refresh()
		End If
		' The label is refreshed on every call, even when the percent is unchanged.
		LblCompleted.Refresh()
		lastcompleted = CInt(percent)
		
	End Sub
	''' <summary>
	''' Wired to both radio buttons, so bShowMMRemedy follows RbDisplayRemedy whichever of the pair
	''' fires.
	''' </summary>
	Private Sub RbDisplayRemedy_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbDisplayBook.CheckedChanged, RbDisplayRemedy.CheckedChanged
		
		bShowMMRemedy = RbDisplayRemedy.Checked
		
	End Sub
	
	
	
	
	Sub WordExtract(ByVal sText1 As String)
		sText1 = sText1.Replace(",", " ").Replace(vbCrLf, " ")
	End Sub
	''' <summary>
	''' Returns an estimated hit count for the text in Text1: each CR-separated line is one
	''' statement, the line contributes the product of its space-separated words' counts, and lines
	''' are summed. For example counts 3 and 2 on one line and 4 on another give 3*2 + 4 = 10; a
	''' word with count 0 makes its line contribute 0. When fSrch.RbExpression is checked or the
	''' text is empty the result is 0.
	''' </summary>
	Function CheckForRepSearchWordCount(ByVal nMax As Integer) As Long
		
		Dim sSearchStrings() As String
		Dim sIndividualWords() As String
		Dim sIndWord As String
		Dim sLine As String
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		
		sLine = Text1.Text
		' With bRepFC set the first word is dropped; a text of a single word returns 0 before the
		' Substring, which needs the space after that word.
		If bRepFC Then
			sIndWord = sLine.Split(" "c)(0)
			If sLine.Split(" "c).GetUpperBound(0) = 0 Then Return 0
			sLine = sLine.Substring(sIndWord.Length + 1)
		End If
		Dim nLoop As Integer
		Dim nLoop1 As Integer
		Dim nCount() As Long
		Dim nTotalCount As Long
		
		If sLine.Length > 0 Then
			
			If fSrch.RbExpression.Checked = True Then
				
			Else
				sSearchStrings = sLine.Split(ControlChars.Cr)
				
				For nLoop = 0 To sSearchStrings.GetUpperBound(0)
					sIndividualWords = sSearchStrings(nLoop).Split(" "c)
					
					' Counts are reset for each line, one slot per word.
					ReDim nCount(sIndividualWords.GetUpperBound(0))
					
					For k = 0 To sIndividualWords.GetUpperBound(0)
						' Folding ö and ü to o and u on both sides lets typed words match index
						' entries with or without those letters.
						sIndividualWords(k) = sIndividualWords(k).Replace("ö", "o")
						sIndividualWords(k) = sIndividualWords(k).Replace("ü", "u")
						nLoop1 = sIndividualWords(k).Length
						' i is the first aAthIndex position whose entry matches the word as a
						' prefix, or -1 when none does.
						i = FindAthPartialarr(aAthIndex, sIndividualWords(k), 0)
						
						'Search for partial word if there is a hit
						If i > -1 Then
							' The entry is cut to the word's length so the prefix test compares
							' equal-length strings; entries shorter than the word are used whole.
							If CStr(aAthIndex.Item(i)).Length >= nLoop1 Then
								sIndWord = CType(aAthIndex.Item(i), String).Substring(0, nLoop1)
							Else
								sIndWord = CStr(aAthIndex.Item(i))
							End If
							sIndWord = sIndWord.Replace("ö", "o")
							sIndWord = sIndWord.Replace("ü", "u")
							' Any exception during the walk ends counting for this word and keeps
							' the counts reached so far.
							Try
								' Entries are walked forward from i while the word is a prefix of
								' the entry; the first entry is tested as a cut, folded copy,
								' later ones as the full folded entry, and the unfolded entry is
								' tested too, with Or evaluating both sides.
								While sIndWord.ToLower.IndexOf(sIndividualWords(k).ToLower) = 0 Or CStr(aAthIndex.Item(i)).ToLower.IndexOf(sIndividualWords(k).ToLower) = 0
									
									'search through each index file from the collection
									For j = -1 To nFileCount - 1
										If AthSetCurrentIndexFile(j) = True Then
											If AthSearchIndex2(CStr(aAthIndex.Item(i)).ToLower, True) > 0 Then nCount(k) += 1
											' nTotalCount only grows after a whole line is
											' multiplied out, so this test sees the total of
											' earlier lines; the result is freed before returning,
											' as it is after every search.
											If nTotalCount > nMax Then
												AthFreeSearchResult()
												Return nTotalCount
											End If
											
											AthFreeSearchResult()
										End If
									Next j
									' Same per-file count over the second set of nFileCount2
									' files, using the 32 routines and their own free call.
									For j = 0 To nFileCount2 - 1
										If AthSetCurrentIndexFile32(j) = True Then
											If AthSearchIndex32(CStr(aAthIndex.Item(i)).ToLower, True) > 0 Then nCount(k) += 1
											If nTotalCount > nMax Then
												AthFreeSearchResult32()
												Return nTotalCount
											End If
											
											AthFreeSearchResult32()
										End If
									Next j
									' Moving past the last entry ends the walk instead of reading
									' beyond the list.
									i += 1
									If i >= aAthIndex.Count Then
										Exit While
									End If
									sIndWord = CStr(aAthIndex.Item(i))
									sIndWord = sIndWord.Replace("ö", "o")
									sIndWord = sIndWord.Replace("ü", "u")
								End While
							Catch ex As Exception
								
							End Try 
						End If
					Next k
					' The line's total is the product of its word counts, multiplied in Long.
					Dim nStatement As Long = 1
					For k = 0 To sIndividualWords.GetUpperBound(0)
						nStatement *= nCount(k)
					Next 
					nTotalCount += nStatement
				Next 
			End If
		End If
		Return nTotalCount
	End Function
	
	
	
	''' <summary>
	''' Estimates hits like CheckForRepSearchWordCount, but only from the in-memory aMMIndex list:
	''' per CR-separated line the word counts are multiplied, and lines are summed. A word's count
	''' is the number of consecutive entries, from the first prefix match on, that begin with the
	''' word and contain no digit; "calc" against "calcarea", "calc2", "calcium" counts 2.
	''' </summary>
	Function CheckForSearchWordCount() As Integer
		
		Dim sSearchStrings() As String
		Dim sIndividualWords() As String
		Dim sLine As String
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim m As Integer
		
		sLine = Text1.Text
		
		Dim nCount() As Integer
		Dim nLoop As Integer
		Dim nTotalCount As Integer
		
		If sLine.Length > 0 Then
			
			If fSrch.RbExpression.Checked = True Then
				
			Else
				sSearchStrings = sLine.Split(ControlChars.Cr)
				
				For nLoop = 0 To sSearchStrings.GetUpperBound(0)
					sIndividualWords = sSearchStrings(nLoop).Split(" "c)
					
					ReDim nCount(sIndividualWords.GetUpperBound(0))
					
					For k = 0 To sIndividualWords.GetUpperBound(0)
						' The search covers the whole list, from 0 to Count - 1.
						j = FindMMPartialarr(aMMIndex, sIndividualWords(k), 0, aMMIndex.Count - 1)
						
						'Search for partial word if there is a hit
						If j > -1 Then
                            ' Only the word is lower-cased; the entry is tested as stored. Words
                            ' of one or two characters never count, so they zero their whole line.
                            While CStr(aMMIndex.Item(j)).IndexOf(sIndividualWords(k).ToLower) = 0 And sIndividualWords(k).Length > 2
                                'look for a number
                                m = 0
                                ' Any digit anywhere in the entry sets m to -1 and keeps that
                                ' entry out of the count.
                                For i = 0 To CStr(aMMIndex.Item(j)).Length - 1
                                    If CStr(aMMIndex.Item(j)).Substring(i, 1) Like "[0-9]" Then
                                        m = -1
                                        Exit For
                                    End If
                                Next i

                                If m = 0 Then nCount(k) += 1
                                j += 1
                                If j >= aMMIndex.Count Then
                                    Exit While
                                End If
                            End While
						End If
					Next 
					' Products and sums are Integer here, unlike the Long arithmetic of the
					' repertory count.
					Dim nStatement As Integer = 1
                    For k = 0 To sIndividualWords.GetUpperBound(0)
                        nStatement *= nCount(k)
                    Next
                    nTotalCount += nStatement
				Next 
			End If
		End If
        Return nTotalCount
	End Function
	
	Private Sub ChkRem_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkRem.CheckStateChanged
		
		' NumericUpDown2 is usable only while ChkRem is checked.
		NumericUpDown2.Enabled = ChkRem.Checked
		
	End Sub
	
	Private Sub RbExpression_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbSentence.CheckedChanged, RbExpression.CheckedChanged
		
		' Wired to both RbSentence and RbExpression; whichever becomes checked disables
		' NumericUpDown1, and this handler never enables it again.
		If sender.checked = True Then
			NumericUpDown1.Enabled = False
		End If
		
	End Sub
	
	
	''' <summary>
	''' Loads each .ix1 file in the Index folder except "diction" and runs every word through it,
	''' summing hits per word across files; MyIndex is handled exactly like the other files.
	''' </summary>
	Private Function ScanForIndexedWords() As Boolean
		'Do an Athenasearch for each word, with an indexed search string.
		'If words are exact matches of individual words, they get counted.
		'If words are not in the any dictionary, we could either remove them or
		' treat them as exact search words.
		
		'returns a boolean, FALSE if unrecognised word or string is found in specific search, TRUE otherwise
		
		Dim sIndSearchWords() As String
		' Words are split on single spaces after trimming.
		sIndSearchWords = sMMSearchString.Trim.Split(" "c)
		
		Dim nIsWordIndexed() As Integer
		ReDim nIsWordIndexed(sIndSearchWords.GetUpperBound(0))
		
		Dim i As Integer
		Dim j As Integer
		
		i = SetIndexFilePath(sAppPath & "Index\")
		
        Dim sIndexFileNames() As String

        sIndexFileNames = Directory.GetFiles(sAppPath & "Index\", "*.ix1")
		
		For i = 0 To sIndexFileNames.GetUpperBound(0)
			' Dir on a full path returns only the file name; both spellings of the extension are
			' removed because String.Replace stays case-sensitive under Option Compare Text.
			sIndexFileNames(i) = Dir(sIndexFileNames(i))
			sIndexFileNames(i) = sIndexFileNames(i).Replace(".ix1", "")
			sIndexFileNames(i) = sIndexFileNames(i).Replace(".IX1", "")
			If String.Compare(sIndexFileNames(i), "MyIndex", True) = 0 Then
				' sAddedIndex keeps its value between calls, so the index loaded last is not
				' reloaded; loading, activating and recording the name happen in that order.
				If String.Compare(sAddedIndex, sIndexFileNames(i)) <> 0 Then
					LoadSearchIndices(sIndexFileNames(i))
					SetActiveIndex(sIndexFileNames(i))
					sAddedIndex = sIndexFileNames(i)
				End If
				For j = 0 To sIndSearchWords.GetUpperBound(0)
					' Each file adds its hit result to the word's tally, and the result is freed
					' before the next word is searched.
					nIsWordIndexed(j) += SearchIndexRemoveDuplicatesMem(sIndSearchWords(j), False, False, False, 0)
					FreeSearchResult()
				Next 
			ElseIf String.Compare(sIndexFileNames(i), "diction", True) = 0 Then
				'do nothing
			Else
				If String.Compare(sAddedIndex, sIndexFileNames(i)) <> 0 Then
					LoadSearchIndices(sIndexFileNames(i))
					SetActiveIndex(sIndexFileNames(i))
					sAddedIndex = sIndexFileNames(i)
				End If
				For j = 0 To sIndSearchWords.GetUpperBound(0)
					nIsWordIndexed(j) += SearchIndexRemoveDuplicatesMem(sIndSearchWords(j), False, False, False, 0)
					FreeSearchResult()
				Next 
			End If
		Next 
		' A word needs a nonzero tally summed over all files to pass.
		For j = 0 To sIndSearchWords.GetUpperBound(0)
			If nIsWordIndexed(j) = 0 Then
				Return False
			End If
		Next 
		Return True
	End Function
	
	''' <summary>
	''' Runs the same per-file scan as ScanForIndexedWords but returns the words of sMMSearchString
	''' that had a nonzero tally, in their original order, joined by single spaces; duplicates stay,
	''' and an empty string means no word was found.
	''' </summary>
	Private Function StripNonIndexedWords() As String
		'Do an Athenasearch for each word, with an indexed search string.
		'If words are exact matches of individual words, they get counted.
		'If words are not in the any dictionary, we could either remove them or
		' treat them as exact search words.
		
		'returns a string.
		
		
		Dim sIndSearchWords() As String
		Dim sReturnString As StringBuilder
		
		sIndSearchWords = sMMSearchString.Trim.Split(" "c)

        Dim nIsWordIndexed(sIndSearchWords.GetUpperBound(0)) As Integer

        Dim j, i As Integer
        i = SetIndexFilePath(sAppPath & "Index\")

        Dim sIndexFileNames() As String

        sIndexFileNames = Directory.GetFiles(sAppPath & "Index\", "*.ix1")

        ' Same loop as in ScanForIndexedWords with the counters swapped: j walks files and i walks
        ' words.
        For j = 0 To sIndexFileNames.GetUpperBound(0)
            sIndexFileNames(j) = Dir(sIndexFileNames(j))
            sIndexFileNames(j) = sIndexFileNames(j).Replace(".ix1", "")
            sIndexFileNames(j) = sIndexFileNames(j).Replace(".IX1", "")
            If String.Compare(sIndexFileNames(j), "MyIndex", True) = 0 Then
                If String.Compare(sAddedIndex, sIndexFileNames(j)) <> 0 Then
                    LoadSearchIndices(sIndexFileNames(j))
                    SetActiveIndex(sIndexFileNames(j))
                    sAddedIndex = sIndexFileNames(j)
                End If
                For i = 0 To sIndSearchWords.GetUpperBound(0)
                    nIsWordIndexed(i) += SearchIndexRemoveDuplicatesMem(sIndSearchWords(i), False, False, False, 0)
                    FreeSearchResult()
                Next i
            ElseIf String.Compare(sIndexFileNames(j), "diction", True) = 0 Then
                'do nothing
            Else
                If String.Compare(sAddedIndex, sIndexFileNames(j)) <> 0 Then
                    LoadSearchIndices(sIndexFileNames(j))
                    SetActiveIndex(sIndexFileNames(j))
                    sAddedIndex = sIndexFileNames(j)
                End If
                For i = 0 To sIndSearchWords.GetUpperBound(0)
                    nIsWordIndexed(i) += SearchIndexRemoveDuplicatesMem(sIndSearchWords(i), False, False, False, 0)
                    FreeSearchResult()
                Next i
            End If
        Next

        sReturnString = New StringBuilder

		For i = 0 To sIndSearchWords.GetUpperBound(0)
			If nIsWordIndexed(i) > 0 Then
				' The space is added only before the second and later kept words, so there is no
				' leading or trailing space.
				If sReturnString.Length > 0 Then sReturnString.Append(" ")
				sReturnString.Append(sIndSearchWords(i))
			End If
		Next 
		
		Return sReturnString.ToString
		
	End Function
	
	
	''' <summary>
	''' Returns Text1's text as one line per OR-alternative, each ending in CR-LF, with shorter
	''' alternatives borrowing leading words from the longest one before them: "red apple or green"
	''' gives "red apple" and "red green". An alternative before any longest one is left as typed,
	''' so "green or red apple" stays "green" and "red apple".
	''' </summary>
	Private Function SplitTextforOr() As String
        ' The localized word is replaced first, then English " or " and German " oder "; matches
        ' need the surrounding spaces and are case-sensitive.
        Dim sText As String = Text1.Text.Replace(" " & GetLocalString("or") & " ", "|")
        sText = sText.Replace(" or ", "|")
        sText = sText.Replace(" oder ", "|")
        Dim sArr() As String = sText.Split("|"c)
        Dim arr() As String
		Dim arr2() As String
		Dim i, j, l As Integer
        l = 0
        For i = 0 To sArr.GetUpperBound(0)
            arr = sArr(i).Split(" "c)
            ' l ends as the highest word upper bound among the alternatives, the longest one's
            ' word count minus one.
            If arr.GetUpperBound(0) > l Then l = arr.GetUpperBound(0)
        Next i

        ' Splitting an empty string yields one empty element, so arr2 starts with upper bound 0
        ' and pads nothing until a longest alternative is seen.
        arr2 = "".Split(" "c)

        For i = 0 To sArr.GetUpperBound(0)
            arr = sArr(i).Split(" "c)

            If arr.GetUpperBound(0) < l Then
                If arr.GetUpperBound(0) < arr2.GetUpperBound(0) Then
                    'pad start of string with shorter strings out with larger strings
                    For j = arr2.GetUpperBound(0) - arr.GetUpperBound(0) - 1 To 0 Step -1
                        sArr(i) = arr2(j) & " " & sArr(i)
                    Next

                End If
            ElseIf arr.GetUpperBound(0) = l Then
                ' The latest longest alternative becomes the padding source for later shorter
                ' ones.
                arr2 = arr
            End If
        Next

        For i = 0 To sArr.GetUpperBound(0)
            sArr(i) &= vbCrLf

        Next
        Return String.Concat(sArr)

	End Function
	
	Private Sub RadDispRepAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadDispRepAll.CheckedChanged
		
		' While loading is True nothing is changed or saved; otherwise the setting is written on
		' both the check and the uncheck event, and only the check sets bRepSearchByAll to True.
		If loading = False Then
			If sender.checked Then
				bRepSearchByAll = True
			End If
			WriteSettingsFile("Settings", "Repertory search by all", bRepSearchByAll.ToString)
		End If
		
	End Sub
	
	''' <summary>
	''' Mirror of RadDispRepAll: checking this button sets bRepSearchByAll to False, saved under the
	''' same key.
	''' </summary>
	Private Sub RadDispRepBook_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadDispRepBook.CheckedChanged
		
		If loading = False Then
			If sender.checked Then
				bRepSearchByAll = False
			End If
			WriteSettingsFile("Settings", "Repertory search by all", bRepSearchByAll.ToString)
		End If
		
	End Sub
	
	''' <summary>
	''' Refills aThemes from Themes.dta read with fEncU, or, only when that file is absent, from
	''' Themes.dat read with fEncA. Both files hold fixed 40-character records, and each record
	''' keeps the text before its first Chr(0), or all 40 characters when it has none.
	''' </summary>
	Private Sub LoadThemes(ByRef aThemes As ArrayList)
		
        Dim sLine As String
		
		Try
			aThemes.Clear()
			
			If File.Exists(sAppPath & "Themes.dta") Then
				Dim fsThemes As New FileStream(sAppPath & "Themes.dta", FileMode.Open, FileAccess.Read)
				Dim brThemes As New BinaryReader(fsThemes, fEncU) ' sets binary writer to encryption format

				Do While brThemes.BaseStream.Position < brThemes.BaseStream.Length
					Try
                        ' ReadChars counts decoded characters, so the bytes per record depend on
                        ' the encoding; a short last record is added as read.
                        sLine = CType(New String(brThemes.ReadChars(40)), String)
                        'max length of keyword(s) is a string 40 characters
                        If sLine.IndexOf(Chr(0)) > -1 Then
                            aThemes.Add(sLine.Substring(0, sLine.IndexOf(Chr(0))))
                        Else
                            aThemes.Add(sLine)
                        End If
					Catch
						Exit Do
					End Try
				Loop 
				
				brThemes.Close()
				fsThemes.Close()
			ElseIf File.Exists(sAppPath & "Themes.dat") Then
				Dim fsThemes As New System.IO.FileStream(sAppPath & "Themes.dat", FileMode.Open, FileAccess.Read)
				Dim brThemes As New System.IO.BinaryReader(fsThemes, fEncA) ' sets binary writer to encryption format

				Do While brThemes.BaseStream.Position < brThemes.BaseStream.Length
					Try
                        sLine = CType(New String(brThemes.ReadChars(40)), String)
                        'max length of keyword(s) is a string 40 characters
                        If sLine.IndexOf(Chr(0)) > -1 Then
                            aThemes.Add(sLine.Substring(0, sLine.IndexOf(Chr(0))))
                        Else
                            aThemes.Add(sLine)
                        End If
					Catch
						Exit Do
					End Try
				Loop 
				
				brThemes.Close()
				fsThemes.Close()
			End If
			
		Catch ex As Exception
			' Errors outside the read loop, such as failing to open the file, are shown in a
			' message box.
			MessageBox.Show(ex.Message, "LoadThemes")
		End Try
		
	End Sub
	
	''' <summary>
	''' Acts as a one-shot: the first tick clears sLstSrch and stops the timer.
	''' </summary>
	Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
		
		sLstSrch = ""
		Timer1.Stop()
		
	End Sub
	
	''' <summary>
	''' Draws LstIndex from aAthIndex on tab 0 or aMMIndex on tab 1, one font height per row
	''' starting at entry VScrollBar1.Value; other tabs draw nothing. The entry at nIndex is drawn
	''' white on a blue box as wide as its text.
	''' </summary>
	Private Sub LstIndex_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles LstIndex.Paint
		
		Dim i As Integer
		Dim y As Single
		Select Case TabStrip.SelectedIndex
			Case 0
				If aAthIndex.Count > 0 Then
					Using bBlack As New SolidBrush(Color.Black)
						Try
							For i = VScrollBar1.Value To aAthIndex.Count - 1
								' Entries that convert to Nothing are skipped without using a row.
								If Not IsNothing(CStr(aAthIndex(i))) Then
									If i = nIndex Then
										e.Graphics.FillRectangle(Brushes.Blue, 0, y, e.Graphics.MeasureString(CStr(aAthIndex(i)), LstIndex.Font).Width, LstIndex.Font.Height)
										e.Graphics.DrawString(CStr(aAthIndex(i)), LstIndex.Font, Brushes.White, 0, y)
									Else
										e.Graphics.DrawString(CStr(aAthIndex(i)), LstIndex.Font, bBlack, 0, y)
									End If
									y += LstIndex.Font.Height
									' Drawing stops once the next row would start below the
									' control's height.
									If y > sender.height Then Exit For
								End If
							Next 
						Catch ex As Exception
							' On error the message shows the index reached and its entry.
							MessageBox.Show(ex.Message & vbCr & i & ": " & CStr(aAthIndex(i)))
						End Try
					End Using
				End If
				
			Case 1
				If aMMIndex.Count > 0 Then
					Using bBlack As New SolidBrush(Color.Black)
						Try
							For i = VScrollBar1.Value To aMMIndex.Count - 1
								If Not IsNothing(CStr(aMMIndex(i))) Then
									If i = nIndex Then
										e.Graphics.FillRectangle(Brushes.Blue, 0, y, e.Graphics.MeasureString(CStr(aMMIndex(i)), LstIndex.Font).Width, LstIndex.Font.Height)
										e.Graphics.DrawString(CStr(aMMIndex(i)), LstIndex.Font, Brushes.White, 0, y)
									Else
										e.Graphics.DrawString(CStr(aMMIndex(i)), LstIndex.Font, bBlack, 0, y)
									End If
									y += LstIndex.Font.Height
									If y > sender.height Then Exit For
								End If
							Next 
						Catch ex As Exception
							MessageBox.Show(ex.Message & vbCr & i & ": " & CStr(aMMIndex(i)))
						End Try
					End Using
				End If
		End Select
		
	End Sub
	
	Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles VScrollBar1.ValueChanged
		
		' Scrolling moves the first drawn row, so the list is repainted.
		LstIndex.Refresh()
		
	End Sub
	
	Private Sub LstIndex_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LstIndex.MouseUp
		
		' The clicked row is the scroll offset plus Y divided by the row height used in Paint:
		' with Value 100, font height 13 and Y 30 it selects entry 102. No check against the list
		' length is made here.
		nIndex = VScrollBar1.Value + (e.Y \ LstIndex.Font.Height)
		LstIndex.Refresh()
		
	End Sub
	
	''' <summary>
	''' Collects the distinct second-level node texts of fDRAVIRIO.TreeView1 in sorted order.
	''' </summary>
	Private Sub LoadChapterList()
		
		aChapList = New ArrayList
		
		For Each child As TreeNode In fDRAVIRIO.TreeView1.Nodes
			For Each chapter As TreeNode In child.Nodes
				' ArrayList.IndexOf uses Equals, so duplicates are dropped case-sensitively, each
				' text checked against all kept so far.
				If aChapList.IndexOf(chapter.Text) < 0 Then aChapList.Add(chapter.Text)
			Next
		Next
		
		aChapList.Sort()
		
	End Sub
	
	''' <summary>
	''' Returns the index of the first entry in the sorted aList whose start equals sValue ignoring
	''' case, or -1 when none does. Binary search finds any matching entry, and the walk back then
	''' reaches the first one: ["ab","abc","abd","b"] with "ab" first hits "abc" at 1, steps back
	''' past "ab" to -1 and returns 0.
	''' </summary>
	Private Function BinSrch(ByVal aList As ArrayList, ByVal sValue As String) As Integer
		
		Dim nLow As Integer
		Dim nHigh As Integer
		Dim nMid As Integer
		Dim nCompLength As Integer
		
		nLow = 0
		nHigh = aList.Count - 1
		nCompLength = sValue.Length
		
		Do
			If nLow > nHigh Then Return -1
			nMid = (nLow + nHigh) \ 2
			' Only entries at least as long as sValue can be cut to its length for the prefix
			' test.
			If CStr(aList.Item(nMid)).Length >= nCompLength Then
				Select Case String.Compare(CStr(aList.Item(nMid)).Substring(0, nCompLength), sValue, True)
					Case 0
						Exit Do
					Case -1
						nLow = nMid + 1
					Case 1
						nHigh = nMid - 1
					Case Else
						LogData("BinSrch")
				End Select
			Else
				' An entry shorter than the prefix cannot match, so the search moves to the side
				' of it where matching entries sort.
				If String.Compare(CStr(aList.Item(nMid)), sValue, True) < 0 Then nLow = nMid + 1 Else nHigh = nMid - 1
			End If
		Loop 
		
		' Moves back while the entry still starts with sValue; a shorter or differing entry, or
		' passing index 0, stops the walk one before the first match.
		Do While nMid > -1
			If CStr(aList.Item(nMid)).Length >= sValue.Length Then
				If String.Compare(CStr(aList.Item(nMid)).Substring(0, nCompLength), sValue, True) <> 0 Then
					Exit Do
				Else
					nMid -= 1
				End If
			Else
				Exit Do
			End If
		Loop 
		
		' nMid + 1 is then the first match.
		If aList.Count > nMid + 1 Then
			Return nMid + 1
		Else
			Return nMid
		End If
		
	End Function
	
	Private Sub ChkSearchWords_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkSearchWords.CheckedChanged
		
        ' The setting is saved as soon as the box changes.
        bShowSearchWords = CBool(DirectCast(sender, CheckBox).Checked)

		WriteSettingsFile("Settings", "Show suggested search words", CStr(bShowSearchWords))
		
	End Sub
	
	
	
	
	
	
	Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
		
		Panel1.Visible = False
		
	End Sub
#End Region
End Class
