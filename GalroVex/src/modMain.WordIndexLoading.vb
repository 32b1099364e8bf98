' Reads application settings, loads colour themes, logs diagnostics and builds the word list used
' by the index search. String, Single and Boolean settings are looked up first in
' VisionSettings.mdb when it exists, and otherwise in an INI file through GetPrivateProfileString,
' after which the INI value is written into the database. LoadColourThemes and LoadThemes read
' Themes.ini and set CTChosenColourTheme and fntPane. LoadAthInd fills the shared aAthIndex list
' with words from the binary .1 index files and keeps it sorted. FilterOutEmptyWords builds
' Classic.1 and Classic.2 from ATHIDX1Ordered and then renames that file, so a later LoadAthInd
' reads Classic.1 instead.
Option Compare Text
Option Explicit On

Imports System.Data.OleDb
Imports PVS.MediaPlayer.MediaPlayer
Imports PVS.MediaPlayer

Imports GalroVex.modDeclare
Imports GalroVex.modGlobal
Imports GalroVex.ModLocal
Imports System.IO

Partial Module modMain
    ''' <summary>
    ''' Appends a numbered line with the caller's text and the process working set to VisionLog.log
    ''' in sAppPath. The file is opened on the first call, while nLogNum is still 0, and stays open
    ''' under that number. Every error is swallowed, so logging never stops the caller.
    ''' </summary>
    Public Sub LogData(ByVal sText As String)
        Try
            nDeBugCtr = nDeBugCtr + 1
            If nLogNum = 0 Then
                nLogNum = FreeFile()
                FileOpen(nLogNum, sAppPath & "VisionLog.log", OpenMode.Output)
            End If
            ' Forces a full collection before sampling, so freed objects can be reclaimed first;
            ' each log line pays for that collection.
            GC.Collect()
            Dim workingMemory As Long = System.Diagnostics.Process.GetCurrentProcess().WorkingSet64
            ' Bytes are divided by 1,000,000, so a working set of 52,428,800 bytes prints as
            ' 52.43, with grouping and decimal marks from the current culture.
            PrintLine(nLogNum, nDeBugCtr & ": " & sText & " Memory usage: " & (workingMemory / 1000000).ToString("#,###,###,##0.00"))
        Catch ex As Exception

        End Try
    End Sub
#Region "Novel"
    ''' <summary>
    ''' Rebuilds MyColourThemes from consecutive keys "Theme 1", "Theme 2" and so on in the Themes
    ''' section of Themes.ini. Each value has the form title:colour:colour..., and each colour is an
    ''' integer ARGB value.
    ''' </summary>
    Friend Sub LoadColourThemes()
        MyColourThemes = New List(Of ColourTheme)
        Dim nCtr As Integer = 1
        Dim nCt2 As Integer
        Dim sThemeSettings As String() = GetStringValue("Themes", "Theme " & nCtr, "", sAppPath & "Themes.ini").Split(":")
        ' A missing key returns the empty default, which splits into one element, so the loop ends
        ' at the first gap in the numbering. A "Theme 5" that follows a missing "Theme 4" is never
        ' read, and neither is a value without a colon.
        Do Until sThemeSettings.GetLength(0) = 1
            Dim lColours As New List(Of Color)
            For nCt2 = 1 To sThemeSettings.GetUpperBound(0)
                ' Index 0 is the title, so colours start at index 1; a field that Int cannot
                ' convert raises an error out of this method.
                lColours.Add(Color.FromArgb(Int(sThemeSettings(nCt2))))
            Next
            ' Short lists are padded with Silver to twelve entries; for example,
            ' "Dark:-16777216:-1" gives two colours followed by ten Silver. LoadThemes reads
            ' Colors(4) to Colors(7).
            Do While lColours.Count < 12
                lColours.Add(Color.Silver)
            Loop
            MyColourThemes.Add(New ColourTheme(GetLocalString(sThemeSettings(0)), lColours))
            nCtr += 1
            sThemeSettings = GetStringValue("Themes", "Theme " & nCtr, "", sAppPath & "Themes.ini").Split(":")
        Loop
    End Sub
    ''' <summary>
    ''' Loads the themes and sets CTChosenColourTheme from the "Colour theme" setting. It falls back
    ''' to a built-in "Base" theme when Themes.ini yields no themes or when the stored number is not
    ''' below the theme count.
    ''' </summary>
    Friend Sub LoadThemes()
        LoadColourThemes()
        Dim nCtr As Integer
        For nCtr = 0 To MyColourThemes.Count - 1
            ' Each title already went through GetLocalString when its theme was built; here it
            ' goes through it a second time.
            MyColourThemes(nCtr).Title = GetLocalString(MyColourThemes(nCtr).Title)
        Next
        If MyColourThemes.Count = 0 Then
            ' Twelve colours, the same length LoadColourThemes pads every loaded theme to.
            Dim lColours As New List(Of Color) From {Color.White, Color.Black, Color.Blue, Color.White, Color.White, Color.White, Color.White, Color.White, Color.Black, Color.Black, Color.Black, Color.Black}
            CTChosenColourTheme = New ColourTheme("Base", lColours)
        Else
            ' The number is read through the database-first lookup as a Single and converted with
            ' CInt; -1, the default when nothing is stored, selects the first theme.
            Dim nSelectedTheme As Integer = CInt(GetSngValue("Settings", "Colour theme", -1))
            If nSelectedTheme = -1 Then
                CTChosenColourTheme = MyColourThemes(0)
            Else
                If nSelectedTheme < MyColourThemes.Count Then
                    CTChosenColourTheme = MyColourThemes(nSelectedTheme)
                    ' Pane entries 0 to 4 take theme colours 4, 5, 6, 7 and 4 again; the default
                    ' first-theme branch and both fallbacks leave fntPane as it was.
                    fntPane(0) = CTChosenColourTheme.Colors(4)
                    fntPane(1) = CTChosenColourTheme.Colors(5)
                    fntPane(2) = CTChosenColourTheme.Colors(6)
                    fntPane(3) = CTChosenColourTheme.Colors(7)
                    fntPane(4) = CTChosenColourTheme.Colors(4)
                Else
                    ' This fallback list holds seven colours, so it has no Colors entries above
                    ' index 6.
                    Dim lColours As New List(Of Color) From {Color.Black, Color.Gray, Color.Blue, Color.Black, Color.Black, Color.Black, Color.Black}
                    CTChosenColourTheme = New ColourTheme("Base", lColours)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Reads a string setting, consulting VisionSettings.mdb first when it exists. When the file is
    ''' absent, or ReadSettingsFile returns False, the value comes from the INI file named by
    ''' lpFileName and is then copied into the database through WriteSettingsFile.
    ''' </summary>
    Public Function GetStringValue(ByVal sAppName As String, ByVal sKeyName As String, ByVal sDefault As String) As String
        Dim sReturn As String = ""
        If File.Exists(sAppPath & "VisionSettings.mdb") Then
            If ReadSettingsFile(sAppName, sKeyName, sReturn, sDefault) Then
                Return sReturn
            End If
        End If
        ' lpReturnstring, nSize and valid are module-level fields shared by all the Get functions,
        ' so each call overwrites them. The 255-character buffer caps a returned value at 254
        ' characters, since the API keeps room for its terminating null.
        lpReturnstring = Space(255)
        nSize = 255
        valid = GetPrivateProfileString(sAppName, sKeyName, sDefault, lpReturnstring, nSize, lpFileName)
        ' valid is the number of characters the API copied, so Substring drops the unused padding;
        ' an absent key yields sDefault.
        GetStringValue = lpReturnstring.Substring(0, valid)
        If File.Exists(sAppPath & "VisionSettings.mdb") Then
            WriteSettingsFile(sAppName, sKeyName, GetStringValue)
        End If
    End Function
    ''' <summary>
    ''' INI-only variant that reads straight from the given file and neither consults nor updates
    ''' VisionSettings.mdb; LoadColourThemes reads Themes.ini through it.
    ''' </summary>
    Public Function GetStringValue(ByVal sAppName As String, ByVal sKeyName As String, ByVal sDefault As String, ByVal sInifile As String) As String
        lpReturnstring = Space(255)
        nSize = 255
        valid = GetPrivateProfileString(sAppName, sKeyName, sDefault, lpReturnstring, nSize, sInifile)
        GetStringValue = lpReturnstring.Substring(0, valid)
    End Function
    ''' <summary>
    ''' Same database-first, INI-fallback lookup as GetStringValue, returning a Single; the default
    ''' is text and is passed unchanged to both sources.
    ''' </summary>
    Public Function GetSngValue(ByVal sAppName As String, ByVal sKeyName As String, ByVal sDefault As String) As Single
        Dim sReturn As Single = 0.0F
        If File.Exists(sAppPath & "VisionSettings.mdb") Then
            If ReadSettingsFile(sAppName, sKeyName, sReturn, sDefault) Then
                Return sReturn
            End If
        End If

        lpReturnstring = Space(255)
        nSize = 255
        valid = GetPrivateProfileString(sAppName, sKeyName, sDefault, lpReturnstring, nSize, lpFileName)
        Try
            ' Assigning the text to the Single result converts it with the current culture; if
            ' that conversion throws, the Catch retries with the culture's decimal mark.
            GetSngValue = lpReturnstring.Substring(0, valid)
        Catch
            ' (0.5).ToString prints "0.5" or "0,5" depending on the culture, so character 1 is the
            ' current decimal mark. Under a comma culture, "1.5" becomes "1,5" before CSng.
            Dim decimalString As String = (0.5).ToString.Substring(1, 1)
            GetSngValue = CSng(lpReturnstring.Substring(0, valid).Replace(".", decimalString))
        End Try
        If File.Exists(sAppPath & "VisionSettings.mdb") Then
            ' The converted number is stored back, formatted by CStr in the current culture,
            ' rather than the raw INI text.
            WriteSettingsFile(sAppName, sKeyName, CStr(GetSngValue))
        End If

    End Function

    ''' <summary>
    ''' Boolean lookup with the same database-first order. The database read receives False as its
    ''' default, and sDefault is used only for the INI read.
    ''' </summary>
    Public Function GetBoolValue(ByVal sAppName As String, ByVal sKeyName As String, Optional ByVal sDefault As Boolean = False) As Boolean
        Dim sReturn As Boolean = False
        If File.Exists(sAppPath & "VisionSettings.mdb") Then
            If ReadSettingsFile(sAppName, sKeyName, sReturn, False) Then
                Return sReturn
            End If
        End If
        lpReturnstring = Space(128)
        nSize = Len(lpReturnstring)
        ' The Boolean default is passed to the API in its text form, "True" or "False", so an
        ' absent key returns that text.
        valid = GetPrivateProfileString(sAppName, sKeyName, sDefault, lpReturnstring, nSize, lpFileName)
        ' The returned text is converted implicitly to Boolean: "True", "False" and numeric text
        ' convert, and other text raises an error to the caller.
        GetBoolValue = lpReturnstring.Substring(0, valid)
        If File.Exists(sAppPath & "VisionSettings.mdb") Then
            WriteSettingsFile(sAppName, sKeyName, CStr(GetBoolValue))
        End If
    End Function
    ''' <summary>
    ''' INI-only Boolean read. Its lpFileName parameter hides the module field of the same name, so
    ''' the file named by the caller is read.
    ''' </summary>
    Public Function GetBoolValueIni(ByVal sAppName As String, ByVal sKeyName As String, ByVal sDefault As Boolean, ByVal lpFileName As String) As Boolean
        lpReturnstring = Space(128)
        nSize = Len(lpReturnstring)
        valid = GetPrivateProfileString(sAppName, sKeyName, sDefault, lpReturnstring, nSize, lpFileName)
        GetBoolValueIni = lpReturnstring.Substring(0, valid)
    End Function

    ''' <summary>
    ''' Fills aAthIndex with a sorted list of distinct words. It starts from Index\ATHIDX1Ordered
    ''' when present, then merges in the .1 files from Index\ and Index32\ that pass the gsRepType
    ''' test. Every error is swallowed, which leaves the words gathered so far.
    ''' </summary>
    Public Sub LoadAthInd()
        Dim aFstream As FileStream = Nothing, aBReader As BinaryReader = Nothing, nCtr As Integer, sBuffer As String, nPos As Integer, sWord As String
        Dim nLen As Long
        Dim v As DataView = FillDataView("Select * from Books", OledbConnection1)
        v.Sort = "Book Code"

        ' Maps a .1 file's base name to the name tested against gsRepType. For a base name not
        ' listed, this non-generic SortedList returns Nothing; Clarke is the value for both
        ' Classic4 and Classic8.
        Dim slIndices As New SortedList From {
            {"Classic1", "Combined"},
            {"Classic2", "Boericke"},
            {"Classic3", "Phatak"},
            {"Classic9", "Boenninghausen"},
            {"Classic4", "Clarke"},
            {"Classic5", "Boger GA"},
            {"CombDeut", "Combined dt."},
            {"Classic6", "Complete"},
            {"Classic7", "Complete dt. 2007"},
            {"CR2010DE", "Complete dt. 2010"},
            {"2", "Complete Classic dt. 2011"},
            {"CR2012", "Complete 2012"},
            {"CR2012DE", "Complete dt. 2012"},
            {"CR2014", "Complete 2014"},
            {"CR2014C", "Complete Classic 2014"},
            {"CR2014D", "Complete dt. 2014"},
            {"CR2016", "Complete 2016"},
            {"CR2016D", "Complete dt. 2016"},
            {"Complete2018", "Complete 2018"},
            {"Complete2018DE", "Complete dt. 2018"},
            {"Complete2020", "Complete 2020"},
            {"Complete2020DE", "Complete dt. 2020"},
            {"BgHausen", "Bönninghausen Th."},
            {"BogerDT", "Boger GA dt."},
            {"Miasmatisches", "Stöteler Miasma Rep"},
            {"PennKin", "Kinder Repertorium"},
            {"PennPsy", "Psychiatrie Rep."},
            {"Classic8", "Clarke"},
            {"4", "Sehgal Rep"},
            {"LacsRep", "Lacs"},
            {"MedRep", "Meditative"},
            {"Mur3", "Murphy3"},
            {"SherrQRepv4", "Sherr Qrep"},
            {"MiasmRepEng", "Stöteler Miasma Rep Eng"},
            {"Practical", "Practical"},
            {"Royal", "Royal"},
            {"Neues", "Neues"}}
        ' Each record is 20 characters in the fEnc encoding followed by two Int32 values; only the
        ' characters are used, and the integers are read just to move past them.
        If File.Exists(sAppPath & "Index\ATHIDX1Ordered") Then
            aFstream = New FileStream(sAppPath & "Index\ATHIDX1Ordered", FileMode.Open)
            aBReader = New BinaryReader(aFstream, fEnc)
            Try
                aBReader.BaseStream.Seek(0, 0)
                nLen = aBReader.BaseStream.Length
                ' The list is cleared only in this branch. Without ATHIDX1Ordered, words from an
                ' earlier call stay, and the .1 files below merge into them.
                aAthIndex.Clear()
                nCtr = -1
                Do While aBReader.BaseStream.Position < nLen
                    nCtr += 1
                    sBuffer = New String(aBReader.ReadChars(20))
                    aBReader.ReadInt32()
                    aBReader.ReadInt32()

                    ' InStr is 1-based, so a null at position nPos leaves nPos - 1 characters of
                    ' word; a full 20-character field has no null and is only trimmed.
                    nPos = InStr(sBuffer, vbNullChar)
                    If nPos > 0 Then
                        sWord = sBuffer.Substring(0, nPos - 1)
                    Else
                        sWord = sBuffer.Trim
                    End If

                    ' Removes at most one invalid leading character but every invalid trailing
                    ' one, so "xfeverxx", with x outside ValidChars, becomes "fever". Substring
                    ' throws on an empty word; the empty Catch absorbs that, and the length test
                    ' below then drops the word.
                    Try
                        If ValidChars.IndexOf(sWord.Substring(0, 1)) = -1 Then
                            sWord = sWord.Substring(1)
                        End If
                        Do While ValidChars.IndexOf(sWord.Substring(sWord.Length - 1, 1)) < 0
                            sWord = sWord.Substring(0, sWord.Length - 1)
                            If sWord.Length = 0 Then
                                Exit Do
                            End If
                        Loop
                    Catch

                    End Try

                    If sWord.Trim.Length > 0 Then
                        aAthIndex.Add(sWord)
                    End If
                Loop

                aBReader.Close()
                aFstream.Close()
                Try
                    ' Sorted once after this file, so that the binary searches in the loops below
                    ' insert into a sorted list.
                    aAthIndex.Sort()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                'if it goes BANG, it just goes
            Finally
                aBReader.Close()
                aFstream.Close()
            End Try

        End If

        Dim sb As New System.Text.StringBuilder
        Try

            ' User .1 files are deleted before the scan, so they never contribute words.
            For Each sFile As String In Directory.GetFiles(sAppPath & "Index\", "user*.1")
                File.Delete(sFile)
            Next
            For Each sFile As String In Directory.GetFiles(sAppPath & "Index\", "*.1")
                ' Files whose path contains "Classic" are always read. Others are read only when
                ' their mapped name passes gsRepType.Contains or the case-insensitive GRTContains;
                ' rejected names reach sb through the NextGSFile label.
                If Not (sFile.Contains("Classic") OrElse gsRepType.Contains(slIndices(Path.GetFileNameWithoutExtension(sFile))) OrElse GRTContains(slIndices(Path.GetFileNameWithoutExtension(sFile)))) Then
                    GoTo NextGSFile
                End If
                aFstream = New FileStream(sFile, FileMode.Open)
                aBReader = New BinaryReader(aFstream, fEnc)
                Try
                    aBReader.BaseStream.Seek(0, 0)
                    nLen = aBReader.BaseStream.Length
                    nCtr = -1
                    Do While aBReader.BaseStream.Position < nLen
                        nCtr += 1
                        sBuffer = New String(aBReader.ReadChars(20))
                        aBReader.ReadInt32()
                        aBReader.ReadInt32()

                        nPos = InStr(sBuffer, vbNullChar)
                        If nPos > 0 Then
                            sWord = sBuffer.Substring(0, nPos - 1)
                        Else
                            sWord = sBuffer.Trim
                        End If
                        Try
                            If ValidChars.IndexOf(sWord.Substring(0, 1)) = -1 Then
                                sWord = sWord.Substring(1)
                            End If
                            Do While ValidChars.IndexOf(sWord.Substring(sWord.Length - 1, 1)) < 0
                                sWord = sWord.Substring(0, sWord.Length - 1)
                                If sWord.Length = 0 Then
                                    Exit Do
                                End If
                            Loop
                        Catch

                        End Try

                        ' BinarySearch needs a sorted list, which is why the list is sorted in the
                        ' Finally after every file. Words added while reading the current file are
                        ' inserted at their sorted position.
                        If sWord.Trim.Length > 0 Then
                            nPos = aAthIndex.BinarySearch(sWord)
                            If nPos < 0 Then
                                ' When the word is absent, BinarySearch returns the bitwise
                                ' complement of its insertion point, so a result of -3 inserts at
                                ' index 2 and the list stays sorted. A non-negative result means
                                ' the word is already there, and it is skipped.
                                aAthIndex.Insert(Not nPos, sWord)
                            End If
                        End If
                    Loop
                Catch ex As Exception
                Finally
                    Try
                        aAthIndex.Sort()
                    Catch ex As Exception

                    End Try
                    aBReader.Close()
                    aFstream.Close()
                End Try

                ' Jumps past the label, so only rejected files reach the AppendLine.
                Continue For
NextGSFile:
                sb.AppendLine(Path.GetFileNameWithoutExtension(sFile))
            Next
            Try
                aAthIndex.Sort()
            Catch ex As Exception

            End Try
            ' Same handling for Index32\: user .1 files are deleted, and if no .1 files remain the
            ' method returns here.
            For Each sFile As String In Directory.GetFiles(sAppPath & "Index32\", "user*.1")
                File.Delete(sFile)
            Next

            Dim aThes As String() = Directory.GetFiles(sAppPath & "Index32\", "*.1")
            If aThes.Length = 0 Then
                Exit Sub
            End If
            Dim nLast As Integer = aThes.GetUpperBound(0)
            Dim filIdx As String
            ' Base names that are neither a key nor a value in slIndices are added mapping to
            ' themselves, so Kent.1 is tested under the name Kent. A name found only as a value is
            ' not added, so the lookup returns Nothing for it.
            For nCtr = 0 To nLast
                filIdx = Path.GetFileNameWithoutExtension(aThes(nCtr))
                Dim nKey As Integer = slIndices.IndexOfKey(filIdx)
                Dim nValue As Integer = slIndices.IndexOfValue(filIdx)
                If nValue = -1 AndAlso nKey = -1 Then
                    slIndices.Add(filIdx, filIdx)
                End If

            Next

            For Each sFile As String In aThes
                ' Unlike the Index\ loop, there is no "Classic" exception here; only the gsRepType
                ' tests admit a file.
                If Not (gsRepType.Contains(slIndices(Path.GetFileNameWithoutExtension(sFile))) OrElse GRTContains(slIndices(Path.GetFileNameWithoutExtension(sFile)))) Then
                    sb.AppendLine(Path.GetFileNameWithoutExtension(sFile))
                    Continue For
                End If
                aFstream = New FileStream(sFile, FileMode.Open)
                aBReader = New BinaryReader(aFstream, fEnc)
                Try
                    aBReader.BaseStream.Seek(0, 0)
                    nLen = aBReader.BaseStream.Length
                    nCtr = -1
                    Do While aBReader.BaseStream.Position < nLen
                        nCtr += 1
                        sBuffer = New String(aBReader.ReadChars(20))
                        aBReader.ReadInt32()
                        aBReader.ReadInt32()

                        nPos = InStr(sBuffer, vbNullChar)
                        If nPos > 0 Then
                            sWord = sBuffer.Substring(0, nPos - 1)
                        Else
                            sWord = sBuffer.Trim
                        End If
                        Try
                            If ValidChars.IndexOf(sWord.Substring(0, 1)) = -1 Then
                                sWord = sWord.Substring(1)
                            End If
                            Do While ValidChars.IndexOf(sWord.Substring(sWord.Length - 1, 1)) < 0
                                sWord = sWord.Substring(0, sWord.Length - 1)
                                If sWord.Length = 0 Then
                                    Exit Do
                                End If
                            Loop
                        Catch

                        End Try

                        If sWord.Trim.Length > 0 Then
                            nPos = aAthIndex.BinarySearch(sWord)
                            If nPos < 0 Then
                                aAthIndex.Insert(Not nPos, sWord)
                            End If
                        End If
                    Loop
                Catch ex As Exception
                Finally
                    Try
                        aAthIndex.Sort()
                    Catch ex As Exception

                    End Try
                    aBReader.Close()
                    aFstream.Close()
                End Try
            Next
            Try
                aAthIndex.Sort()
            Catch ex As Exception

            End Try

            ' The reader and stream still refer to the last file opened, which its own Finally
            ' already closed.
            If Not IsNothing(aBReader) Then
                aBReader.Close()
            End If
            If Not IsNothing(aFstream) Then
                aFstream.Close()
            End If
        Catch ex As Exception

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Case-insensitive membership test over gsRepType's entries, used next to gsRepType.Contains
    ''' in LoadAthInd's filters.
    ''' </summary>
    Function GRTContains(ByVal s As String) As Boolean
        For Each ty As String In gsRepType
            If String.Compare(ty, s, True) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Builds Index\Classic.1 and Classic.2 from the words in ATHIDX1Ordered. For each word it
    ''' keeps only the search hits whose row code matches a Chapter Code in the filtered view, then
    ''' renames the ATHIDX files.
    ''' </summary>
    Public Sub FilterOutEmptyWords()
        'for the ATHIDX1Ordered, all words are reduced to 'supplementary words', this is shorter than the expanded words,
        'BUT the expanded words will not appear in the short index, so this gets done too slowly
        'ONLY add words that appear in the expanded list to the filtered list.
        Dim v As DataView = FillDataView("select * from Chapters inner join Books on Books.[Book Name]=Chapters.[Book Name];", OledbConnection1)
        ' Sorting on Chapter Code makes v.Find search that column, and the filter keeps chapters
        ' of books flagged in any of the three columns.
        v.Sort = "Chapter Code"
        v.RowFilter = "[Combined Rep Eng]=true or [Classic Reps English]=true or [Complete 4 5]=true"
        If File.Exists(sAppPath & "Index\ATHIDX1Ordered") Then
            Dim aFstream As New FileStream(sAppPath & "Index\ATHIDX1Ordered", FileMode.Open)
            Dim aBReader As New BinaryReader(aFstream, fEnc)
            Try
                aBReader.BaseStream.Seek(0, 0)
                Dim nLen As Long = aBReader.BaseStream.Length
                Dim sBuffer As String, nPos As Integer, sWord As String
                Dim nRowAddress As Integer, nRecCount As Integer, nRepCode As Short, nRowCode As Short, nChapterCode As Short
                Dim nWordCode As Integer
                Dim slWords As New List(Of String)
                Do While aBReader.BaseStream.Position < nLen
                    nWordCode += 1

                    'get the word into sbuffer
                    sBuffer = New String(aBReader.ReadChars(20))
                    ' These values are read to advance past the record and are overwritten later
                    ' in the loop.
                    nRecCount = aBReader.ReadInt32()
                    nRowAddress = aBReader.ReadInt32()
                    'nPos is the end of the string
                    nPos = InStr(sBuffer, vbNullChar)
                    'nPos>0 means the word is shorter than 20 characters
                    If nPos > 0 Then
                        sWord = sBuffer.Substring(0, nPos - 1)
                    Else
                        sWord = sBuffer.Trim
                    End If

                    Try
                        'valid chars are all numbers and letters (between a and z), also hyphens and 2-byte characters (chars>decimal 128)
                        'remove invalid chars from the start of a word (valid chars are in code, declaration section)
                        If ValidChars.IndexOf(sWord.Substring(0, 1)) = -1 Then
                            sWord = sWord.Substring(1)
                        End If
                        'and from the end
                        Do While ValidChars.IndexOf(sWord.Substring(sWord.Length - 1, 1)) < 0
                            sWord = sWord.Substring(0, sWord.Length - 1)
                            If sWord.Length = 0 Then
                                Exit Do
                            End If
                        Loop
                    Catch

                    End Try

                    If sWord.Trim.Length > 0 Then
                        slWords.Add(sWord.Trim)
                    End If
                Loop

                aBReader.Close()
                aFstream.Close()

                ' Sorted so that Classic.1 is written in ascending word order; duplicate words are
                ' not removed.
                slWords.Sort()
                Dim nCtr As Integer = -1, nWordPos As Integer
                ' Old outputs are deleted first because FileMode.CreateNew throws when the file
                ' already exists.
                lpString = sAppPath & "Index\Classic.1"
                If File.Exists(lpString) Then
                    Kill(lpString)
                End If
                Dim Fstream As New FileStream(lpString, FileMode.CreateNew)
                Dim BWriter As New BinaryWriter(Fstream, fEnc)
                lpString = sAppPath & "Index\Classic.2"
                If File.Exists(lpString) Then
                    Kill(lpString)
                End If
                Dim Fstream2 As New FileStream(lpString, FileMode.CreateNew)
                Dim BWriter2 As New BinaryWriter(Fstream2, fEnc)
                Try
                AthSetIndexFilePath(sAppPath & "Index\")
                AthSetCurrentIndexFile(-1)
                nWordPos = 0
                For Each sWord In slWords
                    Dim sParts() As String = sWord.Split(":")
                    nRecCount = 0
                    ' Only the text before the first colon is searched. A word code of 0 or less
                    ' means no hit, and the word is left out of both files.
                    nWordCode = AthSearchIndex2(sParts(0), True)

                    If nWordCode <= 0 Then
                        Continue For
                    End If
                    ' Results are pulled until AthGetNextSearchResult returns False. Each kept hit
                    ' adds three Short values, the row, rep and chapter codes, which come to six
                    ' bytes in Classic.2.
                    Do While AthGetNextSearchResult(nRepCode, nRowCode, nChapterCode)

                        ' Find compares the row code against the Chapter Code column, so a hit
                        ' with no matching chapter in the filtered view is dropped.
                        nCtr = v.Find(nRowCode)
                        If nCtr > -1 Then
                            nRecCount += 1
                            BWriter2.Write(nRowCode)
                            BWriter2.Write(nRepCode)
                            BWriter2.Write(nChapterCode)
                        End If
                    Loop
                    If nRecCount > 0 Then
                        ' Each word came from a 20-character field, so PadRight(20) gives exactly
                        ' the 20 characters LoadAthInd reads back. The two Int32 values are the
                        ' hit count and the byte offset of the word's first triple in Classic.2.
                        Dim chars() As Char = sParts(0).PadRight(20).ToCharArray()
                        BWriter.Write(chars)
                        BWriter.Write(nRecCount)
                        BWriter.Write(nWordPos)
                    End If
                    ' The offset advances only by what was written; after a word with three hits
                    ' starting at 0, the next word starts at 18, and a word with no hits leaves
                    ' the offset unchanged.
                    nWordPos = BWriter2.BaseStream.Position
                Next
                Finally
                    BWriter2.Close()
                    Fstream2.Close()
                    BWriter.Close()
                    Fstream.Close()
                End Try
            Catch ex As Exception
                ' On any error the ATHIDX files stay in place, so the next call rebuilds Classic.1
                ' and Classic.2 from scratch.
                Exit Sub
            Finally
                aBReader.Close()
                aFstream.Close()
            End Try
            ' This runs only when the build above succeeded. After the rename, LoadAthInd no longer
            ' finds ATHIDX1Ordered and builds its list from the .1 files only, Classic.1 included.
            ' A second call finds no file and does nothing.
            File.Move(sAppPath & "Index\ATHIDX1Ordered", sAppPath & "Index\ATHIDX1Ordered.old")
            ' File.Move throws if an .old file of that name already exists; that error is not
            ' caught in this method.
            File.Move(sAppPath & "Index\ATHIDX2Ordered", sAppPath & "Index\ATHIDX2Ordered.old")
        End If
    End Sub
#End Region

End Module
