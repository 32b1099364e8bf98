Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' The Jet replacement (stubs/OleDb.vb) under the program's own database code: a visit saved and
''' read back by the case manager, then one test per rule of the Access dialect that the program's
''' SQL rests on.
''' </summary>
Public Class JetTests

    ' A patient saved by FrmCVPatient's OK button and a visit saved by FrmCVConsultation's SaveVisit
    ' (GetAvailableValue, ExecuteNonQuery) come back through the visit form's Display (FillDataView).
    <Fact>
    Public Sub Visit_SavedByTheConsultationForm_IsReadBackByIt()
        Using answers As New DialogAnswers
            ProgramCopy.OpenCases()
            Dim patient As Integer = ProgramCopy.AddPatient("Smith", "Ann")
            Dim visit As Integer = ProgramCopy.AddVisit(patient, #3/4/2021 2:30:00 PM#, "Sulph.", "45.50", "Feels better")

            Dim f As New FrmCVConsultation With {.PatientID = CShort(patient)}
            ProgramCopy.SetField(f, "RichTextView1", New RichTextBoxEx)
            f.Display(CShort(visit))

            Assert.Equal("Sulph.", f.CmbRxPrescribed.Text)
            Assert.Equal("30c", f.CmbPotency.Text)
            Assert.Equal("170 cm", f.TxtHeight.Text)
            Assert.Equal(45.5D, CDec(f.TxtFeeCharged.Text))
            Assert.Equal(#3/4/2021#, f.UcDateCtl1.dReturn)
            Assert.Equal(New TimeSpan(14, 30, 0), f.DateTimePicker2.Value.TimeOfDay)
            Assert.Contains("Feels better", CType(ProgramCopy.GetField(f, "RichTextView1"), RichTextBoxEx).Text)
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' FrmCVPatient writes its text in "double quotes", doubling any " inside; SQLite would read a
    ' "text" that names a column as that column.
    <Theory>
    <InlineData("City")>
    <InlineData("O'Neil")>
    <InlineData("Say ""hi""")>
    Public Sub DoubleQuotedText_IsStoredAsTyped(ByVal lastName As String)
        Using answers As New DialogAnswers
            ProgramCopy.OpenCases()
            Dim patient As Integer = ProgramCopy.AddPatient(lastName)
            Dim v As DataView = FillDataView("Select * from patient where [unique id]=" & patient, oleConn)
            Assert.Equal(lastName, v(0)("Last Name"))
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' SaveVisit writes #MM/dd/yyyy# and #HH:mm#, whatever the date separator of the culture, and
    ' GetFirstandLastRecord orders the visits by Date, Time.
    <Theory>
    <InlineData("en-US")>
    <InlineData("de-DE")>
    <InlineData("en-GB")>
    Public Sub DateLiterals_KeepVisitsInDateAndTimeOrder(ByVal culture As String)
        Dim before As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(culture)
        Try
            Using answers As New DialogAnswers
                ProgramCopy.OpenCases()
                Dim patient As Integer = ProgramCopy.AddPatient("Smith")
                Dim last As Integer = ProgramCopy.AddVisit(patient, #3/4/2021 4:00:00 PM#, "Sulph.", "12.5")
                ProgramCopy.AddVisit(patient, #3/4/2021 9:00:00 AM#, "Puls.")
                Dim first As Integer = ProgramCopy.AddVisit(patient, #12/31/2020 6:00:00 PM#, "Lyc.")

                Dim f As New FrmCVConsultation With {.PatientID = CShort(patient)}
                ProgramCopy.Invoke(f, "GetFirstandLastRecord")
                Assert.Equal(first, CInt(ProgramCopy.GetField(f, "FirstID")))
                Assert.Equal(last, CInt(ProgramCopy.GetField(f, "LastID")))
                Assert.Equal(#12/31/2020#, FillDataView("Select * from Consultation where [unique id]=" & first, oleConn)(0)("Date"))
                Assert.Empty(answers.Messages)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = before
        End Try
    End Sub

    ' FrmCVMain deletes a patient with DELETE Consultation.* FROM Consultation INNER JOIN ... and
    ' DELETE * FROM patient.
    <Fact>
    Public Sub DeleteStatements_RemoveThePatientAndOnlyTheirVisits()
        Using answers As New DialogAnswers With {.Answer = "Yes"}
            ProgramCopy.OpenCases()
            Dim gone As Integer = ProgramCopy.AddPatient("Adams")
            ProgramCopy.AddVisit(gone, #1/5/2021#, "Sulph.")
            ProgramCopy.AddVisit(gone, #2/5/2021#, "Lyc.")
            Dim kept As Integer = ProgramCopy.AddPatient("Brown")
            Dim keptVisit As Integer = ProgramCopy.AddVisit(kept, #1/6/2021#, "Puls.")

            Using m As New FrmCVMain
                FillListView(m.LvPatient, "Select [Last Name],[First Name],[unique id] as ID from patient ORDER BY [Last Name], [First Name] asc;", 2, False)
                ' A ListView keeps a selection once it has its window, as on screen.
                Dim window As IntPtr = m.LvPatient.Handle
                m.LvPatient.Items(0).Selected = True
                ProgramCopy.Invoke(m, "LvPatient_SelectedIndexChanged", m.LvPatient, EventArgs.Empty)
                ProgramCopy.Invoke(m, "BtnDeletePatient_Click", m.BtnDeletePatient, EventArgs.Empty)
            End Using

            Assert.Equal({kept}, FillDataView("Select * from patient", oleConn).Cast(Of DataRowView)().Select(Function(r) CInt(r("Unique Id"))))
            Assert.Equal({keptVisit}, FillDataView("Select * from Consultation", oleConn).Cast(Of DataRowView)().Select(Function(r) CInt(r("Unique Id"))))
            Assert.Equal(1, answers.Messages.Count) ' the "Are you sure" question
        End Using
    End Sub

    ' The list of sizes, miasms, families, generals or states to filter by (frmfrequency.vb:212)
    ' leaves out the rows without a name: WHERE Not IsNull([...]).
    <Fact>
    Public Sub IsNull_LeavesOutRowsWithoutAName()
        Using answers As New DialogAnswers
            ProgramCopy.OpenReference("INSERT INTO Sizes ([Type Code], [Type Text]) VALUES (1, 'Small')",
                "INSERT INTO Sizes ([Type Code], [Type Text]) VALUES (2, NULL)",
                "INSERT INTO Sizes ([Type Code], [Type Text]) VALUES (3, 'Tiny')")
            Dim sSource As String = "Sizes"
            Dim strTable As String = sSizeTypeText
            Dim v As DataView = FillDataView("SELECT * FROM [" & sSource & "] WHERE Not IsNull([" & strTable & "]);", OledbConnection1)
            Assert.Equal({1, 3}, v.Cast(Of DataRowView)().Select(Function(r) CInt(r("Type Code"))))
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' FrmNewRx offers the remedies whose abbreviation starts with the typed letter, whatever its
    ' case: WHERE Left$(Abbreviation, 1)=?
    <Fact>
    Public Sub LeftDollar_FindsRemediesByTheirFirstLetterInAnyCase()
        ProgramCopy.OpenReference("INSERT INTO Remedies ([Remedy_Number], [Abbreviation]) VALUES (1, 'Sulph.')",
            "INSERT INTO Remedies ([Remedy_Number], [Abbreviation]) VALUES (2, 'Sil.')",
            "INSERT INTO Remedies ([Remedy_Number], [Abbreviation]) VALUES (3, 'Puls.')")
        Using f As New FrmNewRx With {.sRem = "sulph"}
            ProgramCopy.Invoke(f, "FrmNewRx_Load", f, EventArgs.Empty)
            Assert.Equal({"Sulph."}, f.ListBox1.Items.Cast(Of String)())
        End Using
    End Sub

    ' The clipboard's kingdom filter (FrmRepert.RemedyFilters.vb:438, frmRepAnalyse.vb:1092) finds a sub class
    ' by a part of its name with Instr([...], ?) > 0, which ignores case in Jet.
    <Theory>
    <InlineData("Carbon", "Carbon series")>
    <InlineData("carbon", "Carbon series")>
    <InlineData("SILICON", "Silicon series")>
    Public Sub Instr_FindsASubClassByPartOfItsNameInAnyCase(ByVal part As String, ByVal found As String)
        ProgramCopy.OpenReference("INSERT INTO [Sub Class 1] ([Sub Class 1 Ref], [Class Ref], [Sub Class 1 Name]) VALUES (1, 2, 'Carbon series')",
            "INSERT INTO [Sub Class 1] ([Sub Class 1 Ref], [Class Ref], [Sub Class 1 Name]) VALUES (2, 2, 'Silicon series')")
        Dim ds As DataTable = ProgramCopy.Query("SELECT * FROM [Sub Class 1] WHERE Instr([" + sSubClass1Name + "],?)>0;", OledbConnection1, part)
        Assert.Equal({found}, ds.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(sSubClass1Name))))
    End Sub

    ' AmendDBStructure brings an older patients database up to date with two multi-column ALTER
    ' TABLE ... ADD statements, then creates and fills Confidence and Hering.
    <Fact>
    Public Sub MultiColumnAlterTable_UpgradesAnOlderDatabase()
        Using answers As New DialogAnswers
            ProgramCopy.OpenCases()
            ' The layout before the upgrade: without the columns and tables that it adds.
            For Each sql As String In {"ALTER TABLE [Patient] DROP COLUMN [Occupation]", "ALTER TABLE [Patient] DROP COLUMN [SSID]",
                    "ALTER TABLE [Patient] DROP COLUMN [Diagnosis1]", "ALTER TABLE [Patient] DROP COLUMN [Diagnosis2]", "ALTER TABLE [Patient] DROP COLUMN [Diagnosis3]",
                    "ALTER TABLE [Consultation] DROP COLUMN [Confidence]", "ALTER TABLE [Consultation] DROP COLUMN [RepCImage]", "ALTER TABLE [Consultation] DROP COLUMN [Hering]",
                    "DROP TABLE [Confidence]", "DROP TABLE [Hering]"}
                ExecuteNonQuery(sql)
            Next

            AmendDBStructure(oleConn)

            Dim patient As DataTable = FillDataView("Select * from Patient;", oleConn).Table
            Assert.Equal({"Occupation", "SSID", "Diagnosis1", "Diagnosis2", "Diagnosis3"}, patient.Columns.Cast(Of DataColumn)().Skip(15).Select(Function(c) c.ColumnName))
            Dim visit As DataTable = FillDataView("Select * from Consultation;", oleConn).Table
            Assert.Equal({"Confidence", "RepCImage", "Hering"}, visit.Columns.Cast(Of DataColumn)().Skip(22).Select(Function(c) c.ColumnName))
            Assert.True(CheckFieldSize("Confidence", 20))
            Assert.Equal(5, FillDataView("Select * from Confidence", oleConn).Count)
            Assert.Equal(43, FillDataView("select * from Hering Order by ID;", oleConn).Count)
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' Jet compares and sorts text without regard to case: the patient list is in name order and
    ' WHERE Abbreviation=? (FrmClip.TranslationMenu.vb:58) finds "Sulph." from "sulph.".
    <Fact>
    Public Sub Text_IsComparedAndSortedWithoutRegardToCase()
        Using answers As New DialogAnswers
            ProgramCopy.OpenCases()
            For Each name As String In {"brown", "Adams", "carter", "Ärger"}
                ProgramCopy.AddPatient(name)
            Next
            Dim lv As New ListView
            FillListView(lv, "Select [Last Name],[First Name],[unique id] as ID from patient ORDER BY [Last Name], [First Name] asc;", 2, False)
            Assert.Equal({"Adams", "Ärger", "brown", "carter"}, lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
            Assert.Empty(answers.Messages)
        End Using
        ProgramCopy.OpenReference("INSERT INTO Remedies ([Remedy_Number], [Abbreviation]) VALUES (1, 'Sulph.')")
        Assert.Equal(1, ProgramCopy.Query("SELECT * FROM Remedies WHERE Abbreviation=?;", OledbConnection1, "sulph.").Rows.Count)
    End Sub

    ' RealignVisitDB, run when a restored database has moved, rewrites the stored file paths with
    ' UPDATE ... SET [Case notes]=? WHERE [Unique id]=?, its parameters named "@CaseNotes" and
    ' "@UniqueId": Jet binds them by position.
    <Fact>
    Public Sub PositionalParameters_PutEachPathOnItsOwnVisit()
        Using answers As New DialogAnswers
            Dim dir As String = ProgramCopy.OpenCases()
            Dim patient As Integer = ProgramCopy.AddPatient("Smith")
            Dim visits As Integer() = {ProgramCopy.AddVisit(patient, #1/5/2021#, "Sulph."), ProgramCopy.AddVisit(patient, #2/5/2021#, "Lyc.")}

            Dim moved As String = dir & "-moved"
            Directory.CreateDirectory(Path.Combine(moved, "Cases", "Patients"))
            File.Copy(Path.Combine(dir, "cases.mdb"), Path.Combine(moved, "cases.mdb"))
            For Each f As String In Directory.GetFiles(Path.Combine(dir, "Cases", "Patients"))
                File.Copy(f, Path.Combine(moved, "Cases", "Patients", Path.GetFileName(f)))
            Next
            RealignVisitDB(moved & "\")

            ConnectTo(moved & "\cases.mdb")
            For Each visit As Integer In visits
                Dim notes As String = CStr(FillDataView("Select * from Consultation where [unique id]=" & visit, oleConn)(0)("Case notes"))
                Assert.StartsWith(moved & "\Cases\Patients\" & patient & "_" & visit, notes)
            Next
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' Jet names the columns that two joined tables share "Table.Column"; the visit history filters
    ' on [Patient.Unique ID] (FrmCVMain.vb:1137) and reads the others by their own names.
    <Fact>
    Public Sub DuplicateColumnsOfAJoin_AreNamedTableDotColumn()
        Using answers As New DialogAnswers
            ProgramCopy.OpenCases()
            Dim ann As Integer = ProgramCopy.AddPatient("Smith", "Ann")
            Dim bob As Integer = ProgramCopy.AddPatient("Jones", "Bob")
            ProgramCopy.AddVisit(ann, #1/5/2021#, "Sulph.")
            Dim bobs As Integer = ProgramCopy.AddVisit(bob, #2/5/2021#, "Lyc.")

            Dim s As String = "SELECT Patient.*, Consultation.* FROM Consultation INNER JOIN (Patient INNER JOIN [athena active patient] ON Patient.[unique id] = [athena active patient].[patient id]) ON Consultation.[Unique Id] = [athena active patient].[consultation id];"
            Dim v As DataView = FillDataView(s, oleConn)
            v.RowFilter = "[Patient.Unique ID] = " & bob
            v.Sort = "[Date], [Time]"
            Assert.Equal(1, v.Count)
            Assert.Equal(bobs, v(0)("Consultation.Unique Id"))
            Assert.Equal("Jones", v(0)("Last Name"))
            Assert.Equal("Lyc.", v(0)("Rx prescribed"))
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' The code tests DataType, sorts and finds by number and reads dates, so the columns come back
    ' with Jet's types: Long as Int32, Date/Time as DateTime, Currency as Decimal, Yes/No as Boolean.
    <Theory>
    <InlineData("Cases", "Select * from Consultation;", "Unique Id", GetType(Integer))>
    <InlineData("Cases", "Select * from Consultation;", "Date", GetType(Date))>
    <InlineData("Cases", "Select * from Consultation;", "Fee", GetType(Decimal))>
    <InlineData("Reference", "Select * from Books", "Complete 4 5", GetType(Boolean))>
    <InlineData("Reference", "Select * from Remedies ORDER BY Abbreviation", "Remedy_Number", GetType(Integer))>
    Public Sub Columns_HaveJetsTypes(ByVal database As String, ByVal sql As String, ByVal column As String, ByVal type As Type)
        Using answers As New DialogAnswers
            ProgramCopy.OpenReference()
            Dim v As DataView = FillDataView(sql, If(database = "Cases", oleConn, OledbConnection1))
            Assert.Equal(type, v.Table.Columns(column).DataType)
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    ' Initialise rebuilds the visit table unless CheckFieldSize finds the declared length.
    <Theory>
    <InlineData("Repertorisation File Name", 255)>
    <InlineData("Confidence", 20)>
    <InlineData("Potency", 50)>
    Public Sub ColumnSize_IsTheDeclaredLength(ByVal column As String, ByVal size As Short)
        ProgramCopy.OpenCases()
        Assert.True(CheckFieldSize(column, size))
        Assert.False(CheckFieldSize(column, size + 1S))
    End Sub

End Class

''' <summary>
''' The program laid out in a folder of its own (TestApp.CopyProgram) with its globals pointing
''' there, and the case manager's forms driven the way a user drives them.
''' </summary>
Friend NotInheritable Class ProgramCopy

    ''' <summary>Points the program at a fresh copy and opens its patients database as FrmCVMain's Initialise does.</summary>
    Shared Function OpenCases() As String
        Dim dir As String = TestApp.CopyProgram()
        sAppPath = dir & "\"
        ApplicationFolder = sAppPath
        sDataBaseFolder = sAppPath
        dregion = DateTimeFormatInfo.CurrentInfo
        Directory.CreateDirectory(Path.Combine(dir, "Cases", "Patients"))
        ConnectTo(sDataBaseFolder & "cases.mdb")
        EmptyTables()
        Return dir
    End Function

    ''' <summary>Empties the tables of the database oleConn is on: the tests fill them themselves.</summary>
    Shared Sub EmptyTables()
        For Each r As DataRow In Query("SELECT name FROM sqlite_master WHERE type = 'table'", oleConn).Rows
            ExecuteNonQuery("DELETE FROM [" & CStr(r(0)) & "]")
        Next
    End Sub

    ''' <summary>
    ''' Opens the copy's reference database as LoadConfiguration does, with the language columns
    ''' of English (LoadInternationalStr), holding only the given rows.
    ''' </summary>
    Shared Sub OpenReference(ParamArray rows As String())
        OpenCases()
        ConnectTo(sAppPath & "msmc62.dll")
        EmptyTables()
        For Each sql As String In rows
            ExecuteNonQuery(sql)
        Next
        OledbConnection1 = oleConn
        ConnectTo(sAppPath & "cases.mdb")
        nLangNum = 1
        LoadInternationalStr()
    End Sub

    ''' <summary>
    ''' Runs a statement of the program that has no helper the way the program runs it: an
    ''' OleDbCommand with its parameters added in order, filled by an OleDbDataAdapter. The test
    ''' project sees System.Data's OleDb as well as the program's, so the program's is named by
    ''' reflection.
    ''' </summary>
    Shared Function Query(ByVal sql As String, ByVal connection As Object, ParamArray parameters As Object()) As DataTable
        Dim program As Assembly = GetType(FrmCVMain).Assembly
        Dim cmd As Object = Activator.CreateInstance(program.GetType("System.Data.OleDb.OleDbCommand"), sql, connection)
        For Each p As Object In parameters
            cmd.Parameters.AddWithValue("?", p)
        Next
        Dim dt As New DataTable
        Activator.CreateInstance(program.GetType("System.Data.OleDb.OleDbDataAdapter"), cmd).Fill(dt)
        Return dt
    End Function

    ''' <summary>A new patient, entered in FrmCVPatient and saved with its OK button.</summary>
    Shared Function AddPatient(ByVal lastName As String, Optional ByVal firstName As String = "") As Integer
        Using f As New FrmCVPatient
            f.TxtID.Text = CStr(GetAvailableValue("unique id", "Select * from patient"))
            f.TxtLastName.Text = lastName
            f.TxtFirstName.Text = firstName
            f.UcDate1.SetDate(#1/2/1980#)
            Invoke(f, "BtnOK_Click", f.BtnOK, EventArgs.Empty)
            Assert.True(f.IsAdded)
            Return f.NewPatientID
        End Using
    End Function

    ''' <summary>A new visit of the patient, entered in FrmCVConsultation and saved by its SaveVisit.</summary>
    Shared Function AddVisit(ByVal patient As Integer, ByVal visitTime As Date, ByVal remedy As String, Optional ByVal fee As String = "", Optional ByVal notes As String = "") As Integer
        Using f As New FrmCVConsultation With {.IsNewEntry = True, .PatientID = CShort(patient)}
            SetField(f, "RichTextView1", New RichTextBoxEx With {.Text = notes})
            f.CmbRxPrescribed.Text = remedy
            f.CmbPotency.Text = "30c"
            f.TxtHeight.Text = "170 cm"
            f.TxtFeeCharged.Text = fee
            f.UcDateCtl1.SetDate(visitTime.Date)
            f.DateTimePicker2.Value = visitTime
            Invoke(f, "SaveVisit")
            Return f.CurrentID
        End Using
    End Function

    Shared Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(target, value)
    End Sub

    Shared Function GetField(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(target)
    End Function

    ''' <summary>Calls a private member of the program, as its own event wiring would.</summary>
    Shared Function Invoke(ByVal target As Object, ByVal name As String, ParamArray args As Object()) As Object
        Try
            Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
        Catch ex As TargetInvocationException
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return Nothing
        End Try
    End Function
End Class

''' <summary>
''' Answers the modal dialogs the program opens while a test drives it, from a timer that ticks
''' inside their message loops: a message box is recorded and answered with its Answer button (or
''' the one Replies gives for its text; "OK" when it has none), a file dialog gets FilePath and its
''' Save or Open button (a font or colour dialog is recorded and closed), a form that FormAnswer
''' takes is filled and answered by it, another modal form is recorded, answered in the same way
''' as a message box and closed if it stays open, and one without either button is recorded and
''' closed, so a test fails instead of hanging. The dialog on top is answered first.
''' </summary>
Friend NotInheritable Class DialogAnswers
    Implements IDisposable

    Private WithEvents Tmr As New Timer With {.Interval = 100}
    Friend ReadOnly Messages As New List(Of String)
    Private ReadOnly Clicked As New HashSet(Of Form)
    Friend Property Answer As String = "OK"
    ''' <summary>Other answers to the message boxes whose text starts so.</summary>
    Friend ReadOnly Replies As New Dictionary(Of String, String)
    Friend Property FilePath As String
    ''' <summary>Fills and answers a modal form of the program (True when it took the form).</summary>
    Friend Property FormAnswer As Func(Of Form, Boolean)

    Friend Sub New()
        Tmr.Start()
    End Sub

    ''' <summary>Runs work while the dialogs that open meanwhile are answered; returns what they said.</summary>
    Friend Shared Function During(ByVal work As Action) As List(Of String)
        Using answers As New DialogAnswers
            work()
            Return answers.Messages
        End Using
    End Function

    Private Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr.Tick
        ' The dialog on top: one opened by another's answer is answered first.
        Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
        If f Is Nothing Then Exit Sub
        Dim buttons As List(Of Button) = Controls(f).OfType(Of Button)().ToList()
        Dim b As Button = If(buttons.FirstOrDefault(Function(x) x.Text = Answer AndAlso x.Visible), buttons.FirstOrDefault(Function(x) x.Text = "OK" AndAlso x.Visible))
        Select Case f.GetType().Name
            Case "MessageBoxForm"
                Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                Dim sMessage As String = If(text Is Nothing, f.Text, CStr(text.GetValue(f)))
                Messages.Add(sMessage)
                For Each kv As KeyValuePair(Of String, String) In Replies
                    If sMessage.StartsWith(kv.Key) Then b = If(buttons.FirstOrDefault(Function(x) x.Text = kv.Value AndAlso x.Visible), b)
                Next
                If b IsNot Nothing Then b.PerformClick() Else f.Close()
            Case "DialogForm"
                Dim name As ComboBox = Controls(f).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                If name Is Nothing Then
                    ' A font or colour dialog (no file name): recorded by its title and closed.
                    Messages.Add(f.Text)
                    f.Close()
                    Exit Sub
                End If
                name.Text = FilePath
                buttons.First(Function(x) x.Text = "Save" OrElse x.Text = "Open").PerformClick()
            Case Else
                If FormAnswer IsNot Nothing AndAlso FormAnswer(f) Then Exit Sub
                If b Is Nothing Then
                    Messages.Add("unexpected window " & f.GetType().Name & ": " & f.Text)
                    f.Close()
                ElseIf Clicked.Add(f) Then
                    ' Clicked after this tick, as the click may open a dialog of its own; a dialog
                    ' still open after its answer is closed.
                    Messages.Add(f.GetType().Name & ": " & b.Text)
                    f.BeginInvoke(New MethodInvoker(AddressOf b.PerformClick))
                Else
                    f.Close()
                End If
        End Select
    End Sub

    Private Shared Function Controls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(Controls(k)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Tmr.Stop()
        Tmr.Dispose()
    End Sub
End Class
