' Stores user-added data as binary records under the User folder of sAppPath. This covers an
' author list and a remedy list held in the module arrays aUAuth and aURem, plus one symptom file
' per chapter, each symptom carrying its own user remedies. Each Read routine must read strings
' and integers in exactly the order the matching Write routine writes them, so a field change has
' to be made on both sides. When a separate UserSDL remedy file sits beside a chapter's UserSym
' file, UserRepReader first calls LoadWindowsUserFiles, which merges the two, moves them to
' UserWin and rewrites UserSym through UserRepWriter. The comparer classes give Array.Sort and
' BinarySearch their orderings over Symptom and Drug values.
Imports System.IO
Module modUser

    ''' <summary>
    ''' Filled by ReadUserAuthors and saved by WriteUserAuthors; WriteUserAuthors calls
    ''' GetUpperBound on it, so it must be allocated before saving.
    ''' </summary>
    Friend aUAuth() As UserAuthor
    Friend aURem() As UserRemedy

    ''' <summary>
    ''' Drug fields plus the OrdRef read from a user remedy file; FromDrug and ToDrug copy only the
    ''' eight Drug fields, so nOrdRef and nOldOR never pass to or from a Drug.
    ''' </summary>
    Structure UserDrug
        ''' <summary>
        ''' UserRemReader sets nOldOR equal to nOrdRef as each record is read, keeping the OrdRef
        ''' the remedy was saved under.
        ''' </summary>
        Dim nOrdRef, nOldOR As Long
        Dim iCodeRem, iCodeSrc, iAuNum, iAuCt, iLibNum, iLibCt As Integer
        Dim bUserAdded, bUserRemedy As Boolean
        Sub FromDrug(d As Drug)
            iCodeRem = d.iCodeRem
            iCodeSrc = d.iCodeSrc
            iAuNum = d.iAuNum
            iAuCt = d.iAuCt
            iLibNum = d.iLibNum
            iLibCt = d.iLibCt
            bUserAdded = d.bUserAdded
            bUserRemedy = d.bUserRemedy
        End Sub
        Function ToDrug() As Drug
            ToDrug = New Drug With {.iCodeRem = iCodeRem, .iCodeSrc = iCodeSrc,
            .iAuNum = iAuNum, .iAuCt = iAuCt, .iLibNum = iLibNum, .iLibCt = iLibCt,
            .bUserAdded = bUserAdded, .bUserRemedy = bUserRemedy}
        End Function
    End Structure
    Structure UserAuthor
        Dim sName As String
        Dim nAuthNo As Integer
    End Structure
    ''' <summary>
    ''' On disk, each record is sAbb, sName, sLongName, nRemNo and then sData, in that order.
    ''' </summary>
    Structure UserRemedy
        Dim sAbb As String
        Dim sName As String
        Dim sLongName As String
        Dim nRemNo As Integer
        Dim sData As String
    End Structure

    Friend Sub ReadUserAuthors()
        Dim fs As FileStream
        Dim l As ArrayList
        Dim a As UserAuthor
        Dim i As Integer
        Dim br As BinaryReader

        ' With no file, aUAuth is left as it was.
        If IO.File.Exists(sAppPath & "User\Author.dat") Then
            Erase aUAuth
            fs = New FileStream(sAppPath & "User\Author.dat", FileMode.Open)
            br = New BinaryReader(fs, fEncU)
            l = New ArrayList
            With br
                ' Each record is a length-prefixed string in fEncU followed by a 4-byte integer; a
                ' truncated last record raises EndOfStreamException, which is not caught here.
                Do While .BaseStream.Position < .BaseStream.Length
                    a.sName = .ReadString() : a.nAuthNo = .ReadInt32()
                    ' a is a structure reused on each pass, but adding it to the ArrayList boxes a
                    ' copy, so every entry keeps its own values.
                    l.Add(a)
                Loop
                .Close()
            End With
            fs.Close()
            ' An empty file gives Count 0, and ReDim to (0 To -1) leaves aUAuth as a zero-length
            ' array.
            ReDim aUAuth(0 To l.Count - 1)
            For i = 0 To l.Count - 1
                aUAuth(i) = CType(l.Item(i), UserAuthor)
            Next
        End If
    End Sub

    Friend Sub WriteUserAuthors()
        Dim i As Integer
        If Not IO.Directory.Exists(sAppPath & "User") Then IO.Directory.CreateDirectory(sAppPath & "User")
        ' FileMode.Create truncates, so the file ends up holding exactly the entries written
        ' below, in array order.
        Dim fs As New FileStream(sAppPath & "User\Author.dat", FileMode.Create)
        Dim bw As New BinaryWriter(fs, fEncU)
        With bw
            For i = 0 To aUAuth.GetUpperBound(0)
                ' In a single-line If, both statements after Then belong to it, so the name and
                ' number are skipped together for entries whose sName is Nothing; an empty name is
                ' still written.
                If Not IsNothing(aUAuth(i).sName) Then .Write(aUAuth(i).sName) : .Write(aUAuth(i).nAuthNo)
            Next
            .Close()
        End With
        fs.Close()
    End Sub

    ''' <summary>
    ''' Read User Remedy List
    ''' </summary>
    Friend Sub ReadUserRemedies()
        Dim fs As FileStream
        Dim l As ArrayList
        Dim [rem] As UserRemedy
        Dim i As Integer
        Dim br As BinaryReader

        If IO.File.Exists(sAppPath & "User\Remedies.dat") Then
            Erase aURem
            fs = New FileStream(sAppPath & "User\Remedies.dat", FileMode.Open)
            br = New BinaryReader(fs, fEncU)
            l = New ArrayList
            [rem] = New UserRemedy
            ' The first pass expects five-field records; if any read fails, the catch discards the
            ' partial list, rewinds to position 0 and rereads the file as four-field records
            ' without sData.
            Try
                With br
                    Do While .BaseStream.Position < .BaseStream.Length
                        [rem].sAbb = .ReadString() : [rem].sName = .ReadString() : [rem].sLongName = .ReadString()
                        [rem].nRemNo = .ReadInt32() : [rem].sData = .ReadString()
                        ' Adding the structure boxes a copy, so reusing [rem] on the next pass
                        ' does not change entries already in the list.
                        l.Add([rem])

                    Loop
                End With
            Catch ex As Exception
                l = New ArrayList
                br.BaseStream.Position = 0

                With br
                    Do While .BaseStream.Position < .BaseStream.Length
                        [rem].sAbb = .ReadString() : [rem].sName = .ReadString() : [rem].sLongName = .ReadString()
                        [rem].nRemNo = .ReadInt32()
                        l.Add([rem])
                    Loop
                End With
            End Try
            br.Close()
            fs.Close()
            ReDim aURem(0 To l.Count - 1)
            For i = 0 To l.Count - 1
                aURem(i) = CType(l.Item(i), UserRemedy)
            Next
        End If
    End Sub
    ''' <summary>
    ''' FileMode.Create truncates, so only entries with a non-empty sAbb survive;
    ''' BinaryWriter.Write(String) rejects Nothing, so sName and sLongName must be set for every
    ''' entry that is written.
    ''' </summary>
    Friend Sub WriteUserRemedies()
        Dim i As Integer
        If Not IO.Directory.Exists(sAppPath & "User") Then IO.Directory.CreateDirectory(sAppPath & "User")
        Dim fs As New FileStream(sAppPath & "User\Remedies.dat", FileMode.Create)
        Dim bw As New BinaryWriter(fs, fEncU)
        With bw
            For i = 0 To aURem.GetUpperBound(0)
                If Not IsNothing(aURem(i).sAbb) AndAlso aURem(i).sAbb.Length > 0 Then
                    .Write(aURem(i).sAbb) : .Write(aURem(i).sName) : .Write(aURem(i).sLongName)
                    .Write(aURem(i).nRemNo)
                    ' Writing an empty string keeps every record at five fields, so the first pass
                    ' in ReadUserRemedies can read the file.
                    If Not IsNothing(aURem(i).sData) Then .Write(aURem(i).sData) Else .Write("")
                End If
            Next
            .Close()
        End With
        fs.Close()
    End Sub

    ''' <summary>
    ''' Treats the chapter's SDA user file as a flat array of Int32 and returns entry index: for
    ''' index 3, the read starts at byte 12. Format pads the chapter number to five digits (38
    ''' becomes 00038). It returns -1 when the file is missing, and shows a message and returns 0
    ''' when the read fails, such as for an index past the end.
    ''' </summary>
    Public Function GetUserAuthor(index As Integer, nchCode As Integer) As Integer
        Dim fs As FileStream = Nothing
        If File.Exists(sAppPath & "Data\SDA" & Format(nchCode, "00000") & ".user.bin") Then
            fs = New FileStream(sAppPath & "Data\SDA" & Format(nchCode, "00000") & ".user.bin", FileMode.Open)
        Else
            Return -1
        End If

        Dim br As New BinaryReader(fs, fEnc)

        Try
            With br
                .BaseStream.Position = index * 4
                .BaseStream.Seek(0, SeekOrigin.Current)
                GetUserAuthor = .ReadInt32()
            End With
        Catch ex As Exception
            MsgBox(ex.Message, , "Get User Author")
        Finally
            br.Close()
            fs.Close()
        End Try
    End Function

    ''' <summary>
    ''' Writes one Int32 at the current position and returns position \ 4, the number of 4-byte
    ''' slots up to the end of this one when writing from the start: writing at offset 8 leaves
    ''' position 12 and returns 3. The position is returned even when the write fails.
    ''' </summary>
    Public Function WriteAuth(ByVal aAu As Int32, ByVal bw As BinaryWriter) As Int32
        Try
            bw.Write(Convert.ToInt32(aAu))
        Catch ex As Exception
            MsgBox("WRITE EXCEPTION: " & Chr(13) & "The information you want to write cannot be written in the format requested.")
        End Try
        Return bw.BaseStream.Position \ 4
    End Function

    Friend Sub UserRepWriter(nBk As Integer, ByRef LRC() As Symptom)
        ' LRC is sorted and its lOrdRefAdd values renumbered in place, so the caller's array comes
        ' back changed; FileMode.Create truncates any earlier file.
        Dim fs As New FileStream(sAppPath & "User" & Path.DirectorySeparatorChar & "UserSym" & nBk.ToString("00000") & ".bin", FileMode.Create)
        Dim bw As New BinaryWriter(fs, fEncU)

        Dim i As Integer = 0
        Dim k As Integer = 0
        Dim d As Integer = 0
        ' After truncation the end is offset 0, so writing starts at the beginning.
        bw.BaseStream.Seek(0, SeekOrigin.End)
        Try
            Dim lastRemRef As Long = -1 : Dim lastRemRefAdd As Integer = -1
            ' After sorting by lOrdRef then lOrdRefAdd, a symptom whose lOrdRefAdd equals that of
            ' the one before it, within the same lOrdRef, is raised to that value plus one: adds
            ' 0,0,0 become 0,1,2. GetUserRepertory relies on this number to tell apart symptoms
            ' that share an lOrdRef.
            Array.Sort(LRC, New OrdRefSorter) 'order by remedy assigned order
            For i = 0 To LRC.GetLength(0) - 1
                If lastRemRef <> LRC(i).lOrdRef Then
                    lastRemRef = LRC(i).lOrdRef : lastRemRefAdd = LRC(i).lOrdRefAdd
                ElseIf LRC(i).lOrdRefAdd = lastRemRefAdd Then
                    LRC(i).lOrdRefAdd = lastRemRefAdd + 1 : lastRemRefAdd = LRC(i).lOrdRefAdd
                Else
                    lastRemRefAdd = LRC(i).lOrdRefAdd
                End If
            Next
            ' Records are written in rubric order, ignoring case.
            Array.Sort(LRC, New SymptomSorter)
            For i = 0 To LRC.GetLength(0) - 1
                ' Symptoms with an lOrdRef of zero or less are not saved.
                If LRC(i).lOrdRef > 0 Then
                    ' UserRepReader reads this field with ReadInt64, so lOrdRef must stay an
                    ' 8-byte value.
                    bw.Write(LRC(i).lOrdRef)      'write Symptom OrdRef
                    bw.Write(Convert.ToString(LRC(i).strRubric)) 'write Symptom Title
                    bw.Write(Convert.ToInt32(LRC(i).iBkPt))  'write Symptom iBkPt
                    bw.Write(Convert.ToInt32(LRC(i).iBkSrc))
                    bw.Write(Convert.ToInt32(LRC(i).lRemAdd))
                    bw.Write(Convert.ToInt32(LRC(i).iNumRem))
                    bw.Write(Convert.ToInt32(LRC(i).lCrossRef))
                    ' Writes eleven theme values, indexes 0 to 10, so lthemes needs at least
                    ' eleven elements; UserRepReader reads the same count.
                    k = 0  'Write Symptom Themes
                    Do
                        bw.Write(Convert.ToInt32(LRC(i).lthemes(k)))
                        k += 1
                    Loop Until k > 10
                    bw.Write(Convert.ToInt32(LRC(i).lAudRef))  'write Symptom flags
                    bw.Write(Convert.ToInt32(LRC(i).lBmpRef))
                    bw.Write(Convert.ToInt32(LRC(i).lVidRef))
                    bw.Write(Convert.ToInt32(LRC(i).isrch))
                    ' UserRepReader reads this field with ReadInt32, so the value written here
                    ' must be 4 bytes wide.
                    bw.Write(LRC(i).lOrdRefAdd) '26-06-23 add remedy assigned order
                    Dim ulrem As New List(Of Drug)
                    For d = 0 To LRC(i).uRem.Count - 1
                        If LRC(i).uRem(d).bUserAdded Then ulrem.Add(LRC(i).uRem(d)) 'do not save data from customised rep
                    Next
                    ' A count is written first, followed by six Int32 values per remedy;
                    ' bUserRemedy is not stored, and UserRepReader marks every remedy it reads as
                    ' user added.
                    bw.Write(ulrem.Count)  'write Symptom Remed count
                    For d = 0 To ulrem.Count - 1
                        bw.Write(Convert.ToInt32(ulrem(d).iCodeRem))  'write Symptom Remedies
                        bw.Write(Convert.ToInt32(ulrem(d).iCodeSrc))
                        bw.Write(Convert.ToInt32(ulrem(d).iAuNum))
                        bw.Write(Convert.ToInt32(ulrem(d).iAuCt))
                        bw.Write(Convert.ToInt32(ulrem(d).iLibNum))
                        bw.Write(Convert.ToInt32(ulrem(d).iLibCt))
                    Next
                End If
            Next
        Catch ex As Exception
            ' A failure stops the write part way through, leaving the records already written in
            ' the file.
            MessageBox.Show("Write Exception in User Repertory Writer: " & vbCr & "The information you want to write cannot be written in the format requested.")
        End Try
        bw.Close()
        fs.Close()
    End Sub
    ''' <summary>
    ''' Reads flat records into recRem after clearing it. With bVersion2, each record is an Int64
    ''' and six Int32 values (32 bytes); otherwise it is an Int64 and two Int32 values (16 bytes),
    ''' and the other fields stay zero. FileMode.Open sits outside the Try, so a missing file throws
    ''' to the caller. Read errors are ignored, and recRem keeps the records finished before the
    ''' error.
    ''' </summary>
    Sub UserRemReader(nChCode As Integer, ByRef recRem As List(Of UserDrug))
        Dim dr As UserDrug
        Dim oDr As UserDrug
        Dim fs As New FileStream(sAppPath & "User\USERSDL" & Format(nChCode, "00000") & ".bin", FileMode.Open)
        Dim br As New BinaryReader(fs, fEncU)
        Dim fileLength As Long
        Try
            br.BaseStream.Seek(0, SeekOrigin.Begin) : recRem.Clear() : fileLength = br.BaseStream.Length
            If bVersion2 Then
                While br.BaseStream.Position < fileLength
                    dr.nOrdRef = br.ReadInt64() : dr.iCodeRem = br.ReadInt32() : dr.iCodeSrc = br.ReadInt32()
                    dr.iAuNum = br.ReadInt32() : dr.iAuCt = br.ReadInt32() : dr.iLibNum = br.ReadInt32()
                    dr.iLibCt = br.ReadInt32() : dr.nOldOR = dr.nOrdRef
                    recRem.Add(dr)
                End While
            Else
                While br.BaseStream.Position < fileLength  'set up limit & read
                    oDr.nOrdRef = br.ReadInt64() : oDr.iCodeRem = br.ReadInt32()
                    oDr.iCodeSrc = br.ReadInt32() : oDr.nOldOR = oDr.nOrdRef : recRem.Add(oDr)
                End While
            End If
        Catch ex As Exception

        Finally
            br.Close()
            fs.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Appends to LoadSymptom without clearing it, and does nothing when the chapter has no UserSym
    ''' file.
    ''' </summary>
    Friend Sub UserRepReader(nChCode As Integer, ByRef LoadSymptom As List(Of Symptom))
        Dim i, iPtr As Integer
        Dim strTxt As String
        If Not IO.File.Exists(sAppPath & "User" & Path.DirectorySeparatorChar & "UserSym" & nChCode.ToString("00000") & ".bin") Then Exit Sub
        ' Conversion must finish before the read below, since LoadWindowsUserFiles rewrites
        ' UserSym in the layout read here and moves UserSDL away, so the conversion runs only once
        ' per chapter.
        If IO.File.Exists(sAppPath & "User" & Path.DirectorySeparatorChar & "UserSDL" & nChCode.ToString("00000") & ".bin") Then
            LoadWindowsUserFiles(nChCode)
        End If 'temporary messy fix 10/2/2022
        Dim fs As New FileStream(sAppPath & "User" & Path.DirectorySeparatorChar & "UserSym" & nChCode.ToString("00000") & ".bin", FileMode.OpenOrCreate) '10/2/2022
        Dim br As New BinaryReader(fs, fEncU)
        Dim si As Symptom
        i = 0 : strTxt = Nothing : iPtr = 0
        Try
            br.BaseStream.Seek(0, SeekOrigin.Begin)
            While br.BaseStream.Position < br.BaseStream.Length
                ' The field order mirrors UserRepWriter: OrdRef, title, five Int32 values, eleven
                ' themes, four flags, lOrdRefAdd, then the remedy count and six Int32 values per
                ' remedy.
                si = New Symptom : si.Initialize()
                si.lOrdRef = br.ReadInt64()   'read OrdRef
                strTxt = br.ReadString()          'read Title
                iPtr = strTxt.IndexOf("0") : If iPtr >= 0 Then strTxt.Trim()
                si.strRubric = strTxt
                si.iBkPt = br.ReadInt32() : si.iBkSrc = br.ReadInt32()
                si.lRemAdd = br.ReadInt32() : si.iNumRem = br.ReadInt32() : si.lCrossRef = br.ReadInt32()
                i = 0
                Do
                    si.lthemes(i) = br.ReadInt32() : i += 1
                Loop Until i > 10
                si.lAudRef = br.ReadInt32() : si.lBmpRef = br.ReadInt32() : si.lVidRef = br.ReadInt32()
                si.isrch = br.ReadInt32() : si.lOrdRefAdd = br.ReadInt32() : si.uRem = New List(Of Drug)
                Dim ct As Integer = br.ReadInt32() : Dim k As Integer
                Dim tDrug As Drug : tDrug = New Drug
                For k = 0 To ct - 1
                    tDrug.iCodeRem = br.ReadInt32() : tDrug.iCodeSrc = br.ReadInt32()
                    tDrug.iAuNum = br.ReadInt32() : tDrug.iAuCt = br.ReadInt32()
                    tDrug.iLibNum = br.ReadInt32() : tDrug.iLibCt = br.ReadInt32()
                    ' Marking each remedy user added lets UserRepWriter keep it when the file is
                    ' saved again.
                    tDrug.bUserAdded = True : si.uRem.Add(tDrug)
                Next
                ' A symptom is added only after all its fields and remedies have been read, so a
                ' failure drops just the symptom in progress.
                LoadSymptom.Add(si)
            End While
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCr & fs.Name, "Repertory Reader")
        Finally
            br.Close() : fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads UserSym in a layout with a 4-byte unsigned OrdRef and no lOrdRefAdd or remedy list,
    ''' and attaches the remedies from UserSDL. It then moves both files into UserWin and writes
    ''' UserSym again in the layout UserRepReader reads. UserRemReader must run before the move,
    ''' because it opens UserSDL in the User folder.
    ''' </summary>
    Public Sub LoadWindowsUserFiles(nChCode As Integer) 'updated windows version now obsolete
        Dim usyms As New List(Of Symptom)
        Dim fs As New FileStream(sAppPath & "User" & Path.DirectorySeparatorChar & "UserSym" & nChCode.ToString("00000") & ".bin", FileMode.OpenOrCreate) '10/2/2022
        Dim br As New BinaryReader(fs, fEncU)

        Dim i As Integer = 0
        Dim anString As String = Nothing
        Dim iPtr As Integer = 0
        Dim si As Symptom
        Try
            br.BaseStream.Seek(0, SeekOrigin.Begin)
            While br.BaseStream.Position < br.BaseStream.Length
                si = New Symptom : si.Initialize()
                ' The unsigned value is widened to Int64, so values above Int32.MaxValue stay
                ' positive.
                si.lOrdRef = Convert.ToInt64(br.ReadUInt32())        'read OrdRef
                anString = br.ReadString()          'read Title
                iPtr = anString.IndexOf("0")
                If iPtr >= 0 Then anString.Trim()
                si.strRubric = anString
                si.iBkPt = br.ReadInt32()
                si.iBkSrc = br.ReadInt32()
                si.lRemAdd = br.ReadInt32()
                si.iNumRem = br.ReadInt32()
                si.lCrossRef = br.ReadInt32()
                Dim d As Integer = 0
                Do
                    si.lthemes(d) = br.ReadInt32()
                    d += 1
                Loop Until d > 10
                si.lAudRef = br.ReadInt32()
                si.lBmpRef = br.ReadInt32()      'read flags
                si.lVidRef = br.ReadInt32()
                si.isrch = br.ReadInt32()
                ' Records with an empty title are dropped.
                If anString.Length > 0 Then usyms.Add(si)
            End While
        Catch ex As Exception
            ' Read errors are ignored; symptoms read so far are still converted.
            Dim s As String = ex.Message
        Finally
            br.Close()
            fs.Close()
        End Try
        Dim remx As New List(Of UserDrug)
        UserRemReader(nChCode, remx)
        For i = 0 To usyms.Count - 1
            Dim s As Symptom = usyms(i)
            If IsNothing(s.uRem) Then s.uRem = New List(Of Drug)
            For Each [rem] In remx
                ' Remedies are matched to rubrics through the OrdRef they were saved under.
                ' Chapter 38 also matches on the current OrdRef. Every matched remedy is marked user
                ' added, so that UserRepWriter keeps it.
                If s.lOrdRef = [rem].nOldOR OrElse nChCode = 38 AndAlso s.lOrdRef = [rem].nOrdRef Then
                    [rem].bUserAdded = True
                    s.uRem.Add([rem].ToDrug)
                    ' UserRemReader sets nOldOR to nOrdRef for every record, so any rubric with at
                    ' least one matched remedy gets lOrdRefAdd 1.
                    If [rem].nOrdRef = [rem].nOldOR Then s.lOrdRefAdd = 1
                End If
            Next
            If nChCode = 38 Then s.lCrossRef = 0  'get rid of pointers to new version
            ' The updated copy is stored back, so the changes reach the list passed to
            ' UserRepWriter.
            usyms(i) = s
        Next
        ' File.Move fails when the target exists, so any earlier copy in UserWin is deleted first;
        ' move errors are ignored, so the rewrite below still runs.
        Try
            'move existing files to UserWin folder
            If Not Directory.Exists(sAppPath & "UserWin" & Path.DirectorySeparatorChar) Then Directory.CreateDirectory(sAppPath & "UserWin" & Path.DirectorySeparatorChar)
            Dim mFile As String = sAppPath & "User" & Path.DirectorySeparatorChar & "UserSym" & nChCode.ToString("00000") & ".bin"
            If File.Exists(sAppPath & "UserWin" & Path.DirectorySeparatorChar & Path.GetFileName(mFile)) Then File.Delete(sAppPath & "UserWin" & Path.DirectorySeparatorChar & Path.GetFileName(mFile))
            File.Move(mFile, sAppPath & "UserWin" & Path.DirectorySeparatorChar & Path.GetFileName(mFile))
            mFile = sAppPath & "User" & Path.DirectorySeparatorChar & "UserSDL" & nChCode.ToString("00000") & ".bin"
            If File.Exists(sAppPath & "UserWin" & Path.DirectorySeparatorChar & Path.GetFileName(mFile)) Then File.Delete(sAppPath & "UserWin" & Path.DirectorySeparatorChar & Path.GetFileName(mFile))
            File.Move(mFile, sAppPath & "UserWin" & Path.DirectorySeparatorChar & Path.GetFileName(mFile))
        Catch ex As Exception
            Dim s As String = ex.Message
        End Try
        Dim aSym() As Symptom = usyms.ToArray
        ' This creates UserSym fresh, which UserRepReader then reads once this routine returns.
        UserRepWriter(nChCode, aSym)
    End Sub

    ''' <summary>
    ''' Reloads the chapter's whole user file on each call and returns the first symptom whose
    ''' lOrdRef, taken modulo 100000, equals sv.nSc and whose lOrdRefAdd equals sv.nUserAdd: 3800123
    ''' gives 123. It returns an uninitialized Symptom when nothing matches or the file is missing.
    ''' </summary>
    Public Function GetUserRepertory(sv As SLU) As Symptom
        Dim SL As New List(Of Symptom) : UserRepReader(sv.nCh, SL)
        For Each s In SL
            If s.lOrdRef Mod 100000 = sv.nSc AndAlso s.lOrdRefAdd = sv.nUserAdd Then Return s
        Next
        Return New Symptom
    End Function
End Module

''' <summary>
''' Compares a Symptom (x) with a search string (y), ignoring case. The rubric is cut to the key's
''' length, so a rubric starting with the key counts as equal: "Headache, morning" against "head"
''' gives 0. A rubric shorter than the key is compared whole.
''' </summary>
Class SymptomComparer
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Int32 Implements System.Collections.IComparer.Compare
        Dim a As Symptom = x
        Dim strX As String = a.strRubric.ToLower
        Dim stry As String = CType(y, String).ToLower
        If strX.Length > stry.Length Then strX = strX.Substring(0, stry.Length)
        ' A nonzero CompareTo result converts to True, so the result is returned; otherwise the
        ' two are equal.
        If strX.CompareTo(stry) Then Return strX.CompareTo(stry)
        Return 0
    End Function
End Class
''' <summary>
''' Orders Symptoms by lower-cased rubric using culture-sensitive String.CompareTo; UserRepWriter
''' uses it to order saved records.
''' </summary>
Class SymptomSorter
    Implements IComparer
    Function Compare(ByVal x As Object, ByVal y As Object) As Int32 Implements System.Collections.IComparer.Compare 'Symptom Sort Function
        Dim SS As Symptom = x : Dim strX As String = SS.strRubric.ToLower
        SS = y
        Dim strY As String = SS.strRubric.ToLower
        Return strX.CompareTo(strY)
    End Function
End Class
''' <summary>
''' Orders Symptoms by ascending lOrdRef, then by lOrdRefAdd; the If tests rely on a nonzero Integer
''' converting to True.
''' </summary>
Class OrdRefSorter
    Implements IComparer
    Function Compare(ByVal x As Object, ByVal y As Object) As Int32 Implements System.Collections.IComparer.Compare 'Symptom Sort Function
        Dim SX As Symptom = x, SY As Symptom = y
        If SX.lOrdRef.CompareTo(SY.lOrdRef) Then Return SX.lOrdRef.CompareTo(SY.lOrdRef)
        If SX.lOrdRefAdd.CompareTo(SY.lOrdRefAdd) Then Return SX.lOrdRefAdd.CompareTo(SY.lOrdRefAdd)
        Return 0
    End Function
End Class
''' <summary>
''' Compares a Symptom's lOrdRef (x) with an Int64 key (y), for BinarySearch over Symptoms ordered
''' by lOrdRef.
''' </summary>
Class SymptomIDComparer
    Implements IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Int32 Implements IComparer.Compare
        Dim l As Int64 = CType(x, Symptom).lOrdRef
        Return l.CompareTo(CType(y, Int64))
    End Function
End Class
''' <summary>
''' Orders Drugs by remedy name. Each iCodeRem is reduced modulo 10000 (20345 becomes 345), its text
''' is searched in Remedy with ClsCompare.RLFinder, and the sRem values found are compared. A code
''' not found sorts as an empty string, ahead of named remedies. A new RLFinder is created on every
''' comparison.
''' </summary>
Class RemedySorter
    Implements IComparer
    Function Compare(ByVal x As Object, ByVal y As Object) As Int32 Implements System.Collections.IComparer.Compare 'Symptom Sort Function
        Dim sx As String = CType(x, Drug).iCodeRem Mod 10000
        Dim sy As String = CType(y, Drug).iCodeRem Mod 10000
        Dim rlf As New ClsCompare.RLFinder
        Dim i As Integer = Remedy.BinarySearch(sx, rlf)
        If i > -1 Then sx = CType(Remedy.Item(i), RemedyList).sRem Else sx = ""
        i = Remedy.BinarySearch(sy, rlf)
        If i > -1 Then sy = CType(Remedy.Item(i), RemedyList).sRem Else sy = ""
        Return sx.CompareTo(sy)
    End Function
End Class

''' <summary>
''' A typed list of Image values that adds no members of its own.
''' </summary>
Class PageImageList
    Inherits List(Of Image)

End Class
