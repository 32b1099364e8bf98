Option Compare Text
Imports System.IO
Imports System.Data.OleDb
Imports System.Threading
Imports Microsoft.Win32

Partial Module modMain

    Public Sub LoadConfiguration(ByVal mForm As MDIForm)
        Dim tstr As String
        Dim i As Integer
        Dim iVersion As Integer
        Dim iCounter As Integer
        Dim dRemTable As Data.DataTable = Nothing
        Dim dRemView As DataView = Nothing
        Dim iNoiseCount As Integer
        Dim nKey As RegistryKey
        Dim keyNames As String()
        Dim f As String
        Dim sCL As String
        Cursor.Current = Cursors.WaitCursor

        Dim prevLeft As Integer
        iCounter = 0
        sCL = Command().ToString
        '<<Screen Resolution Check>>
        Dim sr1 As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        prevLeft = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        Try
            fEnc = System.Text.Encoding.GetEncoding(1252)
        Catch ex As Exception
            fEnc = System.Text.Encoding.Default
        End Try
        Try
            fEncA = System.Text.Encoding.GetEncoding(1252)
        Catch ex As Exception
            fEncA = System.Text.Encoding.Default
        End Try
        Try
            fEncU = System.Text.Encoding.Unicode
        Catch ex As Exception
            fEncU = System.Text.Encoding.Default
        End Try
        Try
            GC.Collect()
            If bLog Then LogData("Loading splash screen")

            iVersion = PrevInstance()
            If iVersion > 0 Then
                sTempFile = "VisionSave" & iVersion.ToString & ".tmp"
            End If
            GC.Collect()

            If bLog Then LogData("Previous Instance = " & iVersion.ToString)
            iCounter += 1
            lpFileName = sAppPath & "DRAVIRIO.INI"
            SetRegistryKeyValue("Vision", sAppPath)
            GC.Collect()
            If bLog Then LogData("Registry checked")
            sDataBaseFolder = sAppPath
            If Not sDataBaseFolder.EndsWith("\") Then
                sDataBaseFolder = sDataBaseFolder & "\"
            End If
            GC.Collect()

            If bLog Then LogData("Loading data")
            LoadValidChars()
            sDataBaseFolder = LoadXMLValues(sAppPath & "Cases.xml")
            If Not System.IO.Directory.Exists(System.IO.Path.GetPathRoot(sDataBaseFolder)) Then
                System.Windows.Forms.MessageBox.Show(GetLocalString("Unable to connect to your Patients and Visits database.") & vbCrLf & sDataBaseFolder & vbCrLf & GetLocalString("Check the path is valid and connected."))
            End If
            If System.IO.Directory.Exists(System.IO.Path.GetPathRoot(sDataBaseFolder)) Then
                '1. Don't bother if we have let the user remove their database
                If String.Compare(sDataBaseFolder, sAppPath, True) <> 0 Then
                    '1. if not exists in the new position
                    If Not System.IO.Directory.Exists(sDataBaseFolder & "CasesImages\") Then
                        '1. if exists old
                        If System.IO.Directory.Exists(sAppPath & "CaseImages\") Then
                            '1. if there are files
                            If System.IO.Directory.GetFiles(sAppPath & "CaseImages\").GetLength(0) > 0 Then
                                '2. create the folder
                                System.IO.Directory.CreateDirectory(sDataBaseFolder & "\CaseImages\")
                                '2. move the files to the relocation
                                Dim fileName As String
                                For Each fileName In System.IO.Directory.GetFiles(sAppPath & "CaseImages\")
                                    Try
                                        System.IO.File.Move(fileName, sDataBaseFolder & "CaseImages\" & System.IO.Path.GetFileName(fileName))
                                    Catch ex As Exception
                                    End Try
                                Next
                                '2. Clean up if possible
                                If System.IO.Directory.GetFiles(sAppPath & "CaseImages\").GetLength(0) = 0 Then
                                    System.IO.Directory.Delete(sAppPath & "CaseImages\")
                                End If
                            End If
                        End If
                    End If
                End If
                '1. if not exists in the new position
                If String.Compare(sDataBaseFolder, sAppPath, True) <> 0 Then
                    If Not System.IO.Directory.Exists(sDataBaseFolder & "Cases\") Then
                        If System.IO.Directory.Exists(sAppPath & "Cases\") Then
                            '1. if there are files
                            If System.IO.Directory.GetFiles(sAppPath & "Cases\").GetLength(0) > 0 Then
                                System.IO.Directory.CreateDirectory(sDataBaseFolder & "Cases\")
                                Try
                                    For Each fileName In System.IO.Directory.GetFiles(sAppPath & "Cases\")
                                        System.IO.File.Move(fileName, sDataBaseFolder & "Cases\" & System.IO.Path.GetFileName(fileName))
                                    Next
                                Catch
                                Finally
                                    If System.IO.Directory.GetFiles(sAppPath & "Cases\").GetLength(0) = 0 Then
                                        System.IO.Directory.Delete(sAppPath & "Cases\")
                                    End If
                                End Try
                                WriteSettingsFile("Expert", "Save folder", sDataBaseFolder & "Cases\")
                            End If
                        End If
                    End If
                End If
            End If
            LoadLocalString()
            GC.Collect()
            If bLog Then LogData("Loaded data")
            lpReturnstring = Space(255)
            nSize = 255
            tstr = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart & "." & FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart & "." & FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileBuildPart
            'get the version from the ProductVersion
            sDravirioVersion = System.Windows.Forms.Application.ProductVersion

            Dim t() As String = sDravirioVersion.Split(".")
            If t.GetUpperBound(0) < 2 Then
                ReDim Preserve t(2)
                For i = sDravirioVersion.Split(".").GetUpperBound(0) + 1 To 2
                    t(i) = "00"
                Next
                sDravirioVersion = t(0) & "." & t(1) & "." & t(2)
            End If
            iCounter += 1
            lpFileName = sAppPath & "DRAVIRIO.INI"
            GC.Collect()
            If bLog Then LogData("Internationalisation")
            nLangNum = GetDefaultLng("Settings", "Language", Nothing)
            If nLangNum < 1 Then
                Select Case System.Windows.Forms.Application.CurrentCulture.TwoLetterISOLanguageName.ToLower
                    Case "en"
                        nLangNum = 1
                    Case "de"
                        nLangNum = 2
                    Case Else
                        nLangNum = 0
                End Select
                If nLangNum > 0 Then WriteSettingsFile("Settings", "Language", nLangNum.ToString)
            End If
            If nLangNum < 1 Then
                nLangNum = 1
                Dim fl As New FrmLanguage
                fl.ShowDialog()
                fl.Dispose()
                nLangNum = GetDefaultLng("Settings", "Language", 1)
            End If
            'Look for Password security here
            If Not sCL.Contains("/PwdOK") Then
                tstr = GetStringValue("Settings", "Standard font style", "")
                If tstr.Length > 0 Then
                    Dim frmLogin As New LoginForm1
                    frmLogin.pd = clsEncrypt.DecryptString(tstr)
                    If frmLogin.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Else
                        End
                    End If
                End If
            End If

            OledbConnection1 = New System.Data.OleDb.OleDbConnection()
            GC.Collect()
            If bLog Then LogData("Step 1")
            OledbConnection1.ConnectionString = "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:Database Locking Mode=0;Jet OLEDB:Database Password=DB_PASSWORD;Data Source=""" & sAppPath & "msmc62.dll" & """;Password=;Jet OLEDB:Engine Type=4;Jet OLEDB:Global Bulk Transactions=1;Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:System database=;Jet OLEDB:SFP=False;Extended Properties=;Mode=Share Deny None;Jet OLEDB:New Database Password=;Jet OLEDB:Create System Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Compact Without Replica Repair=False;User ID=Admin;Jet OLEDB:Encrypt Database=False"

            If nLangNum = 2 Then
                sRelExt = "de.rel"
            Else
                sRelExt = "rel"
            End If
            If nLangNum = 2 Then
                sKingExt = "de.htm"
            Else
                sKingExt = "htm"
            End If
            nKeyNotes = CInt(GetSngValue("Settings", "Keynotes", "0"))
            If nKeyNotes = 1 Then
                sKeyExt = "key"
            ElseIf nKeyNotes = 2 Then
                sKeyExt = "de.key"
            End If

            If Directory.GetFiles(sAppPath & "Data\", "sym00038.bin").Length = 0 Then
                If Directory.GetFiles(sAppPath & "Data\", "sym00038.wcx").Length = 0 Then
                    Dim a(-1) As String
                    If Directory.Exists("C:\DRAVIRIO\DATA\") Then
                        a = Directory.GetFiles("C:\DRAVIRIO\DATA\", "???00038.wcx")
                    End If
                    If a.Length = 0 Then
                        If Directory.Exists("C:\Program Files\DRAVIRIO\DATA\") Then
                            a = Directory.GetFiles("C:\Program Files\DRAVIRIO\DATA\", "???00038.wcx")
                        End If
                        If a.Length = 0 Then
                            If Directory.Exists("D:\DRAVIRIO\DATA\") Then
                                a = Directory.GetFiles("D:\DRAVIRIO\DATA\", "???00038.wcx")
                            End If
                            If a.Length = 0 Then
                                If Directory.Exists("D:\Program Files\DRAVIRIO\DATA\") Then
                                    a = Directory.GetFiles("D:\PROGRAM FILES\DRAVIRIO\DATA\", "???00038.wcx")
                                End If
                            End If
                        End If
                    End If
                    If a.Length > 0 Then
                        For i = 0 To a.GetUpperBound(0)
                            System.IO.File.Copy(a(i), sAppPath & "Data\" & System.IO.Path.GetFileName(a(i)))
                        Next i
                    End If
                End If
            End If
            LoadChapter38()

            nLoadedBook = -1
            Try
                gbPrinter = (System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0)
            Catch ex As Exception
                gbPrinter = False
            End Try

            'Step through Commands
            iCounter += 1
            Dim reset As Boolean = False
            If Len(sCL) > 0 Then
                Dim cmds() As String = sCL.Split("/")
                For i = 0 To cmds.GetUpperBound(0)
                    Select Case cmds(i).Trim
                        Case "debug" : bLog = True
                        Case "restart" : reset = True
                        Case "CR" 'Just updating the registry
                            bStartCR = True
                        Case ""
                        Case Else
                            sOpenFile = cmds(i).Replace("""", "")
                    End Select
                Next
                If Len(sOpenFile) > 0 Then
                    bOpenFile = File.Exists(sOpenFile)
                End If
            End If

            iCounter += 1
            GC.Collect()
            If bLog Then LogData("Vision started " & CStr(Now))
            Try
                f = CType(Registry.ClassesRoot.GetValue(".cdt", "dravirio_file"), String)
                keyNames = Registry.ClassesRoot.GetSubKeyNames
                If Array.IndexOf(keyNames, f) = -1 Then
                    nKey = Registry.ClassesRoot.CreateSubKey(f)
                Else
                    nKey = Registry.ClassesRoot.OpenSubKey(f, True)
                End If
                keyNames = nKey.GetSubKeyNames
                If Array.IndexOf(keyNames, "shell") = -1 Then
                    nKey = nKey.CreateSubKey("shell")
                Else
                    nKey = nKey.OpenSubKey("shell", True)
                End If
                keyNames = nKey.GetSubKeyNames
                If Array.IndexOf(keyNames, "open") = -1 Then
                    nKey = nKey.CreateSubKey("open")
                Else
                    nKey = nKey.OpenSubKey("open", True)
                End If
                keyNames = nKey.GetSubKeyNames
                If Array.IndexOf(keyNames, "command") = -1 Then
                    nKey = nKey.CreateSubKey("command")
                Else
                    nKey = nKey.OpenSubKey("command", True)
                End If
                nKey.SetValue("", """" & sAppPath & Path.GetFileName(System.Windows.Forms.Application.ExecutablePath) & """ ""%1""")
            Catch er As Exception
            End Try

            If Not reset Then
                If PrevInstance() = 1 Then
                    If MessageBox.Show(GetLocalString("Vision is already running. Do you wish to start a second instance of Vision?"), "Vision", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        End
                    End If
                ElseIf PrevInstance() > 1 Then
                    MessageBox.Show(GetLocalString("Vision is already running twice. You cannot start another instance."), "Vision", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End
                End If
            End If
            GC.Collect()
            If bLog Then LogData("Single instance")
            iCounter += 1
            Cursor.Current = Cursors.WaitCursor
            GC.Collect()
            If bLog Then LogData("Step 2")
            OledbConnection1.Open()

            If bLog Then LogData("Step 3")
            dsRem = New DataSet
            Dim sDataString As New OleDbCommand("SELECT Remedies.Long_Name, [MM Browse].[MM Book], [MM Browse].[MM Remedy Name] FROM [MM Browse] INNER JOIN Remedies ON [MM Browse].[MM Remedy Abbrev] = Remedies.Abbreviation;", OledbConnection1)
            Dim daRem As New OleDbDataAdapter(sDataString)
            daRem.Fill(dsRem, "tblRemBrowse")
            iCounter += 1
            GC.Collect()
            If bLog Then LogData("Loading data files")

            LoadInternationalStr()

            sSee = GetLocalString("see")
            sCompare = GetLocalString("compare")

            iCounter += 1
            Select Case nLangNum
                Case 2
                    If File.Exists(sAppPath & "CCCGerm.chm") Then
                        sAppHelpFile = sAppPath & "CCCGerm.chm"
                    End If
                Case Else
                    If File.Exists(sAppPath & "CCC.chm") Then
                        sAppHelpFile = sAppPath & "CCC.chm"
                    End If
            End Select
            GC.Collect()
            If bLog Then LogData("Loading book files")
            If IsLimeActivated Then
                LoadValidBooksLime()
            Else
                bFull = True
                gsRepType.Clear()
                gsRepType.Add("Combined")
                gsRepType.Add("Clarke")
                gsRepType.Add("Boericke")
                gsRepType.Add("Boenninghausen")
                gsRepType.Add("Boger GA")
                gsRepType.Add("Phatak")
                gsRepType.Add("Sherr Qrep")
                gsRepType.Add("Complete 2020")
                gsRepType.Add("Meditative")
                gsRepType.Add("Murphy3")
                gsRepType.Add("Practical")
                gsRepType.Add("Stöteler Miasma Rep Eng")
                gsRepType.Add("Lacs")
                gsMMType.Add("MURPLOTU")
                gsMMType.Add("PROVEVA1")
                gsMMType.Add("PROVEVA2")
                gsMMType.Add("PROVMED1")
                gsMMType.Add("PROVREPE")
            End If

            Dim SymIndices() As String = Directory.GetFiles(sAppPath & "\Index\", "*.ix1")
            'Start up the splash screen while rest of program loads
            thr = New Thread(AddressOf StartSplash)
            thr.Start(SymIndices.GetUpperBound(0))
            iCounter += 1
            GC.Collect()
            If bLog Then LogData("Window")
            iCounter += 1

            'Read the INI file settings
            Dim sbuffer As String
            sbuffer = Space(128)
            valid = GetPrivateProfileString("Settings", "Combined", CStr(False), sbuffer, 128, sAppPath & "Comb.INI")
            If valid > 0 Then bNewCombined = CBool(sbuffer.Substring(0, valid))
            iCounter += 1
            '############ LOADING FONTS
            'Font defaults for everything
            LoadFontSettings("General Font", fntStd(0))
            'Default for symptoms
            LoadFontSettings("Symptom Font", fntStd(1))
            'Remedy default
            LoadFontSettings("Remedy Font", fntStd(2))
            'MM
            LoadFontSettings("MM Chapter Font", fntStd(3))
            LoadFontSettings("MM Section Font", fntStd(4))
            LoadFontSettings("MM Font", fntStd(5))
            'Remedy font
            LoadFontSettings("Remedy Screen Font", fntStd(6))
            LoadFontSettings("Remedy Full Font", fntStd(7))
            LoadFontSettings("Remedy Common Font", fntStd(8))
            LoadFontSettings("Remedy Header Font", fntStd(9))
            'dictionary
            LoadFontSettings("Dictionary Header", fntStd(10))
            LoadFontSettings("Dictionary Font", fntStd(11))
            'repertory
            LoadFontSettings("Rep Symptom Font", fntStd(12))
            LoadFontSettings("Rep Remedy Font", fntStd(13))
            LoadFontSettings("Rep Cell Font", fntStd(14))
            'explorer
            LoadFontSettings("Explorer Font", fntStd(15))
            'remedy pane
            LoadFontSettings("MM Header", fntStd(16))
            LoadFontSettings("Hierarchical explorer", fntStd(17))
            LoadFontSettings("Remedy Pane Main Font", fntStd(18))
            LoadFontSettings("Remedy Pane Sub Font", fntStd(19))
            LoadFontSettings("Rep Grades", fntStd(20))
            LoadFontSettings("Rep Scores", fntStd(21))
            'rep explorer
            LoadFontSettings("Hierarchical Remedies", fntStd(22))

            iCounter += 1
            '########### LOADING COLOUR
            'Default colours for everything
            'Load some defaults from the INI file
            lpReturnstring = Space(128)
            nSize = 128
            Dim sHeading As String = ""

            GC.Collect()

            For i = 0 To fntCol.GetUpperBound(0)
                If bLog Then LogData("Grade " & CStr(i))
                Select Case i
                    Case 0
                        sHeading = "Grade 1"
                    Case 1
                        sHeading = "Grade 2"
                    Case 2
                        sHeading = "Grade 3"
                    Case 3
                        sHeading = "Grade 4"
                    Case 4
                        sHeading = "Grade 5"
                    Case 5
                        sHeading = "Rep Grade 0"
                    Case 6
                        sHeading = "Rep Grade 1"
                    Case 7
                        sHeading = "Rep Grade 2"
                    Case 8
                        sHeading = "Rep Grade 3"
                    Case 9
                        sHeading = "Rep Grade 4"
                    Case 10
                        sHeading = "Rep Grade 5"
                    Case 11
                        sHeading = "Total Count"
                    Case 12
                        sHeading = "Grade Total"
                    Case 13
                        sHeading = "Values"
                    Case 14
                        sHeading = "Difference"
                End Select
                If i = 11 Or i = 12 Then
                    nlpDefault = 0
                ElseIf i = 14 Then
                    nlpDefault = Color.DarkOliveGreen.ToArgb()
                Else
                    nlpDefault = 0
                End If

                fntCol(i) = Color.FromArgb(GetDefaultLng(sHeading, "Colour", nlpDefault))
            Next
            iCounter += 1
            GC.Collect()

            If bLog Then LogData("Rx")
            bShowRemCount = GetBoolValue("Settings", "Show Remedy Count")
            bShowNoRem = GetBoolValue("Settings", "Show No Remedies")
            bSrchShowRem = GetBoolValue("Settings", "Show Search Remedies")
            bMMShow = GetBoolValue("Settings", "Show All MM Search Text") 'Not implemented
            If bLog Then LogData("Positional Search")
            bPosnSearch = GetBoolValue("Settings", "Positional search", False)
            bStrSrchNoRem = GetBoolValue("Settings", "Ignore No Remedies", True)
            If bLog Then LogData("CB Settings")
            bRemOrder = GetBoolValue("Settings", "Show Remedies by Grade")
            'clipboard background
            cBackCol = Color.FromArgb(GetDefaultLng("Clipboard Settings", "Background colour", 12550399))
            For i = 0 To 9
                LoadClipboardSettings(t, i)
                With gaCBSet(i)
                    .Username = t(1)
                    .bShowClipNoRem = CBool(t(9))
                    .clientsize = New Size(CInt(t(3)), CInt(t(4)))
                    .location = New Point(CInt(t(6)), CInt(t(7)))
                    If Len(.Username) = 0 Then .Username = GetLocalString("Clipboard" & CStr(i + 1))
                    If t.GetUpperBound(0) >= 11 Then
                        Select Case t(11)
                            Case "Minimized", "1"
                                .Windowstate = FormWindowState.Minimized
                            Case "Maximized", "2"
                                .Windowstate = FormWindowState.Maximized
                            Case Else
                                .Windowstate = FormWindowState.Normal
                        End Select
                    End If
                    If t.GetUpperBound(0) >= 13 Then
                        .bShowAuthorsClip = CBool(t(13))
                    Else
                        .bShowAuthorsClip = True
                    End If
                End With
            Next
            If bLog Then LogData("Repn Settings")
            bnRubNum = GetBoolValue("Repertorised", "Number Rubrics")
            If bLog Then LogData("Pane")
            lpReturnstring = Space(128)
            nSize = 128
            If bLog Then LogData("Pane 0")
            nlpDefault = Color.White.ToArgb
            fntPane(0) = Color.FromArgb(GetDefaultLng("Pane", "Colour", nlpDefault))
            If bLog Then LogData("Pane 1")
            nlpDefault = Color.White.ToArgb
            fntPane(6) = Color.FromArgb(GetDefaultLng("Pane", "Rx Pane Colour", nlpDefault))
            If bLog Then LogData("Pane Rx")
            nlpDefault = Color.White.ToArgb
            fntPane(1) = Color.FromArgb(GetDefaultLng("Pane", "MM Colour", nlpDefault))
            If bLog Then LogData("Pane 4")
            nlpDefault = Color.White.ToArgb
            fntPane(4) = Color.FromArgb(GetDefaultLng("Pane", "MM Heading Colour", nlpDefault))
            If bLog Then LogData("Pane 2")
            nlpDefault = 0
            fntPane(2) = Color.FromArgb(GetDefaultLng("Pane", "Dictionary Heading Colour", nlpDefault))
            If bLog Then LogData("Pane 3")
            nlpDefault = Color.White.ToArgb
            fntPane(3) = Color.FromArgb(GetDefaultLng("Pane", "Dictionary Colour", nlpDefault))
            If bLog Then LogData("Pane 5")
            nlpDefault = 0
            fntPane(5) = Color.FromArgb(GetDefaultLng("Pane", "Rep Explorer Colour", nlpDefault))
            iCounter += 1
            lpReturnstring = Space(128)
            nSize = 128
            For i = 0 To 9
                If bLog Then LogData("CBBg " & CStr(i))
                Select Case i
                    Case 0
                        sHeading = "Clipboard 1 Bgd"
                    Case 1
                        sHeading = "Clipboard 2 Bgd"
                    Case 2
                        sHeading = "Clipboard 3 Bgd"
                    Case 3
                        sHeading = "Clipboard 4 Bgd"
                    Case 4
                        sHeading = "Clipboard 5 Bgd"
                    Case 5
                        sHeading = "Clipboard 6 Bgd"
                    Case 6
                        sHeading = "Clipboard 7 Bgd"
                    Case 7
                        sHeading = "Clipboard 8 Bgd"
                    Case 8
                        sHeading = "Clipboard 9 Bgd"
                    Case 9
                        sHeading = "Clipboard 10 Bgd"
                End Select
                fntClipCol(i) = Color.FromArgb(GetDefaultLng(sHeading, "Background", Color.White.ToArgb.ToString))
            Next
            iCounter += 1
            'Font default for clipboards
            'try for specific default first
            For i = 0 To fntClipStd.GetUpperBound(0)
                If bLog Then LogData("CB Font " & CStr(i))
                LoadFontSettings("Font Clipboard " & CStr(i + 1) & " Primary", fntClipStd(i, 0))
                LoadFontSettings("Font Clipboard " & CStr(i + 1) & " Secondary", fntClipStd(i, 1))
                LoadFontSettings("Font Clipboard " & CStr(i + 1) & " Remedy", fntClipStd(i, 2))
            Next
            iCounter += 1
            GC.Collect()
            If bLog Then LogData("CB Settings 2")

            booPointer = False
            g_bWeighting = GetBoolValue("Clipboard", "Apply Weighting", True)
            iCounter += 1

            'Wizard window colours
            For i = 0 To 3
                If bLog Then LogData("Wiz " & CStr(i))
                Select Case i
                    Case 0 : nlpDefault = RGB(150, 150, 150)
                    Case 1 : nlpDefault = RGB(0, 0, 0)
                    Case 2 : nlpDefault = RGB(255, 255, 255)
                    Case 3 : nlpDefault = RGB(192, 192, 192)
                End Select
                colWiz(i) = Color.FromArgb(GetDefaultLng("Wizard Colour", "Wizard " & CStr(i), nlpDefault))
            Next
            iCounter += 1

            'Books
            If bLog Then LogData("Book Display")
            nDisplay = GetDefaultLng("Book Display", "Book Display", 0)

            If bLog Then LogData("Charts")
            colCylinder = Color.FromArgb(GetDefaultLng("Settings", "Charts Bar Colour", Color.Blue.ToArgb))
            boo3D = GetBoolValue("Charts", "3D", Nothing)
            g_intCones = GetDefaultLng("Charts", "Cones", 5)

            'Expert Window
            If bLog Then LogData("Expert Settings")
            g_sngExpWt = GetSngValue("Expert", "Weighting", 1.25.ToString)
            g_sngExpSRP = GetSngValue("Expert", "SRP", "1")
            g_sngExpSmall = GetSngValue("Expert", "Small Remedies", "3")
            g_sngExpSig = GetSngValue("Expert", "Significance", "2")
            g_sngExpCaus = GetSngValue("Expert", "Causative", 1.25.ToString)
            g_sngExpElim = GetSngValue("Expert", "Eliminative", 1.25.ToString)

            'factor weightings
            g_sngFactorWt = CSng(GetSngValue("Expert", "WeightingDW", "1"))
            If g_sngFactorWt = 0 Then g_sngFactorWt = 1
            g_sngFactorSRP = GetSngValue("Expert", "SRPDW", "1")
            If g_sngFactorSRP = 0 Then g_sngFactorSRP = 1
            g_sngFactorSRP2 = GetSngValue("Expert", "SRPDWDW1", "1")
            If g_sngFactorSRP2 = 0 Then g_sngFactorSRP2 = 1
            g_sngFactorSmall = GetSngValue("Expert", "Small RemediesDW", "1")
            If g_sngFactorSmall = 0 Then g_sngFactorSmall = 1
            g_sngFactorSig = GetSngValue("Expert", "SignificanceDW", "2")
            If g_sngFactorSig = 0 Then g_sngFactorSig = 2
            g_sngFactorCaus = GetSngValue("Expert", "CausativeDW", "1")
            If g_sngFactorCaus = 0 Then g_sngFactorCaus = 1
            g_sngFactorElim = GetSngValue("Expert", "EliminativeDW", "1")
            If g_sngFactorElim = 0 Then g_sngFactorElim = 1
            iCounter += 1

            'factor sizes
            If bLog Then LogData("Expert Sizes")
            g_sngSizeFrequent = GetSngValue("Expert", "Frequent", "1")
            g_sngSizeInfrequent = GetSngValue("Expert", "Infrequent", "1")
            g_sngSizePolychrest = GetSngValue("Expert", "Polychrest", "1")
            g_sngSizeSmall = GetSngValue("Expert", "Small", "1")
            g_sngSizeTiny = GetSngValue("Expert", "Tiny", "1")

            'Screen size
            GC.Collect()
            If bLog Then LogData("Screen")
            lpString = GetStringValue("Window", "Window Settings", "0:0:0:" & CStr(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.9) & ":" & CStr(sr1 * 0.8))
            If lpString.IndexOf(":") > -1 Then
                t = lpString.Split(":")
            ElseIf lpString.IndexOf(";") > -1 Then
                t = lpString.Split(";")
            Else
                t = CStr("0:0:0:" & CStr(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.9) & ":" & CStr(sr1 * 0.8)).ToString.Split(":")
            End If
            With rMainForm
                If t.GetUpperBound(0) >= 1 Then .X = CInt(t(1))
                If t.GetUpperBound(0) >= 2 Then .Y = CInt(t(2))
                If t.GetUpperBound(0) >= 3 Then .Width = CInt(t(3))
                If t.GetUpperBound(0) >= 4 Then .Height = CInt(t(4))
            End With
            rMainFormState = CInt(t(0))
            iCounter += 1

            'Directories
            If bLog Then LogData("Folders")

            SaveDir = sAppPath & "Cases\"
            If Not SaveDir.EndsWith("\") Then
                SaveDir = SaveDir & "\"
            End If
            TempSaveDir = sAppPath & "Cases\"

            'wizard
            g_booWizard = GetBoolValue("Expert", "Wizard", True)

            'RAM

            If bLog Then LogData("RAM")
            bColourPrinter = GetBoolValue("Settings", "Colour Printer", True)
            bShowSearchWords = GetBoolValue("Settings", "Show suggested search words", True)
            bRememberRep = GetBoolValue("Remember last position", "Remember", False)
            sRememberRep = GetStringValue("Remember last position", "Last position", "")

            'Authors
            If bLog Then LogData("Authors")
            bShowAuthors = GetBoolValue("Settings", "Show authors", False)
            bShowGrades = GetBoolValue("Settings", "Show grades", True)
            bShowBkCb = GetBoolValue("Settings", "Show book clipboard")
            bShowBkRep = GetBoolValue("Settings", "Show book repert chart")
            bShowChapCb = GetBoolValue("Settings", "Show chapter clipboard")
            bShowChapRep = GetBoolValue("Settings", "Show chapter repert chart")
            bShowRemCountClip = GetBoolValue("Settings", "Show remedy count Clipboard")
            bShowRemCountRep = GetBoolValue("Settings", "Show remedy count repert chart")
            bShowBkRxComp = GetBoolValue("Settings", "Show book remedy compare chart")
            bShowChapRxComp = GetBoolValue("Settings", "Show chapter remedy compare chart")
            bShowUnclassed = CBool(GetBoolValue("Settings", "Show Unclassed Remedies in Generals Filter"))

            nRepColumns = CInt(GetStringValue("Settings", "Repertory columns", 1))
            If nRepColumns < 1 Then nRepColumns = 1
            If nRepColumns > 2 Then nRepColumns = 2
            nRepSrchColumns = CInt(GetStringValue("Settings", "Repertory search columns", 1))
            If nRepSrchColumns < 1 Then nRepSrchColumns = 1
            If nRepSrchColumns > 2 Then nRepSrchColumns = 2

            'Graph cols
            LoadChartColours()
            'Original Book Order
            If bLog Then LogData("Book Order")
            bRepOrder = GetBoolValue("Use Original Book Order", "Repertories", True)
            bMMOrder = GetBoolValue("Use Original Book Order", "Materia Medica", True)
            bMMSrchOrder = GetBoolValue("Use Original Book Order", "Materia Medica Search", True)

            iCounter += 1

            'Chapter DLog
            If bLog Then LogData("Chapter DLog")
            bShowXRefonMouseOver = GetBoolValue("Settings", "Show XRef on MouseOver", True)
            bCheckForUpdates = GetBoolValue("Settings", "Check for updates", True)
            bRTBEdit = GetBoolValue("Settings", "Index My Notes")
            bSuppressForward = GetBoolValue("Settings", "Suppress forward")
            bSuppressRubNoRem = GetBoolValue("Settings", "Suppress rubrics with no remedies")
            bSuppressRubNoRemSrchByAll = GetBoolValue("Settings", "Suppress search rubrics with no remedies")
            'Rubrics
            'Remedies
            bShowRxPopUp = GetBoolValue("Settings", "Show remedy sources on mouseover")
            bTranslate = GetBoolValue("Settings", "Show translation")
            bListViewImage = GetBoolValue("Settings", "Remember Chapter Icon Size", False)
            nListviewState = CInt(GetSngValue("Settings", "Chapter Icon Size", 0))
            nSrchRemCount = CInt(GetSngValue("Settings", "Search Remedy Count", 2))
            nRxCompCount = CInt(GetSngValue("Settings", "RxCompare Remedy Count", 2))
            bRepSearchByAll = GetBoolValue("Settings", "Repertory search by all")
            bRepSearchByAllPlainView = GetBoolValue("Settings", "Repertory search by all show all rubric")
            GC.Collect()
            If bLog Then LogData("Rx DLog")

            Remedy = New ArrayList
            sDataString = New OleDbCommand("SELECT * FROM Remedies;", OledbConnection1)
            dRemTable = New Data.DataTable
            daRem = New OleDbDataAdapter(sDataString)
            daRem.Fill(dRemTable)
            For i = 0 To dRemTable.Columns.Count - 1
                If InStr(1, dRemTable.Columns(i).ColumnName, "general", CompareMethod.Text) = 1 Then
                    If InStr(dRemTable.Columns(i).ColumnName, "_") > 0 Then
                        iNoiseCount = CInt(Mid(dRemTable.Columns(i).ColumnName, InStr(dRemTable.Columns(i).ColumnName, "_") + 1))
                        If iNoiseCount > nCntGenerals Then
                            nCntGenerals = iNoiseCount
                        End If
                    End If
                ElseIf InStr(1, dRemTable.Columns(i).ColumnName, "family", CompareMethod.Text) = 1 Then
                    If InStr(dRemTable.Columns(i).ColumnName, "_") > 0 Then
                        iNoiseCount = CInt(Mid(dRemTable.Columns(i).ColumnName, InStr(dRemTable.Columns(i).ColumnName, "_") + 1))
                        If iNoiseCount > nCntFamilies Then
                            nCntFamilies = iNoiseCount
                        End If
                    End If
                End If
            Next
            dRemView = New DataView(dRemTable)
            dRemView.Sort = "Abbreviation"
            LoadAllRemedies(dRemView)
            ReadUserAuthors()
            dRemTable.Dispose()
            dRemView.Dispose()

            GC.Collect()
            If bLog Then LogData("Taskbar")
            DeskTopRct = Screen.GetWorkingArea(New Point(CInt(Screen.PrimaryScreen.WorkingArea.Width / 2), CInt(Screen.PrimaryScreen.WorkingArea.Height / 2)))
            '########### LOADING VARIOUS FLAGS, ETC

            'Search Window
            If bLog Then LogData("Search Settings")
            lpReturnstring = Space(128)
            nSize = 128
            bRepStem = GetBoolValue("Repertories", "Stemming")
            bRepWW = GetBoolValue("Repertories", "Whole Word", True)
            bRepStemMM = GetBoolValue("Repertories", "Stemming MM")
            bRepFC = GetBoolValue("Search", "First Chapter")

            LoadMyNotesFiles()

            'Kingdoms / Families
            iCounter += 1
            GC.Collect()
            If bLog Then LogData("Kingdoms/families")
            nSize = Len(lpReturnstring)
            lpString = ""
            nTreeFont = GetSngValue("Repertorisation", "Treeview Font Size", 8.25.ToString)
            iCounter += 1

            'Themes
            If bLog Then LogData("Themes")
            lpReturnstring = Space(255)
            nSize = Len(lpReturnstring)
            lpString = GetStringValue("Search", "My Themes Chapters", "066,069")
            anThemeChap.Clear()
            Dim idx As Integer = -1
            Do While InStr(lpString, ",") > 0
                anThemeChap.Add(lpString.Substring(0, InStr(lpString, ",") - 1))
                lpString = lpString.Substring(InStr(lpString, ","))
            Loop
            anThemeChap.Add(lpString)
            If bLog Then LogData("StartUp")
            iCounter += 1

            If bLog Then LogData("MRUList")
            'open files
            i = 0
            sOpenFileList.Clear()
            valid = 1
            lpReturnstring = " "
            Do Until lpReturnstring.Length = 0
                i = i + 1
                lpReturnstring = GetStringValue("Filelist", "File" & CStr(i), "")

                If lpReturnstring.Length > 0 Then
                    sOpenFileList.Add(lpReturnstring)
                End If
            Loop

            'structured search
            bAutoRepert = GetBoolValue("Settings", "Automatically re-repertorise", True)
            If bLog Then LogData("Structured Search")
            ptStrSrchPosn.X = GetSngValue("Settings", "Structured search.X", CStr((Screen.PrimaryScreen.Bounds.Width - 2670) / 2))
            If ptStrSrchPosn.X > DeskTopRct.Right - 200 Then
                ptStrSrchPosn.X = DeskTopRct.Right - 200
            ElseIf ptStrSrchPosn.X < DeskTopRct.Left Then
                ptStrSrchPosn.X = DeskTopRct.Left
            End If
            ptStrSrchPosn.Y = GetSngValue("Settings", "Structured search.Y", CStr((sr1 - 3375) / 2))
            If ptStrSrchPosn.Y > DeskTopRct.Bottom - 250 Then
                ptStrSrchPosn.Y = DeskTopRct.Bottom - 250
            ElseIf ptStrSrchPosn.Y < DeskTopRct.Top Then
                ptStrSrchPosn.Y = DeskTopRct.Top
            End If
            ptStrSrchSize.Width = CInt(GetSngValue("Settings", "Structured search.W", 200))
            ptStrSrchSize.Height = CInt(GetSngValue("Settings", "Structured search.H", 300))

            'Block dimensions
            lpReturnstring = GetStringValue("Settings", "Repertory Dimension", "24:18")
            If lpReturnstring.Length > 0 Then
                t = lpReturnstring.Split(":")
                If t.GetUpperBound(0) >= 0 Then szCaraBlock.Width = CSng(t(0))
                If t.GetUpperBound(0) >= 1 Then szCaraBlock.Height = CSng(t(1))
            Else
                szCaraBlock.Width = 24
                szCaraBlock.Height = 18
            End If
            nCaraBlock = GetDefaultLng("Settings", "Repertory Style")
            lpReturnstring = GetStringValue("Settings", "Remedy Compare Dimension", "24:18")
            If lpReturnstring.Length > 0 Then
                t = lpReturnstring.Split(":")
                If t.GetUpperBound(0) >= 0 Then szRxCaraBlock.Width = CSng(t(0))
                If t.GetUpperBound(0) >= 1 Then szRxCaraBlock.Height = CSng(t(1))
            Else
                szRxCaraBlock.Width = 24
                szRxCaraBlock.Height = 18
            End If
            nRxCaraBlock = GetDefaultLng("Settings", "Remedy Compare Style")
            iCounter += 1

            If bLog Then LogData("Hierarchical View")
            booCompressRubric = GetBoolValue("Settings", "Compress State")
            bShowRubricGridLines = GetBoolValue("Settings", "Repertorisation Gridlines")
            bRepChartMaximised = GetBoolValue("Settings", "Repertorisation Window State")
            bRemChartMaximised = GetBoolValue("Settings", "Repertorisation Remedy Window State")
            bEqualisation = GetBoolValue("Settings", "Repertorisation equalisation")

            iCounter += 1

            If bLog Then LogData("Loading tooltips")
            If File.Exists(sAppPath & "DRAVIRIOTips.INI") = False Then
                For i = 0 To sToolTips.GetUpperBound(0)
                    lpReturnstring = GetStringValue("Expert", "Tooltips " & CStr(i + 1), "")
                    If lpReturnstring.Length > 0 Then
                        sToolTips(i) = lpReturnstring
                    Else
                        sToolTips(i) = ""
                    End If
                Next
                If sToolTips.GetUpperBound(0) = 18 Then
                    If Len(sToolTips(18)) = 0 Then
                        sToolTips(17) = sToolTips(15)
                        sToolTips(16) = sToolTips(14)
                        sToolTips(14) = "View a chart of remedies for selected rubrics"
                        sToolTips(15) = "Insights"
                        sToolTips(18) = "Undo"
                    End If
                End If
            Else
                For i = 0 To sToolTips.GetUpperBound(0)
                    lpReturnstring = Space(nSize)
                    valid = GetPrivateProfileString("Tooltips " & CStr(nLangNum), "Tooltips " & CStr(i + 1), "", lpReturnstring, nSize, sAppPath & "DRAVIRIOTips.INI")
                    If valid > 0 And valid <= lpReturnstring.Length Then
                        sToolTips(i) = lpReturnstring.Substring(0, valid)
                    Else : sToolTips(i) = ""
                    End If
                Next
            End If
            nIndentFactor = GetDefaultLng("Settings", "Indentation level", 1)
            If nIndentFactor = 0 Then nIndentFactor = 1
            'here loads custom colours
            Try
                ReDim nCustomColour(0)
                Dim custCol() As String = GetStringValue("Settings", "Custom colours", "0").Split(":")
                If custCol.GetUpperBound(0) >= 0 Then
                    ReDim nCustomColour(custCol.GetUpperBound(0))
                End If
                For i = 0 To custCol.GetUpperBound(0)
                    nCustomColour(i) = CInt(custCol(i))
                Next
            Catch
                ReDim nCustomColour(0)
            End Try

            bCumulative = GetBoolValue("Settings", "Cumulative filters", True)
            bNoNoiseSearch = GetBoolValue("Settings", "No noise filter on search")
            bReformatRTF = GetBoolValue("Settings", "Display books in original format")

            iCounter += 1
            bShowRxCompGridLines = GetBoolValue("Remedy Compare", "Gridlines")
            asRxCompare.Clear()
            i = 1
            lpReturnstring = GetStringValue("Remedy Compare", "RXComp" & CStr(i), "")
            Do While lpReturnstring.Length
                asRxCompare.Add(lpReturnstring)
                i = i + 1
                lpReturnstring = GetStringValue("Remedy Compare", "RXComp" & CStr(i), "")
            Loop

            LoadDNBMColours()
            'CB
            Dim sVal As String = GetStringValue("Settings", "CB Highlight", Color.Orange.ToArgb)
            Try
                cCBHighLight = Color.FromArgb(CInt(sVal))
            Catch
                cCBHighLight = Color.Orange
            End Try
            ReDim recSymptom(0)
            recSymptom(0).Initialize()
            iCounter += 1
            GC.Collect()
            If bLog Then LogData("Loading arrays")
            LoadAthInd()
            LoadSynonyms()
            If bLog Then LogData("Loading arrays")
            LoadAuthEx()

            'Connecting Words
            LoadConnWords()
            GC.Collect()
            If bLog Then LogData("Loading MM Indices")
            LoadMMWords()

            'Load MM Indices
            bLoadMMIndex = True

            iCounter += 1
            GC.Collect()
            If bLog Then LogData("Loading Charting Data")

            GC.Collect()

            If bLog Then LogData("Sorting reference array")
            iCounter += 1
            'link stuff

            ReDim lngPos(4 + nCntFamilies + nCntGenerals)
            For i = 0 To lngPos.GetUpperBound(0)
                lngPos(i).sLongname = ""
            Next

            ReDim asFreq(10, 0)
            ReDim asMiasm(10, 0)
            ReDim asFamily(10, 0)
            ReDim asState(10, 0)
            ReDim asClass(10, 0)
            ReDim asGeneral(10, 0)
            ReDim asPer(10)
            ReDim SrchSymp(0)
            SrchSymp(0).Initialize()
            ReDim aCombinedSymp(0)
            aCombinedSymp(0).Initialize()
            ReDim aCombinedData(0)
            ReDim acConnections(0)

            'The hierarchical arraylist
            arrHyp = New ArrayList

            ReDim ClipSymp(10, 0)
            ReDim ClipData(10, 0)
            ReDim ClipRem(0)
            anRubrictoClip.Clear()
            iCounter += 1
            aBookCovers.Clear()

            'load the symptom screen index
            GC.Collect()
            If bLog Then LogData("Loading noise")
            LoadSearchIndices()
            ClipRem(0).iCodeRem = -1
            ClipRem(0).iCodeSrc = -1
            'Set the form title to the full version title
            GC.Collect()
            If bLog Then LogData("MDIShow")
            With mForm
                .Visible = False
                .Text = GetLocalString(System.Windows.Forms.Application.ProductName)
                If Not bFull Then
                    .Text = .Text & " - S"
                End If
                .WindowState = CType(rMainFormState, FormWindowState)
                If .WindowState = FormWindowState.Minimized Then
                    .WindowState = FormWindowState.Normal
                End If
                If .WindowState = FormWindowState.Normal Then
                    If rMainForm.X >= 0 Or rMainForm.X < DeskTopRct.Width And rMainForm.Y >= 0 Or rMainForm.Y > DeskTopRct.Height Then
                        .SetBounds(CInt(rMainForm.Left), CInt(rMainForm.Top), CInt(rMainForm.Width), CInt(rMainForm.Height))
                    Else
                        .SetBounds(DeskTopRct.Left, DeskTopRct.Top, CInt(DeskTopRct.Width * 0.8), CInt(DeskTopRct.Height * 0.8))
                    End If
                End If

                .Show()
            End With
            GC.Collect()
            If bLog Then LogData("Loading book files")
            ReadRepOrder(fSpl)
            ReadMMOrder(fSpl)

            iCounter += 1
            iCounter += 1
            GC.Collect()
            If bLog Then LogData("Loading Vision main")
            Try
                fDRAVIRIO = New FrmDRAVIRIOMain
            Catch ex As Exception
                fDRAVIRIO = New FrmDRAVIRIOMain
            End Try
            fDRAVIRIO.MdiParent = mForm
            fDRAVIRIO.Show()
            GC.Collect()
            Try
                If File.Exists(sAppPath & "VisionSettings1.mdb") Then File.Delete(sAppPath & "VisionSettings1.mdb")
            Catch
            End Try

            Dim doNotShowUpdater As Boolean = GetBoolValueIni("Settings", "Do Not Show Updater", False, sAppPath & "VisionUpdater.ini")
            If Not doNotShowUpdater AndAlso File.Exists(sAppPath & "VisionUpdater.exe") Then
                Dim startTime As Integer = GetDefaultLng("Settings", "Updater", Nothing)
                Dim nowTime As Integer = CInt(Date.Today.ToOADate)
                If startTime = 0 OrElse nowTime - startTime >= 0 Then
                    Dim prc As New Process With {.StartInfo = New ProcessStartInfo(sAppPath & "VisionUpdater.exe")}
                    prc.Start()
                    prc.WaitForExit()
                    If File.Exists(sAppPath & "VisionSettings.mdb") Then OpenSettingsFile()
                    FrmDRAVIRIOMain.ReloadAllBooks()
                End If
            End If
            iCounter += 1
            If bLog Then LogData("Sym files")
            iCounter += 1
            Try
                Try
                    If Not Directory.Exists(SaveDir) Then
                        Directory.CreateDirectory(SaveDir)
                    End If
                Catch ex As Exception
                    SaveDir = sAppPath & "Cases\"
                    Try
                        If Not Directory.Exists(SaveDir) Then
                            Directory.CreateDirectory(SaveDir)
                        End If
                    Catch exx As Exception
                        MsgBox(exx.Message)
                    End Try
                End Try
                If Not Directory.Exists(Path.GetPathRoot(TempSaveDir)) Then
                    TempSaveDir = SaveDir
                End If

                Try
                    If Not Directory.Exists(TempSaveDir) Then
                        Directory.CreateDirectory(TempSaveDir)
                    End If
                Catch ex As Exception
                    TempSaveDir = SaveDir
                End Try

                'If user closes without a save, bg will mention it
                Dim tempfiles() As String = Directory.GetFiles(TempSaveDir, "VisionSave*.tmp")
                If tempfiles.GetLength(0) > 0 Then
                    Try
                        If bLog Then LogData("Current case")
                        If MsgBox(LocGetStr(ELocGuruStringID.Hardcode114_str), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            LoadFile(tempfiles(0))
                            SaveFileName = GetStringValue("Settings", "Current case", "")
                            Dim c1 As Char() = ",?<>:""*'".ToCharArray
                            If Path.GetFileName(SaveFileName).IndexOfAny(c1) > -1 Then
                                SaveFileName = ""
                            End If
                            If Len(SaveFileName) > 0 Then
                                fDRAVIRIO.Text = GetLocalString("Main") & " - " & Path.GetFileNameWithoutExtension(SaveFileName)
                            End If
                            fDRAVIRIO.PicClips.Refresh()
                            bChangedClipboards = True
                        Else
                            File.Delete(tempfiles(0))
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Accessing last case")
                    End Try
                ElseIf File.Exists(sDataBaseFolder & "cases.mdb") Then
                    Try
                        If bLog Then LogData("Open from Case Recorder")
                        Dim Conn As New OleDbConnection
                        'If CR is installed, load that file
                        With Conn
                            .ConnectionString = "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:Database Locking Mode=0;Jet OLEDB:Database Password=;Data Source=""" & sDataBaseFolder & "cases.mdb" & """;Password=;Jet OLEDB:Engine Type=4;Jet OLEDB:Global Bulk Transactions=1;Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:System database=;Jet OLEDB:SFP=False;Extended Properties=;Mode=Share Deny None;Jet OLEDB:New Database Password=;Jet OLEDB:Create System Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Compact Without Replica Repair=False;User ID=Admin;Jet OLEDB:Encrypt Database=False"
                        End With

                        sDataString = New OleDbCommand("SELECT * FROM ([Current Patient] INNER JOIN Patient ON Patient.[unique id]=[Current Patient].[Patient unique id]) LEFT JOIN Consultation ON Consultation.[unique id]=[Current Patient].[Visit unique id];", Conn)
                        dRemTable = New DataTable
                        daRem = New OleDbDataAdapter(sDataString)
                        daRem.Fill(dRemTable)

                        dRemView = New DataView(dRemTable)
                        If dRemView.Count > 0 Then
                            If bLog Then LogData("Open from Case Recorder")
                            bCasesVisits = True
                            mForm.Text = mForm.Text & ": " & dRemView(0).Item("last name") & ", " & dRemView(0).Item("first name") _
                                & "; " & dRemView(0).Item("date") & " " & dRemView(0).Item("time")
                            If Not IsDBNull(dRemView(0).Item("Rep File Name")) Then
                                If Len(CType(dRemView(0).Item("Rep File Name"), String).Trim) > 0 Then
                                    If File.Exists(dRemView(0).Item("Rep File Name")) Then
                                        LoadFile(dRemView(0).Item("Rep File Name"))
                                        SaveFileName = dRemView(0).Item("Rep File Name")
                                    End If
                                End If
                            End If
                        End If
                        dRemTable.Dispose()
                        dRemView.Dispose()
                        Conn.Close()
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Accessing cases file")
                    End Try
                End If
                Try
                    Dim clips() As String = GetStringValue("Settings", "Main window panel 1", "200;400").Split(";")
                    fDRAVIRIO.SplitConMain.SplitterDistance = CInt(clips(0))
                    clips = GetStringValue("Settings", "Main window panel 2", "60;400").Split(";")
                    fDRAVIRIO.SplitConClip.SplitterDistance = CInt(clips(0))
                    clips = GetStringValue("Settings", "Main window panel 3", "128;400").Split(";")
                    fDRAVIRIO.SplitConCentre.SplitterDistance = CInt(fDRAVIRIO.SplitConCentre.Width - clips(0))
                Catch
                End Try


            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Accessing save folder")
            End Try
            iCounter += 1

            'OpenFile from command line or INI
            If bOpenFile Then
                i = 1000
                SaveFileName = sOpenFile
                i = 1001
                LoadFile(SaveFileName)
                i = 1002
                UpdateCaseFile()
            End If
        Catch ex As Exception
            If Not IsNothing(thr) Then thr.Abort()
            MsgBox(ex.Message & vbCr & iCounter, MsgBoxStyle.OkOnly, "LoadConfiguration 2")
        Finally
            If Not IsNothing(dRemView) Then dRemView.Dispose()
            If Not IsNothing(dRemTable) Then dRemTable.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
End Module
