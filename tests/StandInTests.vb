Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports OxyPlot
Imports OxyPlot.Axes
Imports OxyPlot.Series

''' <summary>
''' The stand-ins' jobs done through the program's own code: a backup written and restored by
''' FrmBackup (C1Zip.vb), a colour theme saved to and loaded from Themes.ini (Kernel32.vb) and a
''' chart built by FChart (OxyPlotWindowsForms.vb).
''' </summary>
Public Class StandInTests

    ' Backs up the patients and visits (cases.mdb and the visit notes under Cases) and the
    ' configuration (VisionSettings.mdb) into a zip chosen in the save dialog, then restores them
    ' from the zip chosen in the open dialog: the database file comes back, the notes file comes
    ' back at its place and the backed-up settings are merged into the open settings database.
    <Fact>
    Public Sub Backup_WrittenByFrmBackup_IsAZipThatItRestores()
        Using answers As New DialogAnswers
            ProgramCopy.OpenReference()
            fPr = Nothing ' as in a session that has shown no progress yet
            Dim dir As String = sAppPath.TrimEnd("\"c)
            Dim patient As Integer = ProgramCopy.AddPatient("Smith")
            Dim visit As Integer = ProgramCopy.AddVisit(patient, #1/5/2021#, "Sulph.", notes:="First visit")
            StandInTests.NewSettingsDatabase()
            WriteSettingsFile("Chart", "Back colour", "255:1:2:3")
            ' What the restore reloads afterwards: the main window and the encodings of the files;
            ' a progress window of an earlier test's program is gone with it.
            fDRAVIRIO = New FrmDRAVIRIOMain
            fPr = Nothing
            fEnc = System.Text.Encoding.GetEncoding(1252)
            fEncA = fEnc
            fEncU = System.Text.Encoding.Unicode

            answers.FilePath = Path.Combine(dir, "Backups", "backup.zip")
            Using f As New FrmBackup
                For Each c As CheckBox In {f.ChkCases, f.ChkNotes, f.ChkKeynote, f.ChkRelationship, f.ChkRepertory, f.ChkSynonyms, f.ChkImages, f.ChkRepChanges}
                    c.Checked = False
                Next
                ProgramCopy.Invoke(f, "CmdBackup_Click", f.CmdBackup, EventArgs.Empty)
            End Using
            Assert.Equal("Finished", answers.Messages.Last())
            Dim entries As List(Of String) = StandInTests.ZipEntries(answers.FilePath)
            Assert.Contains("cases.mdb", entries)
            Assert.Contains("VisionSettings.mdb", entries)
            Dim notes As String = entries.Single(Function(e) e.EndsWith(".rtf"))
            Assert.Equal("Cases/Patients/" & patient & "_" & visit & ".rtf", notes)

            ExecuteNonQuery("delete * from patient where [unique id]=" & patient)
            File.Delete(Path.Combine(dir, notes))
            WriteSettingsFile("Chart", "Back colour", "0:0:0:0")
            Using f As New FrmBackup
                For Each c As CheckBox In {f.ChkRCases, f.ChkRNotes, f.ChkRKeynotes, f.ChkRRelationships, f.ChkRRepertory, f.ChkRSynonyms, f.ChkRMM, f.ChkRRepChanges}
                    c.Checked = False
                Next
                f.ChkRConfig.Checked = True
                ProgramCopy.Invoke(f, "CmdRestore_Click", f.CmdRestore, EventArgs.Empty)
            End Using
            Assert.Equal("Finished", answers.Messages.Last())
            Assert.Equal(1, FillDataView("Select * from patient where [unique id]=" & patient, oleConn).Count)
            Assert.True(File.Exists(Path.Combine(dir, notes)))
            Dim v As Object = Nothing
            ReadSettingsFile("Chart", "Back colour", v, "")
            Assert.Equal("255:1:2:3", v)
            oledbSettings.Close()
        End Using
    End Sub

    ' FrmColourset saves each theme as "Theme n" of Themes.ini with WritePrivateProfileString, and
    ' LoadColourThemes reads the themes back with GetPrivateProfileString until a key is missing.
    <Fact>
    Public Sub ColourThemes_SavedToThemesIni_AreLoadedBack()
        Dim dir As String = TestApp.CopyProgram()
        sAppPath = dir & "\"
        MyColourThemes = New List(Of ColourTheme)
        Dim names As String() = {"Sea", "Sand"}
        Dim backs As Color() = {Color.Navy, Color.Wheat}
        For i As Integer = 0 To 1
            Using f As New FrmColourset With {.Index = i}
                f.TextBox1.Text = names(i)
                f.Button2.BackColor = backs(i)
                f.Button10.ForeColor = Color.White
                ProgramCopy.Invoke(f, "BtnSave_Click", f.BSave, EventArgs.Empty)
            End Using
        Next

        LoadColourThemes()
        Assert.Equal(names, MyColourThemes.Select(Function(t) t.Title))
        Assert.Equal(backs.Select(Function(c) c.ToArgb()), MyColourThemes.Select(Function(t) t.Colors(0).ToArgb()))
        Assert.Equal(Color.White.ToArgb(), MyColourThemes(1).Colors(8).ToArgb())
        Dim ini As String() = File.ReadAllLines(Path.Combine(dir, "Themes.ini"))
        Assert.Equal("[Themes]", ini(0))
        Assert.StartsWith("Theme 2=Sand:", ini(2))
    End Sub

    ' A chart window of sub kingdoms (FChart, its bars mode) builds an OxyPlot model with one bar
    ' per item, as high as its count and coloured after the item's kingdom, found in the reference
    ' database, with the kingdoms' chart colours.
    <Fact>
    Public Sub Chart_OfSubKingdoms_HasOneBarPerItemInItsKingdomsColour()
        Using answers As New DialogAnswers
            ProgramCopy.OpenReference("INSERT INTO Classifications ([Class Code], [Class Text]) VALUES (1, 'Plants')",
                "INSERT INTO Classifications ([Class Code], [Class Text]) VALUES (2, 'Minerals')",
                "INSERT INTO Classifications ([Class Code], [Class Text]) VALUES (3, 'Animals')",
                "INSERT INTO [Sub Class 1] ([Sub Class 1 Ref], [Class Ref], [Sub Class 1 Name]) VALUES (10, 1, 'Solanaceae')",
                "INSERT INTO [Sub Class 1] ([Sub Class 1 Ref], [Class Ref], [Sub Class 1 Name]) VALUES (20, 2, 'Carbon series')",
                "INSERT INTO [Sub Class 1] ([Sub Class 1 Ref], [Class Ref], [Sub Class 1 Name]) VALUES (30, 3, 'Snakes')")
            LoadChartColours()
            Dim items As New List(Of RCRemedy) From {New RCRemedy With {.SRem = "Solanaceae", .Count = 5}, New RCRemedy With {.SRem = "Snakes", .Count = 3}, New RCRemedy With {.SRem = "Carbon series", .Count = 2}}

            Using f As New FChart With {.aChData = items, .nChartCategory = 1, .nMode = FChart.eMode.Bars, .sTitle = "Sub kingdoms"}
                f.Show()
                Dim model As PlotModel = f.Plot1.Model
                Assert.Equal("Sub kingdoms", model.Title)
                Dim bars As HistogramSeries = Assert.IsType(Of HistogramSeries)(Assert.Single(model.Series))
                Assert.Equal({5, 3, 2}, bars.Items.Select(Function(b) CInt(Math.Round(b.Area / 0.8))))
                Assert.Equal({OxyColors.Green, OxyColors.Red, OxyColors.Blue}, bars.Items.Select(Function(b) b.Color))
                Assert.Equal({"Solanaceae", Environment.NewLine & "Snakes", "Carbon series"}, model.Axes.OfType(Of CategoryAxis)().Single().Labels)
                f.Close()
            End Using
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' The names in a zip file, read by System.IO.Compression (late bound: the test project has no
    ''' reference to System.IO.Compression itself).
    ''' </summary>
    Friend Shared Function ZipEntries(ByVal zip As String) As List(Of String)
        Dim z As Object = GetType(IO.Compression.ZipFile).GetMethod("OpenRead").Invoke(Nothing, {zip})
        Try
            Dim names As New List(Of String)
            For Each e As Object In z.Entries
                names.Add(CStr(e.FullName))
            Next
            Return names
        Finally
            z.Dispose()
        End Try
    End Function

    ''' <summary>The settings database as MDIForm.New creates it when it is missing (MDIForm.vb:80-92).</summary>
    Friend Shared Sub NewSettingsDatabase()
        Call New ADOX.Catalog().Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=""" & sAppPath & "VisionSettings.mdb"";Jet OLEDB:Engine Type=4")
        ConnectTo(sAppPath & "VisionSettings.mdb")
        ExecuteNonQuery("CREATE TABLE [Vision] ([Section Name] varchar(30) NULL, [Key Name] varchar(50) NULL, [Key Value] varchar(255) NULL)")
        ConnectTo(sDataBaseFolder & "cases.mdb")
        OpenSettingsFile()
    End Sub
End Class
