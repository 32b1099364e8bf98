' Searches each chapter's connection records for the themes selected in fSrch, and loads and saves
' those records in two file formats. SearchConnections walks the top-level and child nodes of
' fDRAVIRIO.TreeView1 and reads each chapter's records into the shared acConnections array through
' StreamReadConnections. From the hits it builds TreeView5 and the SrchSympStore, asFList and
' lColFList result state. StreamReadConnections reads the length-prefixed .bin file and falls back
' to LoadConnections, which reads the .wcx file in fixed-size character blocks;
' StreamWriteConnections writes .bin and SaveConnections writes .wcx. Each loader replaces
' acConnections, so one chapter's records must be finished with before the next is read.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modSearch

	''' <summary>
	''' Rebuilds TreeView5 from the search and sets srchHit True only when at least one top-level
	''' node there has chapter children.
	''' </summary>
	Public Sub SearchConnections(ByRef sSearch As String, ByRef sExc As String, ByRef bIncSyn As Boolean, ByRef srchHit As Boolean)
		Dim iIndex As Integer
		Dim WCXNode(2) As System.Windows.Forms.TreeNode
		Dim bpttr As RepData
		Dim SearchResultNode As RepData
		Dim ndx, nBookCode, iBookCode, CCod, h, iFListIndex As Integer
		Dim j, l, iNode, ndx2, nDrop As Short
		Dim isRubHit, bDropped As Boolean
		Dim sRubric, srchValue As String
		Dim newTreeNod As System.Windows.Forms.TreeNode
		Dim rRub As Symptom
		Dim i, k As Short
		Dim srep(0) As Symptom
		Dim DtView1 As DataView
		Dim DtSet1 As DataTable
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		' h is the last used index of asFList and SrchSympStore; starting at -1 makes the first
		' stored hit land at index 0.
		h = -1
		
		ReDim SrchSymp(0)
		SrchSymp(0).Initialize()
		ReDim SrchSympStore(0)
		SrchSympStore(0).Initialize()
		
		With fDRAVIRIO.TreeView5
			.BeginUpdate()
			.Nodes.Clear()
			.EndUpdate()
		End With
		ReDim asFList(0)
		' A VB Collection is 1-based, so removing item 1 until the count is zero empties
		' lColFList, which maps each asFList key to its index.
		While lColFList.Count > 0
			lColFList.Remove(1)
		End While
		
		' Chapter names come from the column named by sChapterName. The view is sorted on Chapter
		' Code so that DtView1.Find(CCod) can look a chapter up by its code, returning -1 when it
		' is absent.
		OledbCommand1 = New OleDb.OleDbCommand("SELECT [" & sChapterName & "], [Chapter Code], Chapters.[Book Name] FROM Chapters;", OledbConnection1)
		DtSet1 = New DataTable
		
		OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
		OledbDataAdapter1.Fill(DtSet1)
		DtView1 = New DataView(DtSet1)
		DtView1.Sort = "Chapter Code"
		On Error GoTo ConnEnd
		
		With fDRAVIRIO.TreeView1
			For i = 0 To .GetNodeCount(False) - 1
				nBookCode = CType(.Nodes.Item(i).Tag, RepData).Bookcode
				' Only top-level nodes whose ChapterCode is -1 are copied into TreeView5, carrying
				' their book code, chapter code and BSDO; chapter nodes are added under them as
				' hits are found.
				If (CType(.Nodes.Item(i).Tag, RepData).ChapterCode = -1) Then
					newTreeNod = fDRAVIRIO.TreeView5.Nodes.Add(.Nodes.Item(i).Text)
					bpttr.Bookcode = CType(.Nodes.Item(i).Tag, RepData).Bookcode
					bpttr.ChapterCode = CType(.Nodes.Item(i).Tag, RepData).ChapterCode
					bpttr.BSDO = CType(.Nodes.Item(i).Tag, RepData).BSDO
					newTreeNod.Tag = bpttr
				End If
				For iNode = 0 To .Nodes.Item(i).GetNodeCount(False) - 1
					' A child node is searched only if it has a real chapter code and a .bin or
					' .wcx file exists for it; the code is zero-padded, e.g. 42 gives CON00042.
					If Not (CType(.Nodes.Item(i).Nodes.Item(iNode).Tag, RepData).ChapterCode = -1) Then
						CCod = CType(.Nodes.Item(i).Nodes.Item(iNode).Tag, RepData).ChapterCode
						If (System.IO.File.Exists(sAppPath & "\Data\CON" & VB.Format(CCod, "00000") & ".bin")) Or (System.IO.File.Exists(sAppPath & "\Data\CON" & VB.Format(CCod, "00000") & ".wcx")) Then
							StreamReadConnections(CCod)
							For l = 0 To acConnections.GetUpperBound(0)
								' A repair below can re-read fewer entries than the loop was set up for.
								If l > acConnections.GetUpperBound(0) Then Exit For
								isRubHit = False
								' Stored names may end at a null character, so the name is cut
								' there; otherwise it is trimmed.
								If (InStr(acConnections(l).strRubric, vbNullChar, CompareMethod.Text) > 0) Then
									sRubric = Left(acConnections(l).strRubric, InStr(acConnections(l).strRubric, vbNullChar, CompareMethod.Text) - 1)
								Else
									sRubric = acConnections(l).strRubric.Trim
								End If
								If (Len(sRubric) > 0) Then
									' The stored index is passed plus one. If the rubric that
									' comes back differs from the stored name, ignoring case, the
									' user is asked whether to repair this chapter's connection
									' data.
									rRub = GetRepertory(acConnections(l).nIndex + 1, CCod, True)
									If (Not IsNothing(rRub.strRubric)) Then
										If StrComp(rRub.strRubric, sRubric, CompareMethod.Text) <> 0 Then
											If (MsgBox(LocGetStr(ELocGuruStringID.Hardcode113_str), MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then
												' RepReader fills srep for this chapter. Each entry
												' whose name matches an srep rubric takes that
												' rubric's lOrdRef Mod 100000 as its new index, e.g.
												' 7012345 gives 12345.
												RepReader(CCod, srep, True)
												nDrop = 0
												'update all names as they may have changed names/indexes
												For ndx = 0 To acConnections.GetUpperBound(0)
													isRubHit = False
													If (InStr(acConnections(ndx).strRubric, vbNullChar, CompareMethod.Text) > 0) Then
														sRubric = Left(acConnections(ndx).strRubric, InStr(acConnections(ndx).strRubric, vbNullChar, CompareMethod.Text) - 1)
													Else
														sRubric = acConnections(ndx).strRubric.Trim
													End If
													For ndx2 = 0 To srep.GetUpperBound(0)
														If StrComp(sRubric, srep(ndx2).strRubric, CompareMethod.Text) = 0 Then
															'name same - see if updated index is newer
															acConnections(ndx).nIndex = srep(ndx2).lOrdRef Mod 100000
															isRubHit = True
															Exit For
														End If
													Next 
													' Only entry l, when no srep rubric matches, takes
													' the name returned by GetRepertory.
													If Not isRubHit AndAlso ndx = l Then acConnections(ndx).strRubric = rRub.strRubric
													' The write below leaves out entries whose connections are all empty; those up to l are counted.
													If ndx <= l AndAlso String.Concat(acConnections(ndx).sConnection).Length = 0 Then nDrop = nDrop + 1
												Next 
												'fix error in text.
												If (InStr(acConnections(l).strRubric, vbNullChar, CompareMethod.Text) > 0) Then
													sRubric = Left(acConnections(l).strRubric, InStr(acConnections(l).strRubric, vbNullChar, CompareMethod.Text) - 1)
												Else
													sRubric = acConnections(l).strRubric.Trim
												End If
												bDropped = (String.Concat(acConnections(l).sConnection).Length = 0)
												' Writing to .bin and reading it back means later
												' entries of this chapter use the repaired indexes
												' and names. The re-read array lacks the left-out
												' entries, so l steps back over them; if entry l
												' itself was left out, it has nothing to search.
												StreamWriteConnections(CCod)
												StreamReadConnections(CCod)
												' For example, with l = 5 and entries 1 and 3 empty,
												' nDrop is 2 and l becomes 3, which after the
												' re-read holds what was entry 5.
												l = l - nDrop
												If bDropped Then Continue For
											End If
										End If
										' If the chapter is missing from the Chapters table, the
										' remaining entries of this chapter are skipped.
										iBookCode = DtView1.Find(CCod)
										If (iBookCode > -1) Then
											' Each selected theme is compared with all 11
											' connection slots (0 to 10). Under Option Compare
											' Text the = test ignores case, but the whole cut or
											' trimmed text must match.
											For j = 0 To fSrch.TvSelThemes.GetNodeCount(False) - 1
												k = 0
												While k <= 10
													isRubHit = False
													If (InStr(acConnections(l).sConnection(k), vbNullChar, CompareMethod.Text) > 0) Then
														srchValue = Left(acConnections(l).sConnection(k), InStr(acConnections(l).sConnection(k), vbNullChar, CompareMethod.Text) - 1)
													Else
														srchValue = VB.Trim(acConnections(l).sConnection(k))
													End If
													If fSrch.TvSelThemes.Nodes.Item(j).Text = srchValue Then
														isRubHit = True
													End If
													If (isRubHit) Then
														' WCXNode(0) is looked up from the book name and
														' WCXNode(2) from the chapter code. When WCXNode(2)
														' is Nothing, a chapter node is added under
														' WCXNode(0) and tagged with its chapter and book
														' codes, so a chapter appears once however many hits
														' it has.
														WCXNode(0) = TVFindNode(fDRAVIRIO.TreeView5, DtView1(iBookCode).Item("Book Name"), fDRAVIRIO.TreeView5.Nodes.Item(i).Index, 0, 1)
														
														WCXNode(2) = TVFindvalue(fDRAVIRIO.TreeView5, DtView1(iBookCode).Item("Chapter Code"), "ChapterCode")
														If (IsNothing(WCXNode(2))) Then
															WCXNode(1) = WCXNode(0).Nodes.Add(DtView1(iBookCode).Item(sChapterName))
															bpttr.ChapterCode = DtView1(iBookCode).Item("Chapter Code")
															bpttr.Bookcode = nBookCode
															WCXNode(1).Tag = bpttr
														Else
															WCXNode(1) = WCXNode(2)
														End If
														
														' asFList holds one "rubric:chapter" key per stored
														' result, e.g. "Pain:42". An unseen key appends a
														' result at index h, and lColFList maps the key back
														' to h.
														iFListIndex = Array.IndexOf(asFList, sRubric & ":" & CStr(CCod))
														
														If (iFListIndex = -1) Then
															h = h + 1
															ReDim Preserve asFList(h)
															asFList(h) = sRubric & ":" & CStr(CCod)
															
															lColFList.Add(h, asFList(h))
															
															'Alter the storage array and set its elements
															ReDim Preserve SrchSympStore(h)
															SrchSympStore(h).Initialize()
															With SrchSympStore(h)
																.strRubric = Trim(sRubric)
																.isrch = acConnections(l).nIndex
																.iNumRem = iIndex
																.iBkPt = (CType(WCXNode(1).Tag, RepData).Bookcode)
															End With
															
															If (IsNothing(rRub)) Then
																rRub = GetRepertory(SrchSympStore(h).isrch + 1, DtView1.Item(iBookCode).Item("Chapter Code"), True)
															End If
															' The fields set in the With block above are
															' replaced here by the whole Symptom held in rRub.
															SrchSympStore(h) = rRub
														Else
															' A key already present is stored again only when
															' the stored result's lOrdRef \ 1000000 differs from
															' this chapter's code, e.g. 42012345 gives 42.
															If (SrchSympStore(lColFList(asFList(iFListIndex))).lOrdRef \ 1000000&) <> DtView1.Item(iBookCode).Item("Chapter Code") Then
																h = h + 1
																ReDim Preserve asFList(h)
																asFList(h) = sRubric & ":" & CStr(CCod)
																
																lColFList.Add(h, asFList(h))
																
																'Alter the storage array and set its elements
																ReDim Preserve SrchSympStore(h)
																SrchSympStore(h).Initialize()
																With SrchSympStore(h)
																	
																	.strRubric = sRubric
																	.isrch = acConnections(l).nIndex
																	.iNumRem = iIndex
																	.iBkPt = (CType(WCXNode(1).Tag, RepData).Bookcode)
																End With
																
																rRub = GetRepertory(SrchSympStore(h).isrch + 1, DtView1.Item(iBookCode).Item("Chapter Code"), True)
																SrchSympStore(h) = rRub
															End If
														End If
													End If
													k = k + 1
												End While
											Next 
										Else
											Exit For
										End If
									End If
								End If
							Next 
						End If
					End If
				Next 
				' DoEvents once per top-level node lets fSrch set bCancel. A cancel clears the
				' flag and stops the scan, and the hits found so far are still shown.
				System.Windows.Forms.Application.DoEvents()
				If (fSrch.bCancel = True) Then
					fSrch.bCancel = False
					Exit For
				End If
			Next 
		End With
		MoveToEndRub(SrchSympStore, 0)
		If (fDRAVIRIO.TreeView5.GetNodeCount(False) > 0) Then
			srchHit = True
			fDRAVIRIO.TreeView5.CollapseAll()
			i = 0
			' Finds the first top-level node with chapter children. If none has any, the user is
			' told and the sub leaves with srchHit False.
			Do Until fDRAVIRIO.TreeView5.Nodes.Item(i).GetNodeCount(False) <> 0
				i = i + 1
				If i >= fDRAVIRIO.TreeView5.GetNodeCount(False) Then
					MessageBox.Show(LocGetStr(ELocGuruStringID.Hardcode94_str))
					System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
					srchHit = False
					Exit Sub
				End If
			Loop 
			' When nDisplay is 1 the first chapter under that node is selected; otherwise the
			' top-level node itself is.
			If (nDisplay = 1) Then
				fDRAVIRIO.TreeView5.SelectedNode = fDRAVIRIO.TreeView5.Nodes.Item(i).FirstNode
			Else
				fDRAVIRIO.TreeView5.SelectedNode = fDRAVIRIO.TreeView5.Nodes.Item(i)
			End If
			
			SearchResultNode = CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData)
			RefillSrchSympArray(SearchResultNode.ChapterCode, SrchSympStore)
			
			' Calls the TreeView5 item-click handler directly with event args for the selected
			' node.
			fDRAVIRIO.Treeview5_ItemClick(fDRAVIRIO.TreeView5, New System.Windows.Forms.TreeViewEventArgs(fDRAVIRIO.TreeView5.SelectedNode))
			
			
			If (CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData).ChapterCode > -1) Then fDRAVIRIO.PicDisplay.Refresh()
			' Builds a suffix of the selected theme texts, each preceded by ", ", e.g. themes A
			' and B give ", A, B". A chapter node's label is also prefixed with its parent's text.
			sRubric = ""
			For i = 0 To fSrch.TvSelThemes.GetNodeCount(False) - 1
				sRubric = sRubric & ", " & fSrch.TvSelThemes.Nodes.Item(i).Text
			Next 
			If (CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData).ChapterCode > -1) Then
				fDRAVIRIO.SRepLabel.Text = fDRAVIRIO.TreeView5.SelectedNode.Parent.Text & ", " & fDRAVIRIO.TreeView5.SelectedNode.Text & sRubric
			Else
				fDRAVIRIO.SRepLabel.Text = fDRAVIRIO.TreeView5.SelectedNode.Text & sRubric
			End If
			srchHit = True
		Else
			MessageBox.Show(LocGetStr(ELocGuruStringID.Hardcode94_str))
			srchHit = False
		End If
	ExitConn: 
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
		Exit Sub
	ConnEnd: 
		' Error 35602 resumes at the statement after the one that failed. Every other error goes
		' to ExitConn, which restores the cursor and leaves srchHit as last set.
		If (Err.Number = 35602) Then
			Resume Next
		End If
		Resume ExitConn
	End Sub
	
	''' <summary>
	''' Loads the chapter's .wcx file into acConnections, or leaves a single initialized entry when
	''' the file does not exist. Each record is an Int32 index followed by the rubric and 11
	''' connection fields, read through fEnc.
	''' </summary>
	Public Sub LoadConnections(ByRef chCode As Integer) 'current file load
		Dim l, k As Short
		Dim sRubric As String 'Working storage for symptom name
		Dim nextnull As Integer
		
		Dim conFile As System.IO.FileStream = Nothing
		Dim conRead As System.IO.BinaryReader = Nothing
		Dim ofcurs As System.Windows.Forms.Cursor
		
		If Not (System.IO.File.Exists(sAppPath & "Data\CON" & VB.Format(chCode, "00000") & ".wcx")) Then
			'new file
			ReDim acConnections(0)
			acConnections(0).Initialize()
		Else
			ofcurs = System.Windows.Forms.Cursor.Current
			Try
				conFile = New System.IO.FileStream(sAppPath & "Data\CON" & VB.Format(chCode, "00000") & ".wcx", System.IO.FileMode.Open)
				conRead = New System.IO.BinaryReader(conFile, fEnc)
				ReDim acConnections(0)
				acConnections(0).Initialize()
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
				' Presizes the array at 544 bytes per record, e.g. 5440 bytes gives entries 0 to
				' 9. The loop grows the array if more records are read, and the end trims it if
				' fewer are.
				ReDim Preserve acConnections(conRead.BaseStream.Length \ 544 - 1)
				
				conRead.BaseStream.Seek(0, IO.SeekOrigin.Begin)
				k = -1
				Do Until conRead.BaseStream.Position >= conRead.BaseStream.Length
					k = k + 1
					If k > acConnections.GetUpperBound(0) Then ReDim Preserve acConnections(k)
					acConnections(k).Initialize()
					acConnections(k).nIndex = conRead.ReadInt32
					' The block length is Len of the field as Initialize left it, so the
					' initialized field sizes decide how many characters each field takes. Text
					' after the first null is dropped.
					sRubric = New String(conRead.ReadChars(Len(acConnections(k).strRubric)))
					nextnull = InStr(sRubric, vbNullChar)
					If nextnull > 0 Then
						acConnections(k).strRubric = Mid(sRubric, 1, nextnull - 1)
					Else
						acConnections(k).strRubric = sRubric
					End If
					For l = 0 To 10
						sRubric = New String(conRead.ReadChars(Len(acConnections(k).sConnection(l))))
						nextnull = InStr(sRubric, vbNullChar)
						If nextnull > 0 Then
							acConnections(k).sConnection(l) = Mid(sRubric, 1, nextnull - 1)
						Else
							acConnections(k).sConnection(l) = sRubric
						End If
					Next l
				Loop 
				If k < acConnections.GetUpperBound(0) Then ReDim Preserve acConnections(k)
			Catch ex As Exception
				MessageBox.Show(ex.Message, "Connection Loader")
				If conFile Is Nothing Then
					ReDim acConnections(0)
					acConnections(0).Initialize()
				End If
			Finally
				If conFile IsNot Nothing Then conFile.Close()
				System.Windows.Forms.Cursor.Current = ofcurs
			End Try
		End If
	End Sub
	
	''' <summary>
	''' Writes every acConnections entry, empty ones included, with FilePut in binary mode. Deleting
	''' the old file first means no bytes of a longer earlier file remain after the new records.
	''' </summary>
	Public Sub SaveConnections(ByRef chCode As Short)
		Dim l As Short
		Dim sFileName As String
		Dim hOutFile As Integer
		Dim ofcurs As System.Windows.Forms.Cursor
		
		ofcurs = System.Windows.Forms.Cursor.Current
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		sFileName = sAppPath & "\Data\con" & VB.Format(chCode, "00000") & ".wcx"
		If System.IO.File.Exists(sFileName) Then System.IO.File.Delete(sFileName)
		hOutFile = FreeFile()
		FileOpen(hOutFile, sFileName, OpenMode.Binary)
		For l = 0 To acConnections.GetUpperBound(0)
			FilePut(hOutFile, acConnections(l))
		Next l
		FileClose(hOutFile)
		System.Windows.Forms.Cursor.Current = ofcurs
	End Sub
	
	''' <summary>
	''' Loads the chapter's .bin file into acConnections, or calls LoadConnections for the .wcx file
	''' when no .bin exists. ReadString expects length-prefixed strings, so the field order must
	''' match StreamWriteConnections.
	''' </summary>
	Public Sub StreamReadConnections(ByRef chCode As Integer) 'current file load
		Dim l, lis As Short
		Dim sRubric As String 'Working storage for symptom name
		Dim nextnull As Integer
		
		Dim conFile As System.IO.FileStream = Nothing
		Dim conRead As System.IO.BinaryReader = Nothing
		Dim ofcurs As System.Windows.Forms.Cursor
		
		ofcurs = System.Windows.Forms.Cursor.Current
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		If Not (System.IO.File.Exists(sAppPath & "Data\CON" & VB.Format(chCode, "00000") & ".bin")) Then
			LoadConnections(chCode)
			System.Windows.Forms.Cursor.Current = ofcurs
		Else
			Try
				conFile = New System.IO.FileStream(sAppPath & "Data\CON" & VB.Format(chCode, "00000") & ".bin", System.IO.FileMode.Open)
				conRead = New System.IO.BinaryReader(conFile, fEnc)
				ReDim acConnections(0)
				acConnections(0).Initialize()
				' Records here vary in length, so length \ 544 is only a first size; the loop
				' grows the array as needed and the final ReDim trims unused entries. An empty
				' file leaves an array with no entries.
				ReDim Preserve acConnections(conRead.BaseStream.Length \ 544 - 1)
				
				conRead.BaseStream.Seek(0, IO.SeekOrigin.Begin)
				lis = -1
				Do Until conRead.BaseStream.Position >= conRead.BaseStream.Length
					lis = lis + 1
					If lis > acConnections.GetUpperBound(0) Then ReDim Preserve acConnections(lis)
					acConnections(lis).Initialize()
					acConnections(lis).nIndex = conRead.ReadInt32
					sRubric = conRead.ReadString
					nextnull = InStr(sRubric, vbNullChar)
					If nextnull > 0 Then
						acConnections(lis).strRubric = Mid(sRubric, 1, nextnull - 1)
					Else
						acConnections(lis).strRubric = sRubric
					End If
					For l = 0 To 10
						sRubric = conRead.ReadString
						nextnull = InStr(sRubric, vbNullChar)
						If nextnull > 0 Then
							acConnections(lis).sConnection(l) = Mid(sRubric, 1, nextnull - 1)
						Else
							acConnections(lis).sConnection(l) = sRubric
						End If
					Next l
				Loop 
				If lis < acConnections.GetUpperBound(0) Then ReDim Preserve acConnections(lis)
			Catch ex As Exception
				' On failure the error is shown. The array is reset to one blank entry only if the
				' file never opened.
				MessageBox.Show(ex.Message, "Connection Reader")
				If conFile Is Nothing Then
					ReDim acConnections(0)
					acConnections(0).Initialize()
				End If
			Finally
				If conFile IsNot Nothing Then conFile.Close()
				System.Windows.Forms.Cursor.Current = ofcurs
			End Try
		End If
	End Sub
	
	''' <summary>
	''' Overwrites the .bin file with only those entries that have at least one non-empty
	''' connection. Each is written as the Int32 index, the rubric and then the 11 connection
	''' strings, the order StreamReadConnections reads them in, so left-out entries shift later ones
	''' down on the next read.
	''' </summary>
	Public Sub StreamWriteConnections(ByRef chCode As Short) 'current file save
		Dim l, m As Short
		Dim ofcurs As System.Windows.Forms.Cursor
		Dim valid As Boolean
		Dim cFile As System.IO.FileStream = New System.IO.FileStream(sAppPath & "Data\CON" & VB.Format(chCode, "00000") & ".bin", System.IO.FileMode.Create)
		Dim cWriter As System.IO.BinaryWriter = New System.IO.BinaryWriter(cFile, fEnc)
		ofcurs = System.Windows.Forms.Cursor.Current
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		For l = 0 To acConnections.GetUpperBound(0)
			
			valid = False
			Try
				For m = 0 To 10
					If acConnections(l).sConnection(m).Length > 0 Then
						valid = True
						Exit For
					End If
				Next m
			Catch ex As Exception
				valid = True
			End Try
			'are there any values?
			If valid = True Then
				cWriter.Write(acConnections(l).nIndex)
				cWriter.Write(acConnections(l).strRubric)
				For m = 0 To 10
					cWriter.Write(acConnections(l).sConnection(m))
				Next m
			End If
		Next l
		cWriter.Close()
		cFile.Close()
		System.Windows.Forms.Cursor.Current = ofcurs
	End Sub

	''' <summary>
	''' Keeps asRxCompare as a most-recent-first list of at most 10 distinct strings. An empty
	''' string is ignored, and one already present stays where it is. For example, with 10 entries a
	''' new string goes to the front and the oldest, now at index 10, is removed.
	''' </summary>
	Public Sub SaveRxCompare(ByRef sRx As String)
		If sRx.Length = 0 Then Exit Sub
		If asRxCompare.IndexOf(sRx) = -1 Then
			asRxCompare.Insert(0, sRx)
			If asRxCompare.Count > 10 Then
				asRxCompare.RemoveRange(10, asRxCompare.Count - 10)
			End If
		End If
		
	End Sub
End Module
