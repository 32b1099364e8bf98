Imports System.Data
Imports System.Text

''' <summary>
''' The routines the program's jobs call unqualified (modMainRoutines.vb) and the small readers
''' beside them: the password cipher, Cases.xml, the chapter side files (SDA authors, SDB
''' publications, sye English text), exclusion of authors, the remedy lists and the word index.
''' Each test lays its files out in a folder of its own and points sAppPath at it.
''' </summary>
Public Class RoutineTests

    Private Shared Function NewAppDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "galrovex-rt-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "Data"))
        sAppPath = dir & "\"
        fEnc = Encoding.GetEncoding(1252)
        fEncA = Encoding.GetEncoding(1252)
        fEncU = Encoding.Unicode
        Return dir
    End Function

    Private Shared Sub WriteInts(ByVal file As String, ParamArray values() As Integer)
        Using bw As New BinaryWriter(IO.File.Create(file))
            For Each v As Integer In values
                bw.Write(v)
            Next
        End Using
    End Sub

    ''' <summary>Records as the SYM readers read them: UInt32 order reference, 200-character text, 20 Int32.</summary>
    Private Shared Sub WriteRubrics(ByVal file As String, ByVal enc As Encoding, ByVal ords() As Integer, ByVal texts() As String)
        Using bw As New BinaryWriter(IO.File.Create(file), enc)
            For i As Integer = 0 To ords.Length - 1
                bw.Write(CUInt(ords(i)))
                bw.Write(texts(i).PadRight(200, ControlChars.NullChar))
                For k As Integer = 1 To 20
                    bw.Write(0)
                Next
            Next
        End Using
    End Sub

    Private Shared Sub WriteIndexWords(ByVal file As String, ParamArray words() As String)
        Using bw As New BinaryWriter(IO.File.Create(file), fEnc)
            For Each w As String In words
                bw.Write(w) : bw.Write(1) : bw.Write(0)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Password_EncryptsToTextThatDecryptsBack()
        Dim s As String = clsEncrypt.EncryptString("Geheim wört 1")
        Assert.NotEqual("Geheim wört 1", s)
        Assert.NotEqual(s, clsEncrypt.EncryptString("Geheim wört 1"))
        Assert.Equal("Geheim wört 1", clsEncrypt.DecryptString(s))
        Assert.Null(clsEncrypt.DecryptString("not a stored password"))
    End Sub

    <Fact>
    Public Sub CasesXml_GivesTheDatabasePath_AndAChangedPathIsSavedAndReadBack()
        Dim dir As String = NewAppDir()
        Dim xml As String = Path.Combine(dir, "Cases.xml")
        IO.File.WriteAllText(xml, "[Settings]" & vbCrLf & "Database Path=D:\Practice" & vbCrLf & "[Other]" & vbCrLf & "Key=1" & vbCrLf)
        Assert.Equal("D:\Practice\", LoadXMLValues(sAppPath & "Cases.xml"))

        Dim ifr As New IniFileReader(xml)
        ifr.SetIniValue("Settings", "Database Path", "E:\Moved & Cases\")
        ifr.XmlDoc.Save(sAppPath & "Cases.xml")
        Assert.Equal("E:\Moved & Cases\", LoadXMLValues(sAppPath & "Cases.xml"))
        Assert.Equal("1", New IniFileReader(xml).GetIniValue("other", "KEY"))

        IO.File.WriteAllText(xml, "[Other]" & vbCrLf & "Key=1" & vbCrLf)
        Assert.Equal(sAppPath, LoadXMLValues(sAppPath & "Cases.xml"))
    End Sub

    <Fact>
    Public Sub FileExists_FindsTheUnicodeFileFirst_ThenTheAnsiOne_NotABareName()
        Dim dir As String = NewAppDir()
        Dim found As String = ""
        WriteInts(Path.Combine(dir, "Data", "SDA00012.bin"), 1)
        Assert.True(FileExists(sAppPath & "Data\SDA00012", found))
        Assert.EndsWith("SDA00012.bin", found)
        WriteInts(Path.Combine(dir, "Data", "SDA00012.bnu"), 1)
        Assert.True(FileExists(sAppPath & "Data\SDA00012", found))
        Assert.EndsWith("SDA00012.bnu", found)
        WriteInts(Path.Combine(dir, "Data", "SDP00013"), 1)
        Assert.False(FileExists(sAppPath & "Data\SDP00013", found))
        Assert.Equal("", found)
    End Sub

    <Fact>
    Public Sub ExcludedAuthor_HidesARemedy_ButOneWithSeveralAuthorsOnlyWhenAllAreExcluded()
        NewAppDir()
        asAuthEx.Clear()
        asAuthEx.Add(7)
        ' the author list of a chapter, left in memory whatever chapter is loaded
        aAuth = {7, 8, 7, 7}
        Try
            ' old chapters: the source code is the author; -1 is none
            Assert.False(NotExcludedAuthor(New Drug With {.iCodeSrc = 7}))
            Assert.True(NotExcludedAuthor(New Drug With {.iCodeSrc = 8}))
            Assert.True(NotExcludedAuthor(New Drug With {.iCodeSrc = -1}))
            ' user-added: -2 or one author names it in iAuNum; none is never hidden
            Assert.False(NotExcludedAuthor(New Drug With {.iCodeSrc = -2, .iAuNum = 7, .iAuCt = 1, .bUserAdded = True}))
            Assert.True(NotExcludedAuthor(New Drug With {.iCodeSrc = -1, .iAuNum = 0, .iAuCt = 0, .bUserAdded = True}))
            ' new chapters: iAuCt authors from iAuNum in the chapter's author list
            bVersion2 = True
            Assert.False(NotExcludedAuthor(New Drug With {.iCodeSrc = -1, .iAuNum = 0, .iAuCt = 1}))
            Assert.True(NotExcludedAuthor(New Drug With {.iCodeSrc = -1, .iAuNum = 0, .iAuCt = 2}))
            Assert.False(NotExcludedAuthor(New Drug With {.iCodeSrc = -1, .iAuNum = 2, .iAuCt = 2}))
            Assert.True(NotExcludedAuthor(New Drug With {.iCodeSrc = -1, .iAuNum = 1, .iAuCt = 0}))
            asAuthEx.Clear()
            Assert.True(NotExcludedAuthor(New Drug With {.iCodeSrc = 7}))
        Finally
            asAuthEx.Clear()
            bVersion2 = False
            aAuth = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub ChapterAuthorsAndPublications_AreReadFromTheChaptersSideFiles()
        Dim dir As String = NewAppDir()
        WriteInts(Path.Combine(dir, "Data", "SDA00012.bin"), 101, 102, 103)
        Assert.Equal(102, GetAuthor(1, 12, 57))
        Assert.Equal(-1, GetAuthor(3, 12, 57))
        Assert.Equal(-1, GetAuthor(0, 13, 57))
        WriteInts(Path.Combine(dir, "Data", "SDA00012.bnu"), 201, 202)
        Assert.Equal(201, GetAuthor(0, 12, 57))

        WriteInts(Path.Combine(dir, "Data", "SDB00012.bin"), 501, 502, 503)
        Dim d As New Drug With {.iLibNum = 1, .iLibCt = 2}
        Assert.Equal({502, 503}, Enumerable.Range(0, d.iLibCt).Select(Function(n) GetPublication(d.iLibNum + n, 12)).ToArray())
        Assert.Equal(-1, GetPublication(3, 12))
        Assert.Equal(-1, GetPublication(0, 13))
    End Sub

    <Fact>
    Public Sub EnglishText_OfATranslatedRubric_IsFoundByItsOrderReference()
        Dim dir As String = NewAppDir()
        Assert.Equal("", GetEnglish(1, 12, True))
        ' The ANSI file: records 286 bytes, one ordinal missing, so index 3 lies in record 2.
        WriteRubrics(Path.Combine(dir, "Data", "sye00012.bin"), fEncA, {12000000, 12000001, 12000003}, {"Mind", "Head, pain", "Head, pain, forehead"})
        Dim lOrdRef As Long = 12000001
        Assert.Equal("Head, pain", GetEnglish(CInt(lOrdRef Mod 1000000), CInt(lOrdRef \ 1000000), True))
        Assert.Equal("Head, pain, forehead", GetEnglish(3, 12, True))
        Assert.Equal("", GetEnglish(2, 12, True))
        Assert.Equal("", GetEnglish(2, 13, True))
        ' The Unicode file (486-byte records) is read first.
        WriteRubrics(Path.Combine(dir, "Data", "sye00012.bnu"), fEncU, {12000000, 12000001}, {"Gemüt", "Kopf, Schmerz"})
        Assert.Equal("Kopf, Schmerz", GetEnglish(1, 12, True))
    End Sub

    <Fact>
    Public Sub RemedyLists_HoldTheBookAndUserRemedies_InTheOrdersTheirSearchesNeed()
        NewAppDir()
        Dim dt As New DataTable
        dt.Columns.Add("Remedy_Number", GetType(Integer))
        dt.Columns.Add("Abbreviation", GetType(String))
        dt.Columns.Add("Long_Name", GetType(String))
        dt.Rows.Add(57, "Bell", "Belladonna")
        dt.Rows.Add(3, "acon", "Aconitum napellus")
        dt.Rows.Add(120, "Zinc", "Zincum metallicum")
        aURem = {New UserRemedy With {.sAbb = "calc-x", .sName = "x", .sLongName = "Calcarea x", .nRemNo = 9001}}
        WriteUserRemedies()
        aURem = Nothing
        Remedy = New ArrayList From {New RemedyList With {.ID = 1, .sRem = "old"}}
        LoadAllRemedies(New DataView(dt) With {.Sort = "Long_Name"})

        Assert.Equal({3, 57, 120, 9001}, Remedy.Cast(Of RemedyList)().Select(Function(r) r.ID).ToArray())
        Assert.Equal("Bell", CType(Remedy(Remedy.BinarySearch(20057 Mod 10000, New ClsCompare.RLFinder)), RemedyList).sRem)
        Assert.Equal("calc-x", CType(Remedy(Remedy.BinarySearch(9001, New ClsCompare.RLFinder)), RemedyList).sRem)
        Assert.Equal({"acon", "Bell", "calc-x", "Zinc"}, RefSort.Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub WordIndex_HoldsTheWordsOfEveryIndexFile_TrimmedToValidCharacters()
        Dim dir As String = NewAppDir()
        LoadValidChars()
        For Each c As String In {"a", "Z", "5", "ä", "ß", "É"}
            Assert.Contains(c, ValidChars.Cast(Of String)())
        Next
        For Each c As String In {" ", ",", "(", ";", "×"}
            Assert.DoesNotContain(c, ValidChars.Cast(Of String)())
        Next

        Directory.CreateDirectory(Path.Combine(dir, "Index"))
        Directory.CreateDirectory(Path.Combine(dir, "Index32"))
        WriteIndexWords(Path.Combine(dir, "Index", "Classic1.ix1"), "headache", "(fever", "chill;")
        WriteIndexWords(Path.Combine(dir, "Index", "Classic2.ix1"), "fever", "(", "nausea", "thirst")
        WriteIndexWords(Path.Combine(dir, "Index32", "Mm1.ix1"), "anxiety", "thirst")
        aMMIndex.Add("stale")
        LoadMMWords()
        Assert.Equal({"anxiety", "chill", "fever", "headache", "nausea", "thirst"}, aMMIndex.Cast(Of String)().ToArray())
    End Sub

    ' A chapter name is capitalised word by word, also where a word holds the next one.
    <Fact>
    Public Sub ChapterName_IsCapitalisedWordByWord()
        Assert.Equal("Pain In The Head, Heat Eat", Capitalise("pain in the head, heat eat"))
    End Sub

    <Fact>
    Public Sub StructuredSearch_ClearsEveryHighlightOfTheChapter()
        ReDim recSymptom(2)
        recSymptom(0).bHighlight = True
        recSymptom(2).bHighlight = True
        UnhighlightAll()
        Assert.All(recSymptom, Sub(s) Assert.False(s.bHighlight))
    End Sub

    <Fact>
    Public Sub RubricMedia_TheUsersCopyComesFirst_AndTheViewersTemporaryCopiesAreRemoved()
        Dim dir As String = NewAppDir()
        Dim media As String = Path.Combine(dir, "Media")
        Directory.CreateDirectory(media)
        For Each f As String In {"r0012000001.jpg", "r0012000001.user.png", "r0012000001.wav", "bmps0.tmp", "bmpp1.tmp", "keep.tmp"}
            IO.File.WriteAllText(Path.Combine(media, f), "x")
        Next
        Dim sMovie As String = "", sPicture As String = "", sSound As String = ""
        MediaFileExists(sAppPath & "Media\r0012000001", sMovie, sPicture, sSound)
        Assert.EndsWith("r0012000001.user.png", sPicture)
        Assert.EndsWith("r0012000001.wav", sSound)
        Assert.Equal("", sMovie)

        CleanUpTmpFiles()
        Assert.Equal({"keep.tmp"}, Directory.GetFiles(media, "*.tmp").Select(Function(f) Path.GetFileName(f)).ToArray())
    End Sub

    <Fact>
    Public Sub Printing_IsInColour_AsTheColourPrinterOptionSays()
        Try
            Dim pd As New Drawing.Printing.PrintDocument
            bColourPrinter = False
            Assert.False(GetColourSetting(pd))
            bColourPrinter = True
            If Not pd.PrinterSettings.IsValid Then Assert.True(GetColourSetting(pd))
        Finally
            bColourPrinter = True
        End Try
    End Sub
End Class
