Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' The case jobs from the main window on the sample data: the case manager's patients, visits,
''' printouts and repertorised visits (J29), the case files saved, opened, reopened, autosaved,
''' recovered and imported (J30), and the case handed to the Families program's stand-in (J31).
''' </summary>
Public Class CaseJobTests

    ''' <summary>The program behind the licence, started afresh: its case manager (fCase) is new too.</summary>
    Private Shared Function Program() As MDIForm
        Dim mdi As MDIForm = Nothing
        Dim seen As List(Of String) = DialogAnswers.During(Sub() mdi = TestApp.LoadProgram())
        Assert.Empty(seen)
        ' The case and the case manager of this start alone (a start in the same process keeps the
        ' globals of the last).
        fDRAVIRIO.Newcase(False, False)
        fCase = New FrmCVMain
        Return mdi
    End Function

    ''' <summary>
    ''' What the user does in a dialog of type T, once a dialog, from the dialog's own message loop
    ''' (the answers' timer ticks again, in the message boxes it opens, once its tick is over).
    ''' </summary>
    Private Shared Sub Answer(Of T As Form)(ByVal answers As DialogAnswers, ByVal act As Action(Of T))
        Dim done As New HashSet(Of Form)
        Dim before As Func(Of Form, Boolean) = answers.FormAnswer
        answers.FormAnswer = Function(f)
                                 If TypeOf f IsNot T Then Return before IsNot Nothing AndAlso before(f)
                                 If done.Add(f) Then f.BeginInvoke(New MethodInvoker(Sub() act(CType(f, T))))
                                 Return True
                             End Function
    End Sub

    Private Shared Function Prop(Of T)(ByVal target As Object, ByVal name As String) As T
        Return CType(target.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(target), T)
    End Function

    Private Shared Function Names(ByVal lv As ListView) As String()
        Return lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    Private Shared Sub Pick(ByVal lv As ListView, ByVal sText As String)
        lv.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = sText).Selected = True
    End Sub

    Private Shared Function Row(ByVal sql As String) As DataRowView
        Dim v As DataView = FillDataView(sql, oleConn)
        Return If(v.Count = 0, Nothing, v(0))
    End Function

    ' J29: patients and visits added, edited, found and deleted in the case manager, opened from the
    ' main window's toolbar; a new patient without a last name is refused first.
    <Fact>
    Public Sub CaseManager_AddsEditsFindsAndDeletesPatientsAndVisits()
        Using mdi As MDIForm = Program(), answers As New DialogAnswers
            fDRAVIRIO.TsbMM.PerformClick()
            Assert.True(fCase.Visible)
            Assert.Equal({"Muster", "Testperson"}, Names(fCase.LvPatient))

            Answer(Of FrmCVPatient)(answers, Sub(p)
                                                 p.BtnOK.PerformClick()
                                                 p.TxtLastName.Text = "Brown"
                                                 p.TxtFirstName.Text = "Ben"
                                                 p.TxtID.Text = "40000"
                                                 p.BtnOK.PerformClick()
                                             End Sub)
            fCase.BtnCreateNewPatient.PerformClick()
            Assert.Equal({"Brown", "Muster", "Testperson"}, Names(fCase.LvPatient))
            Assert.Equal("Ben", fCase.TxtFirstName.Text)
            fCase.TxtCity.Text = "Newtown"
            fCase.BtnSavePatient.PerformClick()
            Assert.Equal("Newtown", Row("select * from patient where [last name]='Brown'")("City"))

            Answer(Of FrmCVConsultation)(answers, Sub(c)
                                                      c.CmbRxPrescribed.SelectedItem = "Ros-m"
                                                      c.CmbPotency.SelectedItem = "30C"
                                                      c.TxtFeeCharged.Text = "50"
                                                      c.PnlWidget.Controls.OfType(Of RichTextBoxEx)().Single().Text = "Sleeps badly"
                                                      c.BtnSaveVisit.PerformClick()
                                                  End Sub)
            fCase.BtnNewConsultation.PerformClick()
            Assert.Equal(1, fCase.LvConsultation.Items.Count)
            Dim visit As DataRowView = Row("select * from Consultation where [Rx prescribed]='Ros-m' and Fee=50")
            Assert.Contains("Sleeps badly", File.ReadAllText(CStr(visit("Case notes")).Replace("\", "/")))

            ' Search: the patients whose name starts with the text typed.
            Answer(Of FrmCVSearch)(answers, Sub(s)
                                                s.Controls.OfType(Of TextBox)().Single().Text = "test"
                                                s.AcceptButton.PerformClick()
                                            End Sub)
            fCase.Button1.PerformClick()
            Assert.Equal("Testperson", fCase.LvPatient.SelectedItems(0).Text)
            Assert.Equal(2, fCase.LvConsultation.Items.Count)

            ' The latest visit, then the one before it, edited and saved.
            Answer(Of FrmCVConsultation)(answers, Sub(c)
                                                      c.BtnPrevious.PerformClick()
                                                      c.TxtWeight.Text = "59 kg"
                                                      c.BtnSaveVisit.PerformClick()
                                                  End Sub)
            fCase.BtnEditConsultation.PerformClick()
            Assert.Equal("59 kg", Row("select * from Consultation where [unique id]=1")("Weight"))

            answers.Answer = "Yes"
            ' The visit edited last is the one selected.
            Dim sVisit As String = fCase.LvConsultation.SelectedItems(0).Text
            Assert.Equal("1", fCase.LvConsultation.SelectedItems(0).Tag)
            fCase.BtnDeleteConsultation.PerformClick()
            Assert.Equal(1, fCase.LvConsultation.Items.Count)
            Assert.Null(Row("select * from Consultation where [unique id]=1"))
            Pick(fCase.LvPatient, "Brown")
            fCase.BtnDeletePatient.PerformClick()
            Assert.Equal({"Muster", "Testperson"}, Names(fCase.LvPatient))
            Assert.Null(Row("select * from Consultation where [Rx prescribed]='Ros-m' and Fee=50"))
            Assert.Equal({"Last Name can't be left blank.", "Are you sure you want to delete " & sVisit & " from database", "Are you sure you want to delete BROWN from database"}, answers.Messages)
            fCase.Close()
        End Using
    End Sub

    ' J29: a patient, their history and a visit printed. No printer is installed here: the print
    ' preview of the patient (CoolPrintPreviewDialog) and of the visit (FrmCVPreview's
    ' PrintPreviewControl) say so, and the history is shown in its own window to print from.
    <Fact>
    Public Sub Printouts_SayThatNoPrinterIsInstalled_AndTheHistoryIsShown()
        Using mdi As MDIForm = Program(), answers As New DialogAnswers
            fDRAVIRIO.TsbMM.PerformClick()
            Pick(fCase.LvPatient, "Testperson")
            ' The preview of the patient closes itself after its message.
            Answer(Of CoolPrintPreviewDialog)(answers, Sub(v) v.Refresh())
            fCase.BtnPrint.PerformClick()
            Dim history As String = ""
            Answer(Of FrmTxtView)(answers, Sub(v)
                                               history = v.RichTextBox1.Text
                                               v.Close()
                                           End Sub)
            fCase.Button2.PerformClick()
            Dim preview As FrmCVPreview = Nothing
            Answer(Of FrmCVPreview)(answers, Sub(v)
                                                 preview = v
                                                 ' Closed once its preview has been drawn (and has said that there is no printer).
                                                 v.PrintPreviewControl1.Refresh()
                                                 v.Close()
                                             End Sub)
            Answer(Of FrmCVConsultation)(answers, Sub(c)
                                                      c.BtnPrintVisit.PerformClick()
                                                      c.Close()
                                                  End Sub)
            fCase.BtnEditConsultation.PerformClick()
            Assert.Equal({"No printer is installed. Printing and print preview need a printer.", "No printers are installed."}, answers.Messages)
            Assert.Contains("Last name" & vbTab & "Testperson", history)
            Assert.Contains("Lil-n: 30C: Once", history)
            Assert.Contains("Lil-n: 200C: Once", history)
            Assert.Same(Prop(Of Object)(fCon, "PrintDocument1"), preview.PrintPreviewControl1.Document)
            fCase.Close()
        End Using
    End Sub

    ' J29: a visit repertorised: the case manager makes way for the main window, which takes the
    ' visit's case file (named after the patient and the visit) as its case; the case saved there.
    <Fact>
    Public Sub RepertorisedVisit_BecomesTheCaseOfTheMainWindow()
        Using mdi As MDIForm = Program(), answers As New DialogAnswers
            fDRAVIRIO.TsbMM.PerformClick()
            Pick(fCase.LvPatient, "Muster")
            Answer(Of FrmCVConsultation)(answers, Sub(c) c.BtnRepertorise.PerformClick())
            fCase.BtnEditConsultation.PerformClick()
            Dim current As DataRowView = Row("SELECT * FROM [Current Patient];")
            Assert.Equal({2, 3}, {CInt(current("Patient Unique ID")), CInt(current("Visit Unique ID"))})
            Dim sCase As String = sAppPath & "Cases\2.3.Muster.Carl.04.03.2024.cdt"
            Assert.Equal(sCase, current("Rep File Name"))
            Assert.False(fCase.Visible)
            Assert.Equal(sCase, SaveFileName)
            Assert.Equal("Main - 2.3.Muster.Carl.04.03.2024", fDRAVIRIO.Text)
            TwoRubrics()
            fDRAVIRIO.Save_Click(fDRAVIRIO, EventArgs.Empty)
            Assert.True(File.Exists(sCase.Replace("\", "/")))
            ' Back to the case manager: the visit keeps its case file.
            fDRAVIRIO.TsbMM.PerformClick()
            Assert.Equal(sCase, Row("SELECT * FROM Consultation WHERE [Unique Id]=3;")("Repertorisation File Name"))
            Assert.Contains("2024", CStr(Assert.Single(fDRAVIRIO.LstVisits.Items.Cast(Of Object)())))
        End Using
    End Sub

    ' J29: a visit listed in the main window's Visits pane opens by Enter or a double click as the
    ' case manager opens one: the patient and the visit selected, its View/Edit; the repertorised
    ' visit keeps its case file when another is opened first. Once the patient is deleted there,
    ' the pane lists nothing.
    <Fact>
    Public Sub VisitsPane_OpensTheVisitChosen_AndEmptiesOnceItsPatientIsDeleted()
        Using mdi As MDIForm = Program(), answers As New DialogAnswers
            fDRAVIRIO.TsbMM.PerformClick()
            Pick(fCase.LvPatient, "Testperson")
            Answer(Of FrmCVConsultation)(answers, Sub(c) c.BtnRepertorise.PerformClick())
            fCase.BtnEditConsultation.PerformClick()
            Dim sCase As String = CStr(Row("SELECT * FROM [Current Patient];")("Rep File Name"))
            Assert.Equal(2, fDRAVIRIO.LstVisits.Items.Count)
            Dim opened As New List(Of String)
            Answer(Of FrmCVConsultation)(answers, Sub(c)
                                                      opened.Add(c.CurrentID & " " & fCase.LvPatient.SelectedItems(0).Text & " " & CStr(fCase.LvConsultation.SelectedItems(0).Tag))
                                                      c.Close()
                                                  End Sub)
            fDRAVIRIO.LstVisits.SelectedIndex = 0
            ProgramCopy.Invoke(fDRAVIRIO, "LstVisits_Open", fDRAVIRIO.LstVisits, New KeyEventArgs(Keys.Enter))
            Assert.Equal(sCase, Row("SELECT * FROM Consultation WHERE [Unique Id]=2;")("Repertorisation File Name"))
            fDRAVIRIO.LstVisits.SelectedIndex = 1
            ProgramCopy.Invoke(fDRAVIRIO, "LstVisits_Open", fDRAVIRIO.LstVisits, EventArgs.Empty)
            Assert.Equal({"1 Testperson 1", "2 Testperson 2"}, opened)
            Assert.True(fCase.Visible)

            answers.Answer = "Yes"
            fCase.BtnDeletePatient.PerformClick()
            fCase.Close()
            Assert.Empty(fDRAVIRIO.LstVisits.Items)
            Assert.Equal({"Are you sure you want to delete TESTPERSON from database"}, answers.Messages)
        End Using
    End Sub

    ' J29: a remedy, potency or frequency typed into a visit that its list lacks is asked about
    ' (FrmMessage): a new potency or frequency is added to its table on Yes and kept out, with the
    ' focus left in the box, on No; an unknown remedy is added on No and, on Yes, looked for among
    ' the remedies of the same letters (FrmNewRx), the one chosen replacing what was typed.
    <Theory>
    <InlineData("CmbPotency", "CmbPotency_Validating", "50M", True, "", "50M", False, "SELECT * FROM Potency WHERE Potency='50M'", 1)>
    <InlineData("CmbFre2", "CmbFrequency_Validating", "Hourly", False, "", "Hourly", True, "SELECT * FROM Frequency WHERE Frequency='Hourly'", 0)>
    <InlineData("CmbRx3", "CmbRemedy_Validating", "Ros-x", False, "", "Ros-x", False, "SELECT * FROM Remedy WHERE Remedy='Ros-x'", 1)>
    <InlineData("CmbRxPrescribed", "CmbRemedy_Validating", "rsm", True, "Ros-m", "Ros-m", False, "SELECT * FROM Remedy WHERE Remedy='rsm'", 0)>
    Public Sub NewValueInAVisit_IsAskedAbout(ByVal sCombo As String, ByVal sHandler As String, ByVal sTyped As String, ByVal bYes As Boolean, ByVal sPick As String, ByVal sText As String, ByVal bCancel As Boolean, ByVal sQuery As String, ByVal nRows As Integer)
        Using mdi As MDIForm = Program(), answers As New DialogAnswers With {.Answer = "No"}
            fDRAVIRIO.TsbMM.PerformClick()
            Dim e As New System.ComponentModel.CancelEventArgs
            Dim sAfter As String = ""
            Dim offered As String() = {}
            Answer(Of FrmMessage)(answers, Sub(m) CType(If(bYes, m.Button1, m.Button2), Button).PerformClick())
            Answer(Of FrmNewRx)(answers, Sub(n)
                                             offered = n.ListBox1.Items.Cast(Of String)().ToArray()
                                             n.ListBox1.SelectedItem = sPick
                                             n.Button1.PerformClick()
                                         End Sub)
            Answer(Of FrmCVConsultation)(answers, Sub(c)
                                                      Dim cb As ComboBox = Prop(Of ComboBox)(c, sCombo)
                                                      cb.Text = sTyped
                                                      ProgramCopy.Invoke(c, sHandler, cb, e)
                                                      sAfter = cb.Text
                                                      c.Close()
                                                  End Sub)
            fCase.BtnEditConsultation.PerformClick()
            Assert.Equal(sText, sAfter)
            Assert.Equal(bCancel, e.Cancel)
            Assert.Equal(nRows, FillDataView(sQuery, oleConn).Count)
            If sPick.Length > 0 Then Assert.Equal({sPick}, offered)
            fCase.Close()
        End Using
    End Sub

    ''' <summary>Two rubrics of the first chapter put into the first clipboard, as a double click does.</summary>
    Private Shared Function TwoRubrics() As String()
        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(0).Nodes(0)
        fDRAVIRIO.CopyRubric(recSymptom, 0)
        fDRAVIRIO.CopyRubric(recSymptom, 4)
        Assert.Equal(2, Clipboard0().Length)
        Return Clipboard0()
    End Function

    Private Shared Function Clipboard0() As String()
        Dim l As New List(Of String)
        For j As Integer = 0 To ClipSymp.GetUpperBound(1)
            If Not String.IsNullOrEmpty(ClipSymp(0, j).strRubric) Then l.Add(ClipSymp(0, j).strRubric)
        Next
        Return l.ToArray()
    End Function

    ' J30: a case saved under a name, opened again, and reopened from the recent cases; a recent
    ' case that has since gone is said to be missing.
    <Fact>
    Public Sub CaseFile_IsSavedOpenedAndReopenedFromTheRecentCases()
        Using mdi As MDIForm = Program(), answers As New DialogAnswers
            Dim rubrics As String() = TwoRubrics()
            Dim sFile As String = Path.Combine(sAppPath.TrimEnd("\"c), "Cases", "Anna.cdt")
            answers.FilePath = sFile
            fDRAVIRIO.MnuSave.PerformClick()
            Assert.True(File.Exists(sFile))
            Assert.Equal("Main - Anna", fDRAVIRIO.Text)

            fDRAVIRIO.MnuNew.PerformClick()
            Assert.Empty(Clipboard0())
            fDRAVIRIO.MnuOpen.PerformClick()
            Assert.Equal(rubrics, Clipboard0())
            fDRAVIRIO.MnuNew.PerformClick()
            Assert.Empty(Clipboard0())
            Dim recent As MenuItem = fDRAVIRIO.MenuItem13.MenuItems.Cast(Of MenuItem)().Single()
            recent.PerformClick()
            Assert.Equal(rubrics, Clipboard0())
            Assert.Equal("Main - Anna", fDRAVIRIO.Text)
            Assert.Empty(answers.Messages)

            fDRAVIRIO.MnuNew.PerformClick()
            File.Delete(sFile)
            recent.PerformClick()
            Assert.Empty(Clipboard0())
            Assert.Equal({"Unable to find the file:" & vbCr & SaveFileName & vbCr & "It may have moved: use Open instead"}, answers.Messages)
        End Using
    End Sub

    ' J30: a case of the headerless layout opened: its rubric, its combined symptoms (a count
    ' below 1 reads none, so two) and its combined data, which are read as the other layouts' are.
    <Fact>
    Public Sub HeaderlessCaseFile_IsOpenedWithItsCombinedData()
        Using mdi As MDIForm = Program(), answers As New DialogAnswers
            Dim rubric As String = TwoRubrics()(0)
            Dim nOrd As Integer = CInt(ClipSymp(0, 0).lOrdRef), sBook As String = ClipData(0, 0).Book
            Dim sFile As String = Path.Combine(sAppPath.TrimEnd("\"c), "Cases", "Old.cdt")
            Using w As New BinaryWriter(File.Create(sFile), fEnc)
                ' Text with an Int16 count; a rubric's five values, eleven themes and four references; a 16-bit flag.
                Dim text = Sub(s As String)
                               w.Write(CShort(s.Length)) : w.Write(s.ToCharArray())
                           End Sub
                Dim symptom = Sub(sCombine As String)
                                  w.Write(nOrd) : text(rubric)
                                  For k As Integer = 1 To 20 : w.Write(0) : Next
                                  w.Write(0S) : text(sCombine)
                                  For k As Integer = 1 To 5 : w.Write(0) : Next
                              End Sub
                ' One clipboard of one rubric (the counts are upper bounds), the combination of two.
                w.Write(0) : w.Write(0) : symptom("0;1")
                ' Its data: counter, book, chapter, first and last remedy, weight and three flags, Y.
                w.Write(0) : w.Write(0) : w.Write(0S) : text(sBook) : text("Mind") : w.Write(0) : w.Write(0)
                For k As Integer = 1 To 4 : w.Write(0S) : Next
                w.Write(0.0F)
                ' One remedy; then the combined symptoms and their data, this with ReadString and 1-byte flags.
                w.Write(0) : w.Write(0) : w.Write(0)
                w.Write(1) : symptom("") : symptom("")
                w.Write(0) : w.Write(0) : w.Write(0S) : w.Write(sBook) : w.Write("Mind") : w.Write(0) : w.Write(0) : w.Write(0S)
                w.Write(False) : w.Write(False) : w.Write(False) : w.Write(0.0F)
            End Using
            LoadFile(sFile)
            Assert.Equal({rubric}, Clipboard0())
            Assert.Equal("0;1", ClipSymp(0, 0).combine)
            Assert.Equal({rubric, rubric}, aCombinedSymp.Select(Function(s) s.strRubric))
            Assert.Equal(sBook, Assert.Single(aCombinedData).Book)
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' J30: the case autosaved by the main form's timer (VisionSave.tmp) is offered again when the
    ' program starts after it ended without closing, and reloaded.
    <Fact>
    Public Sub AutosavedCase_IsRecoveredAtTheNextStart()
        Using mdi As MDIForm = Program()
            Dim dir As String = sAppPath.TrimEnd("\"c)
            Dim rubrics As String() = TwoRubrics()
            ProgramCopy.Invoke(mdi, "TmrSave_Tick", mdi.TmrSave, EventArgs.Empty)
            Assert.True(File.Exists(Path.Combine(dir, "Cases", "VisionSave.tmp")))

            ' The program started again in its folder, as after a crash: the question answered Yes.
            Using answers As New DialogAnswers With {.Answer = "Yes"}, again As MDIForm = TestApp.LoadProgram(dir)
                Assert.Equal({"There appears to be a case in progress.  Possibly your last use of Vision terminated incorrectly.  Do you want to reload this case?"}, answers.Messages)
                Assert.Equal(rubrics, Clipboard0())
            End Using
        End Using
    End Sub

    Private Shared Function Clipboard(ByVal n As Integer) As FrmClip
        CType(fDRAVIRIO.MnuClipboards.MenuItems(n), MenuItem).PerformClick()
        Return cClipForm.Cast(Of FrmClip)().Single(Function(c) c.clipindex = n)
    End Function

    ' J30: a case of the other program's text format (chapter;rubric parts:remedies) imported from
    ' the Windows clipboard into the first clipboard; with nothing to import it says so.
    <Fact>
    Public Sub TextCase_IsImportedFromTheWindowsClipboard()
        Using mdi As MDIForm = Program(), answers As New DialogAnswers
            ' One user remedy, which the sample data does not have.
            aURem = {New UserRemedy With {.sAbb = "Usr-a", .nRemNo = 9001}}
            Dim c As FrmClip = Clipboard(0)
            Windows.Forms.Clipboard.Clear()
            Prop(Of ToolStripButton)(c, "TsbImport").PerformClick()
            Windows.Forms.Clipboard.SetText("Mind;Anxiety;night:2Lil-n.,Ros-m." & vbCr & vbLf & "Head;Pain;forehead (left):Calx-v.,Xyz.,3Usr-a.")
            Prop(Of ToolStripButton)(c, "TsbImport").PerformClick()
            Assert.Equal({"Select a case to import.", "Case imported."}, answers.Messages)
            Assert.True(fDRAVIRIO.TsddRepertorise.Enabled)
            Assert.Equal({"Anxiety; night", "Pain; forehead"}, Clipboard0())
            Assert.Equal({"Mind", "Head"}, {ClipData(0, 0).Chapter, ClipData(0, 1).Chapter})
            ' Each rubric's remedies (weight * 10000 + number) from Firstrem to Lastrem; Xyz is unknown.
            Dim remedies = Function(j As Integer) Enumerable.Range(ClipData(0, j).Firstrem, ClipSymp(0, j).lCrossRef).Select(Function(k) ClipRem(k).iCodeRem)
            Assert.Equal({20003, 10004}, remedies(0))
            Assert.Equal({10001, 39001}, remedies(1))
            aURem = Nothing
        End Using
    End Sub

    ' J31: the case handed to the Families program. Where no setting names it, the program says so
    ' (FrmFamLink); where DRAVIRIOLink.ini names the stand-in's folder, the clipboard's rubrics, and
    ' a visit's case notes, go to it in Tempfile.txt.
    <Fact>
    Public Sub Case_IsHandedToTheFamiliesProgram_ThatTheSettingNames()
        ' The build's setting names the build's stand-in.
        Assert.True(File.Exists(Path.Combine(GetStringValue("Settings", "Families location", "", Path.Combine(TestApp.BuildDir, "DRAVIRIOLink.ini")), "Families.exe")))
        Using mdi As MDIForm = Program(), answers As New DialogAnswers
            Dim dir As String = sAppPath.TrimEnd("\"c)
            Dim sLog As String = Path.Combine(dir, "FamiliesProgram", "Families.log")
            TwoRubrics()
            Dim c As FrmClip = Clipboard(0)
            File.Delete(Path.Combine(dir, "DRAVIRIOLink.ini"))
            Dim sLink As String = ""
            Answer(Of FrmFamLink)(answers, Sub(f)
                                               sLink = f.Controls("Label1").Text
                                               f.Button1.PerformClick()
                                           End Sub)
            Prop(Of ToolStripButton)(c, "TsbFam").PerformClick()
            Assert.Equal({"Families not found."}, answers.Messages)
            Assert.Equal("You do not appear to have the Families system installed", sLink)

            ' Named in this copy's settings: the copy's stand-in, which logs beside itself.
            WritePrivateProfileString("Settings", "Families location", Path.Combine(dir, "FamiliesProgram"), sAppPath & "DRAVIRIOLink.ini")
            Prop(Of ToolStripButton)(c, "TsbFam").PerformClick()
            For i As Integer = 1 To 100
                Threading.Thread.Sleep(200)
                If File.Exists(sLog) Then Exit For
            Next
            Assert.Equal({"Families /f:" & sAppPath & "Tempfile.txt"}.Concat(Clipboard0()).Concat({""}), File.ReadAllLines(sLog))

            File.Delete(sLog)
            fDRAVIRIO.TsbMM.PerformClick()
            Pick(fCase.LvPatient, "Muster")
            ' The visit's notes, shorter than the clipboard's list that Tempfile.txt held: none of that is left.
            Answer(Of FrmCVConsultation)(answers, Sub(v)
                                                      v.PnlWidget.Controls.OfType(Of RichTextBoxEx)().Single().Text = "Headache"
                                                      v.BtnSaveVisit.PerformClick()
                                                  End Sub)
            fCase.BtnEditConsultation.PerformClick()
            Answer(Of FrmCVConsultation)(answers, Sub(v)
                                                      v.BtnFamilies.PerformClick()
                                                      v.Close()
                                                  End Sub)
            fCase.BtnEditConsultation.PerformClick()
            Assert.Equal({"Families /f:" & ApplicationFolder & "Tempfile.txt", "Headache", ""}, File.ReadAllLines(sLog))
            Assert.Equal({"Families not found."}, answers.Messages)
            fCase.Close()
        End Using
    End Sub

End Class
