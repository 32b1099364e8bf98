' Reads the stored settings into module-level fields of modMain in one pass and writes one flag
' back. The language number is settled first, from the "Settings" entry or else from the current
' region, and it picks the rel and key file extensions before LoadInternationalStr runs; localized
' strings are fetched only after that call. It then fills fixed arrays of fonts and colours, the
' ten clipboard window records, expert weights, many flags, and lists such as theme chapters and
' remedy-compare entries. The fields lpReturnstring and nSize are reused as scratch throughout.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Collections.Generic

Partial Module modMain
    ''' <summary>
    ''' Returns nothing: every value lands in a module-level field or collection, so callers read
    ''' those fields once it has returned.
    ''' </summary>
    Public Sub LoadIniFileSettings()

        ' LoadClipboardSettings fills this array for each clipboard; indices 1, 3, 4, 6, 7 and 9
        ' are read without a length check, while 11 and 13 are read only when the array reaches
        ' that far.
        Dim sSection(0) As String
        Dim sKey As String
        Dim i As Integer
        Dim dtfi As Globalization.DateTimeFormatInfo
        Dim RI As Globalization.RegionInfo

        ' A stored value of 0 means no language was chosen, so the current region decides it
        ' below.
        nLangNum = GetDefaultLng("Settings", "Language", 0)
        If nLangNum = 0 Then
            Try

                dtfi = Globalization.DateTimeFormatInfo.CurrentInfo
                RI = Globalization.RegionInfo.CurrentRegion
                ' Option Compare Text makes these matches ignore case; for example region "AT"
                ' gives 2, "IT" gives 3 and any other region gives 1.
                Select Case RI.Name
                    Case "AT", "DE", "LI", "LU"
                        nLangNum = 2
                    Case "IT", "ITA"
                        nLangNum = 3
                    Case Else
                        nLangNum = 1
                End Select

            Catch Excep As Exception
            End Try
            ' Any exception above is swallowed and leaves nLangNum at 0, so this fallback makes
            ' language 1 the result in that case.
            If nLangNum = 0 Then nLangNum = 1
        End If
        ' Only language 2 takes the "de.rel" extension; languages 1 and 3 share "rel".
        If nLangNum = 2 Then
            sRelExt = "de.rel"
        Else
            sRelExt = "rel"
        End If
        ' Only 1 and 2 set sKeyExt; any other Keynotes value leaves it as it was before this call.
        nKeyNotes = GetSngValue("Settings", "Keynotes", "0")
        If nKeyNotes = 1 Then
            sKeyExt = "key"
        ElseIf nKeyNotes = 2 Then
            sKeyExt = "de.key"
        End If

        LoadInternationalStr()

        sSee = GalroVex.ModLocal.GetLocalString("see")
        sCompare = GalroVex.ModLocal.GetLocalString("compare")

        ' Each ini section is tied to a fixed fntStd slot, so reordering these calls would swap
        ' fonts between screens.
        LoadFontSettings("General Font", fntStd(0))
        LoadFontSettings("Symptom Font", fntStd(1))
        LoadFontSettings("Remedy Font", fntStd(2))
        LoadFontSettings("MM Chapter Font", fntStd(3))
        LoadFontSettings("MM Section Font", fntStd(4))
        LoadFontSettings("MM Font", fntStd(5))
        LoadFontSettings("Remedy Screen Font", fntStd(6))
        LoadFontSettings("Remedy Full Font", fntStd(7))
        LoadFontSettings("Remedy Common Font", fntStd(8))
        LoadFontSettings("Remedy Header Font", fntStd(9))
        LoadFontSettings("Dictionary Header", fntStd(10))
        LoadFontSettings("Dictionary Font", fntStd(11))
        LoadFontSettings("Rep Symptom Font", fntStd(12))
        LoadFontSettings("Rep Remedy Font", fntStd(13))
        LoadFontSettings("Rep Cell Font", fntStd(14))
        LoadFontSettings("Explorer Font", fntStd(15))
        LoadFontSettings("MM Header", fntStd(16))
        LoadFontSettings("Hierarchical explorer", fntStd(17))
        LoadFontSettings("Remedy Pane Main Font", fntStd(18))
        LoadFontSettings("Remedy Pane Sub Font", fntStd(19))
        LoadFontSettings("Rep Grades", fntStd(20))
        LoadFontSettings("Rep Scores", fntStd(21))
        LoadFontSettings("Hierarchical Remedies", fntStd(22))

        ' The scratch buffer and its length are reset together so nSize keeps matching the
        ' buffer's size.
        lpReturnstring = Space(128)
        nSize = 128

        sKey = ""
        GC.Collect()

        ' Only indices 0 to 14 have a key name; if fntCol were longer, later indices would reuse
        ' the last key, "Difference".
        For i = 0 To fntCol.GetUpperBound(0)
            If bLog Then LogData("Grade " & i)
            If i = 0 Then
                sKey = "Grade 1"
            ElseIf i = 1 Then
                sKey = "Grade 2"
            ElseIf i = 2 Then
                sKey = "Grade 3"
            ElseIf i = 3 Then
                sKey = "Grade 4"
            ElseIf i = 4 Then
                sKey = "Grade 5"
            ElseIf i = 5 Then
                sKey = "Rep Grade 0"
            ElseIf i = 6 Then
                sKey = "Rep Grade 1"
            ElseIf i = 7 Then
                sKey = "Rep Grade 2"
            ElseIf i = 8 Then
                sKey = "Rep Grade 3"
            ElseIf i = 9 Then
                sKey = "Rep Grade 4"
            ElseIf i = 10 Then
                sKey = "Rep Grade 5"
            ElseIf i = 11 Then
                sKey = "Total Count"
            ElseIf i = 12 Then
                sKey = "Grade Total"
            ElseIf i = 13 Then
                sKey = "Values"
            ElseIf i = 14 Then
                sKey = "Difference"
            End If
            ' Every grade colour defaults to 0 except index 14, which defaults to DarkOliveGreen;
            ' Color.FromArgb(0) gives a fully transparent black.
            If i = 11 Or i = 12 Then
                nlpDefault = 0
            ElseIf i = 14 Then
                nlpDefault = Color.DarkOliveGreen.ToArgb
            Else
                nlpDefault = 0
            End If
            ' Here the key name acts as the section and "Colour" as the entry within it.
            fntCol(i) = Color.FromArgb(GetDefaultLng(sKey, "Colour", nlpDefault))

        Next i


        bShowRemCount = GetBoolValue("Settings", "Show Remedy Count", False)
        bShowNoRem = GetBoolValue("Settings", "Show No Remedies", False)
        bSrchShowRem = GetBoolValue("Settings", "Show Search Remedies", False)
        bMMShow = GetBoolValue("Settings", "Show All MM Search Text", False)
        bPosnSearch = GetBoolValue("Settings", "Positional search", False)

        ' Unlike its neighbours this flag defaults to True when the entry is absent.
        bStrSrchNoRem = GetBoolValue("Settings", "Ignore No Remedies", True)
        bRemOrder = GetBoolValue("Settings", "Show Remedies by Grade", False)

        ' Ten clipboard records map field 1 to the name, 3 and 4 to the client size, 6 and 7 to
        ' the location and 9 to the no-remedy flag; CBool or CInt on a non-numeric field throws,
        ' and nothing here catches it.
        For i = 0 To 9
            LoadClipboardSettings(sSection, i)
            With gaCBSet(i)
                .Username = sSection(1)
                .bShowClipNoRem = CBool(sSection(9))
                .clientsize = New Size(CInt(sSection(3)), CInt(sSection(4)))
                .location = New Point(CInt(sSection(6)), CInt(sSection(7)))

                ' Because + binds tighter than &, i = 0 looks up "Clipboard1" and i = 9 looks up
                ' "Clipboard10".
                If Len(.Username) = 0 Then .Username = ModLocal.GetLocalString("Clipboard" & i + 1)
                If sSection.GetUpperBound(0) >= 11 Then
                    ' Both the enum name and its number are accepted, so "Maximized" and "2" give
                    ' the same window state.
                    Select Case sSection(11)
                        Case "Minimized", "1"
                            .Windowstate = FormWindowState.Minimized
                        Case "Maximized", "2"
                            .Windowstate = FormWindowState.Maximized
                        Case Else
                            .Windowstate = FormWindowState.Normal
                    End Select
                End If
                ' Records with fewer than 14 fields default to showing authors on the clipboard.
                If sSection.GetUpperBound(0) >= 13 Then
                    .bShowAuthorsClip = CBool(sSection(13))
                Else
                    .bShowAuthorsClip = True
                End If

            End With

        Next

        bnRubNum = GetBoolValue("Repertorised", "Number Rubrics", False)

        lpReturnstring = Space(128)
        nSize = 128

        ' The pane slots are filled out of index order; most default to white, but the dictionary
        ' heading and rep explorer default to 0.
        fntPane(0) = Color.FromArgb(GetDefaultLng("Pane", "Colour", Color.White.ToArgb))
        fntPane(6) = Color.FromArgb(GetDefaultLng("Pane", "Rx Pane Colour", Color.White.ToArgb))
        fntPane(1) = Color.FromArgb(GetDefaultLng("Pane", "MM Colour", Color.White.ToArgb))
        fntPane(4) = Color.FromArgb(GetDefaultLng("Pane", "MM Heading Colour", Color.White.ToArgb))
        fntPane(2) = Color.FromArgb(GetDefaultLng("Pane", "Dictionary Heading Colour", 0))
        fntPane(3) = Color.FromArgb(GetDefaultLng("Pane", "Dictionary Colour", Color.White.ToArgb))
        fntPane(5) = Color.FromArgb(GetDefaultLng("Pane", "Rep Explorer Colour", 0))
        ' A stored black MM background is replaced with white.
        If fntPane(1).ToArgb = Color.Black.ToArgb Then fntPane(1) = Color.White

        ' The section name is "Clipboard N Bgd" with N = i + 1, so the ten clipboards use sections
        ' 1 to 10.
        For i = 0 To 9
            If i = 0 Then
                sKey = "Clipboard 1 Bgd"
            ElseIf i = 1 Then
                sKey = "Clipboard 2 Bgd"
            ElseIf i = 2 Then
                sKey = "Clipboard 3 Bgd"
            ElseIf i = 3 Then
                sKey = "Clipboard 4 Bgd"
            ElseIf i = 4 Then
                sKey = "Clipboard 5 Bgd"
            ElseIf i = 5 Then
                sKey = "Clipboard 6 Bgd"
            ElseIf i = 6 Then
                sKey = "Clipboard 7 Bgd"
            ElseIf i = 7 Then
                sKey = "Clipboard 8 Bgd"
            ElseIf i = 8 Then
                sKey = "Clipboard 9 Bgd"
            ElseIf i = 9 Then
                sKey = "Clipboard 10 Bgd"
            End If
            ' Converting the white ARGB value to a string and back with CInt yields the same
            ' integer, so the default is plain white.
            fntClipCol(i) = Color.FromArgb(GetDefaultLng(sKey, "Background", CInt(Color.White.ToArgb.ToString)))

        Next

        ' GetUpperBound(0) walks the first dimension only; each row holds three fonts, Primary,
        ' Secondary and Remedy in columns 0 to 2, so i = 0 reads "Font Clipboard 1 Primary".
        For i = 0 To fntClipStd.GetUpperBound(0)
            LoadFontSettings("Font Clipboard " & i + 1 & " Primary", fntClipStd(i, 0))
            LoadFontSettings("Font Clipboard " & i + 1 & " Secondary", fntClipStd(i, 1))
            LoadFontSettings("Font Clipboard " & i + 1 & " Remedy", fntClipStd(i, 2))
        Next

        booPointer = False

        g_bWeighting = GetBoolValue("Clipboard", "Apply Weighting", True)

        ' The defaults come from the VB RGB function, which puts red in the lowest byte; each
        ' default has equal channels, so that byte order makes no difference once passed to
        ' Color.FromArgb.
        For i = 0 To 3
            Select Case i
                Case 0
                    nlpDefault = RGB(150, 150, 150)
                Case 1
                    nlpDefault = RGB(0, 0, 0)
                Case 2
                    nlpDefault = RGB(255, 255, 255)
                Case 3
                    nlpDefault = RGB(192, 192, 192)
            End Select
            colWiz(i) = Color.FromArgb(GetDefaultLng("Wizard Colour", "Wizard " & i, nlpDefault))
        Next
        nDisplay = GetDefaultLng("Book Display", "Book Display", 0)
        colCylinder = Color.FromArgb(GetDefaultLng("Charts", "Bar Colour", Color.Blue.ToArgb))
        boo3D = GetBoolValue("Charts", "3D", False)
        g_intCones = GetDefaultLng("Charts", "Cones", 5)

        'Expert Settings
        g_sngExpWt = GetSngValue("Expert", "Weighting", "1")
        ' Every expert weight defaults to 1, passed as a string because GetSngValue takes its
        ' default in text form.
        g_sngExpSRP = GetSngValue("Expert", "SRP", "1")
        g_sngExpSmall = GetSngValue("Expert", "Small Remedies", "1")
        g_sngExpSig = GetSngValue("Expert", "Significance", "1")
        g_sngExpCaus = GetSngValue("Expert", "Causative", "1")
        g_sngExpElim = GetSngValue("Expert", "Eliminative", "1")

        ' The "DW" entries are read into separate factor fields alongside the plain expert weights
        ' above.
        g_sngFactorWt = GetSngValue("Expert", "WeightingDW", "1")
        g_sngFactorSRP = GetSngValue("Expert", "SRPDW", "1")
        g_sngFactorSRP2 = GetSngValue("Expert", "SRPDWDW1", "1")
        g_sngFactorSmall = GetSngValue("Expert", "Small RemediesDW", "1")
        g_sngFactorSig = GetSngValue("Expert", "SignificanceDW", "1")
        g_sngFactorCaus = GetSngValue("Expert", "CausativeDW", "1")
        g_sngFactorElim = GetSngValue("Expert", "EliminativeDW", "1")

        ' The remedy-size weights also default to 1 each.
        g_sngSizeFrequent = GetSngValue("Expert", "Frequent", "1")
        g_sngSizeInfrequent = GetSngValue("Expert", "Infrequent", "1")
        g_sngSizePolychrest = GetSngValue("Expert", "Polychrest", "1")
        g_sngSizeSmall = GetSngValue("Expert", "Small", "1")
        g_sngSizeTiny = GetSngValue("Expert", "Tiny", "1")

        SaveDir = sAppPath & "Cases\"

        If Not SaveDir.EndsWith("\") Then SaveDir = SaveDir & "\"
        TempSaveDir = sAppPath & "Cases\"

        g_booWizard = GetBoolValue("Expert", "Wizard", True)

        bColourPrinter = GetBoolValue("Settings", "Colour Printer", True)
        bShowSearchWords = GetBoolValue("Settings", "Show suggested search words", True)
        bRememberRep = GetBoolValue("Remember last position", "Remember", False)
        sRememberRep = GetStringValue("Remember last position", "Last position", "")
        bShowAuthors = GetBoolValue("Settings", "Show authors", False)
        bShowGrades = GetBoolValue("Settings", "Show grades", True)

        bShowBkCb = GetBoolValue("Settings", "Show book clipboard", False)
        bShowBkRep = GetBoolValue("Settings", "Show book repert chart", False)
        bShowChapCb = GetBoolValue("Settings", "Show chapter clipboard", False)
        bShowChapRep = GetBoolValue("Settings", "Show chapter repert chart", False)
        bShowRemCountClip = GetBoolValue("Settings", "Show remedy count Clipboard", False)
        bShowRemCountRep = GetBoolValue("Settings", "Show remedy count repert chart", False)
        bShowBkRxComp = GetBoolValue("Settings", "Show book remedy compare chart", False)
        bShowChapRxComp = GetBoolValue("Settings", "Show chapter remedy compare chart", False)
        bShowUnclassed = GetBoolValue("Settings", "Show Unclassed Remedies in Generals Filter", False)

        ' Option Strict Off lets the string result convert to a number; the value is then clamped
        ' to 1 or 2, so "3" becomes 2 and "0" becomes 1.
        nRepColumns = GetStringValue("Settings", "Repertory columns", CStr(1))
        If nRepColumns < 1 Then nRepColumns = 1
        If nRepColumns > 2 Then nRepColumns = 2

        nRepSrchColumns = GetStringValue("Settings", "Repertory search columns", CStr(1))
        If nRepSrchColumns < 1 Then nRepSrchColumns = 1
        If nRepSrchColumns > 2 Then nRepSrchColumns = 2

        LoadChartColours()

        ' In these entries the section is "Use Original Book Order" and the key names the kind of
        ' book.
        bRepOrder = GetBoolValue("Use Original Book Order", "Repertories", True)
        bMMOrder = GetBoolValue("Use Original Book Order", "Materia Medica", True)
        bMMSrchOrder = GetBoolValue("Use Original Book Order", "Materia Medica Search", True)

        bShowXRefonMouseOver = GetBoolValue("Settings", "Show XRef on MouseOver", True)
        bCheckForUpdates = GetBoolValue("Settings", "Check for updates", True)
        bRTBEdit = GetBoolValue("Settings", "Index My Notes", False)


        bSuppressForward = GetBoolValue("Settings", "Suppress forward", False)
        bSuppressRubNoRem = GetBoolValue("Settings", "Suppress rubrics with no remedies", False)
        bSuppressRubNoRemSrchByAll = GetBoolValue("Settings", "Suppress search rubrics with no remedies", False)
        bShowRxPopUp = GetBoolValue("Settings", "Show remedy sources on mouseover", False)
        nSrchRemCount = GetSngValue("Settings", "Search Remedy Count", CStr(2))
        nRxCompCount = GetSngValue("Settings", "RxCompare Remedy Count", CStr(2))


        bTranslate = GetBoolValue("Settings", "Show translation", False)
        bListViewImage = GetBoolValue("Settings", "Remember Chapter Icon Size", False)
        nListviewState = GetSngValue("Settings", "Chapter Icon Size", CStr(0))

        lpReturnstring = Space(128)
        nSize = 128
        bRepStem = GetBoolValue("Repertories", "Stemming", False)

        bRepWW = GetBoolValue("Repertories", "Whole Word", True)

        bRepStemMM = GetBoolValue("Repertories", "Stemming MM", False)
        bRepFC = GetBoolValue("Search", "First Chapter", False)
        bAutoCombine = GetBoolValue("Search", "MM Autocombine", False)
        ' The flag is reset and written back, so the file always holds False for this entry after
        ' loading.
        bDoNotShowAgain = False
        WriteSettingsFile("Settings", "Do not show again", bDoNotShowAgain.ToString)

        LoadMyNotesFiles()


        nSize = Len(lpReturnstring)
        nTreeFont = GetSngValue("Repertorisation", "Treeview Font Size", CStr(8.25))

        lpReturnstring = Space(255)
        nSize = Len(lpReturnstring)
        ' Splits a comma-separated list; with "066,069", InStr returns 4, Substring(0, 3) adds
        ' "066", Substring(4) leaves "069", the loop ends and "069" is added after it.
        lpString = GetStringValue("Search", "My Themes Chapters", "066,069")
        anThemeChap.Clear()
        i = -1
        Do While InStr(lpString, ",") > 0
            anThemeChap.Add(lpString.Substring(0, InStr(lpString, ",") - 1))
            lpString = lpString.Substring(InStr(lpString, ","))
        Loop
        ' The remainder is always added, so an empty setting still yields one empty entry.
        anThemeChap.Add(lpString)

        bAutoRepert = GetBoolValue("Settings", "Automatically re-repertorise", True)

        ' The default centres a 2670-wide box on the primary screen; the numeric result is held in
        ' the string field and turned back into a Single on the next line.
        lpReturnstring = GetSngValue("Settings", "Structured search.X", CStr((Screen.PrimaryScreen.Bounds.Width - 2670) / 2))

        ptStrSrchPosn.X = CSng(lpReturnstring)
        ' X is kept between the desktop's left edge and 200 short of its right edge; with a right
        ' edge of 1920, a stored 5000 becomes 1720.
        If ptStrSrchPosn.X > (DeskTopRct.Right - 200) Then
            ptStrSrchPosn.X = DeskTopRct.Right - 200
        ElseIf ptStrSrchPosn.X < DeskTopRct.Left Then
            ptStrSrchPosn.X = DeskTopRct.Left
        End If

        lpReturnstring = GetSngValue("Settings", "Structured search.Y", CStr((Screen.PrimaryScreen.Bounds.Height - 3375) / 2))

        ptStrSrchPosn.Y = CSng(lpReturnstring)
        ' Y is clamped the same way, with a 250 margin from the bottom edge.
        If ptStrSrchPosn.Y > (DeskTopRct.Bottom - 250) Then
            ptStrSrchPosn.Y = DeskTopRct.Bottom - 250
        ElseIf ptStrSrchPosn.Y < DeskTopRct.Top Then
            ptStrSrchPosn.Y = DeskTopRct.Top
        End If

        ptStrSrchSize.Width = GetSngValue("Settings", "Structured search.W", CStr(200))

        ptStrSrchSize.Height = GetSngValue("Settings", "Structured search.H", CStr(300))

        booCompressRubric = GetBoolValue("Settings", "Compress State", False)

        bShowRubricGridLines = GetBoolValue("Settings", "Repertorisation Gridlines", False)
        bRepChartMaximised = GetBoolValue("Repertorisation", "Window State", False)
        bRemChartMaximised = GetBoolValue("Repertorisation", "Remedy Window State", False)

        bEqualisation = GetBoolValue("Settings", "Repertorisation equalisation", False)
        nIndentFactor = GetDefaultLng("Settings", "Indentation level", 1)
        ' A stored indentation of 0 is replaced with 1.
        If nIndentFactor = 0 Then nIndentFactor = 1

        bShowRxCompGridLines = GetBoolValue("Remedy Compare", "Gridlines", False)
        ' The dimension is stored as "width:height"; "40:20" gives 40 by 20, while "30" alone sets
        ' only the width and leaves the height as it was.
        lpReturnstring = GetStringValue("Settings", "Repertory Dimension", "40:20")
        If lpReturnstring.Length > 0 Then
            Dim maPts() As String
            maPts = lpReturnstring.Split(CChar(":"))
            If maPts.GetUpperBound(0) >= 0 Then szCaraBlock.Width = CSng(maPts(0))
            If maPts.GetUpperBound(0) >= 1 Then szCaraBlock.Height = CSng(maPts(1))
        End If
        nCaraBlock = GetDefaultLng("Settings", "Repertory Style", 0)
        lpReturnstring = GetStringValue("Settings", "Remedy Compare Dimension", "40:20")
        If lpReturnstring.Length > 0 Then
            Dim maPts() As String
            maPts = lpReturnstring.Split(CChar(":"))
            If maPts.GetUpperBound(0) >= 0 Then szRxCaraBlock.Width = CSng(maPts(0))
            If maPts.GetUpperBound(0) >= 1 Then szRxCaraBlock.Height = CSng(maPts(1))
        End If
        nRxCaraBlock = GetDefaultLng("Settings", "Remedy Compare Style", 0)

        ' The custom colours are colon-separated integers, so "255:65280" gives two entries; any
        ' entry that fails CInt resets the array to a single 0 element.
        Try
            ReDim nCustomColour(0)
            Dim sCust As String = GetStringValue("Settings", "Custom colours", "0")
            Dim asCust() As String = sCust.Split(CChar(":"))
            If asCust.GetUpperBound(0) >= 0 Then ReDim nCustomColour(asCust.GetUpperBound(0))
            For i = 0 To asCust.GetUpperBound(0)
                nCustomColour(i) = CInt(asCust(i))
            Next
        Catch
            ReDim nCustomColour(0)
        End Try

        bCumulative = GetBoolValue("Settings", "Cumulative filters", True)

        ' Entries RXComp0, RXComp1 and so on are read until the first empty or missing one, so a
        ' gap hides every entry after it.
        asRxCompare.Clear()
        i = 0
        lpReturnstring = GetStringValue("Remedy Compare", "RXComp" & i, "")
        Do While lpReturnstring.Length <> 0
            asRxCompare.Add(lpReturnstring)
            i = i + 1
            lpReturnstring = GetStringValue("Remedy Compare", "RXComp" & i, "")
        Loop

        ' The chart colours are loaded earlier; these colours are loaded last, after every other
        ' setting.
        LoadDNBMColours()

    End Sub
End Module
