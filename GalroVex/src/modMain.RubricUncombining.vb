' Module-level helpers that work on shared program state. That state is the parallel
' two-dimensional ClipSymp and ClipData arrays (first index picks a clip, second a column), the
' anRubrictoClip list, the g_asBook notes list and the remedy names in sRemed and lngPos(0).
' UnCombineRubrics replaces the highlighted combined entry of one clip with its parts taken from
' aCombinedSymp and aCombinedData, then repaints the clip pictures. ReadChapters2 fills a tree
' node with chapter names read from a .nma file, filtering them through MatchChapterName against
' database rows. LoadMyNotesFiles and SaveMyNotesFiles keep g_asBook in a file of length-prefixed
' strings; the rest are small drawing and string helpers.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports IWshRuntimeLibrary
Imports stdole
Imports System.IO
Imports C1.C1Zip
Imports System.Windows.Forms
Partial Module modMain

    ''' <summary>
    ''' Works on clip row Index: removes the first highlighted column from ClipSymp and ClipData,
    ''' then appends the entries listed in its combine field after the last used column. ClipSymp
    ''' and ClipData must stay column-aligned, so every shift, clear and resize is done to both.
    ''' </summary>
    Sub UnCombineRubrics(Index As Integer, rowindex As Integer)
        Dim i As Integer, j As Integer
        ' The incoming rowindex is passed by value and discarded; the column is always found again
        ' from the highlight flags.
        rowindex = -1
        For i = 0 To ClipSymp.GetUpperBound(1)
            If ClipSymp(Index, i).bHighlight = True Then
                rowindex = i
                Exit For
            End If
        Next
        Dim ClipomSelect(0) As Integer
        Dim iCounting As Integer = -1
        Dim iUbound As Integer
        Dim textntoArray As String
        Dim StringA() As String
        Dim bConfirm As Boolean
        Dim addNode As FrmClip
        If rowindex = -1 Or rowindex > ClipSymp.GetUpperBound(1) Then Exit Sub
        textntoArray = ClipSymp(Index, rowindex).combine
        ' An empty combine string means the entry is not a combination, so nothing is changed and
        ' only a message is shown.
        If Len(textntoArray) = 0 Then
            MsgBox(LocGetStr(ELocGuruStringID.Hardcode98_str))
        Else
            ' Each ";"-separated part becomes an index into aCombinedSymp and aCombinedData; Val
            ' turns a part that is not a number into 0.
            StringA = textntoArray.Split(";")
            ReDim ClipomSelect(StringA.GetUpperBound(0))
            For i = 0 To StringA.GetUpperBound(0)
                ClipomSelect(i) = Val(StringA(i))
            Next
            iUbound = ClipomSelect.GetUpperBound(0)
            bConfirm = False
            rowindex = -1
            For i = 0 To ClipSymp.GetUpperBound(1)
                If ClipSymp(Index, i).bHighlight = True Then
                    rowindex = i
                    bConfirm = True
                    Exit For
                End If
            Next i
            ' Removes the column by shifting every later column one place left in both arrays,
            ' then blanks the freed last slot (Counter -1 marks it unused).
            If rowindex <> ClipData.GetUpperBound(1) Then
                For i = rowindex + 1 To ClipData.GetUpperBound(1)
                    ClipData(Index, i - 1) = ClipData(Index, i)
                Next
                i = ClipData.GetUpperBound(1)
                ClipData(Index, i).Book = ""
                ClipData(Index, i).Caus = False
                ClipData(Index, i).RuleOut = False
                ClipData(Index, i).Chapter = ""
                ClipData(Index, i).Counter = -1
                ClipData(Index, i).Elim = False
                ClipData(Index, i).Firstrem = 0
                ClipData(Index, i).Lastrem = 0
                ClipData(Index, i).Y = 0

                For i = rowindex + 1 To ClipSymp.GetUpperBound(1)
                    ClipSymp(Index, i - 1) = ClipSymp(Index, i)
                Next
                i = ClipSymp.GetUpperBound(1)
                ClipSymp(Index, i) = New Symptom
                ' Adds one to the size used by the growth check below; the removal branch does
                ' this and the last-column branch does not.
                iUbound += 1
            Else
                ' When the highlighted column is already the last one, it is blanked in place and
                ' nothing is shifted.
                ClipData(Index, rowindex).Book = ""
                ClipData(Index, rowindex).Caus = False
                ClipData(Index, rowindex).RuleOut = False
                ClipData(Index, rowindex).Chapter = ""
                ClipData(Index, rowindex).Counter = -1
                ClipData(Index, rowindex).Elim = False
                ClipData(Index, rowindex).Firstrem = 0
                ClipData(Index, rowindex).Lastrem = 0
                ClipData(Index, rowindex).Y = 0
                ClipSymp(Index, rowindex) = New Symptom
            End If
            ' iCounting becomes the last used column: the one before the first with Counter <= 0,
            ' -1 if column 0 is unused, or the upper bound if every column is used.
            iCounting = ClipData.GetUpperBound(1)
            For i = 0 To ClipData.GetUpperBound(1)
                If ClipData(Index, i).Counter <= 0 Then
                    iCounting = i - 1
                    Exit For
                End If
            Next
            ' Grows only the second dimension, which is all ReDim Preserve allows. Example: parts
            ' "3;7" give iUbound 1, raised to 2 after a shift. With columns 0..3 used after the
            ' removal, iCounting is 3; 2+1+3 = 6, so an upper bound of 9 is kept and the parts
            ' land in columns 4 and 5.
            If (iUbound + 1 + iCounting) >= ClipData.GetUpperBound(1) Then
                ReDim Preserve ClipData(ClipData.GetUpperBound(0), iUbound + iCounting + 1)
                ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), iCounting + iUbound + 1)
            End If
            For j = 0 To ClipomSelect.GetUpperBound(0)
                iCounting += 1
                ClipSymp(Index, iCounting) = aCombinedSymp(ClipomSelect(j))
                ClipData(Index, iCounting) = aCombinedData(ClipomSelect(j))
            Next
            ClipomSelect = Nothing
            fDRAVIRIO.PicClips.Refresh()
            For Each addNode In cClipForm
                addNode.PicClips.Refresh()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills a check-mark polygon inside a box about 15 by 16 pixels whose top-left corner is (x,
    ''' y). Colour is only read.
    ''' </summary>
    Public Sub Drawtick(ByRef Colour As Color, eg As Drawing.Graphics, x As Integer, y As Integer)
        Dim tickPoint(4) As PointF
        tickPoint(0).Y = y + 7
        tickPoint(0).X = x + 1
        tickPoint(1).Y = y + 16
        tickPoint(1).X = x + 6
        tickPoint(2).Y = y + 2
        tickPoint(2).X = x + 15
        tickPoint(3).Y = y + 10
        tickPoint(3).X = x + 6
        ' The fifth point repeats the first, so the outline is closed back at its start.
        tickPoint(4).Y = y + 7
        tickPoint(4).X = x + 1
        Using tickBrush As New SolidBrush(Colour)
            eg.FillPolygon(tickBrush, tickPoint) 'needs to be drawn from points
        End Using
    End Sub
    ''' <summary>
    ''' Adds one child node to eNode for each chapter name stored in FileName. Each child's Tag gets
    ''' the parent's book fields and a 1-based chapter number. With bSelectOne True, reading stops
    ''' after the first node added and, under the filter, that node is selected.
    ''' </summary>
    Public Sub ReadChapters2(FileName As String, ByRef Axt As TreeView, ByRef eNode As TreeNode, Optional bSelectOne As Boolean = False)
        Dim Addnode As TreeNode
        Dim bFound As Boolean
        Dim oMMD As MMData
        Dim oTable As DataTable = Nothing
        Dim oView As DataView = Nothing
        Dim tFile As FileStream = Nothing
        Dim tReader As BinaryReader = Nothing
        Try
            Cursor.Current = Cursors.WaitCursor
            Axt.BeginUpdate()

            oMMD = CType(eNode.Tag, MMData)
            Dim sBookname As String, sBookcode As String, sMMFP As String
            Dim sChapt As String

            sBookname = oMMD.Book
            sBookcode = oMMD.Bookcode
            sMMFP = oMMD.MMFP
            bFound = bSelectOne

            ' Only files whose name contains ".nma" after the first character, and which exist,
            ' are read; any other name leaves the tree unchanged.
            If FileName.IndexOf(".nma") > 0 Then
                If File.Exists(FileName) = True Then

                    ' Gets the rows of the book named after the file whose remedy name equals
                    ' lngPos(0).sLongname or whose abbreviation equals sRemed. MatchChapterName
                    ' compares chapters against these rows.
                    OledbCommand1 = New OleDb.OleDbCommand("SELECT DISTINCT [MM Book], [MM Remedy Name], [MM Remedy Abbrev] FROM [MM Browse] WHERE ([MM Remedy Name]=? OR [MM Remedy Abbrev]=?) AND [MM Book]=?;", OledbConnection1)
                    OledbCommand1.Parameters.AddWithValue("@RemedyName", lngPos(0).sLongname)
                    OledbCommand1.Parameters.AddWithValue("@RemedyAbbrev", If(sRemed, ""))
                    OledbCommand1.Parameters.AddWithValue("@Book", Path.GetFileNameWithoutExtension(FileName))
                    oTable = New DataTable
                    OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(oTable)
                    oView = New DataView(oTable)
                    oView.Sort = "MM Remedy Name"
                    ' The file is a run of BinaryReader length-prefixed strings in encoding fEnc,
                    ' one chapter name each, read until the stream ends.
                    tFile = New FileStream(FileName, FileMode.Open, FileAccess.Read)
                    tReader = New BinaryReader(tFile, fEnc)
                    Dim nChapterNumber As Integer
                    Dim iLength As Long = tReader.BaseStream.Length
                    Do While tReader.BaseStream.Position < iLength
                        nChapterNumber += 1
                        sChapt = Capitalise(tReader.ReadString)
                        ' Under the filter, a non-matching chapter sets bSelectOne False and a
                        ' matching one restores the caller's value. So with True passed in, the
                        ' loop ends at the first match, not at the first chapter.
                        If bRpMMFilter = True Then
                            If MatchChapterName(sChapt, oView) = True Then
                                Addnode = eNode.Nodes.Add(sChapt)
                                oMMD.Book = sBookname
                                oMMD.Bookcode = sBookcode
                                oMMD.MMFP = sMMFP
                                oMMD.ChapterNumber = nChapterNumber
                                Addnode.Tag = oMMD
                                bSelectOne = bFound
                                If bFound = True Then
                                    Axt.SelectedNode = Addnode
                                End If
                            Else
                                bSelectOne = False
                            End If
                        Else
                            ' Unfiltered, bSelectOne keeps the caller's value, so True stops
                            ' reading after the first chapter without selecting it.
                            Addnode = eNode.Nodes.Add(sChapt)
                            oMMD.Book = sBookname
                            oMMD.Bookcode = sBookcode
                            oMMD.MMFP = sMMFP
                            oMMD.ChapterNumber = nChapterNumber
                            Addnode.Tag = oMMD
                        End If
                        If bSelectOne = True Then
                            Exit Do
                        End If
                    Loop
                End If
            End If
        Catch ex As Exception

            MsgBox(ex.Message, , "ReadMMChapter")
        Finally
            If IsNothing(tReader) = False Then
                tReader.Close()
            End If
            If IsNothing(tFile) = False Then
                tFile.Close()
            End If
            If IsNothing(oTable) = False Then
                oTable.Dispose()
            End If
            If IsNothing(oView) = False Then
                oView.Dispose()
            End If
            Axt.EndUpdate()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when sVal, ignoring case and one trailing dot, equals sRemed,
    ''' lngPos(0).sLongname, lngPos(0).sAbb, or the remedy name or abbreviation of any row in dv. An
    ''' empty view gives False.
    ''' </summary>
    Public Function MatchChapterName(sVal As String, dv As DataView) As Boolean
        Dim sRnA As String, sRuA As String, iCount As Integer
        If dv.Count > 0 Then
            For iCount = 0 To dv.Count - 1
                sRnA = NulltoBlank(dv(iCount)("MM Remedy Name"))
                If IsNothing(sRnA) Then sRnA = ""
                sRuA = NulltoBlank(dv(iCount)("MM Remedy Abbrev"))
                If IsNothing(sRuA) Then sRuA = ""
                ' Trailing-dot stripping turns "Sulph." into "Sulph", so a chapter written with or
                ' without the abbreviation dot compares equal.
                If sVal.EndsWith(".") Then sVal = sVal.Substring(0, sVal.Length - 1).Trim
                If sRnA.EndsWith(".") Then sRnA = sRnA.Substring(0, sRnA.Length - 1).Trim
                If sRuA.EndsWith(".") Then sRuA = sRuA.Substring(0, sRuA.Length - 1).Trim
                If String.Compare(sRemed, sVal, True) = 0 Or String.Compare(sVal, lngPos(0).sLongname, True) = 0 Or String.Compare(sVal, lngPos(0).sAbb, True) = 0 Or String.Compare(sVal, sRnA, True) = 0 Or String.Compare(sVal, sRuA, True) = 0 Then
                    Return True
                End If
                ' A second pass trims the row values before stripping the dot. A value stored as
                ' "Sulph. " misses the first pass because it ends in a space, but here it becomes
                ' "Sulph" and matches.
                sRnA = NulltoBlank(dv(iCount)("MM Remedy Name")).Trim
                If IsNothing(sRnA) Then sRnA = ""
                sRuA = NulltoBlank(dv(iCount)("MM Remedy Abbrev")).Trim
                If IsNothing(sRuA) Then sRuA = ""
                If sVal.EndsWith(".") Then sVal = sVal.Substring(0, sVal.Length - 1).Trim
                If sRnA.EndsWith(".") Then sRnA = sRnA.Substring(0, sRnA.Length - 1).Trim
                If sRuA.EndsWith(".") Then sRuA = sRuA.Substring(0, sRuA.Length - 1).Trim
                If String.Compare(sRemed, sVal, True) = 0 Or String.Compare(sVal, lngPos(0).sLongname, True) = 0 Or String.Compare(sVal, lngPos(0).sAbb, True) = 0 Or String.Compare(sVal, sRnA, True) = 0 Or String.Compare(sVal, sRuA, True) = 0 Then
                    Return True
                End If
            Next
            Return False
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns sValue converted to Integer when IsNumeric accepts it, otherwise 0. The implicit
    ''' conversion rounds halves to even, so "2.5" gives 2, and a number beyond Integer range
    ''' throws.
    ''' </summary>
    Public Function NumValue(sValue As String) As Integer
        If IsNumeric(sValue) Then
            Return sValue
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Drops from anRubrictoClip every entry whose lOrdref and nAdd pair matches no cell of
    ''' ClipSymp in any clip.
    ''' </summary>
    Public Sub CheckTickedRubrics()
        Dim i As Integer, ii As Integer, iii As Integer, bFound As Boolean
        Dim al As New ArrayList
        Dim aoRubs As CBRubs
        For i = 0 To anRubrictoClip.Count - 1
            bFound = False
            For ii = 0 To ClipSymp.GetUpperBound(0)
                For iii = 0 To ClipSymp.GetUpperBound(1)
                    aoRubs.lOrdref = ClipSymp(ii, iii).lOrdRef
                    aoRubs.nAdd = ClipSymp(ii, iii).lOrdRefAdd
                    ' IndexOf reports the first equal position, so among repeated equal entries
                    ' only the first can match here; later copies are queued for removal too.
                    If anRubrictoClip.IndexOf(aoRubs) = i Then
                        bFound = True
                        Exit For
                    End If
                Next iii
                If bFound = True Then Exit For
            Next ii
            If bFound = False Then
                al.Add(anRubrictoClip(i))
            End If
        Next i
        ' Removal waits until the scan ends, because removing during the scan would shift the
        ' positions that i and IndexOf compare.
        If al.Count > 0 Then
            For i = 0 To al.Count - 1
                anRubrictoClip.Remove(CType(al(i), CBRubs))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Refills g_asBook from MyNotes.dta, or from MyNotes.ini when only that file exists. Each
    ''' record is a length-prefixed string naming a folder and a file.
    ''' </summary>
    Public Sub LoadMyNotesFiles()
        Dim aBook() As String, oA As MyNoteBook

        If File.Exists(sAppPath & "MyNotes.dta") Then
            Dim fOpen As New FileStream(sAppPath & "MyNotes.dta", FileMode.Open)
            Dim fBinRead As New BinaryReader(fOpen, fEncU)
            Try
                g_asBook.Clear()
                Do While fBinRead.BaseStream.Position < fBinRead.BaseStream.Length
                    ' The .dta form is "folder:file". A record with no colon is taken as a file
                    ' with no folder. Example: ":notes" gives folder "" and file "notes".
                    aBook = fBinRead.ReadString.Split(":")
                    oA = Nothing
                    If aBook.GetLength(0) = 1 Then
                        oA.SFile = aBook(0)
                        oA.SFolder = ""
                    Else
                        oA.SFile = aBook(1)
                        If aBook(0).Length = 0 Then
                            oA.SFolder = ""
                        Else
                            oA.SFolder = aBook(0)
                        End If
                    End If
                    g_asBook.Add(oA)
                Loop
            Catch ex As Exception
                ' A .dta file that cannot be read is deleted and loading starts again, which then
                ' falls through to MyNotes.ini if present, or leaves g_asBook empty.
                fBinRead.Close()
                fOpen.Close()
                File.Delete(sAppPath & "MyNotes.dta")
                LoadMyNotesFiles()
            Finally
                fBinRead.Close()
                fOpen.Close()
            End Try
        ElseIf File.Exists(sAppPath & "MyNotes.ini") Then
            ' The .ini form is "folder\file" read with fEncA. The folder gets its backslash back,
            ' and a record without a backslash throws out of this method.
            Dim fOpen As New FileStream(sAppPath & "MyNotes.ini", FileMode.Open)
            Dim fBinRead As New BinaryReader(fOpen, fEncA)
            Try
            g_asBook.Clear()
            Do While fBinRead.BaseStream.Position < fBinRead.BaseStream.Length
                aBook = fBinRead.ReadString.Split("\")
                oA = Nothing
                oA.SFile = aBook(1)
                If aBook(0).Length = 0 Then
                    oA.SFolder = ""
                Else
                    oA.SFolder = aBook(0) & "\"
                End If
                g_asBook.Add(oA)
            Loop
            Finally
            fBinRead.Close()
            fOpen.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Always writes MyNotes.dta in the "folder:file" form, replacing any earlier file. After one
    ''' save, loading uses this file and no longer reads MyNotes.ini.
    ''' </summary>
    Public Sub SaveMyNotesFiles()
        Dim i As Integer
        Dim fOpen As New FileStream(sAppPath & "MyNotes.dta", FileMode.Create)
        Dim fBinWrite As New BinaryWriter(fOpen, fEncU)

        For i = 0 To g_asBook.Count - 1
            ' Each record is written as a length-prefixed string, the form LoadMyNotesFiles reads.
            ' A folder taken from the .ini keeps its backslash, as in "docs\:notes".
            fBinWrite.Write(g_asBook(i).SFolder & ":" & g_asBook(i).SFile)
        Next
        fBinWrite.Close()
        fOpen.Close()
    End Sub
    ''' <summary>
    ''' Widens rShape to fit stext while keeping its centre. Example: X 10, width 40 and text 60
    ''' wide give X 0 and width 60. A rectangle already wide enough is left as it is.
    ''' </summary>
    Public Sub ResizeRectF(eg As Graphics, rFont As Font, stext As String, ByRef rShape As RectangleF)
        Dim flen As Single

        flen = eg.MeasureString(stext, rFont).Width
        If flen > rShape.Width Then
            rShape.X = rShape.Left - ((flen - rShape.Width) / 2)
            rShape.Width = flen
        End If
    End Sub
    ''' <summary>
    ''' Removes every "&amp;", so "&amp;File" becomes "File"; text without one is returned
    ''' unchanged.
    ''' </summary>
    Public Function NoAmpersand(sVal As String) As String
        If sVal.IndexOf("&") > -1 Then
            Return sVal.Replace("&", "")
        Else
            Return sVal
        End If
    End Function
    ''' <summary>
    ''' Starts the companion executable from the application folder when it exists, without waiting
    ''' for it to finish; otherwise nothing happens.
    ''' </summary>
    Public Sub ShowSankaranSystem()
        If File.Exists(sAppPath & "DRAVIRIOSank.exe") Then
            Shell(sAppPath & "DRAVIRIOSank.exe", AppWinStyle.NormalFocus)
        End If
    End Sub

End Module
