Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' The configuration jobs as a user runs them on the sample data, behind the licence: options,
''' appearance and themes, the kingdom and periodic-table filters, backup and restore, the licence
''' screens, the registration reminder, updates, web pages and help; then the rules they rest on.
''' The main window's menu opens each of these windows with ShowDialog; here they are shown
''' modelessly and driven through their own handlers.
''' </summary>
Public Class ConfigJobTests

    ' J32: Tools > Options; one change on every tab, OK, and a restart reads them all back.
    <Fact>
    Public Sub Options_ChangedOnEveryTab_AreReadBackAfterARestart()
        Dim mdi As MDIForm = Nothing
        DialogAnswers.During(Sub() mdi = TestApp.LoadProgram())
        Dim dir As String = sAppPath.TrimEnd("\"c)
        Using answers As New DialogAnswers With {.Answer = "Yes"}
            answers.FormAnswer = InScreen(Of FrmOptions)(
                Sub(f)
                    ' Display: grades off (saved at once), the second keynotes; the language dialog
                    ' answered OK keeps the language. (A click sets a box's CheckState; Mono's
                    ' Checked doesn't.)
                    f.ChkShowGrades.CheckState = CheckState.Unchecked
                    f.RadioButton5.Checked = True
                    f.CmdSelectLanguage.PerformClick()
                    ' Fonts and wizard colours: the font and colour dialogs are closed, so the
                    ' samples keep what the user is taken to have picked in them; Apply saves them.
                    f.TbsOptions.SelectedTab = f.TabPage1
                    f.LstSelect.SelectedIndex = 1
                    f.SsFont18.Font = New Font("DejaVu Serif", 14, FontStyle.Bold)
                    f.SsFont18.PerformClick()
                    f.LstSelect.SelectedIndex = 2
                    f.SsWiz1.ForeColor = Color.Teal
                    f.SsWiz1.PerformClick()
                    f.CmdApply.PerformClick()
                    ' Book order: own order; Up with nothing selected moves nothing; Practical up;
                    ' Combined excluded.
                    f.TbsOptions.SelectedTab = f.TabPage2
                    f.ChkUseOriginalOrder.CheckState = CheckState.Unchecked
                    Dim books As String() = f.LstBook.Items.Cast(Of String)().ToArray()
                    f.CmdUp.PerformClick()
                    Assert.Equal(books, f.LstBook.Items.Cast(Of String)())
                    f.LstBook.SelectedItem = "Practical"
                    f.CmdUp.PerformClick()
                    f.LstBook.SelectedItem = "Combined"
                    f.CmdAdd.PerformClick()
                    ' Authors: B. Sample left out of the find list.
                    f.TbsOptions.SelectedTab = f.TabPage4
                    f.List1.Items.Cast(Of ListViewItem)().Single(Function(i) i.SubItems(1).Text = "B. Sample").Selected = True
                    f.Command10.PerformClick()
                    ' Expert weighting.
                    f.TbsOptions.SelectedTab = f.TabPage6
                    f.NumUD1.Value = 3
                    ' Noise words: two added (the empty box adds nothing), one deleted after Yes.
                    f.TbsOptions.SelectedTab = f.TabPage9
                    Dim noise As Integer = f.LstNoise.Items.Count
                    f.Command20.PerformClick()
                    For Each w As String In {"rather", "somewhat"}
                        f.Text1.Text = w
                        f.Command20.PerformClick()
                    Next
                    f.LstNoise.SelectedItem = "somewhat"
                    f.Command21.PerformClick()
                    Assert.Equal(noise + 1, f.LstNoise.Items.Count)
                    f.CmdOK.PerformClick()
                End Sub)
            Click(fDRAVIRIO.MnuOptions)
            Assert.Equal({"FrmLanguage: OK", "Font", "Color", "Are you sure you want to delete 'somewhat' from the list of noise words?"}, answers.Messages)
        End Using
        mdi.Dispose()

        DialogAnswers.During(Sub() mdi = TestApp.LoadProgram(dir))
        Try
            Assert.Equal(1, nLangNum)
            Assert.False(bShowGrades)
            Assert.Equal(2, nKeyNotes)
            Assert.Equal({"DejaVu Serif", "14", "True"}, {fntStd(18).Name, CStr(fntStd(18).Size), CStr(fntStd(18).Bold)})
            Assert.Equal(Color.Teal.ToArgb(), colWiz(1).ToArgb())
            Assert.Equal("Practical", asRepBook(0))
            Assert.Contains("Combined", asRepExcl.Cast(Of String)())
            Assert.Equal({2}, asAuthEx.Cast(Of Integer)())
            Assert.Equal(3.0F, g_sngExpWt)
            Dim words As New ArrayList
            LoadNoise(words)
            Assert.Contains("rather", words.Cast(Of String)())
            Assert.DoesNotContain("somewhat", words.Cast(Of String)())
        Finally
            mdi.Dispose()
        End Try
    End Sub

    ' J32: Options > Restore brings the defaults (DRAVIRIODefault.INI) back over the user's settings.
    <Fact>
    Public Sub OptionsRestore_BringsBackTheDefaults()
        Dim mdi As MDIForm = TestApp.LoadProgram()
        Try
            WriteSettingsFile("Settings", "Show grades", "False")
            WriteSettingsFile("Font Settings", "Symptom Font", "Name;DejaVu Serif;14;True;-16777216;False;False")
            WriteSettingsFile("Expert", "Weighting", "3")
            Using answers As New DialogAnswers
                answers.FormAnswer = InScreen(Of FrmOptions)(Sub(f) f.CmdRestore.PerformClick())
                Click(fDRAVIRIO.MnuOptions)
            End Using
            Assert.True(bShowGrades)
            Assert.Equal({"Arial", "10"}, {fntStd(1).Name, CStr(fntStd(1).Size)})
            Assert.Equal(1.0F, g_sngExpWt)
        Finally
            mdi.Dispose()
        End Try
    End Sub

    ' J33: Tools > Appearance (the repertory cells) and Tools > Colour themes (the first theme);
    ' both come back after a restart.
    <Fact>
    Public Sub AppearanceAndTheme_AreReadBackAfterARestart()
        Dim mdi As MDIForm = Nothing
        DialogAnswers.During(Sub() mdi = TestApp.LoadProgram())
        Dim dir As String = sAppPath.TrimEnd("\"c)
        Using answers As New DialogAnswers
            answers.FormAnswer = InScreen(Of FrmAppearance)(
                Sub(a)
                    a.RadioButton2.Checked = True
                    a.TrackBar1.Value = 60
                    a.TrackBar2.Value = 30
                    ProgramCopy.Invoke(a, "TrackBar_Scroll", a.TrackBar2, EventArgs.Empty)
                    a.ComboBox1.SelectedItem = "DejaVu Serif"
                    a.Button1.PerformClick()
                End Sub)
            Click(fDRAVIRIO.MnuAppearance)
            ' The theme renamed, its toolbar colour the one picked in the (closed) colour dialog.
            answers.FormAnswer = InScreen(Of FrmColourset)(
                Sub(c)
                    c.TextBox1.Text = "Dusk"
                    c.Button2.BackColor = Color.Maroon
                    c.Button2.PerformClick()
                    c.BSave.PerformClick()
                End Sub)
            Click(fDRAVIRIO.MnuColourset)
            Assert.Equal({"Color"}, answers.Messages)
        End Using
        mdi.Dispose()

        DialogAnswers.During(Sub() mdi = TestApp.LoadProgram(dir))
        Try
            Assert.Equal(New SizeF(60, 30), szCaraBlock)
            Assert.Equal(1, nCaraBlock)
            Assert.Equal("DejaVu Serif", fntStd(12).Name)
            Assert.Equal({"Dusk", "Evening"}, MyColourThemes.Select(Function(t) t.Title))
            Assert.Equal(Color.Maroon.ToArgb(), MyColourThemes(0).Colors(0).ToArgb())
        Finally
            mdi.Dispose()
        End Try
    End Sub

    ' J33: Colour themes opens on the chosen theme (the second here) with its name and colours;
    ' saved unchanged, Themes.ini stays as it was.
    <Fact>
    Public Sub ColourTheme_OpensOnTheChosenTheme()
        Dim mdi As MDIForm = TestApp.LoadProgram()
        Try
            WriteSettingsFile("Settings", "Colour theme", "1")
            LoadThemes()
            Dim themes As String() = File.ReadAllLines(Path.Combine(sAppPath.TrimEnd("\"c), "Themes.ini"))
            Using answers As New DialogAnswers
                answers.FormAnswer = InScreen(Of FrmColourset)(
                    Sub(c)
                        Assert.Equal("Evening", c.TextBox1.Text)
                        c.BSave.PerformClick()
                    End Sub)
                Click(fDRAVIRIO.MnuColourset)
            End Using
            Assert.Equal(themes, File.ReadAllLines(Path.Combine(sAppPath.TrimEnd("\"c), "Themes.ini")))
        Finally
            mdi.Dispose()
        End Try
    End Sub

    ' J34: Tools > Kingdoms. A double-click with no sub class selected opens nothing; the animals'
    ' picture ticks all animals; a double-click on the plants' sub class ticks it and opens its
    ' groups, where Finished with one group ticked applies the filter and closes both.
    <Fact>
    Public Sub KingdomFilter_OfTickedSubClassesAndGroups_IsTheFilter()
        Dim mdi As MDIForm = Nothing
        DialogAnswers.During(Sub() mdi = TestApp.LoadProgram())
        Try
            sKFRFilter = ""
            Using answers As New DialogAnswers
                Dim groups = InScreen(Of FrmSubClass)(
                    Sub(s)
                        Assert.Equal({"Dicots", "Monocots"}, s.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                        s.ListView1.Items(1).Checked = True
                        s.Button1.PerformClick()
                    End Sub)
                Dim kingdoms = InScreen(Of FrmKFilter)(
                    Sub(k)
                        Dim names = Function(tv As TreeView) tv.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text)
                        Assert.Equal({"Iron series"}, names(k.TreeView1))
                        Assert.Equal({"Flowering plants"}, names(k.Treeview2))
                        Assert.Equal({"Arthropods", "Molluscs", "Vertebrates"}, names(k.Treeview3))
                        Assert.Equal({"Imponderables"}, names(k.Treeview4))
                        k.Treeview4.SelectedNode = Nothing
                        ProgramCopy.Invoke(k, "AxTList_ItemClick", k.Treeview4, EventArgs.Empty)
                        ProgramCopy.Invoke(k, "Button1_Click", k.Button3, EventArgs.Empty)
                        k.Treeview3.Nodes(2).Checked = False
                        k.TreeView1.Nodes(0).Checked = True
                        k.Treeview2.SelectedNode = k.Treeview2.Nodes(0)
                        ProgramCopy.Invoke(k, "AxTList_ItemClick", k.Treeview2, EventArgs.Empty)
                        Assert.False(k.Visible)
                    End Sub)
                answers.FormAnswer = Function(f) kingdoms(f) OrElse groups(f)
                Click(fDRAVIRIO.MnuKFilter)
                Assert.Empty(answers.Messages)
            End Using
            Assert.Equal("Sub Class 2:SC2Key3:Monocots,Classification:Key 2:Minerals,Classification:Key 3:Plants,Sub Class 1:SC1Key3:Arthropods,Sub Class 1:SC1Key5:Molluscs,", sKFRFilter)
        Finally
            mdi.Dispose()
        End Try
    End Sub

    ' J34: the kingdom filter on the remedy tree: all minerals (their picture), the molluscs, and
    ' the monocots among the flowering plants (ticked, then unticked by the double-click that opens
    ' their groups); Cancel keeps the filter; Clear and Filter show all again.
    <Fact>
    Public Sub KingdomFilter_ShowsItsRemediesInTheRemedyTree_ClearShowsAll()
        Dim mdi As MDIForm = TestApp.LoadProgram()
        Try
            Using answers As New DialogAnswers
                Dim groups = InScreen(Of FrmSubClass)(
                    Sub(s)
                        s.ListView1.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "Monocots").Checked = True
                        s.Button1.PerformClick()
                    End Sub)
                Dim kingdoms = InScreen(Of FrmKFilter)(
                    Sub(k)
                        ProgramCopy.Invoke(k, "Button1_Click", k.Button1, EventArgs.Empty)
                        k.Treeview3.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Molluscs").Checked = True
                        k.Treeview2.Nodes(0).Checked = True
                        k.Treeview2.SelectedNode = k.Treeview2.Nodes(0)
                        ProgramCopy.Invoke(k, "AxTList_ItemClick", k.Treeview2, EventArgs.Empty)
                    End Sub)
                answers.FormAnswer = Function(f) kingdoms(f) OrElse groups(f)
                Click(fDRAVIRIO.MnuKFilter)
                Assert.Equal({"Calx-v", "Ferr-r", "Lil-n", "Sep-al"}, fDRAVIRIO.TreeView3.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                ' Cancel leaves the filter in force.
                answers.FormAnswer = InScreen(Of FrmKFilter)(Sub(k) k.Button5.PerformClick())
                Click(fDRAVIRIO.MnuKFilter)
                Assert.Equal(4, fDRAVIRIO.TreeView3.Nodes.Count)

                answers.FormAnswer = InScreen(Of FrmKFilter)(
                    Sub(k)
                        k.TreeView1.Nodes(0).Checked = True
                        k.Button6.PerformClick()
                        k.Button7.PerformClick()
                    End Sub)
                Click(fDRAVIRIO.MnuKFilter)
                Assert.Equal(8, fDRAVIRIO.TreeView3.Nodes.Count)
            End Using
        Finally
            mdi.Dispose()
        End Try
    End Sub

    ' J34: the periodic table (FrmRepert's Combo3 "Periodic" opens it for its clipboard): the
    ' pointer outlines the element under it, a click picks the element, a column or a row as the
    ' filter, and Clear clears it.
    <Fact>
    Public Sub PeriodicTable_ClickPicksTheFilter_MoveOutlinesTheElement()
        Dim mdi As MDIForm = Nothing
        DialogAnswers.During(Sub() mdi = TestApp.LoadProgram())
        Try
            Dim p As New FrmPT With {.clipindex = 2}
            p.Show()
            ProgramCopy.Invoke(p, "PicPT_MouseMove", p.PicPT, New MouseEventArgs(MouseButtons.None, 0, 460, 230, 0))
            Assert.Equal({3S, 7S}, {CShort(ProgramCopy.GetField(p, "row")), CShort(ProgramCopy.GetField(p, "col"))})
            ProgramCopy.Invoke(p, "PicPT_MouseMove", p.PicPT, New MouseEventArgs(MouseButtons.None, 0, 30, 230, 0))
            Assert.Equal({-1S, -1S}, {CShort(ProgramCopy.GetField(p, "row")), CShort(ProgramCopy.GetField(p, "col"))})
            ProgramCopy.Invoke(p, "PicPT_MouseDown", p.PicPT, New MouseEventArgs(MouseButtons.Left, 1, 460, 230, 0))
            Assert.Equal(New PerData("Stage 8: Iron series", 3, 7, 5), asPer(2))
            p.Command2.PerformClick()
            Assert.Null(asPer(2).Str)
            p.Command0.PerformClick()
            Assert.False(p.Visible)
        Finally
            mdi.Dispose()
        End Try
    End Sub

    ' J35: File > Backup, beyond StandInTests' cases and settings: the user's own notes, keynotes,
    ' relationships, My Repertory, DRAVIRIO.INI and the rest, every category ticked as the window
    ' opens. Closing the question where the case files are cancels the backup; without "My Cases" it runs, and a
    ' restore brings the deleted files back.
    <Fact>
    Public Sub Backup_OfTheUsersFiles_IsRestored()
        Dim mdi As MDIForm = Nothing
        DialogAnswers.During(Sub() mdi = TestApp.LoadProgram())
        fPr = Nothing ' as in a session that has shown no progress yet
        Dim dir As String = sAppPath.TrimEnd("\"c)
        Try
            ' A rubric note saved in the rubric notes window; a keynote and a relationship as the
            ' remedy panes save the user's copies.
            Dim n As New fAEDNotes With {.lSymp = New Symptom With {.lOrdRef = 901000002, .strRubric = "Mind, anxiety"}}
            n.Show()
            n.RichTextBox1.Text = "Worse at night"
            n.Button1.PerformClick()
            Dim own As String() = {Path.Combine("Data", "Notes", "SYN00901.brn"), Path.Combine("My KeyNotes", "Ferr-r.user.key"), Path.Combine("Relate", "Ferr-r.user.rel"), "DRAVIRIO.INI"}
            File.WriteAllText(Path.Combine(dir, own(1)), "{\rtf1 Iron keynote}")
            File.WriteAllText(Path.Combine(dir, own(2)), "{\rtf1 Iron relations}")

            Using answers As New DialogAnswers With {.FilePath = Path.Combine(dir, "Backups", "first.zip")}
                Dim question = InScreen(Of FrmBackupQuestion)(Sub(q) q.Close())
                Dim backup = InScreen(Of FrmBackup)(
                    Sub(f)
                        f.CmdBackup.PerformClick()
                        Assert.Equal({"Backup cancelled"}, answers.Messages)
                        f.ChkCases.Checked = False
                        answers.FilePath = Path.Combine(dir, "Backups", "second.zip")
                        f.CmdBackup.PerformClick()
                        Assert.Equal("Finished", answers.Messages.Last())
                        Dim entries As List(Of String) = StandInTests.ZipEntries(answers.FilePath)
                        For Each e As String In own.Concat({"My Notes/Clinic/Ideas.rtf", "Index/MyIndex.txt", "Data/SYM00038.bin", "Data/SDL00038.bin", "Connections.dat", "Themes.ini", "cases.mdb"})
                            Assert.Contains(e.Replace(Path.DirectorySeparatorChar, "/"c), entries)
                        Next

                        For Each e As String In own
                            File.Delete(Path.Combine(dir, e))
                        Next
                        answers.Messages.Clear()
                        f.ChkRConfig.Checked = True
                        f.CmdRestore.PerformClick()
                        Assert.Equal("Finished", answers.Messages.Last())
                    End Sub)
                answers.FormAnswer = Function(f) backup(f) OrElse question(f)
                Click(fDRAVIRIO.MnuBackup)
            End Using
            For Each e As String In own
                Assert.True(File.Exists(Path.Combine(dir, e)), e)
            Next
            Assert.Equal("{\rtf1 Iron keynote}", File.ReadAllText(Path.Combine(dir, own(1))))
            ' The notes are listed again under their folder's own name.
            Assert.Contains(g_asBook, Function(b) b.SFolder = "Clinic")
        Finally
            mdi.Dispose()
            fPr = Nothing ' its progress window went with the program
        End Try
    End Sub

    ' J35: a backup of a fresh copy, where no rubric note has been saved yet, finishes.
    <Fact>
    Public Sub Backup_OfAFreshCopy_Finishes()
        Dim mdi As MDIForm = TestApp.LoadProgram()
        fPr = Nothing
        Try
            Using answers As New DialogAnswers With {.FilePath = Path.Combine(sAppPath.TrimEnd("\"c), "fresh.zip")}
                answers.FormAnswer = InScreen(Of FrmBackup)(
                    Sub(f)
                        f.ChkCases.Checked = False
                        f.CmdBackup.PerformClick()
                    End Sub)
                Click(fDRAVIRIO.MnuBackup)
                Assert.Equal("Finished", answers.Messages.Last())
            End Using
        Finally
            mdi.Dispose()
            fPr = Nothing
        End Try
    End Sub

    ' J36: the licence screens answer through the refusing licence server. The licence screen is
    ' not shown (closing it ends the program): its Activate finds no activation program, so the
    ' copy stays unactivated with Continue disabled. Ctrl+R's deactivation and the re-verification
    ' are refused.
    <Fact>
    Public Sub LicenceScreens_AreRefusedByTheLicenceServer()
        Dim mdi As MDIForm = Nothing
        DialogAnswers.During(Sub() mdi = TestApp.LoadProgram())
        Try
            ta = New wyDay.TurboActivate.TurboActivate("YOUR-TURBOACTIVATE-GUID", Nothing)
            IsLimeActivated = False
            Using answers As New DialogAnswers
                Dim t As New FrmTrial
                ProgramCopy.Invoke(t, "Button1_Click", t.Button1, EventArgs.Empty)
                Assert.False(IsLimeActivated)
                Assert.False(t.BtnContinue.Enabled)

                Dim d As New frmDeactivate
                d.Show()
                ProgramCopy.Invoke(d, "Button1_Click", Nothing, EventArgs.Empty)
                Assert.True(d.Visible)
                d.CancelButton.PerformClick()
                Assert.True(d.IsDisposed)

                Dim r As New ReVerifyNow(ta, 14, 7)
                r.Show()
                ProgramCopy.Invoke(r, "Button1_Click", Nothing, EventArgs.Empty)
                Assert.True(r.noLongerActivated)
                Assert.Equal(DialogResult.Cancel, r.DialogResult)
                Assert.Equal({"Deactivation failed: The product needs to be activated.", "Vision is no longer activated on this computer."}, answers.Messages)
            End Using
        Finally
            mdi.Dispose()
        End Try
    End Sub

    ' J37: Help > Register. Register now opens the registration page, which the sample names
    ' nowhere: the failure is shown and the reminder stays; Register later puts it off for two
    ' weeks.
    <Fact>
    Public Sub RegistrationReminder_NowFailsWithoutAPage_LaterPutsItOff()
        Dim mdi As MDIForm = Nothing
        DialogAnswers.During(Sub() mdi = TestApp.LoadProgram())
        Try
            Dim v As Object = Nothing
            Using answers As New DialogAnswers
                answers.FormAnswer = InScreen(Of FrmRegister)(Sub(f) f.Button1.PerformClick())
                Click(fDRAVIRIO.MnuRegister)
                Assert.StartsWith("The following exception occurred: System.InvalidOperationException", Assert.Single(answers.Messages))
                Assert.False(ReadSettingsFile("Settings", "Registered", v, ""))
                answers.FormAnswer = InScreen(Of FrmRegister)(Sub(f) f.Button2.PerformClick())
                Click(fDRAVIRIO.MnuRegister)
            End Using
            ReadSettingsFile("Settings", "Registered", v, "")
            Assert.Equal(Today.AddDays(14).ToOADate, CDbl(v))
        Finally
            mdi.Dispose()
        End Try
    End Sub

    ' J38: no updater beside the program, so the start checked nothing; the update window as a
    ' check that found the latest version shows it, with automatic checks switched off; a web page (which nothing opens yet)
    ' closes with Escape and keeps its place; Help > Contents says that its viewer is missing.
    <Fact>
    Public Sub UpdateWebPageAndHelp_FailOrAnswerWithoutAServer()
        Dim mdi As MDIForm = Nothing
        DialogAnswers.During(Sub() mdi = TestApp.LoadProgram())
        Try
            Assert.False(File.Exists(sAppPath & "VisionUpdater.exe"))
            ' The version shown and compared is the program's own, without the build's commit id.
            Assert.Equal("1.0.0", FileVersionInfo.GetVersionInfo(GetType(MDIForm).Assembly.Location).ProductVersion)
            Dim u As New frmDRAVIRIOUpdate With {.bUpdate = False}
            u.Show()
            Assert.Contains("You are running the latest version of Vision", u.Label1.Text)
            Assert.False(u.Button1.Visible)
            u.CheckBox2.Checked = True
            u.Button2.PerformClick()
            Assert.False(GetBoolValue("Settings", "Check for updates", True))

            Dim w As New frmWebBrowser
            w.Show()
            w.SetBounds(40, 30, 300, 200)
            ProgramCopy.Invoke(w, "FrmWebBrowser_KeyDown", w, New KeyEventArgs(Keys.Escape))
            Assert.False(w.Visible)
            Assert.Equal("40|30|300|200", GetStringValue("Settings", "HtmlPopUp", ""))

            Using answers As New DialogAnswers
                Click(fDRAVIRIO.MnuHelpContents)
                Assert.Single(answers.Messages)
            End Using
        Finally
            mdi.Dispose()
        End Try
    End Sub

    ' J38: Help > Check for updates offers the newer version that the update server gives.
    <Fact>
    Public Sub CheckForUpdates_FromTheMenu_OffersTheServersNewerVersion()
        Dim dir As String = TestApp.CopyProgram()
        Dim mdi As MDIForm = TestApp.LoadProgram(dir)
        Try
            SetLatestVersion(dir, "9.1.0")
            Dim sText As String = Nothing
            Using answers As New DialogAnswers
                answers.FormAnswer = InScreen(Of frmDRAVIRIOUpdate)(Sub(f) sText = If(f.Button1.Visible, f.Label1.Text, ""))
                Click(fDRAVIRIO.MnuUpdate)
            End Using
            Assert.EndsWith("the latest version is 9.1.0", sText)
        Finally
            mdi.Dispose()
        End Try
    End Sub

    ' J38: with Check for updates on, the start offers a newer version of the update server; once
    ' the user has excluded it there, the next start offers nothing.
    <Fact>
    Public Sub CheckForUpdates_AtStart_OffersANewerVersionUntilItIsExcluded()
        Dim dir As String = TestApp.CopyProgram()
        SetLatestVersion(dir, "9.1.0")
        For Each bOffered As Boolean In {True, False}
            Dim n As Integer = 0
            Dim mdi As MDIForm
            Using answers As New DialogAnswers
                answers.FormAnswer = InScreen(Of frmDRAVIRIOUpdate)(Sub(f)
                                                                        n += 1
                                                                        f.CheckBox1.Checked = True
                                                                    End Sub)
                mdi = TestApp.LoadProgram(dir)
            End Using
            mdi.Dispose()
            Assert.Equal(If(bOffered, 1, 0), n)
        Next
    End Sub

    ''' <summary>Makes the update server (Version Link in DRAVIRIOWeb.ini) answer sVersion.</summary>
    Private Shared Sub SetLatestVersion(ByVal dir As String, ByVal sVersion As String)
        File.WriteAllText(Path.Combine(dir, "Version.txt"), sVersion)
        Dim ini As String = Path.Combine(dir, "DRAVIRIOWeb.ini")
        File.WriteAllText(ini, File.ReadAllText(ini).Replace("Version Link=", "Version Link=Version.txt"))
    End Sub

    ' J38: Help's web links open in the system's browser, as the licence screen's links do (here
    ' the Manual's link names a script, which the system runs); an empty link does nothing.
    <Fact>
    Public Sub WebLinks_OpenInTheSystemsBrowser_AnEmptyOneDoesNothing()
        Dim dir As String = TestApp.CopyProgram()
        Dim mdi As MDIForm = TestApp.LoadProgram(dir)
        Try
            Dim sScript As String = Path.Combine(dir, "manual.sh")
            File.WriteAllText(sScript, "#!/bin/sh" & vbLf & "echo opened > """ & sScript & ".out""" & vbLf)
            Process.Start("chmod", "+x """ & sScript & """").WaitForExit()
            ' As CheckLimeTrial, behind which the tests begin, reads them from DRAVIRIOWeb.ini.
            sManualLink = sScript
            sFAQLink = ""
            Using answers As New DialogAnswers
                Click(fDRAVIRIO.MnuFAQ)
                Click(fDRAVIRIO.MnuManual)
                Assert.Empty(answers.Messages)
            End Using
            For i As Integer = 1 To 50
                If File.Exists(sScript & ".out") Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.True(File.Exists(sScript & ".out"))
        Finally
            mdi.Dispose()
        End Try
    End Sub

    ' The periodic table's hit test: an element without a family, a column above the elements, a
    ' row beside them; an element or column without a Period description, and an empty slot
    ' (inside both a row and a column), keep the selection.
    <Theory>
    <InlineData(136, 230, "Stage 2: Iron series", 3, 1, -1)>
    <InlineData(460, 20, "Stage 8", -1, 7, -1)>
    <InlineData(30, 230, "Iron series", 3, -1, -1)>
    <InlineData(85, 78, Nothing, 0, 0, 0)>
    <InlineData(85, 20, Nothing, 0, 0, 0)>
    <InlineData(260, 78, Nothing, 0, 0, 0)>
    Public Sub PeriodicTable_Click_PicksWhatPaintOutlines(ByVal x As Integer, ByVal y As Integer, ByVal str As String, ByVal row As Integer, ByVal col As Integer, ByVal family As Integer)
        ProgramCopy.OpenReference("INSERT INTO [Period] ([Period Code], [Family Code], [Period Description]) VALUES (20, NULL, 'Stage 2: Iron series')",
            "INSERT INTO [Period] ([Period Code], [Family Code], [Period Description]) VALUES (26, 5, 'Stage 8: Iron series')")
        ReDim asPer(10)
        Using p As New FrmPT With {.clipindex = 1}
            p.Show()
            ProgramCopy.Invoke(p, "PicPT_MouseDown", p.PicPT, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
            Assert.Equal(New PerData(str, row, col, family), asPer(1))
        End Using
    End Sub

    ' A sub class's groups (FrmSubClass's Finished): the ticked groups by their reference, or the
    ' whole sub class when all are ticked.
    <Theory>
    <InlineData("", "")>
    <InlineData("Monocots", "Sub Class 2:SC2Key3:Monocots,")>
    <InlineData("Dicots,Monocots", "Sub Class 1:SC1Key2:Flowering plants,")>
    Public Sub SubClassGroups_Ticked_AreTheFilter(ByVal ticked As String, ByVal filter As String)
        ProgramCopy.OpenReference("INSERT INTO [Sub Class 2] ([Sub-Class 2 Ref], [Sub-Class 1 Ref], [Sub-Class 2 Name]) VALUES (3, 2, 'Monocots')",
            "INSERT INTO [Sub Class 2] ([Sub-Class 2 Ref], [Sub-Class 1 Ref], [Sub-Class 2 Name]) VALUES (4, 2, 'Dicots')",
            "INSERT INTO [Sub Class 2] ([Sub-Class 2 Ref], [Sub-Class 1 Ref], [Sub-Class 2 Name]) VALUES (5, 3, 'Insects')")
        sKFRFilter = ""
        Using s As New FrmSubClass With {.nSCRef = 2, .sSCName = "Flowering plants"}
            s.Show()
            For Each i As ListViewItem In s.ListView1.Items
                i.Checked = ticked.Split(","c).Contains(i.Text)
            Next
            s.Button1.PerformClick()
        End Using
        Assert.Equal(filter, sKFRFilter)
    End Sub

    ' Whether an offered version is newer than the one excluded, part by part; an excluded 1.0.15
    ' or later refuses any 1.0.x below 15.
    <Theory>
    <InlineData("2.2.0", "2.1.3", True)>
    <InlineData("2.1.3", "2.1.3", False)>
    <InlineData("2.0.9", "2.1.3", False)>
    <InlineData("3", "2.1.3", True)>
    <InlineData("1.0.9", "1.0.15", False)>
    Public Sub UpdateOffer_IsNewerThanTheExcludedVersion(ByVal offered As String, ByVal excluded As String, ByVal newer As Boolean)
        Using u As New frmDRAVIRIOUpdate
            Assert.Equal(newer, u.NewVersion(offered.Split("."c), excluded))
        End Using
    End Sub

    ' Register later in German switches the reminder off for good.
    <Fact>
    Public Sub RegisterLater_InGerman_SwitchesTheReminderOff()
        ProgramCopy.OpenCases()
        StandInTests.NewSettingsDatabase()
        nLangNum = 2
        Try
            Using f As New FrmRegister
                f.Show()
                f.Button2.PerformClick()
            End Using
            Dim v As Object = Nothing
            ReadSettingsFile("Settings", "Registered", v, "")
            Assert.Equal("True", v)
        Finally
            nLangNum = 1
            oledbSettings.Close()
        End Try
    End Sub

    Private ReadOnly failures As New List(Of Exception)

    ''' <summary>
    ''' What the user does in a screen that opens modally (a DialogAnswers FormAnswer): the steps
    ''' run once for each screen of type T, posted to its message loop (DialogAnswers' timer doesn't
    ''' tick inside its own answer, so it answers the dialogs that the steps open only from there),
    ''' and the screen is closed after them if they leave it open. A failure in them is raised by
    ''' Click.
    ''' </summary>
    Private Function InScreen(Of T As Form)(ByVal steps As Action(Of T)) As Func(Of Form, Boolean)
        Dim done As New HashSet(Of Form)
        Return Function(f)
                   If Not TypeOf f Is T Then Return False
                   If done.Add(f) Then
                       f.BeginInvoke(New MethodInvoker(
                           Sub()
                               Try
                                   steps(DirectCast(f, T))
                               Catch ex As Exception
                                   failures.Add(ex)
                               End Try
                               If f.Visible Then f.Close()
                           End Sub))
                   End If
                   Return True
               End Function
    End Function

    ''' <summary>Clicks an item of the main window's menu; then raises a failure of InScreen's steps.</summary>
    Private Sub Click(ByVal item As MenuItem)
        item.PerformClick()
        If failures.Count > 0 Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failures(0)).Throw()
    End Sub

End Class
