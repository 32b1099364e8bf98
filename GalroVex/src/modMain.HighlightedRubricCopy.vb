' Reads rubric records and remedy entries from per-chapter binary files in the Data folder and
' copies highlighted rubrics, with their remedies, into a clipboard grid. Files are named by a
' five-digit chapter code, and a .bnu file with Unicode text is preferred over a .bin file with
' ANSI text. Each rubric carries its chapter code in lOrdRef (lOrdRef \ 1000000), and its iNumRem
' and lCrossRef give the byte offset and the count of its remedy entries, which GetRemedies reads
' one at a time. CopyReptoClipboard fills the shared ClipSymp, ClipData and ClipRem arrays in step
' so row indices stay aligned, then resizes the clipboard window and may open a repertorisation
' window. GetOriginalRubric also leaves the module-level nRecordLength set to the record size of
' the last file it opened.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Vb = Microsoft.VisualBasic
Imports C1.C1Zip
Imports System.IO
Imports System.Reflection
Imports System.Data.OleDb
Imports OxyPlot
Imports PVS_MediaPlayer
Imports System.Windows.Forms
Imports OxyPlot.Axes
Partial Module modMain
    ''' <summary>
    ''' Reads one fixed-size record from the chapter's SYM file and returns it as a Symptom. Index
    ''' is 1-based, so record 1 starts at byte 0. The streams are opened before the Try, so a
    ''' missing .bin file raises to the caller, while a failure during the read returns Nothing.
    ''' </summary>
    Function GetOriginalRubric(ByVal Index As Long, ByVal nchCode As Integer) As Symptom
        Dim fs As FileStream
        Dim r As BinaryReader
        Dim sRub As String
        Dim nBr As Integer
        Dim nBrb As Integer
        Dim i As Integer
        Dim nPos As Integer

        If File.Exists(sAppPath & "Data\SYM" & VB.Format(nchCode, "00000") & ".bnu") Then
            fs = New FileStream(sAppPath & "Data\SYM" & VB.Format(nchCode, "00000") & ".bnu", FileMode.OpenOrCreate, FileAccess.Read)
            r = New BinaryReader(fs, fEncU)
            ' nRecordLength is module-level, so each call leaves it set to the record size of the
            ' file just opened: 486 bytes for .bnu, 286 for .bin.
            nRecordLength = 486
        Else
            fs = New FileStream(sAppPath & "Data\SYM" & VB.Format(nchCode, "00000") & ".bin", FileMode.Open, FileAccess.Read)
            r = New BinaryReader(fs, fEncA)
            nRecordLength = 286
        End If

        Try
            With r
                ' Example: Index 3 in a .bnu file gives position (3 - 1) * 486 = 972. The Seek by
                ' 0 from Current leaves that position unchanged.
                .BaseStream.Position = (Index - 1) * nRecordLength
                Call .BaseStream.Seek(0, SeekOrigin.Current)
                GetOriginalRubric.Initialize()

                ' The first field is a UInt32 whose millions part should be the chapter code. When
                ' it does not match nchCode, it is rebuilt from nchCode and the low six digits;
                ' for example, stored 12345 in chapter 905 becomes 905012345.
                GetOriginalRubric.lOrdRef = Convert.ToInt64(.ReadUInt32())
                If Not GetOriginalRubric.lOrdRef \ 1000000 = nchCode Then
                    GetOriginalRubric.lOrdRef = (nchCode * 1000000) + (GetOriginalRubric.lOrdRef Mod 1000000)
                End If

                ' ReadString reads a length-prefixed string in the encoding chosen above, and the
                ' integer fields are read straight after it, so their place within the record
                ' depends on the string's length.
                sRub = .ReadString()
                ' Now Allgeneine Arzneien is removed from any parent rubrics in repertory
                If sRub.ToLower.IndexOf("allgemeine arzneien") > 0 Then
                    If sRub.IndexOf("allgemeine arzneien") > 0 Then
                        sRub = sRub.Replace("allgemeine arzneien", "")
                    ElseIf sRub.IndexOf("Allgemeine Arzneien") > 0 Then
                        sRub = sRub.Replace("Allgemeine Arzneien", "")
                    ElseIf sRub.IndexOf("allgemeine Arzneien;") > 0 Then
                        sRub = sRub.Replace("allgemeine Arzneien;", "")
                    ElseIf sRub.IndexOf("allgemeine Arzneien") > 0 Then
                        sRub = sRub.Replace("allgemeine Arzneien", "")
                    End If
                End If
                ' For chapters 900 and above, when bSuppressForward is set, the first "(see ...)"
                ' part is cut out. With no closing bracket, the text ends at "(see". When another
                ' "(" opens before the first ")", the cut runs to the next ")", so "Head (see Pain
                ' (sharp))" becomes "Head". Otherwise only the bracketed part goes, and the kept
                ' pieces are trimmed and joined without a space.
                If bSuppressForward And nchCode >= 900 Then
                    nBrb = sRub.ToLower.IndexOf("(see")
                    If nBrb > -1 Then
                        nBr = sRub.IndexOf(")", nBrb)
                        If nBr = -1 Then
                            sRub = sRub.Substring(0, nBrb).Trim
                        ElseIf sRub.IndexOf("(", nBrb + 1) > -1 And sRub.IndexOf("(", nBrb + 1) < nBr Then
                            If sRub.IndexOf(")", nBr + 1) > -1 Then
                                sRub = sRub.Substring(0, nBrb).Trim + sRub.Substring(sRub.IndexOf(")", nBr + 1) + 1).Trim
                            Else
                                sRub = sRub.Substring(0, nBrb).Trim
                            End If
                        Else
                            If nBr < sRub.Length Then
                                sRub = sRub.Substring(0, nBrb).Trim + sRub.Substring(nBr + 1).Trim
                            Else
                                sRub = sRub.Substring(0, nBrb).Trim + sRub.Substring(nBr).Trim
                            End If
                        End If
                    End If
                End If
                ' InStr is 1-based, so i - 1 is the count of characters before the first Chr(0).
                ' Anything after a null is dropped, and only text without a null is trimmed.
                i = InStr(sRub, Chr(0))
                If i > 0 Then
                    GetOriginalRubric.strRubric = sRub.Substring(0, i - 1)
                Else
                    GetOriginalRubric.strRubric = sRub.Trim
                End If
                ' The integer fields follow in fixed order: five Int32 values, eleven theme values
                ' (indices 0 to 10), then four more Int32 values. Changing this order misreads
                ' every record.
                GetOriginalRubric.iBkPt = .ReadInt32()
                GetOriginalRubric.iBkSrc = .ReadInt32()
                GetOriginalRubric.lRemAdd = .ReadInt32()
                GetOriginalRubric.iNumRem = .ReadInt32()
                GetOriginalRubric.lCrossRef = .ReadInt32()
                For i = 0 To 10
                    GetOriginalRubric.lthemes(i) = .ReadInt32()
                Next
                GetOriginalRubric.lAudRef = .ReadInt32()
                GetOriginalRubric.lBmpRef = .ReadInt32()
                GetOriginalRubric.lVidRef = .ReadInt32()
                GetOriginalRubric.isrch = .ReadInt32()
            End With
        Catch ex As Exception

            ' Any read error, such as a position past the end of the file, sets the result to
            ' Nothing rather than returning the fields read so far.
            GetOriginalRubric = Nothing
        Finally
            ' Closing both reader and stream in Finally releases the file on both the success and
            ' the failure path.
            r.Close()
            fs.Close()
        End Try
    End Function
    ''' <summary>
    ''' Returns one remedy entry from the chapter's SDL file. index is a byte offset for the
    ''' rubric's remedy list (callers pass the rubric's iNumRem), and nNext picks the entry within
    ''' it. bV2 is ByRef, so the caller learns which layout was read: 20-byte entries of five Int32
    ''' values or 8-byte entries of two.
    ''' </summary>
    Function GetRemedies(ByVal index As Integer, ByVal nNext As Integer, ByVal nchCode As Integer, Optional ByRef bV2 As Boolean = False) As Drug

        Dim fs As FileStream
        Dim r As BinaryReader
        ' nRmoff is the entry size in bytes; it stays 8 unless the 20-byte layout is detected and
        ' confirmed.
        Dim nRmoff As Integer = 8

        ' initially from translated remeye files
        If File.Exists(sAppPath & "Data\SDL" & VB.Format(nchCode, "00000") & ".bnu") Then
            fs = New FileStream(sAppPath & "Data\SDL" & VB.Format(nchCode, "00000") & ".bnu", FileMode.Open, FileAccess.Read)
            r = New BinaryReader(fs, fEncU)
            ' A companion SDA file, or chapter code 2600, marks the chapter as a candidate for the
            ' 20-byte layout; the header check below confirms it.
            If File.Exists(sAppPath & "Data\SDA" & VB.Format(nchCode, "00000") & ".bnu") OrElse nchCode = 2600 Then
                bV2 = True


                nRmoff = 20
            End If
        Else
            fs = New FileStream(sAppPath & "Data\SDL" & VB.Format(nchCode, "00000") & ".bin", FileMode.Open, FileAccess.Read)
            r = New BinaryReader(fs, fEncA)
            If File.Exists(sAppPath & "Data\SDA" & VB.Format(nchCode, "00000") & ".bin") Then
                bV2 = True
                nRmoff = 20
            End If
        End If
        ' nLoadedChapter is module state, so while chapter 2600 is loaded, every file read here is
        ' treated as a candidate, whatever nchCode is passed.
        If nLoadedChapter = 2600 Then
            bV2 = True
            nRmoff = 20
        End If
        Try
            ' The candidate layout is confirmed only when the first two Int32 values are -1 and 2;
            ' otherwise bV2 is reset and entries are read as 8 bytes. Reading these header bytes
            ' does not shift the entries, because the Position set next is absolute.
            If bV2 Then
                Dim x As Integer = r.ReadInt32
                Dim y As Integer = r.ReadInt32
                bV2 = x = -1 And y = 2
                If Not bV2 Then
                    nRmoff = 8
                End If
            End If
            ' Example: index 4000 and nNext 3 give 4000 + 3 * 20 = 4060 in the 20-byte layout and
            ' 4024 in the 8-byte layout.
            r.BaseStream.Position = index + (nNext * nRmoff)
            Call r.BaseStream.Seek(0, SeekOrigin.Current)
            ' The loop exits after one pass, so it acts as an end-of-file test: a position at or
            ' past the end returns the default Drug.
            While Not r.BaseStream.Position >= r.BaseStream.Length
                If bV2 Then
                    GetRemedies.iCodeRem = r.ReadInt32()
                    GetRemedies.iAuNum = r.ReadInt32()
                    GetRemedies.iAuCt = r.ReadInt32()
                    GetRemedies.iLibNum = r.ReadInt32()
                    GetRemedies.iLibCt = r.ReadInt32()
                    ' The 20-byte layout has no source-code field, so iCodeSrc is set to -1.
                    GetRemedies.iCodeSrc = -1
                Else
                    GetRemedies.iCodeRem = r.ReadInt32()
                    GetRemedies.iCodeSrc = r.ReadInt32()
                End If

                Exit While
            End While
        Catch ex As Exception
            ' Errors are shown in a message box, and the Drug filled so far is still returned.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Get RemReader")
        Finally
            r.Close()
            fs.Close()
        End Try
    End Function
    ''' <summary>
    ''' Records a clickable area for a remedy and appends it to the shared arrRLink list. The area
    ''' holds the rectangle at x, y with height h and width w, the text, the drug, its source code
    ''' and the counter nctr. The source code is -1 for entries read in the 20-byte layout.
    ''' </summary>
    Public Sub SetRemLink(ByVal strText As String, ByVal x As Single, ByVal y As Single, ByVal h As Single, ByVal w As Single, ByVal dDru As Drug, ByVal nctr As Integer)
        Dim rlink As New Hyper
        With rlink
            With .Rect
                .X = x
                .Y = y
                .Height = h
                .Width = w
            End With
            .hypertext = strText
            .AuthorCode = dDru.iCodeSrc
            .nMkr = nctr
            .dRem = dDru
        End With
        arrRLink.Add(rlink)
    End Sub

    ''' <summary>
    ''' Copies highlighted rubrics from aSymptom into clipboard index. Each rubric is appended to
    ''' ClipSymp, its details to ClipData and its remedies to ClipRem. With bSingleRep, only
    ''' aSymptom(nRepIndex) is considered. The Finally block resizes the clipboard window and, when
    ''' bAutoRepert is set, shows the repertorisation window for the same clipboard.
    ''' </summary>
    Public Sub CopyReptoClipboard(ByVal aSymptom() As Symptom, ByVal index As Integer, Optional ByVal bSingleRep As Boolean = False, Optional ByVal nRepIndex As Integer = 0)
        Dim i As Integer, ii As Integer
        Dim sArr() As String = Nothing
        Dim CClipform As FrmClip = Nothing
        Dim cTree As System.Windows.Forms.TreeNode = Nothing
        Dim h As Integer
        Dim cRub As CBRubs
        Dim [rem] As Integer, j As Integer
        Try
            ' The selected tree path supplies Book (part 1) and Chapter (part 2) further down.
            ' When the selection is only two levels deep, the node for the loaded chapter is found
            ' and expanded. On other tabs, sArr stays Nothing and the chapter table is used
            ' instead.
            If nTabCtlIndex = 1 Then
                sArr = fDRAVIRIO.TreeView1.SelectedNode.FullPath.Split(fDRAVIRIO.TreeView1.PathSeparator)
                If sArr.GetUpperBound(0) = 1 Then
                    cTree = TVFindvalue(fDRAVIRIO.TreeView1, nLoadedChapter, "Chaptercode")
                    If Not IsNothing(cTree) Then
                        cTree.Expand()
                    End If
                End If
            ElseIf nTabCtlIndex = 5 And srchIndex = 1 Then
                sArr = fDRAVIRIO.TreeView5.SelectedNode.FullPath.Split(fDRAVIRIO.TreeView5.PathSeparator)
                If sArr.GetUpperBound(0) = 1 Then
                    cTree = TVFindvalue(fDRAVIRIO.TreeView5, nLoadedChapter, "Chaptercode")
                    If Not IsNothing(cTree) Then
                        cTree.Expand()
                    End If
                End If
            End If
            ' CClipform starts as Nothing and is used without a check right after, so this call
            ' must supply the clipboard form by reference.
            Call ActivateClipboard(index, CClipform)
            ' Sets i to the last filled row of this clipboard. It is -1 when the only row is
            ' empty; otherwise it is the row before the first empty rubric, or the last row when
            ' none is empty. Example: rows 0 to 2 filled and row 3 empty give i = 2.
            If ClipSymp.GetUpperBound(1) = 0 And Len(ClipSymp(CClipform.clipindex, ClipSymp.GetUpperBound(1)).strRubric) = 0 Then
                i = -1
            Else
                h = ClipSymp.GetUpperBound(1)
                For i = 0 To h
                    If Len(ClipSymp(CClipform.clipindex, i).strRubric) = 0 Then
                        Exit For

                    End If
                Next i
                If i > ClipSymp.GetUpperBound(1) Then
                    i = ClipSymp.GetUpperBound(1)
                Else
                    i = i - 1
                End If
            End If
            ' have to accommodate the fact that for some rubrics there are no remedies but there are cross references than need to be taken out to clipboard
            If bSingleRep Then
                h = nRepIndex
                If aSymptom(h).bHighlight And aSymptom(h).lCrossRef > 0 Then
                    ' NewRubric decides whether the rubric is added; when it returns False,
                    ' nothing is copied and i is unchanged.
                    If NewRubric(aSymptom(h), CClipform) Then
                        i += 1
                        ' ReDim Preserve can grow only the last dimension, so the first stays at
                        ' 10 (clipboards 0 to 10) while the row count grows to i.
                        If i > ClipSymp.GetUpperBound(1) Then ReDim Preserve ClipSymp(10, i)
                        With ClipSymp(CClipform.clipindex, i)
                            .Initialize()
                            ' The whole structure is copied first, then fields are set one by one,
                            ' and bHighlight is cleared so the copy is not shown as selected.
                            ClipSymp(CClipform.clipindex, i) = aSymptom(h)
                            .bHighlight = False
                            .combine = aSymptom(h).combine
                            .iBkPt = aSymptom(h).iBkPt
                            .iBkSrc = aSymptom(h).iBkSrc
                            .iNumRem = aSymptom(h).iNumRem
                            .isrch = aSymptom(h).isrch
                            .lAudRef = aSymptom(h).lAudRef
                            .lBmpRef = aSymptom(h).lBmpRef
                            .lCrossRef = aSymptom(h).lCrossRef
                            .lOrdRef = aSymptom(h).lOrdRef
                            .lPosn = aSymptom(h).lPosn
                            .lRemAdd = aSymptom(h).lRemAdd
                            .lthemes = aSymptom(h).lthemes
                            .lVidRef = aSymptom(h).lVidRef
                            .strRubric = aSymptom(h).strRubric
                            .sNode = aSymptom(h).sNode
                            ' With the BGGP option, the polarity list of the rubric's own chapter
                            ' is read and sorted, so BinarySearch with PolFinder can find the
                            ' rubric by lOrdRef. A hit loads the linked rubric and its remedies
                            ' into oPol and oRem.
                            If gnMMExtra.IndexOf("BGGP") > -1 Then
                                Dim oPolitem(0) As Polarities
                                Dim npi As Integer
                                If FileExists(sAppPath & "Data\SDP" & VB.Format(CLng(ClipSymp(CClipform.clipindex, i).lOrdRef \ 1000000), "00000")) Then
                                    PolarityReader(CInt(ClipSymp(CClipform.clipindex, i).lOrdRef \ 1000000), oPolitem, True)
                                    Array.Sort(oPolitem, New PolSorter)
                                End If
                                npi = Array.BinarySearch(oPolitem, ClipSymp(CClipform.clipindex, i).lOrdRef, New PolFinder)
                                If npi > -1 Then
                                    ' nTo packs chapter code and record number like lOrdRef, and
                                    ' the +1 gives the 1-based record index. For example, nTo
                                    ' 905000123 loads record 124 of chapter 905.
                                    Dim OPol As Symptom = GetRepertory(oPolitem(npi).nTo Mod 1000000 + 1, CType(oPolitem(npi).nTo \ 1000000, Integer), True)
                                    ClipSymp(CClipform.clipindex, i).oPol = OPol
                                    ' oRem is sized by the linked rubric's lCrossRef and filled
                                    ' from its iNumRem offset, with one GetRemedies call per
                                    ' entry.
                                    ReDim ClipSymp(CClipform.clipindex, i).oRem(OPol.lCrossRef - 1)
                                    For npi = 0 To OPol.lCrossRef - 1
                                        ClipSymp(CClipform.clipindex, i).oRem(npi) = GetRemedies(OPol.iNumRem, npi, CInt(OPol.lOrdRef \ 1000000))
                                    Next
                                End If
                            End If

                            ' ClipData grows in step with ClipSymp, so the same row index
                            ' addresses both.
                            If i > ClipData.GetUpperBound(1) Then ReDim Preserve ClipData(ClipData.GetUpperBound(0), i)
                            With ClipData(CClipform.clipindex, i)
                                ' Counter stores the rubric's 1-based position in aSymptom; Weight
                                ' starts at 1 and the three flags are cleared.
                                .Counter = h + 1
                                .Weight = 1
                                .Elim = False
                                .Caus = False
                                .RuleOut = False
                                ' Book and Chapter come from the tree path when it has three or
                                ' more parts. Otherwise they come from columns 1 and 2 of the
                                ' dvChapter row found by chapter code (lOrdRef \ 1000000), with
                                ' blanks when no row matches.
                                If Not IsNothing(sArr) Then
                                    If sArr.GetUpperBound(0) >= 2 Then
                                        .Chapter = sArr(2)
                                        .Book = sArr(1)
                                    Else
                                        ii = dvChapter.Find(aSymptom(h).lOrdRef \ 1000000)

                                        If ii = -1 Then
                                            .Chapter = ""
                                            .Book = sArr(1)
                                        Else
                                            .Chapter = dvChapter(ii)(2)
                                            .Book = dvChapter(ii)(1)

                                        End If
                                    End If
                                Else

                                    ii = dvChapter.Find(aSymptom(h).lOrdRef \ 1000000)
                                    If ii = -1 Then
                                        .Chapter = ""
                                        .Book = ""
                                    Else
                                        .Chapter = dvChapter(ii)(2)
                                        .Book = dvChapter(ii)(1)
                                    End If

                                End If
                                ' The rubric's remedies are appended to ClipRem, and the row keeps
                                ' their range. Example: ClipRem upper bound 41 and lCrossRef 5
                                ' give Firstrem 42, five GetRemedies calls filling slots 42 to 46,
                                ' and Lastrem 46.
                                .Firstrem = ClipRem.GetUpperBound(0) + 1
                                [rem] = ClipRem.GetUpperBound(0)
                                ReDim Preserve ClipRem(UBound(ClipRem) + aSymptom(h).lCrossRef)

                                For j = 0 To aSymptom(h).lCrossRef - 1
                                    [rem] += 1
                                    ClipRem([rem]) = GetRemedies(aSymptom(h).iNumRem, j, aSymptom(h).lOrdRef \ 1000000)
                                Next
                                .Lastrem = [rem]
                            End With
                            ' Equalisation runs only after Firstrem and Lastrem are set, since it
                            ' is handed the new row together with ClipRem.
                            If bEqualisation Then
                                RepEqualisation(ClipData(CClipform.clipindex, i), ClipRem)
                            End If
                            ' anRubrictoClip holds each (lOrdref, nAdd) pair once; the IndexOf
                            ' test skips a pair already listed.
                            cRub.lOrdref = aSymptom(h).lOrdRef
                            cRub.nAdd = aSymptom(h).lOrdRefAdd
                            If anRubrictoClip.IndexOf(cRub) = -1 Then
                                anRubrictoClip.Add(cRub)
                            End If
                        End With
                    End If
                End If
            Else
                ' In multi mode, the polarity list is read once, for nLoadedChapter, before the
                ' loop, so every lookup in the loop searches that chapter's list.
                Dim oPolitem(0) As Polarities
                Dim npi As Integer
                If gnMMExtra.IndexOf("BGGP") > -1 Then


                    If FileExists(sAppPath & "Data\SDP" & VB.Format(nLoadedChapter, "00000")) Then
                        PolarityReader(nLoadedChapter, oPolitem, True)
                        Array.Sort(oPolitem, New PolSorter)
                    End If

                End If
                For h = 0 To aSymptom.GetUpperBound(0)
                    If aSymptom(h).bHighlight Then
                        ' A highlighted rubric qualifies when lCrossRef is positive or uRem is
                        ' non-empty. With lCrossRef 0, its remedy range is empty (Lastrem =
                        ' Firstrem - 1).
                        If aSymptom(h).lCrossRef > 0 OrElse Not IsNothing(aSymptom(h).uRem) AndAlso aSymptom(h).uRem.Count > 0 Then
                            If NewRubric(aSymptom(h), CClipform) Then
                                i += 1
                                If i > ClipSymp.GetUpperBound(1) Then ReDim Preserve ClipSymp(10, i)
                                With ClipSymp(CClipform.clipindex, i)
                                    .Initialize()
                                    ClipSymp(CClipform.clipindex, i) = aSymptom(h)
                                    .bHighlight = False
                                    .combine = aSymptom(h).combine
                                    .iBkPt = aSymptom(h).iBkPt
                                    .iBkSrc = aSymptom(h).iBkSrc
                                    .iNumRem = aSymptom(h).iNumRem
                                    .isrch = aSymptom(h).isrch
                                    .lAudRef = aSymptom(h).lAudRef
                                    .lBmpRef = aSymptom(h).lBmpRef
                                    .lCrossRef = aSymptom(h).lCrossRef
                                    .lOrdRef = aSymptom(h).lOrdRef
                                    .lPosn = aSymptom(h).lPosn
                                    .lRemAdd = aSymptom(h).lRemAdd
                                    .lthemes = aSymptom(h).lthemes
                                    .lVidRef = aSymptom(h).lVidRef
                                    .strRubric = aSymptom(h).strRubric
                                    .sNode = aSymptom(h).sNode
                                    ' copy the order of importance too
                                    If gnMMExtra.IndexOf("BGGP") > -1 Then
                                        ' BinarySearch returns a negative value on a miss, so only
                                        ' an exact lOrdRef match links a polarity rubric.
                                        npi = Array.BinarySearch(oPolitem, ClipSymp(CClipform.clipindex, i).lOrdRef, New PolFinder)
                                        If npi > -1 Then
                                            Dim OPol As Symptom = GetRepertory(oPolitem(npi).nTo Mod 1000000 + 1, CType(oPolitem(npi).nTo \ 1000000, Integer), True)
                                            ClipSymp(CClipform.clipindex, i).oPol = OPol
                                            ReDim ClipSymp(CClipform.clipindex, i).oRem(OPol.lCrossRef - 1)
                                            For npi = 0 To OPol.lCrossRef - 1
                                                ClipSymp(CClipform.clipindex, i).oRem(npi) = GetRemedies(OPol.iNumRem, npi, CInt(OPol.lOrdRef \ 1000000))
                                            Next
                                        End If
                                    End If

                                    If i > ClipData.GetUpperBound(1) Then ReDim Preserve ClipData(ClipData.GetUpperBound(0), i)
                                    With ClipData(CClipform.clipindex, i)
                                        .Counter = h + 1
                                        .Weight = 1
                                        .Elim = False
                                        .Caus = False
                                        .RuleOut = False
                                        ' The same rules as single mode apply: the tree path's
                                        ' parts are used first, then the dvChapter row for the
                                        ' chapter code.
                                        If Not IsNothing(sArr) Then
                                            If sArr.GetUpperBound(0) >= 2 Then
                                                .Chapter = sArr(2)
                                                .Book = sArr(1)
                                            Else
                                                ii = dvChapter.Find(aSymptom(h).lOrdRef \ 1000000)

                                                If ii = -1 Then
                                                    If sArr.GetLength(0) = 3 Then
                                                        .Chapter = sArr(2)
                                                    Else
                                                        .Chapter = ""

                                                    End If
                                                    .Book = sArr(1)
                                                Else
                                                    .Chapter = dvChapter(ii)(2)
                                                    .Book = dvChapter(ii)(1)

                                                End If
                                            End If
                                        Else

                                            ' Without a tree path, Book and Chapter come straight
                                            ' from the dvChapter row for the chapter code.
                                            ii = dvChapter.Find(aSymptom(h).lOrdRef \ 1000000)
                                            .Chapter = dvChapter(ii)(2)
                                            .Book = dvChapter(ii)(1)

                                        End If
                                        .Firstrem = ClipRem.GetUpperBound(0) + 1
                                        [rem] = ClipRem.GetUpperBound(0)
                                        ReDim Preserve ClipRem(UBound(ClipRem) + aSymptom(h).lCrossRef)

                                        For j = 0 To aSymptom(h).lCrossRef - 1
                                            [rem] += 1
                                            ClipRem([rem]) = GetRemedies(aSymptom(h).iNumRem, j, aSymptom(h).lOrdRef \ 1000000)
                                        Next
                                        .Lastrem = [rem]
                                    End With
                                    If bEqualisation Then
                                        RepEqualisation(ClipData(CClipform.clipindex, i), ClipRem)
                                    End If
                                    cRub.lOrdref = aSymptom(h).lOrdRef
                                    cRub.nAdd = aSymptom(h).lOrdRefAdd
                                    If anRubrictoClip.IndexOf(cRub) = -1 Then
                                        anRubrictoClip.Add(cRub)
                                    End If
                                    Try
                                        ' lOrdRef \ 100000000 is the chapter code divided by 100,
                                        ' so chapters 1700 to 1799 and 6100 to 6199 qualify, and
                                        ' the low six digits index qItem. Example: 1705000042
                                        ' marks qItem(42). Errors here are swallowed, so the copy
                                        ' continues.
                                        If ClipSymp(CClipform.clipindex, i).lOrdRef \ 100000000 = 17 OrElse ClipSymp(CClipform.clipindex, i).lOrdRef \ 100000000 = 61 Then
                                            If qItem.GetLength(0) > 0 Then
                                                qItem(ClipSymp(CClipform.clipindex, i).lOrdRef Mod 1000000).Highlight = True
                                            End If
                                        End If
                                    Catch exg As Exception

                                    End Try

                                End With
                            End If
                        End If
                    End If
                Next
                ' After all rows are added, ScanRemedies runs once over this clipboard's rows and
                ' ClipRem.
                ScanRemedies(ClipSymp, CClipform.clipindex, ClipRem)
            End If

        Catch ex As Exception
            ' An error stops the copy at the current rubric; rows already added stay in the
            ' clipboard.
            MessageBox.Show(ex.Message)
        Finally
            ' Finally also runs after an error, so redraw and flagging happen even when the copy
            ' stopped partway.
            fDRAVIRIO.PicDisplay.Refresh()
            ' Finally also runs after an error, so bChangedClipboards is set even when the copy
            ' stopped partway.
            bChangedClipboards = True
            ' Unless maximised, the clipboard window is resized to PaintPage's content height,
            ' plus the form height outside PicDisplay, plus 10. Example: content 600, form 400 and
            ' PicDisplay 350 give 660; the height is then cut so the bottom stays on the desktop.
            If Not IsNothing(CClipform) AndAlso CClipform.WindowState <> System.Windows.Forms.FormWindowState.Maximized Then
                Using gPaint As Graphics = CClipform.PicDisplay.CreateGraphics
                    CClipform.Height = CClipform.PaintPage(CClipform.PicDisplay, New PaintEventArgs(gPaint, New System.Drawing.Rectangle(0, 0, CClipform.PicDisplay.Width, CClipform.PicDisplay.Height))) + CClipform.Height - CClipform.PicDisplay.Height + 10
                End Using
                If CClipform.Bottom > DeskTopRct.Bottom Then
                    CClipform.Height = DeskTopRct.Height - CClipform.Top
                End If
            End If
            ' The clipboard window is hidden only after it has been sized.
            If Not IsNothing(CClipform) Then CClipform.Visible = False
            ' With bAutoRepert, each FrmRepert bound to this clipboard index is redrawn and shown
            ' in normal state. Its height grows by nRemHt times four for each step of g_aRSSymp's
            ' upper bound, and a mouse move with no button is sent to PicSymp.
            If bAutoRepert Then
                Dim refclip As FrmRepert = Nothing
                For Each frmClip As FrmRepert In cRepertForm
                    If frmClip.clipindex = index Then
                        refclip = frmClip
                        refclip.Redraw()
                        refclip.Show()
                        If refclip.WindowState <> System.Windows.Forms.FormWindowState.Normal Then refclip.WindowState = System.Windows.Forms.FormWindowState.Normal
                        If Not IsNothing(g_aRSSymp) Then
                            With refclip
                                .Height += nRemHt * g_aRSSymp.GetUpperBound(0) * 4
                            End With
                        End If
                        refclip.Refresh()
                        refclip.PicSymp_MouseMove(refclip.PicSymp, New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 0, 0, 10))


                    End If
                Next
                ' When no window exists for this clipboard, one is created and stored in
                ' cRepertForm under the key "R" plus the index, such as "R3".
                If IsNothing(refclip) Then
                    refclip = New FrmRepert
                    refclip.clipindex = index
                    cRepertForm.Add(refclip, "R" & index.ToString)
                    refclip.Show()
                    If refclip.WindowState <> System.Windows.Forms.FormWindowState.Normal Then refclip.WindowState = System.Windows.Forms.FormWindowState.Normal
                    If Not IsNothing(g_aRSSymp) Then
                        With refclip
                            .Height += nRemHt * UBound(g_aRSSymp) * 4
                        End With
                    End If
                    refclip.Refresh()
                    refclip.PicSymp_MouseMove(refclip.PicSymp, New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 0, 0, 10))

                End If
            End If
            ' TsddRepertorise is re-enabled on every exit path, including after an error.
            fDRAVIRIO.TsddRepertorise.Enabled = True
        End Try

    End Sub

End Module
