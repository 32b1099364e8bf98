' Converts a chapter's symptom and remedy data from .wcx files to .bin files and reads them back
' to check them. It also sizes and places repertorisation windows, trims the clip arrays and finds
' media files for a remedy code. UpgradeWCX runs the conversion in a fixed order: symptom records
' pass through a shared ArrayList from LoadData to WriteData and CheckData, then remedy pairs pass
' through the module-level recRemedy array from LoadWCXRem to WriteWCXRem and CheckWCXRem.
' RefreshRepertorisation finds or creates the FrmRepert for a clip in cRepertForm and hands it to
' ResizeRepForm, which sizes it from ClipSymp rows and DeskTopRct. File paths are built from
' sAppPath with zero-padded codes, and files are read and written with the fEnc encoding.
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.IO
Imports C1.C1Zip
Imports PVS.MediaPlayer
Imports System.Drawing.Text
Imports System
Imports GalroVex.SymCancel

Partial Module modMain
    
    ''' <summary>
    ''' Shrinks the second dimension of ClipSymp and ClipData to the widest run of filled rubrics
    ''' over all rows, counting each row from column 0 up to its first empty rubric. For example,
    ''' rows filled in columns 0-2 and 0-4 keep columns 0 to 4; if no rubric is filled, ucord stays
    ''' 0 and one column is kept. ReDim Preserve can change only the last dimension, so the row
    ''' bound is passed back unchanged.
    ''' </summary>
    Public Sub FilterOutNullEntries()
        Dim vR, vC, ucord As Integer
        'filter out nulls
        For vR = 0 To ClipSymp.GetUpperBound(0)
            For vC = 0 To ClipSymp.GetUpperBound(1)
                ' Len returns 0 for a Nothing rubric too, so unset entries end the row just like
                ' empty ones.
                If Len(ClipSymp(vR, vC).strRubric) > 0 Then
                    'get the high nonempty element
                    If vC >= ucord Then ucord = vC
                Else
                    Exit For
                End If
            Next
        Next
        ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), ucord)
        ' ClipData is cut to the same column bound so both arrays stay index-aligned.
        ReDim Preserve ClipData(UBound(ClipData, 1), ucord)
    End Sub
    
    ''' <summary>
    ''' Shows the repertorisation window for clip Index. When none exists, it creates one and adds
    ''' it to cRepertForm under the key "R" plus the index; otherwise it re-runs Repertorise(False)
    ''' on the one already open.
    ''' </summary>
    Public Sub RefreshRepertorisation(Index As Integer, Counter As Long)
        Dim R As FrmRepert
        Dim FormClip As FrmRepert
        nRemHt = 0
        If cRepertForm.Count() = 0 Then
            FormClip = New FrmRepert
            FormClip.clipindex = Index
            R = FormClip
            cRepertForm.Add(R, "R" & R.clipindex, Nothing, Nothing)
        Else
            ' When no form matches, the loop leaves R on the last form in the collection, so the
            ' test below sees a different clipindex and a new form is made.
            For Each R In cRepertForm
                If R.clipindex = Index Then
                    Exit For
                End If
            Next
            If R.clipindex <> Index Then
                FormClip = New FrmRepert
                FormClip.clipindex = Index
                R = FormClip
                cRepertForm.Add(R, "R" & R.clipindex, Nothing, Nothing)
            Else
                R.Repertorise(False)
            End If
        End If
        R.Show()
        ' ResizeRepForm reads the shown form's Top, Left and control sizes to fit it on the
        ' desktop.
        ResizeRepForm(R)
        If R.WindowState = FormWindowState.Minimized Then
            R.WindowState = FormWindowState.Normal
        End If
    End Sub

    ''' <summary>
    ''' Fills sSound, sMovie and sImage with the first existing file in the Media folder for the
    ''' remedy code padded to seven digits. User-provided ".user" files are tried before database
    ''' ones, and extensions are tried in array order. For code 123 the sound search tries
    ''' s0000123.user.mp3, s0000123.user.wav, s0000123.mp3, then s0000123.wav. An output keeps the
    ''' value the caller passed when nothing is found, and a nonempty value passed in skips the
    ''' database search for that kind.
    ''' </summary>
    Public Sub LoadMMFile(nRemCode As Long, ByRef sSound As String, ByRef sImage As String, ByRef sMovie As String)
        Dim a As Long
        Dim sMediaSuffix(1) As String
        Dim sPictSuffix(3) As String
        Dim sVidSuffix(2) As String
        sMediaSuffix(0) = ".mp3"
        sMediaSuffix(1) = ".wav"
        sPictSuffix(0) = ".jpg"
        sPictSuffix(1) = ".dib"
        sPictSuffix(2) = ".bmp"
        sPictSuffix(3) = ".png"
        sVidSuffix(0) = ".avi"
        sVidSuffix(1) = ".mpg"
        sVidSuffix(2) = ".mov"
        'check : user provided
        For a = 0 To UBound(sMediaSuffix)
            If File.Exists(sAppPath & "Media\s" & Format(nRemCode, "0000000") & ".user" & sMediaSuffix(a)) Then
                sSound = sAppPath & "Media\s" & Format(nRemCode, "0000000") & ".user" & sMediaSuffix(a)
                Exit For
            End If
        Next

        'check : database provided
        If Len(sSound) = 0 Then
            For a = 0 To UBound(sMediaSuffix)
                If File.Exists(sAppPath & "Media\s" & Format(nRemCode, "0000000") & sMediaSuffix(a)) Then
                    sSound = sAppPath & "Media\s" & Format(nRemCode, "0000000") & sMediaSuffix(a)
                    Exit For
                End If
            Next
        End If
        ' Videos share the "s" prefix with sounds and differ only by extension. Movie paths are
        ' lower-cased; sound and picture paths keep their case, as Linux file names do.
        For a = 0 To sVidSuffix.GetUpperBound(0)
            If File.Exists(sAppPath & "Media\s" & Format(nRemCode, "0000000") & ".user" & sVidSuffix(a)) Then
                sMovie = LCase(sAppPath & "Media\s" & Format(nRemCode, "0000000") & ".user" & sVidSuffix(a))
                Exit For
            End If
        Next
        If Len(sMovie) = 0 Then
            For a = 0 To sVidSuffix.GetUpperBound(0)
                If File.Exists(sAppPath & "Media\s" & Format(nRemCode, "0000000") & sVidSuffix(a)) Then
                    sMovie = LCase(sAppPath & "Media\s" & Format(nRemCode, "0000000") & sVidSuffix(a))
                    Exit For
                End If
            Next
        End If
        ' Pictures use the "p" prefix and the same user-then-database order.
        For a = 0 To UBound(sPictSuffix)
            If File.Exists(sAppPath & "Media\p" & Format(nRemCode, "0000000") & ".user" & sPictSuffix(a)) Then
                sImage = sAppPath & "Media\p" & Format(nRemCode, "0000000") & ".user" & sPictSuffix(a)
                Exit For
            End If
        Next
        If Len(sImage) = 0 Then
            For a = 0 To UBound(sPictSuffix)
                If File.Exists(sAppPath & "Media\p" & Format(nRemCode, "0000000") & sPictSuffix(a)) Then
                    sImage = sAppPath & "Media\p" & Format(nRemCode, "0000000") & sPictSuffix(a)
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Centres a window of size cwid by cht on DeskTopRct and returns its left, top, width and
    ''' height through the ByRef arguments; cht and cwid are reused to hold the margins.
    ''' </summary>
    Public Sub SetTopLeft(ByRef nLeft As Integer, ByRef nTop As Integer, ByRef nHt As Integer, ByRef nWid As Integer, cht As Integer, cwid As Integer)
        nWid = cwid
        nHt = cht
        ' Assigning this result to an Integer rounds to even: a 1000-wide window on a 1921-wide
        ' desktop gives 460.5, stored as 460. A 2000-wide window on a 1920-wide desktop gives -40,
        ' so the width becomes 1920 and the left edge is the desktop's.
        cwid = (DeskTopRct.Width - cwid) / 2
        If cwid < 0 Then
            nWid = DeskTopRct.Width
            cwid = 0
        End If
        nLeft = DeskTopRct.Left + cwid
        cht = (DeskTopRct.Height - cht) / 2
        ' A window taller than the desktop loses only half its overflow: 1200 high on a 1000-high
        ' desktop gives cht -100, so nHt becomes 1100 with the top at the desktop's top.
        If cht < 0 Then
            nHt = nHt + cht
            cht = 0
        End If
        nTop = DeskTopRct.Top + cht
    End Sub

    ''' <summary>
    ''' Converts chapter nChCode only when its .wcx exists and its .bin does not, so once the .bin
    ''' has been written, later calls skip the chapter. Symptoms are converted and checked before
    ''' LRC is cleared and the remedy file is handled. Any exception ends the conversion without a
    ''' message.
    ''' </summary>
    Public Sub UpgradeWCX(nChCode As Integer)
        Dim LRC As ArrayList
        LRC = New ArrayList
        Try
            If File.Exists(sAppPath & "Data\sym" & _
                        Format(nChCode, "00000") & ".wcx") And Not File.Exists(sAppPath & "Data\sym" & _
                        Format(nChCode, "00000") & ".bin") Then
                'do wcx conversion
                LoadData(nChCode, LRC)
                WriteData(nChCode, LRC)
                CheckData(nChCode, LRC)
                LRC.Clear()
                LoadWCXRem(nChCode)
                WriteWCXRem(nChCode)
                CheckWCXRem(nChCode)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads every record from the chapter's sym .wcx file into LRC: an unsigned 32-bit order
    ''' reference, a 100-character rubric, five 32-bit integers, eleven theme values and four more
    ''' integers. LRC is cleared first, so a missing file leaves it empty.
    ''' </summary>
    Public Sub LoadData(chCode As Integer, ByRef LRC As ArrayList)
        Dim p As Integer
        Dim cRec As New SymTemp
        LRC.Clear()
        lpString = sAppPath & "Data\sym" & Format(chCode, "00000") & ".wcx"
        If Not File.Exists(lpString) Then
            Exit Sub
        End If

        Dim fs As New FileStream(lpString, FileMode.Open)
        Dim br As New BinaryReader(fs, fEnc)
        Try
            Dim lLength As Long = br.BaseStream.Length
            Do While br.BaseStream.Position < lLength
                cRec.Initialize()
                cRec.lOrdRef = Convert.ToInt64(br.ReadUInt32())
                cRec.strRubric = New String(br.ReadChars(100))
                cRec.iBkPt = br.ReadInt32
                cRec.iBkSrc = br.ReadInt32
                cRec.lRemAdd = br.ReadInt32
                cRec.iNumRem = br.ReadInt32
                cRec.lCrossRef = br.ReadInt32()
                For p = 0 To 10
                    cRec.lthemes(p) = br.ReadInt32
                Next
                cRec.lAudRef = br.ReadInt32
                cRec.lBmpRef = br.ReadInt32
                cRec.lVidRef = br.ReadInt32
                cRec.isrch = br.ReadInt32
                LRC.Add(cRec)
            Loop

            'get rid of all the rubrics with length<=0 
            Do While LRC.Count > 0 AndAlso (CType(LRC.Item(LRC.Count - 1), SymTemp).strRubric.IndexOf(ChrW(0)) = 0 Or CType(LRC.Item(LRC.Count - 1), SymTemp).strRubric.Length = 0)
                LRC.RemoveAt(LRC.Count - 1)
            Loop
            'get rid of all the rubrics that are numbers
            Do While LRC.Count > 0 AndAlso IsNumeric(CType(LRC.Item(LRC.Count - 1), SymTemp).strRubric)
                LRC.RemoveAt(LRC.Count - 1)
            Loop
        Finally
            br.Close()
            fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads back the chapter's SYM .bin file written by WriteData and reports "Error array size"
    ''' when its record count differs from LRC.Count; field contents are not compared.
    ''' </summary>
    Private Sub CheckData(nBk As Integer, ByRef LRC As ArrayList)
        Dim fs As New FileStream(sAppPath & "Data\SYM" & Format(nBk, "00000") & ".bin", FileMode.Open)
        Dim br As New BinaryReader(fs, fEnc)
        Dim nRow, j As Integer
        Dim ary(0) As SymTemp
        Try
            br.BaseStream.Seek(0, SeekOrigin.Begin)
            ' The starting size is only an estimate; the loop grows the array one element at a
            ' time and the ReDim after it trims the unused tail.
            ReDim ary(br.BaseStream.Length / 139)
            If br.BaseStream.Length < 139 Then Exit Sub
            nRow = -1
            Do While br.BaseStream.Position < br.BaseStream.Length
                nRow = nRow + 1
                If nRow > ary.GetUpperBound(0) Then
                    ReDim Preserve ary(nRow)
                End If
                ary(nRow).Initialize()
                ary(nRow).lOrdRef = Convert.ToInt64(br.ReadUInt32())
                ' ReadString reads the length-prefixed string that BinaryWriter.Write(String)
                ' stored in WriteData.
                ary(nRow).strRubric = br.ReadString()
                ary(nRow).iBkPt = br.ReadInt32
                ary(nRow).iBkSrc = br.ReadInt32
                ary(nRow).lRemAdd = br.ReadInt32
                ary(nRow).iNumRem = br.ReadInt32
                ary(nRow).lCrossRef = br.ReadInt32()
                For j = 0 To 10
                    ary(nRow).lthemes(j) = br.ReadInt32()
                Next
                ary(nRow).lAudRef = br.ReadInt32
                ary(nRow).lBmpRef = br.ReadInt32
                ary(nRow).lVidRef = br.ReadInt32
                ary(nRow).isrch = br.ReadInt32
            Loop
            If nRow < ary.GetUpperBound(0) Then
                ReDim Preserve ary(nRow)
            End If
        Finally
            fs.Close()
            Try
                ' Runs in Finally, so the count is compared even after a read error or after the
                ' early exit for a short file.
                If LRC.Count - 1 <> ary.GetUpperBound(0) Then
                    MsgBox("Error array size")
                End If
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the chapter's SYM .bin file from LRC, truncating any existing file. Every numeric
    ''' field is stored as a 32-bit integer, and each rubric is padded or cut to exactly 200
    ''' characters. Records with a Nothing rubric are not written, so the file then holds fewer
    ''' records than LRC.
    ''' </summary>
    Friend Sub WriteData(nBk As Integer, ByRef LRC As ArrayList)
        Dim j, nRow, lenx As Integer
        Dim strRec As String
        Dim res As Long
        Dim cRec As SymTemp
        Dim fs As New FileStream(sAppPath & "Data\SYM" & Format(nBk, "00000") & ".bin", FileMode.Create)
        Dim bw As New BinaryWriter(fs, fEnc)
        bw.BaseStream.Seek(0, SeekOrigin.End)
        Try
            For nRow = 0 To LRC.Count - 1
                cRec = CType(LRC.Item(nRow), SymTemp)
                If IsNothing(cRec.strRubric) Then Continue For
                ' Convert.ToInt32 throws OverflowException for an order reference above
                ' 2,147,483,647, which ReadUInt32 can produce; the Catch below then stops writing
                ' the remaining records.
                lenx = Convert.ToInt32(cRec.lOrdRef)
                bw.Write(lenx)
                strRec = Convert.ToString(cRec.strRubric)
                If strRec.Length < 200 Then
                    strRec = strRec.PadRight(200)
                ElseIf strRec.Length > 200 Then
                    strRec = strRec.Substring(0, 200)
                End If
                res = bw.BaseStream.Position
                bw.Write(strRec)

                ' Write(String) adds a length prefix of two bytes for 200 characters, so 202 means
                ' every character took one byte in fEnc. Otherwise the position is rewound and the
                ' rubric is rewritten after replacing characters with codes below 65 or above 130
                ' by spaces.
                If bw.BaseStream.Position - res <> 202 Then
                    MsgBox("Error writing chapter " & nBk & " record " & nRow & vbCrLf & strRec & vbCrLf & "Will attempt to recover")
                    bw.BaseStream.Position = res
                    For j = 0 To strRec.Length - 1
                        If Asc(strRec.Substring(j, 1)) < 65 Or Asc(strRec.Substring(j, 1)) > 130 Then
                            ' Replace changes every occurrence of that character in the string,
                            ' not just the one at position j.
                            strRec = strRec.Replace(strRec.Substring(j, 1), " ")
                        End If
                    Next
                    bw.Write(strRec)
                End If

                lenx = Convert.ToInt32(cRec.iBkPt)
                bw.Write(lenx)
                lenx = Convert.ToInt32(cRec.iBkSrc)
                bw.Write(lenx)
                lenx = Convert.ToInt32(cRec.lRemAdd)
                bw.Write(lenx)
                lenx = Convert.ToInt32(cRec.iNumRem)
                bw.Write(lenx)
                lenx = Convert.ToInt32(cRec.lCrossRef)
                bw.Write(lenx)
                For j = 0 To 10
                    lenx = Convert.ToInt32(cRec.lthemes(j))
                    bw.Write(lenx)
                Next
                lenx = Convert.ToInt32(cRec.lAudRef)
                bw.Write(lenx)
                lenx = Convert.ToInt32(cRec.lBmpRef)
                bw.Write(lenx)
                lenx = Convert.ToInt32(cRec.lVidRef)
                bw.Write(lenx)
                lenx = Convert.ToInt32(cRec.isrch)
                bw.Write(lenx)
            Next

        Catch ex As Exception
            MsgBox("WRITE EXCEPTION: " & vbCr & "The information you want to write cannot be written in the format requested.")
        End Try
        ' The writer and stream are closed after the Try, which is reached whether or not an
        ' exception was caught.
        bw.Close()
        fs.Close()
    End Sub

    ''' <summary>
    ''' Loads the chapter's sdl .wcx file into the module-level recRemedy as pairs of 32-bit
    ''' integers, remedy code then source code. recRemedy is reset to one empty element first and
    ''' stays that way when the file is missing.
    ''' </summary>
    Public Sub LoadWCXRem(ByVal chCode As Integer)
        Dim nRow As Integer
        ReDim recRemedy(0)
        lpString = sAppPath & "Data\sdl" & Format(chCode, "00000") & ".wcx"
        If Not System.IO.File.Exists(lpString) Then Exit Sub
        Dim fs As New FileStream(lpString, FileMode.Open)
        Dim br As New BinaryReader(fs, fEnc)
        Try
            Try
                ' Length \ 8 is the number of pairs and is used as the upper bound, so one element
                ' past the last pair stays zero. An 80-byte file gives bound 10, with elements 0-9
                ' filled, and WriteWCXRem writes element 10 too.
                ReDim Preserve recRemedy(br.BaseStream.Length \ 8)
                nRow = 0
                Do While br.BaseStream.Position < br.BaseStream.Length
                    If nRow > recRemedy.GetUpperBound(0) Then
                        ReDim Preserve recRemedy(nRow + 1000)
                    End If
                    recRemedy(nRow).iCodeRem = br.ReadInt32
                    recRemedy(nRow).iCodeSrc = br.ReadInt32
                    nRow = nRow + 1
                Loop
            Catch ex As Exception
            End Try
        Finally
            br.Close()
            fs.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Reads back the SDL .bin file and reports a size mismatch with recRemedy, then reports each
    ''' element whose remedy or source code differs, showing its index and remedy code.
    ''' </summary>
    Private Sub CheckWCXRem(nBk As Integer)
        Dim nRow As Integer
        Dim rec(0) As Drug
        Dim fs As New FileStream(sAppPath & "Data\SDL" & Format(nBk, "00000") & ".bin", FileMode.Open)
        Dim br As New BinaryReader(fs, fEnc)
        Try
            br.BaseStream.Seek(0, SeekOrigin.Begin)
            ReDim rec(br.BaseStream.Length / 4)
            nRow = -1
            Do While br.BaseStream.Position < br.BaseStream.Length
                nRow = nRow + 1
                If nRow > rec.GetUpperBound(0) Then
                    ReDim Preserve rec(nRow)
                End If
                rec(nRow).iCodeRem = br.ReadInt32
                rec(nRow).iCodeSrc = br.ReadInt32
            Loop
            If nRow < rec.GetUpperBound(0) Then
                ReDim Preserve rec(nRow)
            End If
        Finally
            br.Close()
            fs.Close()
            ' The comparison runs in Finally, after the streams are closed, so it follows even a
            ' failed read.
            If recRemedy.GetUpperBound(0) <> rec.GetUpperBound(0) Then
                MsgBox("Error array size")
            End If
            For nRow = 0 To recRemedy.GetUpperBound(0)
                ' An element is reported when its remedy code or its source code differs from the
                ' file.
                If recRemedy(nRow).iCodeRem <> rec(nRow).iCodeRem Or recRemedy(nRow).iCodeSrc <> rec(nRow).iCodeSrc Then
                    MsgBox("Error element " & nRow & " " & recRemedy(nRow).iCodeRem)
                End If
            Next
        End Try
    End Sub
    ''' <summary>
    ''' Writes every element of recRemedy, including the trailing zero element, as two 32-bit
    ''' integers, replacing any existing SDL .bin file.
    ''' </summary>
    Private Sub WriteWCXRem(nBk As Integer)
        Dim nRow, lenx As Integer
        Dim fs As New FileStream(sAppPath & "Data\SDL" & Format(nBk, "00000") & ".bin", FileMode.Create)
        Dim bw As New BinaryWriter(fs, fEnc)
        bw.BaseStream.Seek(0, SeekOrigin.End)
        Try
            For nRow = 0 To recRemedy.GetUpperBound(0)
                lenx = Convert.ToInt32(recRemedy(nRow).iCodeRem)
                bw.Write(lenx)
                lenx = Convert.ToInt32(recRemedy(nRow).iCodeSrc)
                bw.Write(lenx)
            Next
        Catch ex As Exception
            MsgBox("WRITE EXCEPTION: " & vbCr & "The information you want to write cannot be written in the format requested.")
        End Try
        bw.Close()
        fs.Close()
    End Sub

    Public Function GetPrintLimit(strText As String, fFont As System.Drawing.Font, rShape As RectangleF, eG As Graphics) As PointF
        GetPrintLimit.X = eG.MeasureString(strText, fFont, rShape.Width).Width
        GetPrintLimit.Y = eG.MeasureString(strText, fFont, rShape.Width).Height - eG.MeasureString("A", fFont, rShape.Width).Height
        Return GetPrintLimit
    End Function
    
    ''' <summary>
    ''' Sets the form's height from the number of filled rubrics in its ClipSymp row and its width
    ''' from the remedy columns in assort, keeping both within DeskTopRct.
    ''' </summary>
    Public Sub ResizeRepForm(ByRef fR As FrmRepert)
        Dim nC, j As Integer
        nC = fR.clipindex
        ' j ends at the first Nothing or empty rubric, or one past the last column when all are
        ' filled, so it counts the filled rubrics.
        For j = 0 To ClipSymp.GetUpperBound(1)
            If IsNothing(ClipSymp(nC, j).strRubric) Then Exit For
            If ClipSymp(nC, j).strRubric.Length = 0 Then Exit For
        Next
        ' WindowState 0 is Normal, so a minimised or maximised form is restored before it is
        ' sized.
        If fR.WindowState <> 0 Then fR.WindowState = FormWindowState.Normal
        If j >= 0 Then
            ' Example: toolbar 30, PicRem 200, block height 20 and 5 rubrics give 100 + 30 + 200 +
            ' 140 = 470.
            nC = 100 + fR.ToolBar1.Height + fR.PicRem.Height + szCaraBlock.Height * 1.4 * j
        End If
        ' When the bottom would pass a point 20 pixels above the desktop's bottom, a form taller
        ' than the desktop is pinned to the desktop's top. Otherwise its top is set to the desktop
        ' height minus nC and its height to nC - 20.
        If nC + fR.Top > (DeskTopRct.Bottom - 20) Then
            If nC > DeskTopRct.Height Then
                fR.Top = DeskTopRct.Top
                fR.Height = DeskTopRct.Bottom - fR.Top - 20
            Else
                fR.Top = DeskTopRct.Height - nC
                fR.Height = nC - 20
            End If
        Else
            fR.Height = nC
        End If

        ' Width is recomputed only when PicAna plus 24 and one remedy column no longer fit. nC
        ' becomes nRemWid times the number of assort entries before the first with Val0 = 0, so a
        ' zero at index 6 with nRemWid 40 gives 240.
        If fR.PicAna.Width + 24 + nRemWid > fR.Width Then
            nC = nRemWid * (fR.assort.GetUpperBound(0) + 1)
            For j = 0 To fR.assort.GetUpperBound(0)
                If fR.assort(j).Val0 = 0 Then
                    nC = nRemWid * j
                    Exit For
                End If
            Next
            ' The remedy width is cut so the form's right edge stays within DeskTopRct.Right.
            If fR.PicAna.Width + nC + 24 + fR.Left > DeskTopRct.Right Then
                nC = DeskTopRct.Right - (fR.PicAna.Width + 24 + fR.Left)
            End If
            fR.Width = fR.PicAna.Width + nC
        End If

    End Sub

End Module
