Imports System.Windows.Forms

''' <summary>
''' The user's own content, each job run from the main window behind the licence on the sample
''' data with one harmless mistake, and what the user wrote read back after the program has been
''' ended and started again on the same folder: My Notes and rubric notes, My Repertory, rubric
''' changes with the user's remedies and authors, connection words, multimedia and the digital
''' remedy player. Then the rules those jobs rest on.
''' </summary>
Public Class UserContentJobTests

    ''' <summary>
    ''' What the user does in the program's dialogs while answers runs: an input box
    ''' (Interaction.InputBox) gets the next of Inputs and OK; a dialog whose class Screens names
    ''' gets, once, what the test does there, from the dialog's own message loop (the answers' timer
    ''' ticks again, in the dialogs that this opens, once its tick is over).
    ''' </summary>
    Private NotInheritable Class UserInput
        Friend ReadOnly Inputs As New Queue(Of String)
        Friend ReadOnly Screens As New Dictionary(Of String, Action(Of Form))
        Private ReadOnly done As New HashSet(Of Form)
        Private ReadOnly answers As DialogAnswers

        Friend Sub New(ByVal answers As DialogAnswers)
            Me.answers = answers
            answers.FormAnswer = AddressOf Take
        End Sub

        Private Function Take(ByVal f As Form) As Boolean
            Dim work As Action(Of Form) = Nothing
            If Screens.TryGetValue(f.GetType().Name, work) Then
                If done.Add(f) Then f.BeginInvoke(New MethodInvoker(
                    Sub()
                        Try
                            work(f)
                        Catch ex As Exception
                            answers.Messages.Add(f.GetType().Name & " failed: " & ex.ToString())
                            f.Close()
                        End Try
                    End Sub))
                Return True
            ElseIf f.GetType() Is GetType(Form) AndAlso Inputs.Count > 0 Then
                Dim box As TextBox = f.Controls.OfType(Of TextBox)().First()
                answers.Messages.Add(f.Text & ": " & box.Text)
                box.Text = Inputs.Dequeue()
                f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                Return True
            End If
            Return False
        End Function
    End Class

    ''' <summary>The My Notes toolbar (Toolbar.GeneralToolBar) of the materia medica view.</summary>
    Private Shared Function NotesBar() As ToolStrip
        Return fDRAVIRIO.PnlMM.Controls.OfType(Of Toolbar.GeneralToolBar)().First()
    End Function

    Private Shared Function Items(ByVal l As IEnumerable) As String
        Return String.Join(",", l.Cast(Of Object)().Select(Function(o) If(TypeOf o Is ListViewItem, CType(o, ListViewItem).Text, CStr(o))))
    End Function

    ''' <summary>Marks rubric i of chapter Mind (901) in the rubric pane, as a click does.</summary>
    Private Shared Sub MarkMindRubric(ByVal i As Integer)
        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(0).Nodes(0)
        recSymptom(i).bHighlight = True
    End Sub

    ''' <summary>The messages shown, less the question on leaving the program (answered Yes).</summary>
    Private Shared Function Said(ByVal answers As DialogAnswers) As List(Of String)
        Return answers.Messages.Where(Function(m) Not m.StartsWith("Do you want to quit")).ToList()
    End Function

    ''' <summary>A word searched in all the materia medica books and My Notes, as FrmSearch does.</summary>
    Private Shared Function SearchAllBooks(ByVal sWord As String) As Boolean
        Dim bHit As Boolean
        fSrch = New FrmSearch
        SearchMM(sWord, bHit, False, False, False, Nothing, 0S, 0, 0, True, "", True)
        Return bHit
    End Function

    ''' <summary>The remedy codes (grade * 10000 + number) the user gave a rubric.</summary>
    Private Shared Function UserCodes(ByVal s As Symptom) As Integer()
        Return s.uRem.Select(Function(d) d.iCodeRem).OrderBy(Function(n) n).ToArray()
    End Function

    <Fact>
    Public Sub MyNotes_BookChapterImportAndRubricNote_AreThereAfterARestart()
        Using answers As New DialogAnswers With {.Answer = "Yes"}
            Dim user As New UserInput(answers)
            Dim mdi As MDIForm = TestApp.LoadProgram()
            fDRAVIRIO.TabControl2.SelectedIndex = 1
            fDRAVIRIO.TreeView2.SelectedNode = fDRAVIRIO.TreeView2.Nodes(0)
            ' Delete with the My Notes root chosen deletes nothing.
            NotesBar().Items("btnDelete").PerformClick()
            Assert.Same(fDRAVIRIO.TreeView2.Nodes(0), fDRAVIRIO.TreeView2.SelectedNode)
            ' A new book: a name with a comma is refused and asked for again.
            user.Inputs.Enqueue("Cases, spring")
            user.Inputs.Enqueue("Cases spring")
            NotesBar().Items("btnNew").PerformClick()
            Assert.Contains(answers.Messages, Function(m) m.StartsWith("You cannot use any of the characters"))
            fDRAVIRIO.RtbMM1.SelectedText = "Sulphur patient better by the sea."
            NotesBar().Items("btnSave").PerformClick()
            ' A chapter of the book, imported from a text file.
            user.Inputs.Enqueue("First visit")
            NotesBar().Items("btnNewChap").PerformClick()
            answers.FilePath = Path.Combine(Path.GetTempPath(), "galrovex-letter-" & Guid.NewGuid().ToString("N") & ".txt")
            File.WriteAllText(answers.FilePath, "Knee pain worse walking.")
            NotesBar().Items("btnImport").PerformClick()
            NotesBar().Items("btnSave").PerformClick()
            File.Delete(answers.FilePath)
            ' A note on the rubric Mind, Fear.
            user.Screens("fAEDNotes") = Sub(f)
                                               CType(f, fAEDNotes).RichTextBox1.Text = "Ask about dreams."
                                               CType(f, fAEDNotes).Button1.PerformClick()
                                           End Sub
            MarkMindRubric(4)
            fDRAVIRIO.MnuRubricNotes.PerformClick()

            ' On leaving, the program asks whether to reindex the changed notes: Yes.
            mdi = TestApp.RestartProgram(mdi)
            Assert.Contains(answers.Messages, Function(m) m.Contains("reindex"))
            fDRAVIRIO.TabControl2.SelectedIndex = 1
            Dim notes As TreeNodeCollection = fDRAVIRIO.TreeView2.Nodes(0).Nodes
            fDRAVIRIO.TreeView2.SelectedNode = notes.Cast(Of TreeNode)().First(Function(n) n.Text = "Cases spring" AndAlso n.Nodes.Count = 0)
            Assert.Contains("Sulphur patient", fDRAVIRIO.RtbMM1.Text)
            fDRAVIRIO.TreeView2.SelectedNode = notes.Cast(Of TreeNode)().First(Function(n) n.Text = "Cases spring" AndAlso n.Nodes.Count = 1).Nodes(0)
            Assert.Contains("Knee pain worse walking.", fDRAVIRIO.RtbMM1.Text)
            ' The index made on leaving finds the new note.
            Assert.True(SearchAllBooks("sulphur"))
            Assert.Contains("Cases spring", fDRAVIRIO.TvwMMSearch.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Dim sNote As String = ""
            user.Screens("fAEDNotes") = Sub(f)
                                               sNote = CType(f, fAEDNotes).RichTextBox1.Text
                                               f.Close()
                                           End Sub
            MarkMindRubric(4)
            fDRAVIRIO.MnuRubricNotes.PerformClick()
            Assert.Equal("Ask about dreams.", sNote)
            Assert.DoesNotContain(answers.Messages, Function(m) m.Contains("unexpected") OrElse m.Contains("failed"))
            ' A note of the root named as a book's chapter stays when the notes are indexed again.
            Dim sRoot As String = Path.Combine(sAppPath.TrimEnd("\"c), "My Notes", "First visit.rtf")
            File.WriteAllText(sRoot, "Root note.")
            ReIndexMyNotes()
            Assert.Equal("Root note.", File.ReadAllText(sRoot))
            mdi.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub MyRepertory_ARubricWithGradedRemedies_IsThereAfterARestart()
        Using answers As New DialogAnswers With {.Answer = "Yes"}
            Dim user As New UserInput(answers)
            Dim mdi As MDIForm = TestApp.LoadProgram()
            Dim rubrics As New Queue(Of String)({"Craving; salt; evening", "Craving; sweets", "craving; sweets"})
            user.Screens("FrmMyRepertory") = Sub(f)
                                                    Dim m As FrmMyRepertory = CType(f, FrmMyRepertory)
                                                    ' Delete Rx with no remedy chosen does nothing.
                                                    m.Button1.PerformClick()
                                                    m.TxtRubric.Text = rubrics.Dequeue()
                                                    For Each sRem As String In {"Apis-c", "Lac-v"}
                                                        m.LstRemedy.ClearSelected()
                                                        m.LstRemedy.SelectedItem = sRem
                                                        m.CmdAddlst.PerformClick()
                                                    Next
                                                    m.LstSelRemedy.SelectedIndex = 1
                                                    m.HsbGrade.Value = 3
                                                    m.CmdSave.PerformClick()
                                                End Sub
            fDRAVIRIO.MnuMyRep.PerformClick()
            mdi = TestApp.RestartProgram(mdi)
            ' A second rubric after the restart, which shows Mind: the first keeps its Apis-c (next to
            ' the Apis-c of the sample's last rubric, a duplicate to a check against Mind's rubrics);
            ' the main window then shows My Repertory with both.
            fDRAVIRIO.MnuMyRep.PerformClick()
            Assert.Equal(38, nLoadedChapter)
            Dim s As Symptom = recSymptom.Single(Function(r) r.strRubric = "Craving; salt; evening")
            Assert.Equal({10006, 30007}, Enumerable.Range(0, s.lCrossRef).Select(Function(j) GetRemedies(s.iNumRem, j, 38).iCodeRem).ToArray())
            Assert.Contains(recSymptom, Function(r) r.strRubric = "Craving; sweets")
            ' A rubric's text saved again (in any case) replaces that rubric.
            Dim nRubrics As Integer = recSymptom.Length
            fDRAVIRIO.MnuMyRep.PerformClick()
            Assert.Equal(nRubrics, recSymptom.Length)
            Assert.Contains(recSymptom, Function(r) r.strRubric = "craving; sweets")
            Assert.Contains(recSymptom, Function(r) r.strRubric = "Craving; salt; evening")
            Assert.Empty(Said(answers))
            mdi.Dispose()
        End Using
    End Sub

    ' FrmClip > My Repertory: the rubric marked in the clipboard, with its remedies and grades.
    <Fact>
    Public Sub MyRepertory_FromAClipboard_TakesTheRubricMarkedThere()
        Using answers As New DialogAnswers
            Dim user As New UserInput(answers)
            Dim mdi As MDIForm = TestApp.LoadProgram()
            fDRAVIRIO.Newcase(False, True)
            fDRAVIRIO.CopyRubric(recSymptom, 0)
            fDRAVIRIO.CopyRubric(recSymptom, 1)
            fDRAVIRIO.MnuClipboards.MenuItems(0).PerformClick()
            Dim shown As String = ""
            user.Screens("FrmMyRepertory") = Sub(f)
                                                    Dim m As FrmMyRepertory = CType(f, FrmMyRepertory)
                                                    shown = m.TxtRubric.Text & "|" & Items(m.LstSelRemedy.Items) & "|" & Items(m.LstSelGrades.Items)
                                                    m.CmdSave.PerformClick()
                                                End Sub
            ClipSymp(0, 1).bHighlight = True
            Application.OpenForms.OfType(Of FrmClip)().First().MnuMyRep.PerformClick()
            Assert.Equal("Anxiety; evening|Calx-v,Sep-al|2,1", shown)
            Dim s As Symptom = recSymptom.Single(Function(r) r.strRubric = "Anxiety; evening")
            Assert.Equal({20001, 10008}, Enumerable.Range(0, s.lCrossRef).Select(Function(j) GetRemedies(s.iNumRem, j, 38).iCodeRem).ToArray())
            Assert.Empty(answers.Messages)
            fDRAVIRIO.Newcase(False, True)
            mdi.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub RubricChange_WithTheUsersRemedyAndAuthor_IsThereAfterARestart()
        Using answers As New DialogAnswers With {.Answer = "Yes"}
            Dim user As New UserInput(answers)
            Dim mdi As MDIForm = TestApp.LoadProgram()
            ' The first new remedy has the abbreviation of one in the database: refused.
            Dim abbrevs As New Queue(Of String)({"Calx-v", "Mel-r"})
            user.Screens("FrmUserRemedy") = Sub(f)
                                                   Dim m As FrmUserRemedy = CType(f, FrmUserRemedy)
                                                   m.TextBox1.Text = abbrevs.Dequeue()
                                                   m.TextBox2.Text = "Mel rosae"
                                                   m.TextBox3.Text = "Rose honey"
                                                   m.Button1.PerformClick()
                                               End Sub
            user.Screens("FrmUserAuthor") = Sub(f)
                                                   CType(f, FrmUserAuthor).TextBox1.Text = "D. Homeopath"
                                                   CType(f, FrmUserAuthor).Button1.PerformClick()
                                               End Sub
            Dim grades As New Queue(Of Integer)({2, 3})
            user.Screens("FrmEditRemedy") = Sub(f)
                                                   CType(f, FrmEditRemedy).NumericUpDown1.Value = grades.Dequeue()
                                                   CType(f.AcceptButton, Button).PerformClick()
                                               End Sub
            user.Screens("FrmUserRubric") = Sub(f)
                                                   Dim m As FrmUserRubric = CType(f, FrmUserRubric)
                                                   Assert.Equal("Fear", m.TextBox1.Text)
                                                   m.Button3.PerformClick()
                                                   m.Button3.PerformClick()
                                                   m.Button4.PerformClick()
                                                   ' The user's remedy with the user's author, then a remedy of the database.
                                                   m.ListBox2.SelectedItem = "Mel-r"
                                                   m.ListBox3.SelectedItem = "D. Homeopath"
                                                   m.Button5.PerformClick()
                                                   m.ListBox1.SelectedItem = "Lac-v"
                                                   m.Button5.PerformClick()
                                                   m.BtnSaveRubric.PerformClick()
                                               End Sub
            MarkMindRubric(4)
            fDRAVIRIO.MnuUserRubric.PerformClick()
            ' The editor leaves by hiding itself; the main window is usable again.
            Assert.True(fDRAVIRIO.Enabled)
            Assert.Equal({"Remedy already exists.Calx-v; Calx viridis, Green chalk"}, answers.Messages)
            Assert.Equal({29000, 30007}, UserCodes(recSymptom(4)))

            mdi = TestApp.RestartProgram(mdi)
            MarkMindRubric(4)
            Assert.Equal("Fear", recSymptom(4).strRubric)
            Assert.Equal({29000, 30007}, UserCodes(recSymptom(4)))
            Dim shown As String = ""
            user.Screens("FrmUserRubric") = Sub(f)
                                                   Dim m As FrmUserRubric = CType(f, FrmUserRubric)
                                                   shown = Items(m.ListBox2.Items) & "|" & Items(m.ListBox3.Items) & "|" & String.Join(";", m.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & " " & i.SubItems(1).Text & " " & i.SubItems(2).Text))
                                                   m.Button2.PerformClick()
                                               End Sub
            fDRAVIRIO.MnuUserRubric.PerformClick()
            Assert.Equal("Mel-r|D. Homeopath|Apis-c 3 A. Example;Lac-v 2 B. Sample;Lac-v 3 ;Mel-r 2 D. Homeopath;Ros-m 1 C. Writer", shown)
            Assert.Single(Said(answers))
            mdi.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub RubricChange_WithTheUsersRemedyBeforeAnyUserAuthor_ListsIt()
        Using answers As New DialogAnswers With {.Answer = "Yes"}
            Dim user As New UserInput(answers)
            Dim mdi As MDIForm = TestApp.LoadProgram()
            ' No user author yet, as in a new installation (a start keeps the lists of an earlier
            ' start in this process where the folder has none).
            aUAuth = Nothing
            user.Screens("FrmUserRemedy") = Sub(f)
                                                   Dim m As FrmUserRemedy = CType(f, FrmUserRemedy)
                                                   m.TextBox1.Text = "Mel-r"
                                                   m.TextBox2.Text = "Mel rosae"
                                                   m.TextBox3.Text = "Rose honey"
                                                   m.Button1.PerformClick()
                                               End Sub
            user.Screens("FrmEditRemedy") = Sub(f) CType(f.AcceptButton, Button).PerformClick()
            Dim shown As String = ""
            user.Screens("FrmUserRubric") = Sub(f)
                                                   Dim m As FrmUserRubric = CType(f, FrmUserRubric)
                                                   m.Button3.PerformClick()
                                                   m.ListBox2.SelectedItem = "Mel-r"
                                                   m.Button5.PerformClick()
                                                   shown = String.Join(";", m.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                                                   m.Button2.PerformClick()
                                               End Sub
            MarkMindRubric(4)
            fDRAVIRIO.MnuUserRubric.PerformClick()
            Assert.Equal("Apis-c;Lac-v;Mel-r;Ros-m", shown)
            aURem = Nothing
            mdi.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub Connections_NewWordsAndARubricsLinks_AreThereAfterARestart()
        Using answers As New DialogAnswers With {.Answer = "Yes"}
            Dim user As New UserInput(answers)
            Dim mdi As MDIForm = TestApp.LoadProgram()
            user.Screens("FrmConnections") = Sub(f)
                                                    Dim m As FrmConnections = CType(f, FrmConnections)
                                                    ' Edit with no word chosen does nothing.
                                                    m.CmdEdit.PerformClick()
                                                    Assert.False(m.FraConn.Visible)
                                                    For Each sWord As String In {"Lymphatic", "Grief"}
                                                        m.CmdAdd.PerformClick()
                                                        m.TxtConnection.Text = sWord
                                                        m.CmdSave.PerformClick()
                                                    Next
                                                    For Each sWord As String In {"Grief", "Lymphatic"}
                                                        m.LstConnections.ClearSelected()
                                                        m.LstConnections.SelectedItem = sWord
                                                        m.CmdAddlst.PerformClick()
                                                    Next
                                                    ' A repaint leaves the links to be connected.
                                                    m.Refresh()
                                                    Assert.True(m.CmdConnect.Enabled)
                                                    m.CmdConnect.PerformClick()
                                                    m.Close()
                                                End Sub
            MarkMindRubric(0)
            fDRAVIRIO.MnuConnections.PerformClick()

            mdi = TestApp.RestartProgram(mdi)
            Dim shown As String = ""
            user.Screens("FrmConnections") = Sub(f)
                                                    Dim m As FrmConnections = CType(f, FrmConnections)
                                                    shown = Items(m.LstConnections.Items) & "|" & Items(m.LstSelConnections.Items)
                                                    m.Close()
                                                End Sub
            MarkMindRubric(0)
            fDRAVIRIO.MnuConnections.PerformClick()
            Assert.Equal("accompanied by,alternating with,followed by,Grief,Lymphatic|Grief,Lymphatic", shown)
            ' Anxiety's words went to its own record: Anxiety; evening keeps its word.
            Assert.Equal("followed by", acConnections.Single(Function(c) c.nIndex = 1).sConnection(0).TrimEnd(Chr(0), " "c))
            Assert.Empty(Said(answers))
            mdi.Dispose()
        End Using
    End Sub

    ' J26: a word connected to the first rubric of a chapter that had no connections is found.
    ' A rubric's remedies in the old Windows files (UserSym and UserSDL) are taken over, from the
    ' remedies' older and newer records.
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub OldUserFiles_AreTakenOverWithTheRubricsRemedies(ByVal bNewRecords As Boolean)
        Using answers As New DialogAnswers
            Dim mdi As MDIForm = TestApp.LoadProgram()
            Dim sUser As String = Path.Combine(sAppPath.TrimEnd("\"c), "User")
            Directory.CreateDirectory(sUser)
            Using w As New BinaryWriter(File.Create(Path.Combine(sUser, "UserSym00901.bin")), fEncU)
                w.Write(CUInt(901000004)) : w.Write("Fear")
                For k As Integer = 1 To 20 ' five values, eleven themes and four flags
                    w.Write(0)
                Next
            End Using
            Using w As New BinaryWriter(File.Create(Path.Combine(sUser, "UserSDL00901.bin")))
                w.Write(901000004L) : w.Write(29000) : w.Write(1)
                If bNewRecords Then w.Write(New Byte(15) {})
            End Using
            bVersion2 = bNewRecords
            Dim l As New List(Of Symptom)
            UserRepReader(901, l)
            bVersion2 = False
            Assert.Equal({29000}, UserCodes(l.Single()))
            Assert.Empty(answers.Messages)
            mdi.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub Connections_OfTheFirstRubricOfANewChapter_AreFoundBySearch()
        Using answers As New DialogAnswers
            Dim user As New UserInput(answers)
            Dim mdi As MDIForm = TestApp.LoadProgram()
            user.Screens("FrmConnections") = Sub(f)
                                                    Dim m As FrmConnections = CType(f, FrmConnections)
                                                    m.LstConnections.SelectedItem = "accompanied by"
                                                    m.CmdAddlst.PerformClick()
                                                    m.CmdConnect.PerformClick()
                                                    m.Close()
                                                End Sub
            fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(0).Nodes(1)
            recSymptom(0).bHighlight = True
            fDRAVIRIO.MnuConnections.PerformClick()
            fDRAVIRIO.MnuSearch.PerformClick()
            fSrch.OptConnections.Checked = True
            fSrch.TvThemes.SelectedNode = fSrch.TvThemes.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "accompanied by")
            ProgramCopy.Invoke(fSrch, "TvThemes_DoubleClick", fSrch.TvThemes, EventArgs.Empty)
            fSrch.Command12.PerformClick()
            Assert.Contains("Head", fDRAVIRIO.TreeView5.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            ' The words of an older list, padded with null characters, are read as the words.
            File.WriteAllBytes(Path.Combine(sAppPath.TrimEnd("\"c), "Connections.dta"), fEncU.GetBytes("Grief".PadRight(40, ChrW(0))))
            LoadConnWords()
            Assert.Equal({"Grief"}, aConnWords.Cast(Of String)())
            Assert.Empty(answers.Messages)
            mdi.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub Multimedia_ARubricsPictureAndSound_AndARemedysOwnMediaDeleted()
        Using answers As New DialogAnswers With {.Answer = "Yes"}
            Dim user As New UserInput(answers)
            Dim mdi As MDIForm = TestApp.LoadProgram()
            ' Mind, Anxiety in a clipboard, marked there: its multimedia.
            MarkMindRubric(0)
            fDRAVIRIO.Newcase(False, True)
            fDRAVIRIO.CopyRubric(recSymptom, 0)
            fDRAVIRIO.CopyRubric(recSymptom, 4)
            fDRAVIRIO.MnuClipboards.MenuItems(0).PerformClick()
            Dim clip As FrmClip = Application.OpenForms.OfType(Of FrmClip)().First()
            Dim shown As String = ""
            user.Screens("FrmImage") = Sub(f)
                                              Dim m As FrmImage = CType(f, FrmImage)
                                              m.BPlay.PerformClick()
                                              shown = m.Text & "|" & (m.ImgRemedy.Image IsNot Nothing) & "|" & m.TbSound.Visible & "|" & CStr(ProgramCopy.GetField(m, "sText")) & "|" & CStr(m.BPlay.Tag)
                                              m.Close()
                                          End Sub
            ClipSymp(0, 0).bHighlight = True
            clip.MnuMultiMedia.PerformClick()
            Assert.Equal("Anxiety|True|True|Anxiety: a rubric picture with its sound.|2", shown)
            ' The same from the rubric menu of the repertorisation.
            shown = ""
            fDRAVIRIO.MnuRepertorise.PerformClick()
            Application.OpenForms.OfType(Of FrmRepert)().First().MenuItem3.PerformClick()
            Assert.Equal("Anxiety|True|True|Anxiety: a rubric picture with its sound.|2", shown)

            ' The user's own media of Rosa montana: Delete with nothing chosen does nothing; the
            ' sound chosen is deleted once the window closes, the picture stays.
            fDRAVIRIO.TabControl2.SelectedIndex = 2
            fDRAVIRIO.TreeView3.SelectedNode = TVFindvalue(fDRAVIRIO.TreeView3, "Ros-m", "abbrev")
            fDRAVIRIO.MnuMultiMedia.PerformClick()
            Dim mm As FrmMultiMedia = Application.OpenForms.OfType(Of FrmMultiMedia)().Single()
            Assert.Equal("s0000004.user.mp3,p0000004.user.png", Items(mm.ListView1.Items))
            mm.Button1.PerformClick()
            Assert.True(mm.Visible)
            Dim window As IntPtr = mm.ListView1.Handle
            mm.ListView1.Items(0).Selected = True
            mm.Button1.PerformClick()
            Assert.False(File.Exists(sAppPath.TrimEnd("\"c) & "/Media/s0000004.user.mp3"))
            Assert.True(File.Exists(sAppPath.TrimEnd("\"c) & "/Media/p0000004.user.png"))
            Assert.Single(answers.Messages, Function(m) m.StartsWith("Delete ") AndAlso m.EndsWith("s0000004.user.mp3?"))
            fDRAVIRIO.Newcase(False, True)
            mdi.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub DigitalRemedyPlayer_OffersTheLibrarysPotencies_OfTheChosenRemedy()
        Using answers As New DialogAnswers
            Dim user As New UserInput(answers)
            Dim mdi As MDIForm = TestApp.LoadProgram()
            MarkMindRubric(0)
            fDRAVIRIO.Newcase(False, True)
            fDRAVIRIO.CopyRubric(recSymptom, 0)
            fDRAVIRIO.CopyRubric(recSymptom, 4)
            fDRAVIRIO.MnuRepertorise.PerformClick()
            Dim rep As FrmRepert = Application.OpenForms.OfType(Of FrmRepert)().First()
            ' The remedies in the order of their columns.
            Dim assort As Array = CType(ProgramCopy.GetField(rep, "assort"), Array)
            Dim repsort(,) As String = CType(ProgramCopy.GetField(rep, "repsort"), String(,))
            Dim columns As New List(Of String)
            For Each a As Object In assort
                If CInt(a.Val0) > 0 Then columns.Add(repsort(0, CInt(a.Val1)))
            Next
            Dim shown As New List(Of String)
            user.Screens("FrmSynergy") = Sub(f)
                                                Dim m As FrmSynergy = CType(f, FrmSynergy)
                                                Dim boxes As List(Of CheckBox) = m.GroupBox1.Controls.OfType(Of CheckBox)().ToList()
                                                shown.Add(m.Text & "|" & Items(boxes.Select(Function(c) c.Text)) & "|" & Items(m.Controls.OfType(Of Label)().Where(Function(l) l.Text.StartsWith("There are")).Select(Function(l) l.Text)))
                                                If boxes.Count > 0 Then
                                                    boxes(0).Checked = True
                                                    boxes(2).Checked = True
                                                    ProgramCopy.Invoke(m, "Button1_Click", m.Button1, EventArgs.Empty)
                                                End If
                                                m.Close()
                                            End Sub
            ' Lilium nocturnum is in the library; Sepia alba is not.
            For Each sRem As String In {"Lil-n", "Sep-al"}
                Dim x As Integer = CInt(nRemWid * (columns.IndexOf(sRem) + 0.5 - rep.HScroll2.Value))
                ProgramCopy.Invoke(rep, "PicRem_MouseDown", rep.PicRem, New MouseEventArgs(MouseButtons.Left, 1, x, 5, 0))
                Assert.Equal(sRem, rep.strRemedy)
                rep.CMnuSynergy.PerformClick()
            Next
            Assert.Equal({"Vision Digital Remedy Player - Full Library|12C,30C,200C|",
                          "Vision Digital Remedy Player - Full Library||There are no potencies available for this remedy."}, shown)
            ' The player itself is not installed here: Play says so.
            Assert.Single(answers.Messages, Function(m) m.StartsWith("This feature is not enabled on your system."))
            fDRAVIRIO.Newcase(False, True)
            mdi.Dispose()
        End Using
    End Sub

    ' Rules the jobs rest on.

    ' The main window reads the user's changes of a chapter (User\UserSym, as FrmUserRubric writes
    ' them): a changed rubric (lOrdRefAdd 0) stands in place of the book's, an added one (1) after
    ' it; the book's remedies stay and the user's come with them.
    <Theory>
    <InlineData(0, "Anxiety; about health")>
    <InlineData(1, "Fear")>
    Public Sub UserRubric_StandsInPlaceOfTheBooksOrAfterIt(ByVal nAdd As Integer, ByVal sBefore As String)
        Using answers As New DialogAnswers
            Dim mdi As MDIForm = TestApp.LoadProgram()
            MarkMindRubric(4)
            Dim s As Symptom = recSymptom(4)
            s.strRubric = "Fear; of the dark"
            s.lOrdRefAdd = nAdd
            s.uRem = New List(Of Drug) From {New Drug With {.iCodeRem = 29000, .iCodeSrc = -1, .bUserAdded = True}}
            Directory.CreateDirectory(sAppPath & "User")
            modUser.UserRepWriter(901, {s})
            fDRAVIRIO.LoadData(901)
            Assert.Equal(10 + nAdd, recSymptom.Length)
            Assert.Equal({sBefore, "Fear; of the dark", "Fear; of disease"}, recSymptom.Skip(3 + nAdd).Take(3).Select(Function(r) r.strRubric).ToArray())
            Assert.Equal({29000}, UserCodes(recSymptom(4 + nAdd)))
            Assert.Equal(3, recSymptom(4 + nAdd).lCrossRef)
            Assert.Empty(answers.Messages)
            mdi.Dispose()
        End Using
    End Sub

    ' FrmUserRemedy refuses a remedy whose abbreviation, long name or common name the database
    ' already has; another gets the next user number from 9000.
    <Theory>
    <InlineData("Calx-v", "Mel rosae", "Rose honey", "Remedy already exists.Calx-v; Calx viridis, Green chalk")>
    <InlineData("Mel-r", "Calx viridis", "Rose honey", "Remedy already exists.Calx-v; Calx viridis, Green chalk")>
    <InlineData("Mel-r", "Mel rosae", "Green chalk", "Remedy already exists.Calx-v; Calx viridis, Green chalk")>
    <InlineData("Mel-r", "Mel rosae", "Rose honey", "")>
    Public Sub UserRemedy_IsRefusedWhenTheDatabaseHasOneOfItsNames(ByVal sAbb As String, ByVal sLong As String, ByVal sCommon As String, ByVal sRefused As String)
        Using answers As New DialogAnswers
            ProgramCopy.OpenReference("INSERT INTO Remedies ([Remedy_Number], [Abbreviation], [Long_Name], [Common Name]) VALUES (1, 'Calx-v', 'Calx viridis', 'Green chalk')")
            aURem = Nothing
            Using f As New FrmUserRemedy With {.bAdd = True}
                f.TextBox1.Text = sAbb
                f.TextBox2.Text = sLong
                f.TextBox3.Text = sCommon
                f.Show()
                f.Button1.PerformClick()
            End Using
            Assert.Equal(sRefused.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries), answers.Messages.ToArray())
            aURem = Nothing
            ReadUserRemedies()
            Dim saved As String = If(aURem Is Nothing, "", String.Join(",", aURem.Select(Function(r) r.sAbb & " " & r.nRemNo)))
            aURem = Nothing
            Assert.Equal(If(sRefused = "", "Mel-r 9000", ""), saved)
        End Using
    End Sub

    ' A rubric note: Save keeps the text for the rubric, Delete takes it out of the chapter's notes.
    <Theory>
    <InlineData(False, "Worse at night.")>
    <InlineData(True, "")>
    Public Sub RubricNote_SaveKeepsItAndDeleteTakesItOut(ByVal bDelete As Boolean, ByVal sLeft As String)
        Using answers As New DialogAnswers
            Dim user As New UserInput(answers)
            Dim mdi As MDIForm = TestApp.LoadProgram()
            For Each sText As String In {"Ask about dreams.", "Worse at night."}
                Dim text As String = sText
                user.Screens("fAEDNotes") = Sub(f)
                                                   Dim m As fAEDNotes = CType(f, fAEDNotes)
                                                   m.RichTextBox1.Text = text
                                                   If bDelete AndAlso text = "Worse at night." Then m.Button2.PerformClick() Else m.Button1.PerformClick()
                                               End Sub
                MarkMindRubric(4)
                fDRAVIRIO.MnuRubricNotes.PerformClick()
            Next
            LoadRepNotes(901)
            Assert.Equal(sLeft, String.Join("", aRNList.Cast(Of RepNotes)().Where(Function(n) n.nRubNumber = 901000004).Select(Function(n) n.sNotes)))
            Assert.Empty(answers.Messages)
            mdi.Dispose()
        End Using
    End Sub

    ' The Play Digital Remedy window knows its library by the word in SynergyDRAVIRIO\Syn.dll, read
    ' through Decrypt: the full library, the acute one, or none (then it says so).
    <Theory>
    <InlineData("FULL", "Vision Digital Remedy Player - Full Library", 3)>
    <InlineData("ACUTE", "Vision Digital Remedy Player - Acute Library", 3)>
    <InlineData("TRIAL", "Vision Digital Remedy Player", 0)>
    Public Sub RemedyPlayer_KnowsItsLibraryByTheWordInSynDll(ByVal sWord As String, ByVal sTitle As String, ByVal nPotencies As Integer)
        Using answers As New DialogAnswers
            ProgramCopy.OpenReference()
            File.WriteAllText(sAppPath.TrimEnd("\"c) & "/SynergyDRAVIRIO/Syn.dll", sWord)
            Using f As New FrmSynergy With {.sAbb = "Lil-n"}
                f.Show()
                Assert.StartsWith(sTitle, f.Text)
                Assert.Equal(nPotencies, f.GroupBox1.Controls.OfType(Of CheckBox)().Count())
                Assert.Equal(nPotencies = 0, f.Controls.OfType(Of Label)().Any(Function(l) l.Text.StartsWith("Your Vision system does not have")))
            End Using
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' Leaving without reindexing keeps the new note in the list of My Notes, out of the index.
    <Fact>
    Public Sub MyNotes_NotReindexedOnLeaving_AreListedButNotIndexed()
        Using answers As New DialogAnswers With {.Answer = "Yes"}
            Dim user As New UserInput(answers)
            answers.Replies("You have made changes to your My Notes files") = "No"
            Dim mdi As MDIForm = TestApp.LoadProgram()
            fDRAVIRIO.TabControl2.SelectedIndex = 1
            fDRAVIRIO.TreeView2.SelectedNode = fDRAVIRIO.TreeView2.Nodes(0)
            user.Inputs.Enqueue("Cases spring")
            NotesBar().Items("btnNew").PerformClick()
            fDRAVIRIO.RtbMM1.SelectedText = "Sulphur patient better by the sea."
            NotesBar().Items("btnSave").PerformClick()
            mdi = TestApp.RestartProgram(mdi)
            Assert.Contains(answers.Messages, Function(m) m.Contains("reindex"))
            Assert.Contains(g_asBook, Function(b) b.SFile = "Cases spring")
            Assert.DoesNotContain("Cases spring.rtf", File.ReadAllText(sAppPath.TrimEnd("\"c) & "/Index/MyIndex.txt"))
            mdi.Dispose()
        End Using
    End Sub

    ' J7: Search > Find in page on the My Notes tab finds the word in the note shown, and says when
    ' it is not there.
    <Fact>
    Public Sub MyNotes_FindInPage_SearchesTheNoteShown()
        Using answers As New DialogAnswers
            Dim user As New UserInput(answers)
            Dim mdi As MDIForm = TestApp.LoadProgram()
            fDRAVIRIO.TabControl2.SelectedIndex = 5
            fDRAVIRIO.TreeView6.SelectedNode = fDRAVIRIO.TreeView6.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Observations")
            Dim sFound As String = Nothing
            user.Screens("FrmMMFind") = Sub(f)
                                            Dim mf As FrmMMFind = CType(f, FrmMMFind)
                                            mf.Text1.Text = "damp"
                                            mf.CmdOK.PerformClick()
                                            sFound = fDRAVIRIO.RtbMM1.SelectedText
                                            mf.Text1.Text = "zebra"
                                            mf.CmdOK.PerformClick()
                                            mf.CmdCancel.PerformClick()
                                        End Sub
            fDRAVIRIO.MnuFind.PerformClick()
            Assert.Equal("damp", sFound)
            Assert.Equal({GetLocalString("No items found")}, answers.Messages)
            mdi.Dispose()
        End Using
    End Sub

    ' A search that hits a note in a folder of My Notes (Clinic\Ideas) lists it under its folder.
    <Fact>
    Public Sub MyNotes_ANoteInAFolder_IsListedByASearch()
        Using answers As New DialogAnswers
            Dim mdi As MDIForm = TestApp.LoadProgram()
            Assert.True(SearchAllBooks("compare"))
            Dim notes As TreeNode = fDRAVIRIO.TvwMMSearch.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "My Notes")
            Dim folder As TreeNode = Assert.Single(notes.Nodes.Cast(Of TreeNode)())
            Assert.Equal("My Notes\Clinic\Ideas", Assert.Single(folder.Nodes.Cast(Of TreeNode)()).FullPath)
            Assert.Empty(answers.Messages)
            mdi.Dispose()
        End Using
    End Sub
End Class
