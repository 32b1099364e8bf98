Imports System.IO
Imports System.Drawing.Printing

''' <summary>
''' Project routines that the other files call unqualified.
''' </summary>
Partial Module modMain

    ''' <summary>The main window's tabs, as nTabCtlIndex holds them.</summary>
    Friend Enum eTabCtl
        REPERT = 1
        MMC = 2
        SYMPTOM = 5
    End Enum

    ''' <summary>The search dialog's tabs, as srchIndex holds them.</summary>
    Friend Enum eSrchitem
        SEARCH_RUBRIC = 1
        SEARCH_ORGAN = 2
    End Enum

    ''' <summary>The grade block styles of nCaraBlock: 0 fits the font to the block height.</summary>
    Friend Enum eMEASURES
        FIXED_HEIGHT = 0
        FLASH = 1
    End Enum

    ''' <summary>Which block size DrawBlocks uses: the repertory's or the remedy comparison's.</summary>
    Friend Enum enumBlockType
        Vision2Capped = 0
        ReX = 1
    End Enum

    ''' <summary>The block shapes of nCaraBlock and nRxCaraBlock: 0 an ellipse, 1 a rounded rectangle.</summary>
    Friend Enum enumCapType
        Circle = 0
        RoundRect = 1
    End Enum

    ''' <summary>The settings key of each standard font, indexed like fntStd.</summary>
    Private ReadOnly asStdFontKeys() As String = {"General Font", "Symptom Font", "Remedy Font", "MM Chapter Font", "MM Section Font", "MM Font",
        "Remedy Screen Font", "Remedy Full Font", "Remedy Common Font", "Remedy Header Font", "Dictionary Header", "Dictionary Font",
        "Rep Symptom Font", "Rep Remedy Font", "Rep Cell Font", "Explorer Font", "MM Header", "Hierarchical explorer",
        "Remedy Pane Main Font", "Remedy Pane Sub Font", "Rep Grades", "Rep Scores", "Hierarchical Remedies"}

    ''' <summary>
    ''' A chapter data file named without its extension exists as .bnu (Unicode) or .bin (ANSI),
    ''' the two files the readers open; sFound gets the path found, the .bnu first as they prefer it.
    ''' </summary>
    Public Function FileExists(ByVal sBase As String, Optional ByRef sFound As String = "") As Boolean
        For Each sExt As String In {".bnu", ".bin"}
            If File.Exists(sBase & sExt) Then
                sFound = sBase & sExt
                Return True
            End If
        Next
        sFound = ""
        Return False
    End Function

    ''' <summary>
    ''' False when every author of the remedy is in the excluded list asAuthEx, as the clipboard and
    ''' polarity displays hide them. A source code above -1 is the author (old chapters); -2 names
    ''' the author in iAuNum, as does a user-added remedy with one author (iAuCt 1). A book remedy of
    ''' a new-format chapter (bVersion2) has iAuCt authors from iAuNum in the loaded chapter's author
    ''' list (aAuth), an iAuCt of 0 meaning the one at iAuNum; it stays while any of them is allowed.
    ''' A remedy with no author is never hidden.
    ''' </summary>
    Public Function NotExcludedAuthor(ByVal d As Drug) As Boolean
        If asAuthEx.Count = 0 Then Return True
        If d.iCodeSrc > -1 Then Return asAuthEx.IndexOf(d.iCodeSrc) = -1
        If d.iCodeSrc = -2 Then Return asAuthEx.IndexOf(d.iAuNum) = -1
        If d.bUserAdded OrElse d.bUserRemedy Then Return d.iAuCt < 1 OrElse asAuthEx.IndexOf(d.iAuNum) = -1
        If Not bVersion2 OrElse d.iAuNum < 0 Then Return True
        For i As Integer = 0 To Math.Max(d.iAuCt, 1) - 1
            If asAuthEx.IndexOf(GetAuthor(d.iAuNum + i)) = -1 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The file name of a remedy's keynote or relationship file: the abbreviation, a dot and the
    ''' extension, as MDIForm names the user's copy (sNode &amp; ".user." &amp; sKeyExt).
    ''' </summary>
    Public Function BuildFilename(ByVal sAbbrev As String, ByVal sExt As String) As String
        Return sAbbrev & "." & sExt
    End Function

    ''' <summary>
    ''' Makes sAbb the remedy whose materia medica MatMedLink opens, as FChart does before its call:
    ''' MatMedLink reads sRemed and lngPos(0), which the main window's remedy page rewrites whenever
    ''' it repaints.
    ''' </summary>
    Public Sub SetMatMedRemedy(ByVal sAbb As String)
        Dim dt As New DataTable
        Using cmd As New OleDb.OleDbCommand("SELECT Long_Name, [Common Name] FROM Remedies WHERE Abbreviation=?", OledbConnection1), da As New OleDb.OleDbDataAdapter(cmd)
            cmd.Parameters.AddWithValue("?", sAbb)
            da.Fill(dt)
        End Using
        lngPosMM = 0
        lngPos(0).nCodeNo = 0
        lngPos(0).sAbb = sAbb
        lngPos(0).sLongname = If(dt.Rows.Count > 0, NulltoBlank(dt.Rows(0)("Long_Name")), "")
        lngPos(0).sCommonname = If(dt.Rows.Count > 0, NulltoBlank(dt.Rows(0)("Common Name")), "")
        lngPos(0).Y = 0
        sRemed = sAbb
    End Sub

    ''' <summary>Saves the standard font fntStd(index) under the settings key it is loaded from.</summary>
    Public Sub SaveChangedFontSettings(ByVal index As Integer)
        SaveFontSettings(asStdFontKeys(index), fntStd(index))
    End Sub

    ''' <summary>
    ''' True when the document prints in colour: the Colour Printer option (bColourPrinter) is on
    ''' and the chosen printer's page settings are in colour. Without a usable printer the option
    ''' alone decides, so a repertorisation drawn for the screen keeps its colours.
    ''' </summary>
    Public Function GetColourSetting(ByVal pd As PrintDocument) As Boolean
        If Not bColourPrinter Then Return False
        Try
            If pd.PrinterSettings.IsValid Then Return pd.PrinterSettings.SupportsColor AndAlso pd.DefaultPageSettings.Color
        Catch ex As Exception
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Finds the media files of a rubric named by sBase (Media\r...), as LoadMMFile finds a
    ''' remedy's: a picture (.jpg, .dib, .bmp, .png), a sound (.mp3, .wav) and a movie (.avi, .mpg,
    ''' .mov), the user's copy (sBase &amp; ".user" &amp; ext) before the shipped one. Each name
    ''' found is returned; the others keep their value.
    ''' </summary>
    Public Sub MediaFileExists(ByVal sBase As String, ByRef sMovie As String, ByRef sPicture As String, ByRef sSound As String)
        Dim sFound As String
        sFound = FindMediaFile(sBase, {".jpg", ".dib", ".bmp", ".png"})
        If sFound.Length > 0 Then sPicture = sFound
        sFound = FindMediaFile(sBase, {".mp3", ".wav"})
        If sFound.Length > 0 Then sSound = sFound
        sFound = FindMediaFile(sBase, {".avi", ".mpg", ".mov"})
        If sFound.Length > 0 Then sMovie = sFound
    End Sub

    Private Function FindMediaFile(ByVal sBase As String, ByVal asExt() As String) As String
        For Each sUser As String In {".user", ""}
            For Each sExt As String In asExt
                ' In the system's own form: FrmImage opens it with Image.FromFile, which Mono's
                ' MONO_IOMAP doesn't map.
                If File.Exists(sBase & sUser & sExt) Then Return (sBase & sUser & sExt).Replace("\"c, Path.DirectorySeparatorChar)
            Next
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Deletes the thumbnail copies (bmpsN.tmp, bmppN.tmp) that the multimedia window makes in
    ''' Media\. A copy still in use stays, and is replaced the next time the window lists it.
    ''' </summary>
    Public Sub CleanUpTmpFiles()
        If Not Directory.Exists(sAppPath & "Media\") Then Exit Sub
        For Each sFile As String In Directory.GetFiles(sAppPath & "Media\", "bmp*.tmp")
            Try
                File.Delete(sFile)
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The publication number at nLibIndex in the publication list of chapter nChapter: a remedy's
    ''' publications are numbered from its iLibNum. The list is Data\SDBnnnnn, beside the author
    ''' list SDAnnnnn and read the same way: a headerless run of Int32, the .bnu before the .bin.
    ''' -1 when the chapter has no list or the index lies outside it.
    ''' </summary>
    Public Function GetPublication(ByVal nLibIndex As Integer, ByVal nChapter As Integer) As Integer
        Dim sFile As String = ""
        If nLibIndex < 0 OrElse Not FileExists(sAppPath & "Data\SDB" & Format(nChapter, "00000"), sFile) Then Return -1
        Try
            Using fs As New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                If (CLng(nLibIndex) + 1) * 4 > fs.Length Then Return -1
                Using br As New BinaryReader(fs)
                    fs.Position = CLng(nLibIndex) * 4
                    Return br.ReadInt32()
                End Using
            End Using
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' The English text of rubric index (lOrdRef Mod 1000000) of a translated chapter, from
    ''' Data\syennnnn: an English copy of the chapter's SYM file with the same fixed-length records
    ''' (486 bytes in the Unicode .bnu, 286 in the ANSI .bin, the .bnu first): a UInt32 order
    ''' reference, then the text as a length-prefixed string padded with NULs. Record index holds
    ''' rubric index; with bFilter, as GetRepertory does, the records around it are searched for
    ''' the one whose order reference ends in index. An empty string when there is none.
    ''' </summary>
    Public Function GetEnglish(ByVal index As Integer, ByVal nChapter As Integer, ByVal bFilter As Boolean) As String
        Dim sFile As String = ""
        If index < 0 OrElse Not FileExists(sAppPath & "Data\sye" & Format(nChapter, "00000"), sFile) Then Return ""
        Dim bUnicode As Boolean = sFile.EndsWith(".bnu", StringComparison.OrdinalIgnoreCase)
        Dim nLen As Integer = If(bUnicode, 486, 286)
        Try
            Using fs As New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                Using br As New BinaryReader(fs, If(bUnicode, fEncU, fEncA))
                    Dim nLast As Long = fs.Length \ nLen - 1
                    Dim nRec As Long = Math.Min(CLng(index), nLast)
                    If nRec < 0 Then Return ""
                    fs.Position = nRec * nLen
                    Dim nOrd As Long = br.ReadUInt32() Mod 1000000
                    If bFilter Then
                        Do While nOrd > index AndAlso nRec > 0
                            nRec -= 1
                            fs.Position = nRec * nLen
                            nOrd = br.ReadUInt32() Mod 1000000
                        Loop
                        Do While nOrd < index AndAlso nRec < nLast
                            nRec += 1
                            fs.Position = nRec * nLen
                            nOrd = br.ReadUInt32() Mod 1000000
                        Loop
                        If nOrd <> index Then Return ""
                    ElseIf nRec <> index Then
                        Return ""
                    End If
                    Dim s As String = br.ReadString()
                    If s.IndexOf(ControlChars.NullChar) > -1 Then s = s.Substring(0, s.IndexOf(ControlChars.NullChar))
                    Return s.Trim()
                End Using
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Fills the remedy lists from the Remedies view and the user's remedies (User\Remedies.dat):
    ''' Remedy gets a RemedyList (number, abbreviation) for each, in number order (RLSorter) as
    ''' its binary searches need, and RefSort the abbreviations in the case-insensitive order in
    ''' which the repertorisation searches its rows. The view's sort does not matter.
    ''' </summary>
    Public Sub LoadAllRemedies(ByVal dv As DataView)
        If IsNothing(Remedy) Then Remedy = New ArrayList
        Remedy.Clear()
        RefSort.Clear()
        For Each drv As DataRowView In dv
            If IsDBNull(drv.Item("Remedy_Number")) OrElse IsDBNull(drv.Item("Abbreviation")) Then Continue For
            AddRemedy(CInt(drv.Item("Remedy_Number")), CStr(drv.Item("Abbreviation")))
        Next
        ReadUserRemedies()
        If Not IsNothing(aURem) Then
            For Each u As UserRemedy In aURem
                If Not IsNothing(u.sAbb) AndAlso u.sAbb.Length > 0 Then AddRemedy(u.nRemNo, u.sAbb)
            Next
        End If
        Remedy.Sort(New ClsCompare.RLSorter)
        RefSort.Sort(New CaseInsensitiveComparer(Globalization.CultureInfo.CurrentCulture))
    End Sub

    Private Sub AddRemedy(ByVal nID As Integer, ByVal sAbb As String)
        Dim r As RemedyList
        r.ID = nID
        r.sRem = sAbb
        Remedy.Add(r)
        RefSort.Add(sAbb)
    End Sub

    ''' <summary>
    ''' Fills ValidChars, the characters that may begin or end an index word (and that a search word
    ''' keeps), as one-character strings: digits, the letters A to Z and a to z, and the accented
    ''' letters of Latin-1 (À to ÿ but × and ÷).
    ''' </summary>
    Public Sub LoadValidChars()
        ValidChars.Clear()
        For n As Integer = AscW("0"c) To AscW("9"c)
            ValidChars.Add(ChrW(n).ToString)
        Next
        For n As Integer = AscW("A"c) To AscW("Z"c)
            ValidChars.Add(ChrW(n).ToString)
        Next
        For n As Integer = AscW("a"c) To AscW("z"c)
            ValidChars.Add(ChrW(n).ToString)
        Next
        For n As Integer = &HC0 To &HFF
            If n <> &HD7 AndAlso n <> &HF7 Then ValidChars.Add(ChrW(n).ToString)
        Next
    End Sub

    ''' <summary>
    ''' Loads the materia medica word index aMMIndex that the search window lists and searches:
    ''' the words of every Index\*.IX1 and Index32\*.IX1 file. LoadPrimaryMMInd merges the files
    ''' after the first of each folder into what is loaded and sorts it, so the first files' words
    ''' are read here, by the same rules.
    ''' </summary>
    Public Sub LoadMMWords()
        aMMIndex.Clear()
        For Each sDir As String In {"Index\", "Index32\"}
            If Directory.Exists(sAppPath & sDir) Then
                Dim aFiles() As String = Directory.GetFiles(sAppPath & sDir, "*.ix1")
                If aFiles.Length > 0 Then ReadMMWordFile(aFiles(0), aMMIndex)
            End If
        Next
        If Directory.Exists(sAppPath & "Index\") Then LoadPrimaryMMInd(aMMIndex)
        aMMIndex.Sort()
    End Sub

    ''' <summary>
    ''' Adds the words of one index file not yet in aList: records of a length-prefixed string and
    ''' two Int32, one leading and one trailing character outside ValidChars dropped, cut at a NUL.
    ''' </summary>
    Private Sub ReadMMWordFile(ByVal sFile As String, ByVal aList As ArrayList)
        Try
            Using fs As New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                Using br As New BinaryReader(fs, fEnc)
                    Do Until fs.Position >= fs.Length
                        Dim sWord As String = br.ReadString
                        br.ReadInt32()
                        br.ReadInt32()
                        If sWord.Length > 0 AndAlso ValidChars.IndexOf(sWord.Substring(0, 1)) = -1 Then sWord = sWord.Substring(1)
                        If sWord.Length > 0 AndAlso ValidChars.IndexOf(sWord.Substring(sWord.Length - 1, 1)) = -1 Then sWord = sWord.Substring(0, sWord.Length - 1)
                        If sWord.IndexOf(ControlChars.NullChar) > -1 Then sWord = sWord.Substring(0, sWord.IndexOf(ControlChars.NullChar))
                        If sWord.Length > 0 AndAlso Not aList.Contains(sWord) Then aList.Add(sWord)
                    Loop
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears the highlight of every rubric of the loaded chapter (recSymptom), before the
    ''' structured search highlights the one it finds.
    ''' </summary>
    Public Sub UnhighlightAll()
        If IsNothing(recSymptom) Then Exit Sub
        For i As Integer = 0 To recSymptom.GetUpperBound(0)
            recSymptom(i).bHighlight = False
        Next
    End Sub
End Module
