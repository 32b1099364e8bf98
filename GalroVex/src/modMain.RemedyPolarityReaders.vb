' Reads one book's binary data files from the Data folder under sAppPath into caller-supplied
' arrays or lists: remedy records (SDL), polarity pairs (SDP) and synonym records (SYN). It also
' writes a user repertory's symptom records to the User folder. The SDL and SDP readers open the
' .bnu file with fEncU when it exists, or else the .bin file with fEncA, while SynReader reads
' only the .bnu file. RemReader also sets the module-level bVersion2 and RemedyFileSize, so those
' two values describe the last remedy file read. Option Strict Off lets a Double such as L / 8
' serve as an array bound.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Module modMain

	''' <summary>
	''' Fills recRem from the SDL file, with one record per array slot, and then optionally calls
	''' ScanRemedies to link the remedies to LoadRecSymptom. The layout is chosen by the first 8
	''' bytes of the file.
	''' </summary>
	Public Sub RemReader(nChCode As Integer, ByRef recRem() As Drug, Optional bUser As Boolean = True, Optional bScanRems As Boolean = True)
		Dim fstr As FileStream
		Dim brRem As BinaryReader
		Dim nDrugFrom As Integer
		Dim L As Long
		Dim bDiagnotic As Boolean

		If System.IO.File.Exists(sAppPath & "Data\SDL" & Format(nChCode, "00000") & ".bnu") Then
			fstr = New FileStream(sAppPath & "Data\SDL" & Format(nChCode, "00000") & ".bnu", FileMode.Open, FileAccess.Read)
			brRem = New BinaryReader(fstr, fEncU)
		Else
			fstr = New FileStream(sAppPath & "Data\SDL" & Format(nChCode, "00000") & ".bin", FileMode.Open, FileAccess.Read)
			brRem = New BinaryReader(fstr, fEncA)
		End If
		Try

			brRem.BaseStream.Seek(0, 0)
			L = brRem.BaseStream.Length

			' The array is first sized for 8-byte records and is trimmed later. For example, an
			' 80-byte file gives bounds 0 to 9.
			ReDim recRem(L / 8 - 1)
			nDrugFrom = 0
			' An empty file gives ReDim recRem(-1), an empty array, so this grows it back to one
			' slot at index 0.
			If nDrugFrom > recRem.GetUpperBound(0) Then ReDim Preserve recRem(nDrugFrom)

			If brRem.BaseStream.Position < L Then
				recRem(nDrugFrom).iCodeRem = brRem.ReadInt32()
				recRem(nDrugFrom).iCodeSrc = brRem.ReadInt32()
				' A first pair of -1 and 2 marks the newer layout, which has a 20-byte header and
				' then 20-byte records. Index 0 keeps the -1/2 marker and is not a remedy.
				If (recRem(nDrugFrom).iCodeRem = -1) And (recRem(nDrugFrom).iCodeSrc = 2) Then
					bVersion2 = True                        'new database version with full labeled remedies's info in remedy's file
					brRem.ReadInt32()                       'currently is used for extended data purpose
					brRem.ReadInt32()                       'currently is used for extended data purpose
					brRem.ReadInt32()                       'currently is used for extended data purpose
					Do While (brRem.BaseStream.Position < L)
						nDrugFrom = nDrugFrom + 1
						If nDrugFrom > recRem.GetUpperBound(0) Then ReDim Preserve recRem(nDrugFrom)
						recRem(nDrugFrom).iCodeRem = brRem.ReadInt32()
						recRem(nDrugFrom).iAuNum = brRem.ReadInt32()
						recRem(nDrugFrom).iAuCt = brRem.ReadInt32()
						recRem(nDrugFrom).iLibNum = brRem.ReadInt32()
						recRem(nDrugFrom).iLibCt = brRem.ReadInt32()
						' Records in the newer layout carry no source code, so -1 fills that
						' field.
						recRem(nDrugFrom).iCodeSrc = -1
						'now we have to update indexes
						If (bDiagnotic = False) And (recRem(nDrugFrom).iAuCt = 0) And (recRem(nDrugFrom).iAuNum > -1) Then
							bDiagnotic = True 'input stream is a diagnosis index
						End If
						If bDiagnotic Then
							recRem(nDrugFrom).iAuCt += 1 'total diagnosis index for a rubricial
						End If
					Loop
				Else
					bVersion2 = False                       'old database where labeled remedies's info is stored in rubrics file
					' In the older layout, the first pair already read into index 0 is real data.
					' Every following 8 bytes fill the next slot.
					Do While (brRem.BaseStream.Position < L)
						nDrugFrom = nDrugFrom + 1
						If nDrugFrom > recRem.GetUpperBound(0) Then ReDim Preserve recRem(nDrugFrom)
						recRem(nDrugFrom).iCodeRem = brRem.ReadInt32()
						recRem(nDrugFrom).iCodeSrc = brRem.ReadInt32()
					Loop
				End If
			Else 'file is empty
				' The position is already at L, which is 0, so the loop does not run and recRem
				' keeps its single default slot.
				bVersion2 = False                       'old database where labeled remedies's info is stored in rubrics file
				Do While (brRem.BaseStream.Position < L)
					nDrugFrom = nDrugFrom + 1
					If nDrugFrom > recRem.GetUpperBound(0) Then ReDim Preserve recRem(nDrugFrom)
					recRem(nDrugFrom).iCodeRem = brRem.ReadInt32()
					recRem(nDrugFrom).iCodeSrc = brRem.ReadInt32()
				Loop
			End If

			' Cuts off the unused tail. An 80-byte newer-layout file holds a header plus 3
			' records, so it ends with bounds 0 to 3, down from 0 to 9.
			If nDrugFrom < recRem.GetUpperBound(0) Then ReDim Preserve recRem(nDrugFrom)
			
			' Stores the record size in bytes for the layout just detected.
			If bVersion2 Then RemedyFileSize = 20 Else RemedyFileSize = 8

			If bScanRems Then   'we don't have the need for this when are only interested in to attache rem's info to rubric. This take some time else
				ScanRemedies(LoadRecSymptom, recRem)
			End If
		Catch ex As Exception
			' Exit Sub still runs the Finally block, so both streams are closed.
			MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Rem Reader")
			Exit Sub
		Finally
			brRem.Close()
			fstr.Close()
		End Try


	End Sub


	''' <summary>
	''' Unlike RemReader, this leaves index 0 at its default and stores each 8-byte pair from index
	''' 1 on. Each unsigned 32-bit end is widened to a Long.
	''' </summary>
	Public Sub PolarityReader(nChCode As Integer, ByRef apol() As Polarities, Optional bUser As Boolean = True)

		Dim fstr As FileStream
		Dim brSdp As BinaryReader
		Dim nPolAt As Integer
		Dim L As Long
		Dim P As Polarities

		If System.IO.File.Exists(sAppPath & "Data\SDP" & Format(nChCode, "00000") & ".bnu") Then
			fstr = New FileStream(sAppPath & "Data\SDP" & Format(nChCode, "00000") & ".bnu", FileMode.Open, FileAccess.Read)
			brSdp = New BinaryReader(fstr, fEncU)
		Else
			fstr = New FileStream(sAppPath & "Data\SDP" & Format(nChCode, "00000") & ".bin", FileMode.Open, FileAccess.Read)
			brSdp = New BinaryReader(fstr, fEncA)
		End If

		Try


			brSdp.BaseStream.Seek(0, 0)
			L = brSdp.BaseStream.Length

			' For a 16-byte file this gives bounds 0 to 1. The loop then fills slots 1 and 2,
			' growing the array to 0 to 2.
			ReDim apol(L / 8 - 1)
			nPolAt = 0
			If nPolAt > apol.GetUpperBound(0) Then ReDim Preserve apol(nPolAt)

			Do While brSdp.BaseStream.Position < L
				nPolAt = nPolAt + 1
				If nPolAt > apol.GetUpperBound(0) Then ReDim Preserve apol(nPolAt)
				apol(nPolAt).nFrom = Convert.ToInt64(brSdp.ReadUInt32())
				apol(nPolAt).nTo = Convert.ToInt64(brSdp.ReadUInt32())
			Loop
			If nPolAt < apol.GetUpperBound(0) Then ReDim Preserve apol(nPolAt)


			'checks bk numbers b4 exiting.
			For nPolAt = 0 To apol.GetUpperBound(0)
				P = apol(nPolAt)
				' An end whose millions part differs from the book code gets the code prefixed.
				' With nChCode 12, the pair 345 and 678 becomes 12000345 and 12000678. Pairs with
				' equal ends, including the default slot 0, are left as they are. The second test
				' uses the already updated nFrom.
				If (Not (P.nFrom \ 1000000) = nChCode) And (P.nFrom <> P.nTo) Then P.nFrom = P.nFrom + Convert.ToInt64(nChCode) * 1000000
				If (Not (P.nTo \ 1000000) = nChCode) And (P.nFrom <> P.nTo) Then P.nTo = P.nTo + Convert.ToInt64(nChCode) * 1000000
				apol(nPolAt) = P
			Next
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Polarity Reader")
			brSdp.Close()
			fstr.Close()
			Exit Sub
		Finally
			brSdp.Close()
			fstr.Close()
		End Try


	End Sub


    ''' <summary>
    ''' Always replaces aList, so it is an empty list when the .bnu file is absent.
    ''' </summary>
    Friend Sub SynReader(nChCode As Integer, ByRef aList As ArrayList)
        Dim fstSYN As FileStream
        Dim brSyn As BinaryReader
        Dim nwd As NewRepData

        aList = New ArrayList
        If System.IO.File.Exists(sAppPath & "Data\SYN" & Format(nChCode, "00000") & ".bnu") Then
            fstSYN = New FileStream(sAppPath & "Data\SYN" & Format(nChCode, "00000") & ".bnu", FileMode.OpenOrCreate, FileAccess.Read)
            brSyn = New BinaryReader(fstSYN, fEncU)

            ' Each record is seven length-prefixed strings. A file that ends partway through a
            ' record throws EndOfStreamException to the caller, because nothing here handles it.
            Do While (brSyn.BaseStream.Position < brSyn.BaseStream.Length)
                nwd = New NewRepData
                nwd.sTextDe = brSyn.ReadString()  '#1
                nwd.sTextUk = brSyn.ReadString()     '#2
                nwd.sSy = brSyn.ReadString()        '#3
                nwd.sUDe = brSyn.ReadString()        '#4 *ver 1.3
                nwd.sUUk = brSyn.ReadString()       '#5 *ver 1.3
                nwd.sBI = brSyn.ReadString()        '#6    *ver 1.4
                nwd.sP = brSyn.ReadString()         '#7
                aList.Add(nwd)
            Loop
            ' The list is returned in the order set by NRDSort, not in file order.
            aList.Sort(New ClsCompare.NRDSort())
            brSyn.Close()
            fstSYN.Close()
        End If
    End Sub

    Friend Sub UserRepWriter(nBk As Integer, ByRef LRC As Symptom())
        ' The records are written to memory first, and the file is rewritten only once all of
        ' them are written, so a failed write leaves any existing file as it was.
        Dim fstUSERSYM As New IO.MemoryStream
        Dim brUsrSym As New IO.BinaryWriter(fstUSERSYM, fEncU)
        brUsrSym.BaseStream.Seek(0, IO.SeekOrigin.End)
        Try
            Dim n As Integer
            ' Sorts the caller's array in place, so LRC stays in SymptomSorter order after the
            ' call.
            Array.Sort(LRC, New SymptomSorter())
            For n = 0 To LRC.GetUpperBound(0)
                ' A negative value throws OverflowException, and the file is then left as it was.
                brUsrSym.Write(Convert.ToUInt32(LRC(n).lOrdRef))
                brUsrSym.Write(Convert.ToString(LRC(n).strRubric))
                brUsrSym.Write(Convert.ToInt32(LRC(n).iBkPt))
                brUsrSym.Write(Convert.ToInt32(LRC(n).iBkSrc))
                brUsrSym.Write(Convert.ToInt32(LRC(n).lRemAdd))
                brUsrSym.Write(Convert.ToInt32(LRC(n).iNumRem))
                brUsrSym.Write(Convert.ToInt32(LRC(n).lCrossRef))
                Dim m As Integer
                ' Each record writes exactly 11 theme values, so an lthemes array with fewer
                ' elements throws and leaves the file untouched. With the string excluded, a
                ' record takes 84 bytes.
                For m = 0 To 10
                    brUsrSym.Write(Convert.ToInt32(LRC(n).lthemes(m)))
                Next
                brUsrSym.Write(Convert.ToInt32(LRC(n).lAudRef))
                brUsrSym.Write(Convert.ToInt32(LRC(n).lBmpRef))
                brUsrSym.Write(Convert.ToInt32(LRC(n).lVidRef))
                brUsrSym.Write(Convert.ToInt32(LRC(n).isrch))
            Next
            brUsrSym.Flush()
            ' Replaces the whole file. A zero-length LRC writes an empty file.
            IO.File.WriteAllBytes(sAppPath & "User\UserSym" & Format(nBk, "00000") & ".bin", fstUSERSYM.ToArray)
        Catch ex As Exception
            MsgBox("Write Exception in User Repertory Writer: " & vbCr &
                   "The information you want to write cannot be written in the format requested.")
        End Try

        brUsrSym.Close()
        fstUSERSYM.Close()
    End Sub

End Module
