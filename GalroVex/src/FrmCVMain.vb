Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Text
Imports System.IO

''' <summary>
''' Main patient window: a patient list on the left drives the detail text boxes, the consultation
''' list and the picture, and several handlers and dialogs keep them in step. Unsaved edits are
''' detected by comparing each "txt"/"cmb" control's Text with the snapshot stored in its Tag. That
''' snapshot is retaken after every load and save. The form also restores a session saved in
''' [Current Patient], prints a one-page case overview, and builds a full patient history as rich
''' text.
''' </summary>
Public Class FrmCVMain

    ''' <summary>
    ''' Set to the value of Loaded whenever a tracked control differs from its Tag snapshot or the
    ''' birth date changes, so edits made before Loaded is True never count. Reset after each load,
    ''' save or prompt.
    ''' </summary>
    Dim RecordChanged As Boolean = False
    ''' <summary>
    ''' True from Load until the first Resize, so the screen-width check in FrmMain_Resize runs only
    ''' once.
    ''' </summary>
    Dim FirstTime As Boolean
    ''' <summary>
    ''' Stays False while fields are filled by code, so those changes are not taken as user edits.
    ''' It becomes True after a patient's details are shown or a saved session has been restored.
    ''' </summary>
    Dim Loaded As Boolean = False

    ''' <summary>
    ''' Index of the patient-list column last sorted on. It starts at 0 with nPDir 1, so the first
    ''' click on column 0 sorts descending.
    ''' </summary>
    Dim nPSortKey As Short = 0
    Dim nCSortKey As Short = 0
    ''' <summary>
    ''' 1 means the last sort on nPSortKey was ascending and -1 descending. The consultation pair
    ''' below follows the same rule.
    ''' </summary>
    Dim nPDir As Short = 1
    Dim nCDir As Short = 1
    ''' <summary>
    ''' While True, FrmCVMain_VisibleChanged hides the form again as soon as anything shows it.
    ''' </summary>
    Friend bShowingRepChart As Boolean = False

    ''' <summary>
    ''' Counts the pages emitted by PrintDocument2_PrintPage. Reset in PrintDocument2_BeginPrint.
    ''' </summary>
    Dim nSymenexPage As Integer
    ''' <summary>
    ''' Start row into dvSymenex for the consultation loops. It is reset to 0 in
    ''' PrintDocument2_BeginPrint and not otherwise changed.
    ''' </summary>
    Dim nSymenexCtr As Integer
    ''' <summary>
    ''' The joined patient/consultation rows for the selected patient, filtered and sorted by date
    ''' and time. Shared by PrintHistory and PrintDocument2_BeginPrint.
    ''' </summary>
    Dim dvSymenex As DataView
    ''' <summary>
    ''' Character offset in rtbCopy where the next printed page starts. Each page handler call
    ''' advances it, and it is reset to 0 before and after a print run.
    ''' </summary>
    Dim nPrintFrom As Integer


    ''' <summary>
    ''' Holds the text built in PrintDocument2_BeginPrint. PrintPage lays it out page by page and
    ''' EndPrint clears it.
    ''' </summary>
    Dim rtbCopy As RichTextBoxEx

    ''' <summary>
    ''' Shows the new-patient dialog modally. If a patient was added, it reloads the list by last
    ''' name, selects the row whose third column equals the new ID, and runs the selection handler
    ''' so the details match.
    ''' </summary>
    Private Sub BtnCreateNewPatient_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnCreateNewPatient.Click
        ' Any runtime error jumps to L0, which reports it together with the function name.
        On Error GoTo L0

        Dim fP As New FrmCVPatient
        Dim Itm As Integer

        fP.ShowDialog()

        If fP.IsAdded Then
            strSQL = "Select [Last Name],[First Name],[unique id] as ID from patient"
            strSQL = strSQL & " ORDER BY [Last Name] asc;"
            Call FillListView(LvPatient, strSQL, 2, False)
            For Itm = 0 To LvPatient.Items.Count - 1
                ' Column 2 of each row carries the patient's unique id, which is compared as text
                ' with the dialog's NewPatientID.
                If LvPatient.Items(Itm).SubItems(2).Text = fP.NewPatientID Then
                    LvPatient.Items(Itm).Selected = True
                    Exit For
                End If
            Next
            ' Calling the handler directly loads the selected patient's fields. If no row matched,
            ' the handler sees no selection and returns at once.
            If LvPatient.Items.Count > 0 Then LvPatient_SelectedIndexChanged(LvPatient, New System.EventArgs())
        End If

        ' The form is closed and disposed only after IsAdded and NewPatientID have been read from
        ' it.
        fP.Close()
        fP.Dispose()

        Exit Sub
L0:
        MsgBox(Err.Number & " " & Err.Description & " (in Create New Patient function)", MsgBoxStyle.OkOnly, Err.Source)
    End Sub

    ''' <summary>
    ''' Deletes the selected consultation after confirmation, then reloads the consultation list for
    ''' the selected patient and refreshes the picture for whatever is selected after the reload.
    ''' </summary>
    Private Sub BtnDeleteConsultation_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnDeleteConsultation.Click
        On Error GoTo L0

        If LvConsultation.Items.Count > 0 Then
            ' DefaultButton2 makes No the default, so pressing Enter on the prompt does not
            ' delete.
            Dim response As MsgBoxResult = MsgBox(GetLocalString("Are you sure you want to delete") & " " & LvConsultation.SelectedItems(0).Text.ToUpper & " " & GetLocalString("from database"), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2)
            If response = MsgBoxResult.Yes Then
                ' The consultation's unique id lives in the list item's Tag. CInt turns it into a
                ' number for the WHERE clause.
                strSQL = "delete * from consultation where [unique id]=" & CInt(LvConsultation.SelectedItems(0).Tag)
                ExecuteNonQuery(strSQL)
                ' Consultations are tied to a patient through the [athena active patient] table,
                ' which maps a consultation id to a patient id. The reload lists newest dates
                ' first.
                strSQL = "select [unique id] as ID ,Date,[Rx prescribed] as Remedy,Potency from Consultation,[athena active patient] where Consultation.[unique id]=[athena active patient].[consultation id] and [patient id]=" & LvPatient.SelectedItems(0).SubItems(2).Text & " order by Date desc"
                Call FillListView(LvConsultation, strSQL, 0, True)
                ' Refreshes the picture for whichever consultation is selected after the reload.
                If LvConsultation.Items.Count > 0 Then LvConsultation_SelectedIndexChanged(LvConsultation, New System.EventArgs())
            End If
        End If

        Exit Sub
L0:
        MsgBox(Err.Number & " " & Err.Description & " (in Delete Consutation function)", MsgBoxStyle.OkOnly, Err.Source)
    End Sub

    ''' <summary>
    ''' Deletes the current patient and every consultation linked to it, then reloads the list. Once
    ''' the list is empty, the detail fields, consultation list and picture are cleared.
    ''' </summary>
    Private Sub BtnDeletePatient_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnDeletePatient.Click
        On Error GoTo L0


        Dim response As MsgBoxResult
        Dim c As Control

        If LvPatient.Items.Count > 0 Then

            response = MsgBox(GetLocalString("Are you sure you want to delete") & " " & LvPatient.SelectedItems(0).Text.ToUpper & " " & GetLocalString("from database"), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2)
            If response = MsgBoxResult.Yes Then
                ' Deletes consultations first, through the link table, using LvPatient.Tag. The
                ' selection handler keeps that Tag set to the current patient's id.
                strSQL = "DELETE Consultation.* FROM Consultation INNER JOIN [athena active patient] ON Consultation.[Unique Id]=[athena active patient].[consultation id] WHERE [patient id]=" & CInt(LvPatient.Tag)
                ExecuteNonQuery(strSQL)
                ' The patient row is then removed by the same id.
                strSQL = "delete * from patient where [unique id]=" & CInt(LvPatient.Tag)
                ExecuteNonQuery(strSQL)
                strSQL = "Select [Last Name],[First Name],[unique id] as ID from patient"
                strSQL = strSQL & " ORDER BY [Last Name] asc;"
                Call FillListView(LvPatient, strSQL, 2, False)
                If LvPatient.Items.Count > 0 Then LvPatient_SelectedIndexChanged(LvPatient, New System.EventArgs())
            End If
        End If
        ' Runs whether or not anything was deleted, so an empty list always leaves blank details.
        If LvPatient.Items.Count = 0 Then
            For Each c In Me.Controls
                ' Option Compare Text makes this "=" case-insensitive, so names such as
                ' TxtFirstName match "txt". Substring(0, 3) requires every control name on the
                ' form to be at least three characters long.
                If c.Name.Substring(0, 3) = "txt" Then c.Text = ""
            Next c
            LvConsultation.Items.Clear()
            ' Resets the picture the same way the other handlers do when a consultation has no
            ' image.
            DisplayImage(Image1, "", Panel1)
        End If

        Exit Sub
L0:
        MsgBox(Err.Number & " " & Err.Description & " (in Delete Patient function)", MsgBoxStyle.OkOnly, Err.Source)
    End Sub

    ''' <summary>
    ''' Opens the consultation dialog on the selected consultation. It does nothing if no patient is
    ''' selected, if the user cancels the pending-save prompt, or if no consultation is selected.
    ''' </summary>
    Private Sub BtnEditConsultation_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnEditConsultation.Click
        Dim nItems As Integer

        If LvPatient.SelectedItems.Count = 0 Then Exit Sub
        ' CheckSave may prompt to save patient edits. It returns False only when the user picks
        ' Cancel.
        If CheckSave() = False Then Exit Sub
        If LvConsultation.SelectedItems.Count = 0 Then Exit Sub

        If LvConsultation.Items.Count > 0 Then

            ' fM lets the dialog call back into this form. IsNewEntry False together with
            ' CurrentID tells it which existing consultation to open.
            fCon = New FrmCVConsultation
            fCon.fM = Me
            fCon.IsNewEntry = False
            fCon.PatientID = LvPatient.SelectedItems(0).SubItems(2).Text
            fCon.CurrentID = CInt(LvConsultation.SelectedItems(0).Tag)
            fCon.TextName.Text = LvPatient.SelectedItems(0).Text & " " & LvPatient.SelectedItems(0).SubItems(1).Text
            fCon.BtnRepertorise.Enabled = True
            fCon.ShowDialog()

            ' The list is rebuilt from fCon.PatientID after the dialog returns, because the dialog
            ' may have changed dates or remedies.
            strSQL = "select [unique id] as ID ,Date,[Rx prescribed] as Remedy,Potency from Consultation,[athena active patient] where Consultation.[unique id]=[athena active patient].[consultation id] and [patient id]=" & fCon.PatientID & " order by Date desc"

            Call FillListView(LvConsultation, strSQL, 0, True)

            For nItems = 0 To LvConsultation.Items.Count - 1
                ' Appending "" makes the comparison a string one against the item's Tag. This
                ' reselects the consultation that was edited.
                If LvConsultation.Items(nItems).Tag = fCon.CurrentID & "" Then
                    LvConsultation.Items(nItems).Selected = True
                    Exit For
                End If
            Next
            ' Called even when no row matched. In that case the handler finds no selection and
            ' leaves the picture as it is.
            LvConsultation_SelectedIndexChanged(LvConsultation, New System.EventArgs())

            fCon.Close()
            fCon.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Focuses the patient list and replays the search text as keystrokes, so the ListView's own
    ''' type-ahead jumps to the first row whose first column (last name) starts with that text.
    ''' SendKeys treats characters such as +, ^, %, ~ and braces as special keys.
    ''' </summary>
    Private Sub BtnGo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnGo.Click
        LvPatient.Focus()
        SendKeys.Send(TextSearch.Text)
    End Sub

    ''' <summary>
    ''' Opens the consultation dialog for a new entry. If a consultation is selected and its
    ''' repertorisation file exists, it first offers to copy that file under a new name and passes
    ''' the copy to the dialog.
    ''' </summary>
    Private Sub BtnNewConsultation_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnNewConsultation.Click
        Dim f1 As DataView
        Dim s2 As String
        Dim s3, s4 As String
        Dim i2 As Integer

        If LvPatient.SelectedItems.Count = 0 Then Exit Sub
        If CheckSave() = False Then Exit Sub

        If LvPatient.Items.Count > 0 Then

            fCon = New FrmCVConsultation
            fCon.fM = Me
            fCon.IsNewEntry = True
            fCon.PatientID = LvPatient.SelectedItems(0).SubItems(2).Text
            fCon.TextName.Text = LvPatient.SelectedItems(0).Text & " " & LvPatient.SelectedItems(0).SubItems(1).Text
            fCon.BtnRepertorise.Enabled = True

            If LvConsultation.SelectedItems.Count > 0 Then
                strSQL = "select * from Consultation where [unique id]=" & CInt(LvConsultation.SelectedItems(0).Tag)
                f1 = FillDataView(strSQL, oleConn)
                If f1.Count > 0 Then
                    ' AndAlso stops at the first failing test, so the string conversion and the
                    ' file check never see a DBNull value.
                    If Not IsDBNull(f1(0).Item("Repertorisation File Name")) AndAlso CStr(f1(0).Item("Repertorisation File Name")).Length > 0 AndAlso IO.File.Exists(f1(0).Item("Repertorisation File Name")) Then
                        If MessageBox.Show(GetLocalString("Do you want your previous consultation rubrics copied to this consultation?"), GetLocalString("New consultation"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                            s2 = f1(0).Item("Repertorisation File Name")
                            ' The value from GetAvailableValue over consultation unique ids
                            ' becomes the second part of the new file name.
                            i2 = GetAvailableValue("unique id", "Select * from consultation")
                            s3 = System.IO.Path.GetDirectoryName(s2)
                            ' Adds a trailing separator so the file name can be appended directly
                            ' to the folder.
                            If Not s3.EndsWith(System.IO.Path.DirectorySeparatorChar) Then s3 = String.Concat(s3, System.IO.Path.DirectorySeparatorChar)
                            ' The name is built as patient id, then i2, then "Last First" followed
                            ' directly by the date. For example, patient 12 with i2 = 40 gives
                            ' "12.40.<last> <first>" and then the date in dd.MM.yyyy, all in the
                            ' old file's folder.
                            s3 = s3 & CInt(LvPatient.SelectedItems(0).SubItems(2).Text) & "." & i2 & "." & LvPatient.SelectedItems(0).Text & " " & LvPatient.SelectedItems(0).SubItems(1).Text & Format(Today, "dd.MM.yyyy")
                            s4 = ""
                            Dim j As Integer
                            ' If "<name>.cdt" exists it tries "<name>1.cdt", then "<name>2.cdt",
                            ' and so on until a free name is found.
                            While System.IO.File.Exists(s3 & s4 & ".cdt")
                                j += 1
                                s4 = j.ToString
                            End While
                            s3 = s3 & s4 & ".cdt"
                            ' The overwrite flag is passed, but the loop above has already picked
                            ' a name that does not exist.
                            System.IO.File.Copy(s2, s3, True)
                            ' Tells the dialog which repertorisation file the new consultation
                            ' starts from.
                            fCon.sRepFile = s3
                        End If
                    End If
                End If
            End If

            ' After the modal dialog returns, the list is rebuilt from the dialog's PatientID and
            ' the picture is refreshed.
            fCon.ShowDialog()

            strSQL = "select [unique id] as ID ,Date,[Rx prescribed] as Remedy,Potency from Consultation,[athena active patient] where Consultation.[unique id]=[athena active patient].[consultation id] and [patient id]=" & fCon.PatientID & " order by Date desc"

            Call FillListView(LvConsultation, strSQL, 0, True)

            If LvConsultation.Items.Count > 0 Then LvConsultation_SelectedIndexChanged(LvConsultation, New EventArgs())

            fCon.Close()
            fCon.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the age text from the chosen date, the same way UcDate1_ValueChanged does.
    ''' </summary>
    Private Sub DateOfBirth_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        TxtAge.Text = TestAge(UcDate1.dReturn, Now)
        ' Counts as an edit only once Loaded is True. Dates set by code during loading do not mark
        ' the record changed.
        RecordChanged = Loaded
    End Sub

    Private Sub FrmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim iTmr(10) As Integer
        iTmr(0) = Environment.TickCount

        Dim s1 As String
        Dim df1 As DataView

        Try
            ' Captures the current culture's date format. SaveRecord uses its DateSeparator when
            ' building date literals.
            dregion = System.Globalization.DateTimeFormatInfo.CurrentInfo

            ' Must run before the oleConn test below. If the connection is still Nothing
            ' afterwards, Load leaves early, Loaded stays False and nothing is selected.
            Initialise()
            SetLocalText(Me)
            iTmr(1) = Environment.TickCount

            FirstTime = True
            ' Sex choices are localised. A stored "M" maps to the first choice and any other
            ' stored value to the second.
            CmbSex.Items.Add(GetLocalString("Male"))
            CmbSex.Items.Add(GetLocalString("Female"))
            CmbSex.SelectedIndex = 0
            s1 = "Select [Last Name],[First Name],[unique id] as ID from patient"
            ' The first load sorts by last name and then first name, unlike the reloads elsewhere,
            ' which use last name only.
            s1 = s1 & " ORDER BY [Last Name], [First Name] asc;"
            If Not IsNothing(oleConn) Then
                Call FillListView(LvPatient, s1, 2, False)
            Else
                Exit Sub
            End If

            iTmr(2) = Environment.TickCount


            ' Takes the baseline snapshot that the change checks in CheckSave, FrmMain_Closing and
            ' LvPatient_SelectedIndexChanged compare against.
            For Each c As Control In Me.Controls
                If c.Name.Substring(0, 3) = "txt" Then c.Tag = c.Text
                If c.Name.Substring(0, 3) = "cmb" Then c.Tag = c.Text
            Next c

            ' Check for previously saved setting
            df1 = FillDataView("SELECT * FROM [Current Patient];", oleConn)
            ' A row in [Current Patient] describes a session to resume: patient id, visit id and
            ' repertorisation file name. When a row is present, the form restores that case and
            ' opens it for editing.
            If df1.Count > 0 Then
                ' Save repertorisation file name
                If Not IsDBNull(df1(0).Item("Rep File Name")) Then
                    ' Writes the saved repertorisation file name back onto its consultation. A
                    ' failure here, such as a path too long for the column, is reported and
                    ' loading continues.
                    strSQL = "UPDATE Consultation SET [Repertorisation File Name]=""" & df1(0).Item("Rep File Name") & """ WHERE [Unique Id]=" & df1(0).Item("Visit Unique ID")
                    Try
                        ExecuteNonQuery(strSQL)
                    Catch
                        MsgBox(GetLocalString("The case name and location may be too long to save.  Try a shorter name or another, shorter location."))
                    End Try
                End If

                ' Open previously opened case.  Identify proper elements.
                Dim i As Integer
                ' Finds the saved patient by comparing each row's id column with the stored
                ' "Patient Unique ID". Option Strict Off allows the text-to-field comparison.
                For i = 0 To LvPatient.Items.Count - 1
                    If LvPatient.Items(i).SubItems(2).Text = df1(0).Item("Patient Unique ID") Then
                        LvPatient.Items(i).Selected = True
                        Exit For
                    End If
                Next
                ' The direct call loads the patient's fields and consultations before the
                ' consultation search below runs.
                LvPatient_SelectedIndexChanged(LvPatient, New System.EventArgs)

                ' Try harder to select the listviewitem
                LvConsultation.Select()
                ' Looks for the saved visit by Tag. Focus, selection, scrolling and the handler
                ' call together make the row visible and its picture current before the edit
                ' dialog opens.
                For i = 0 To LvConsultation.Items.Count - 1
                    If LvConsultation.Items(i).Tag = df1(0).Item("Visit Unique ID") Then
                        LvConsultation.FocusedItem = LvConsultation.Items(i)
                        LvConsultation.Items(i).Selected = True
                        LvConsultation.Select()
                        LvConsultation.EnsureVisible(i)
                        LvConsultation.Items(i).Selected = True
                        LvConsultation_SelectedIndexChanged(LvConsultation, New EventArgs)
                        Exit For
                    End If
                Next

                ' Clear settings for current patient
                ExecuteNonQuery("Delete from [Current patient]")

                ' Open consultation window with the last case open and make sure that the repertorisation window is visible
                BtnEditConsultation_Click(BtnEditConsultation, New EventArgs)
            Else
                ' With no saved session, this shows details only if a row is already selected.
                ' Otherwise the handler returns at once.
                If LvPatient.Items.Count > 0 Then LvPatient_SelectedIndexChanged(LvPatient, New System.EventArgs())
            End If

            iTmr(3) = Environment.TickCount

            UcDate1.Setcolour(Color.White)
            ' Loaded is set only after the list and any restored session are in place, which turns
            ' on change tracking.
            Loaded = True
            df1.Dispose()
        Catch ex As Exception
            ' Inside a Try/Catch, VB still fills Err from the caught exception, so the message
            ' reads the same as the On Error handlers elsewhere.
            MsgBox(Err.Number & " " & Err.Description & " (in Form Load function)", MsgBoxStyle.OkOnly, Err.Source)
        End Try

        LvPatient.Select()

        iTmr(4) = Environment.TickCount

    End Sub

    ''' <summary>
    ''' Never lets the form close. Cancel is forced to 1 (True), and the form is hidden instead,
    ''' after an optional save prompt. Cancel on the prompt leaves it visible.
    ''' </summary>
    Private Sub FrmMain_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Cancel As Short = eventArgs.Cancel
        Dim c As Control

        ' Repeats the snapshot comparison so edits not yet recorded in RecordChanged are caught.
        For Each c In Me.Controls
            If c.Name.Substring(0, 3) = "txt" Then
                If Not c.Tag = c.Text Then
                    RecordChanged = Loaded
                End If
            End If
            If c.Name.Substring(0, 3) = "cmb" Then
                If Not c.Tag = c.Text Then
                    RecordChanged = Loaded
                End If
            End If
        Next c
        Cancel = 1
        ' The save prompt appears only when there are edits and the patient has at least one
        ' consultation. Otherwise the form is hidden without asking.
        If RecordChanged And (LvConsultation.Items.Count > 0) Then
            Dim Response As MsgBoxResult = MsgBox(GetLocalString("Patient Record Changed. Do you want to save it?"), MsgBoxStyle.YesNoCancel)
            If Response = MsgBoxResult.Yes Then
                SaveRecord()
                Me.Hide()
            ElseIf Response = MsgBoxResult.No Then
                Me.Hide()
            ElseIf Response = MsgBoxResult.Cancel Then
                GoTo EventExitSub
            End If
        Else
            Me.Hide()
        End If

EventExitSub:
        ' The Short value 1 converts to True, so the close is cancelled on every path.
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' On the first resize, and whenever the client area is wider than 800 pixels, the window is
    ''' set back to Normal. This applies to maximized windows as well.
    ''' </summary>
    Private Sub FrmMain_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

        If FirstTime Then
            FirstTime = False
            ' Screen width is checked only on the first resize, as guarded by FirstTime.
            If GetScreenResolution().Width > 800 Then
                WindowState = FormWindowState.Normal
            End If
        End If

        ' Runs on every resize. A client area more than 800 pixels wide returns the window to
        ' Normal.
        If ClientRectangle.Width > 800 Then
            WindowState = FormWindowState.Normal
        End If

    End Sub

    ''' <summary>
    ''' Closes the shared connection if it is open. Any exception here, including one from a Nothing
    ''' oleConn, is ignored.
    ''' </summary>
    Private Sub FrmMain_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        Try
            If oleConn.State = ConnectionState.Open Then oleConn.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Image1_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Image1.Click
        ' Image1.Tag holds the path of the picture on show. A non-empty path opens a larger view
        ' in FrmCVImg.
        If Not Image1.Tag = "" Then
            Dim f1 As New FrmCVImg
            DisplayImage(f1.Image1, Image1.Tag, f1.Panel1)
            f1.ShowDialog()
            f1.Dispose()
        End If
    End Sub

    Private Sub LvConsultation_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LvConsultation.DoubleClick
        ' Marks the list's Tag before opening the selected consultation for editing, exactly as
        ' the Edit button does.
        LvConsultation.Tag = 1
        BtnEditConsultation_Click(BtnEditConsultation, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Loads the selected consultation's row and shows its picture. On Error Resume Next makes
    ''' failures, such as a row that no longer exists, leave the current picture in place.
    ''' </summary>
    Private Sub LvConsultation_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LvConsultation.SelectedIndexChanged
        Dim LvElem As ListViewItem
        On Error Resume Next
        LvElem = Nothing

        If LvConsultation.SelectedItems.Count > 0 Then
            LvElem = LvConsultation.SelectedItems(0)
            strSQL = "Select * from Consultation where [unique id]=" & CInt(LvElem.Tag)
            ' The row goes into the shared dv view, which other handlers also reuse.
            dv = FillDataView(strSQL, oleConn)
            ' The Image column holds a picture path. A null value resets the picture display.
            If Not IsDBNull(dv(0).Item("Image")) Then
                DisplayImage(Image1, dv(0).Item("Image"), Panel1)
            Else
                DisplayImage(Image1, "", Panel1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sorts the patient list by the clicked column through a fresh query. A second click on the
    ''' same column flips direction: column 0 with key 0 and direction 1 gives DESC and direction
    ''' -1, and the next click gives ASC and 1.
    ''' </summary>
    Private Sub LvPatient_ColumnClick1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LvPatient.ColumnClick
        Dim str As String
        str = "Select [Last Name],[First Name],[unique id] as ID from patient"

        Select Case e.Column
            Case 0 : str = str & " ORDER BY [Last Name] "
            Case 1 : str = str & " ORDER BY [First Name] "
            Case 2 : str = str & " ORDER BY [unique id] "
        End Select

        ' Descending is chosen only when the same column is clicked while the last sort was
        ' ascending. Any other column starts ascending.
        If e.Column = nPSortKey And nPDir = 1 Then
            str = str & "desc;"
            nPSortKey = e.Column
            nPDir = -nPDir
        Else
            str = str & "asc;"
            nPSortKey = e.Column
            nPDir = 1
        End If

        Call FillListView(LvPatient, str, 2, False)
    End Sub

    ''' <summary>
    ''' Handles a change of selected patient. It asks about unsaved edits to the previous patient,
    ''' clears and refills the detail fields from the patient table, retakes the Tag snapshot, and
    ''' loads that patient's consultations.
    ''' </summary>
    Private Sub LvPatient_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LvPatient.SelectedIndexChanged
        On Error GoTo L0

        Dim Itm As Integer
        Dim response As MsgBoxResult

        If LvPatient.SelectedItems.Count = 0 Then Exit Sub
        Dim c As Control
        ' Compares every tracked control with its snapshot so edits that raised no event are
        ' caught.
        For Each c In Me.Controls
            If c.Name.Substring(0, 3) = "txt" Then
                If Not c.Tag = c.Text Then
                    RecordChanged = Loaded
                End If
            End If
            If c.Name.Substring(0, 3) = "cmb" Then
                If Not c.Tag = c.Text Then
                    RecordChanged = Loaded
                End If
            End If
        Next c
        ' With only one patient in the list, edits never trigger this prompt.
        If LvPatient.Items.Count = 1 Then RecordChanged = False
        If RecordChanged Then
            ' The Yes branch saves the previous patient, because LvPatient.Tag still holds that
            ' patient's id.
            response = MsgBox("Patient Record Changed. Do you want to save it?", MsgBoxStyle.YesNoCancel)
            If response = MsgBoxResult.Yes Then
                SaveRecord()
            ElseIf response = MsgBoxResult.Cancel Then
                ' Cancel reselects the previous row by matching its id with LvPatient.Tag and
                ' leaves the fields as they are. Setting Selected raises this handler again.
                For Itm = 0 To LvPatient.Items.Count - 1
                    If LvPatient.Items(Itm).SubItems(2).Text = LvPatient.Tag Then
                        LvPatient.Items(Itm).Selected = True
                        Exit For
                    End If
                Next
                Exit Sub
            End If
        End If
        RecordChanged = False

        Dim P1 As ListViewItem
        ' Each row's Tag holds the patient id (the same value as column 2). Copying it to
        ' LvPatient.Tag makes it the current patient for SaveRecord and the delete handlers.
        If LvPatient.SelectedItems.Count > 0 Then LvPatient.Tag = LvPatient.SelectedItems(0).Tag
        ' Only "txt" controls are blanked. The sex combo keeps its value until the row sets it.
        For Each c In Me.Controls
            If c.Name.Substring(0, 3) = "txt" Then c.Text = ""
        Next c
        DisplayImage(Image1, "", Panel1)

        If LvPatient.SelectedItems.Count > 0 Then
            P1 = LvPatient.SelectedItems(0)
            strSQL = "Select * from patient where [unique id]=" & CInt(P1.Tag)
            dv = FillDataView(strSQL, oleConn)
            ' Each column is copied only when it is not DBNull. Null columns leave the box empty.
            If Not IsDBNull(dv(0).Item("first name")) Then
                TxtFirstName.Text = dv(0).Item("first name")
            Else
                TxtFirstName.Text = ""
            End If

            If Not IsDBNull(dv(0).Item("other names")) Then
                TxtOtherName.Text = dv(0).Item("other names")
            Else
                TxtOtherName.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("address 1")) Then
                TxtAddressLine1.Text = dv(0).Item("address 1")
            Else
                TxtAddressLine1.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("address 2")) Then
                TxtAddressLine2.Text = dv(0).Item("address 2")
            Else
                TxtAddressLine2.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("city")) Then
                TxtCity.Text = dv(0).Item("city")
            Else
                TxtCity.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("zip")) Then
                Txtzip.Text = dv(0).Item("zip")
            Else
                Txtzip.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("country")) Then
                TxtCountry.Text = dv(0).Item("country")
            Else
                TxtCountry.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("phone")) Then
                TxtPhone.Text = dv(0).Item("phone")
            Else
                TxtPhone.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("cell/mobile")) Then
                TxtMobile.Text = dv(0).Item("cell/mobile")
            Else
                TxtMobile.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("email")) Then
                TxtEmail.Text = dv(0).Item("email")
            Else
                TxtEmail.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("notes")) Then
                TxtNotes.Text = dv(0).Item("notes")
            Else
                TxtNotes.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("Occupation")) Then
                TxtOccupation.Text = dv(0).Item("Occupation")
            Else
                TxtOccupation.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("SSID")) Then
                TxtSSID.Text = dv(0).Item("SSID")
            Else
                TxtSSID.Text = ""
            End If

            If Not IsDBNull(dv(0).Item("Diagnosis1")) Then
                TxtDiag1.Text = dv(0).Item("Diagnosis1")
            Else
                TxtDiag1.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("Diagnosis2")) Then
                TxtDiag2.Text = dv(0).Item("Diagnosis2")
            Else
                TxtDiag2.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("Diagnosis3")) Then
                TxtDiag3.Text = dv(0).Item("Diagnosis3")
            Else
                TxtDiag3.Text = ""
            End If
            If Not IsDBNull(dv(0).Item("sex")) Then
                ' UCase allows "m" or "M". Any other non-null value shows as the second sex
                ' choice, and null leaves the combo unchanged.
                Select Case UCase(dv(0).Item("sex"))
                    Case "M"
                        CmbSex.Text = GetLocalString("Male")
                    Case Else
                        CmbSex.Text = GetLocalString("Female")
                End Select
            End If
            If Not IsDBNull(dv(0).Item("last name")) Then
                TxtLastName.Text = dv(0).Item("last name")
            Else
                TxtLastName.Text = ""
            End If

            ' With a null birth date, UcDate1 keeps its previous date. TxtAge stays blank from the
            ' clearing loop above.
            If Not IsDBNull(dv(0).Item("date of birth")) Then
                UcDate1.SetDate(dv(0).Item("date of birth"))
                TxtAge.Text = TestAge(UcDate1.dReturn, Now)
            End If

            dv.Dispose()
            ' Setting the date above can raise UcDate1_ValueChanged, which may set RecordChanged.
            ' Resetting it here keeps loaded data from counting as an edit.
            RecordChanged = False

            ' The snapshot is retaken after all fields are filled, so it equals the stored values.
            For Each c In Me.Controls
                If c.Name.Substring(0, 3) = "txt" Then
                    c.Tag = c.Text

                End If

                If c.Name.Substring(0, 3) = "cmb" Then
                    c.Tag = c.Text
                End If
            Next c

            If LvPatient.SelectedItems.Count > 0 Then P1 = LvPatient.SelectedItems(0)

            ' Consultations appear newest first, with time breaking ties on the same date.
            strSQL = "select [unique id] as ID ,Date,[Rx prescribed] as Remedy,Potency from Consultation,[athena active patient] where Consultation.[unique id]=[athena active patient].[consultation id] and [patient id]=" & CInt(P1.Tag) & " order by Date desc,time desc"

            Dim df1 As DataView
            df1 = FillDataView("SELECT * FROM [Current Patient];", oleConn)

            ' When a [Current Patient] row exists, the FillListView overload that takes that view
            ' is called instead.
            If df1.Count > 0 Then
                Call FillListView(LvConsultation, strSQL, df1, 0, True)
            Else
                Call FillListView(LvConsultation, strSQL, 0, True)
            End If

            If LvConsultation.Items.Count > 0 Then LvConsultation_SelectedIndexChanged(LvConsultation, New System.EventArgs())
            ' The first successful display turns change tracking on.
            Loaded = True

        Else
            Loaded = False
        End If

        Exit Sub
L0:
        MsgBox(Err.Number & " " & Err.Description & " (in Patient Click function)", MsgBoxStyle.OkOnly, Err.Source)
    End Sub

    Private Sub OptID_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptID.CheckedChanged
        If eventSender.Checked Then

        End If
    End Sub

    Private Sub OptName_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptName.CheckedChanged
        If eventSender.Checked Then

        End If
    End Sub

    ''' <summary>
    ''' Enter in the search box, with text present, runs the same type-ahead search as the Go
    ''' button.
    ''' </summary>
    Private Sub TextSearch_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TextSearch.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If Len(TextSearch.Text) > 0 And KeyCode = System.Windows.Forms.Keys.Return Then
            BtnGo_Click(BtnGo, New EventArgs)
        End If

    End Sub

    ''' <summary>
    ''' Doubles every double quote so the text can sit inside a double-quoted SQL literal. For
    ''' example, a 3" cut becomes a 3"" cut.
    ''' </summary>
    Private Function SqlText(ByVal s As String) As String
        Return s.Replace("""", """""")
    End Function

    ''' <summary>
    ''' Writes the detail fields back to the patient row whose id is in LvPatient.Tag, as a single
    ''' UPDATE. Most empty fields become Null, and the Tag snapshot is retaken afterwards.
    ''' </summary>
    Public Sub SaveRecord()

        On Error GoTo L0
        Dim _strSQL As New System.Text.StringBuilder()
        Dim s As String
        Dim Itm As Integer
        Dim c As Control

        ' CInt of an unset Tag is 0, so with no current patient nothing is written.
        If CInt(LvPatient.Tag) > 0 Then


            s = ""
            _strSQL.Append("UPDATE Patient SET ")
            ' An empty first name appends nothing, so the stored first name is left as it was
            ' rather than set to Null.
            If TxtFirstName.Text.Length > 0 Then
                _strSQL.Append("[first name]=""" & SqlText(TxtFirstName.Text) & """, ")
            End If
            If TxtOtherName.Text.Length > 0 Then
                _strSQL.Append("[other names]=""" & SqlText(TxtOtherName.Text) & """, ")
            Else
                _strSQL.Append("[other names]=" & "Null" & ", ")
            End If
            If TxtAddressLine1.Text.Length > 0 Then
                _strSQL.Append("[address 1]=""" & SqlText(TxtAddressLine1.Text) & """, ")
            Else
                _strSQL.Append("[address 1]=" & "Null" & ", ")
            End If
            If TxtAddressLine2.Text.Length > 0 Then
                _strSQL.Append("[address 2]=""" & SqlText(TxtAddressLine2.Text) & """, ")
            Else
                _strSQL.Append("[address 2]=" & "Null" & ", ")
            End If
            If TxtCity.Text.Length > 0 Then
                _strSQL.Append("city=""" & SqlText(TxtCity.Text) & """, ")
            Else : _strSQL.Append("[city]=" & "Null" & ", ")
            End If
            If Txtzip.Text.Length > 0 Then
                _strSQL.Append("zip=""" & SqlText(Txtzip.Text) & """, ")
            Else : _strSQL.Append("[zip]=" & "Null" & ", ")
            End If
            If TxtCountry.Text.Length > 0 Then
                _strSQL.Append("country=""" & SqlText(TxtCountry.Text) & """, ")
            Else : _strSQL.Append("[country]=" & "Null" & ", ")
            End If

            If CmbSex.Text.Length > 0 Then
                ' Only the first character of the shown sex text is stored.
                ' LvPatient_SelectedIndexChanged reads "M" back as the first choice.
                _strSQL.Append("sex=""" & SqlText(CmbSex.Text.Substring(0, 1)) & """, ")
            Else : _strSQL.Append("[sex]=" & "Null" & ", ")
            End If
            If TxtPhone.Text.Length > 0 Then
                _strSQL.Append("phone=""" & SqlText(TxtPhone.Text) & """, ")
            Else : _strSQL.Append("[phone]=" & "Null" & ", ")
            End If
            If TxtMobile.Text.Length > 0 Then
                _strSQL.Append("[cell/mobile]=""" & SqlText(TxtMobile.Text) & """, ")
            Else : _strSQL.Append("[cell/mobile]=" & "Null" & ", ")
            End If
            If TxtNotes.Text.Length > 0 Then
                _strSQL.Append("notes=""" & SqlText(TxtNotes.Text) & """, ")
            Else : _strSQL.Append("[notes]=" & "Null" & ", ")
            End If
            If TxtOccupation.Text.Length > 0 Then
                _strSQL.Append("Occupation=""" & SqlText(TxtOccupation.Text) & """, ")
            Else : _strSQL.Append("[Occupation]=" & "Null" & ", ")
            End If
            If TxtSSID.Text.Length > 0 Then
                _strSQL.Append("SSID=""" & SqlText(TxtSSID.Text) & """, ")
            Else : _strSQL.Append("[SSID]=" & "Null" & ", ")
            End If

            s = ""
            ' Text holding a double quote is wrapped in single quotes with any single quotes
            ' doubled. For example, 5" scar becomes '5" scar'. Other text is wrapped in double
            ' quotes as it is. The other two diagnoses follow the same rule.
            If TxtDiag1.Text.Length > 0 Then
                s = TxtDiag1.Text
                If s.Contains("""") Then
                    _strSQL.Append("Diagnosis1='" & s.Replace("'", "''") & "', ")
                Else
                    _strSQL.Append("Diagnosis1=""" & s & """, ")
                End If
            Else
                _strSQL.Append("[Diagnosis1]=" & "Null" & ", ")
            End If

            s = ""
            If TxtDiag2.Text.Length > 0 Then
                s = TxtDiag2.Text
                If s.Contains("""") Then
                    _strSQL.Append("Diagnosis2='" & s.Replace("'", "''") & "', ")
                Else
                    _strSQL.Append("Diagnosis2=""" & s & """, ")
                End If
            Else
                _strSQL.Append("[Diagnosis2]=" & "Null" & ", ")
            End If

            s = ""
            If TxtDiag3.Text.Length > 0 Then
                s = TxtDiag3.Text
                If s.Contains("""") Then
                    _strSQL.Append("Diagnosis3='" & s.Replace("'", "''") & "', ")
                Else
                    _strSQL.Append("Diagnosis3=""" & s & """, ")
                End If
            Else
                _strSQL.Append("[Diagnosis3]=" & "Null" & ", ")
            End If

            If TxtEmail.Text.Length > 0 Then
                ' A non-empty email is written only if it contains both "@" and ".". Otherwise the
                ' stored value is kept. An empty box writes Null.
                If InStr(1, TxtEmail.Text, "@", CompareMethod.Text) > 0 And InStr(1, TxtEmail.Text, ".", CompareMethod.Text) > 0 Then
                    _strSQL.Append("email=""" & SqlText(TxtEmail.Text) & """, ")
                End If
            Else
                _strSQL.Append("[email]=" & "Null" & ", ")
            End If
            ' A last name that is not blank is saved, and the matching list row's first column is
            ' updated to show it.
            If TxtLastName.Text.Trim.Length > 0 Then
                _strSQL.Append("[last name]=""" & SqlText(TxtLastName.Text) & """, ")
                For Itm = 0 To LvPatient.Items.Count - 1
                    If LvPatient.Items(Itm).SubItems(2).Text = CStr(LvPatient.Tag) Then
                        LvPatient.Items(Itm).Text = TxtLastName.Text
                        Exit For
                    End If
                Next
            Else
                _strSQL.Append("[last name]=" & "Null" & ", ")
            End If

            ' The birth date is always written and ends the SET list, so every clause before it
            ' ends with ", ". In Format, "/" becomes the culture's separator, for example
            ' 03.07.1980. The Replace turns that back into 03/07/1980 inside the # literal.
            _strSQL.Append("[date of birth]=#" & Format(Me.UcDate1.dReturn, "MM/dd/yyyy").Replace(dregion.DateSeparator, "/") & "#")

            _strSQL.Append(" WHERE [Unique Id]=" & CInt(LvPatient.Tag))
            ExecuteNonQuery(_strSQL.ToString)
            ' The fresh snapshot stops the next check from seeing the saved values as edits.
            For Each c In Me.Controls
                If c.Name.Substring(0, 3) = "txt" Then
                    c.Tag = c.Text
                End If
                If c.Name.Substring(0, 3) = "cmb" Then
                    c.Tag = c.Text
                End If
            Next c
        End If
        Exit Sub
L0:
        MsgBox(Err.Number & " " & Err.Description & " (in Save Record function)", MsgBoxStyle.OkOnly, Err.Source)
    End Sub

    ''' <summary>
    ''' Returns "years:months" from the count of calendar-month boundaries crossed, ignoring the day
    ''' of the month. For 15 Mar 1990 to 10 Jan 2024: 406 months, 406 \ 12 = 33, (33.833 - 33) * 12
    ''' = 10, giving "33:10".
    ''' </summary>
    Public Function TestAge(ByRef dDOB As DateTime, ByRef dTest As DateTime) As String
        TestAge = (DateDiff(DateInterval.Month, dDOB, dTest) \ 12) & ":" & CShort((DateDiff(DateInterval.Month, dDOB, dTest) / 12 - DateDiff(DateInterval.Month, dDOB, dTest) \ 12) * 12)
    End Function

    ''' <summary>
    ''' Re-queries the selected patient's consultations ordered by the clicked column (Date, Remedy
    ''' or Potency). It uses the same direction toggle as the patient list, with nCSortKey and
    ''' nCDir.
    ''' </summary>
    Private Sub LvConsultation_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LvConsultation.ColumnClick
        If LvPatient.SelectedItems.Count = 0 Then Exit Sub
        Dim str As String
        str = "select [unique id] as ID ,Date,[Rx prescribed] as Remedy,Potency from Consultation,[athena active patient] where Consultation.[unique id]=[athena active patient].[consultation id] and [patient id]=" & LvPatient.SelectedItems(0).SubItems(2).Text

        Select Case e.Column
            Case 0 : str = str & " ORDER BY [Date] "
            Case 1 : str = str & " ORDER BY [Rx Prescribed] "
            Case 2 : str = str & " ORDER BY [Potency] "
        End Select

        ' A repeat click on an ascending column flips it to descending. Every other click sorts
        ' ascending.
        If e.Column = nCSortKey And nCDir = 1 Then
            str = str & "desc;"
            nCSortKey = e.Column
            nCDir = -nCDir
        Else
            str = str & "asc;"
            nCSortKey = e.Column
            nCDir = 1
        End If

        Call FillListView(LvConsultation, str, 0, True)
    End Sub

    ''' <summary>
    ''' Opens the search dialog modally, with a view of every patient including ssid and a back
    ''' reference through fM.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim F1 As FrmCVSearch
        F1 = New FrmCVSearch
        F1.bStart = True
        Dim str As String
        str = "Select [Last Name],[First Name],[unique id], ssid from patient"
        str = str & " ORDER BY [Last Name] asc;"
        F1.dv = FillDataView(str, oleConn)
        F1.fM = Me
        F1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Repeats the session-restore steps from Load: it writes back the repertorisation file name,
    ''' reselects the saved patient and visit, clears [Current Patient], and reopens the
    ''' consultation. The stext argument is not read.
    ''' </summary>
    Public Sub ReActivate(ByVal stext As Object)
        Dim df1 As DataView
        Dim i As Integer
        df1 = FillDataView("SELECT * FROM [Current Patient];", oleConn)
        If df1.Count > 0 Then
            ' Save repertorisation file name
            If Not IsDBNull(df1(0).Item("Rep File Name")) Then
                strSQL = "UPDATE Consultation SET [Repertorisation File Name]=""" & df1(0).Item("Rep File Name") & """ WHERE [Unique Id]=" & df1(0).Item("Visit Unique ID")
                Try
                    ExecuteNonQuery(strSQL)
                Catch
                    MsgBox(GetLocalString("The case name and location may be too long to save.  Try a shorter name or another, shorter location."))
                End Try
            End If

            ' Open previously opened case.  Identify proper elements.
            For i = 0 To LvPatient.Items.Count - 1
                If LvPatient.Items(i).SubItems(2).Text = df1(0).Item("Patient Unique ID") Then
                    LvPatient.Items(i).Selected = True
                    Exit For
                End If
            Next
            LvPatient_SelectedIndexChanged(LvPatient, New EventArgs)

            ' Try harder to select the listviewitem
            LvConsultation.SelectedItems.Clear()
            ' Selection is cleared first, so only the matching visit ends up selected before the
            ' edit dialog opens.
            For i = 0 To LvConsultation.Items.Count - 1
                If LvConsultation.Items(i).Tag = df1(0).Item("Visit Unique ID") Then
                    LvConsultation.Items(i).Selected = True
                    Exit For
                End If
            Next

            ' Clear settings for current patient
            ExecuteNonQuery("Delete from [Current patient]")

            ' Open consultation window with the last case open and make sure that the repertorisation window is visible
            BtnEditConsultation_Click(BtnEditConsultation, New EventArgs)
        Else
        End If
        ' Set whether or not a session row was found, so change tracking is on after this call.
        Loaded = True
        df1.Dispose()
    End Sub

    ''' <summary>
    ''' Saves only when exactly one patient is selected. The row's last and first name columns are
    ''' then updated to the saved text.
    ''' </summary>
    Private Sub BtnSavePatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSavePatient.Click
        If LvPatient.SelectedItems.Count = 1 Then
            SaveRecord()
            RecordChanged = False
            LvPatient.SelectedItems(0).Text = TxtLastName.Text
            LvPatient.SelectedItems(0).SubItems(1).Text = TxtFirstName.Text
        Else
            MessageBox.Show(GetLocalString("Use 'Create new Patient' to add a new patient"))
        End If
    End Sub

    ''' <summary>
    ''' Asks about unsaved edits and returns False only when the user cancels. Yes saves, and No
    ''' keeps the edits in the fields without saving. RecordChanged is cleared on both paths.
    ''' </summary>
    Public Function CheckSave() As Boolean
        Dim Itm As Integer
        Dim response As DialogResult

        For Each c As Control In Me.Controls
            If c.Name.Substring(0, 3) = "txt" Then
                If Not c.Tag = c.Text Then
                    RecordChanged = Loaded
                End If
            End If
            If c.Name.Substring(0, 3) = "cmb" Then
                If Not c.Tag = c.Text Then
                    RecordChanged = Loaded
                End If
            End If
        Next c

        ' As in the selection handler, a list with one patient never prompts.
        If LvPatient.Items.Count = 1 Then RecordChanged = False

        If RecordChanged Then
            response = MsgBox(GetLocalString("Patient Record Changed. Do you want to save it?"), MsgBoxStyle.YesNoCancel)
            ' The MsgBox result is compared with DialogResult values. Yes and Cancel have the same
            ' numbers in both enums, so the tests hold.
            If response = DialogResult.Yes Then
                SaveRecord()
            ElseIf response = DialogResult.Cancel Then
                For Itm = 0 To LvPatient.Items.Count - 1
                    If LvPatient.Items(Itm).SubItems(2).Text = LvPatient.Tag Then
                        LvPatient.Items(Itm).Selected = True
                        Exit For
                    End If
                Next
                Return False
            End If
        End If
        RecordChanged = False
        Return True
    End Function

    ''' <summary>
    ''' Keeps the age text in step with the date control. The change counts as an edit only after
    ''' Loaded is True.
    ''' </summary>
    Private Sub UcDate1_ValueChanged() Handles UcDate1.ValueChanged
        TxtAge.Text = TestAge(UcDate1.dReturn, Now)
        RecordChanged = Loaded
    End Sub

    Private Sub FrmCVMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape starts a normal close, which FrmMain_Closing turns into a hide.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

#Region " Print - Case overview "

    ''' <summary>
    ''' Shows a print preview of the one-page case overview. Any exception from the preview is
    ''' ignored.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        Dim PPDialog As New CoolPrintPreviewDialog
        PPDialog.Document = PrintDocument1
        Cursor.Current = Cursors.Default
        Try
            PPDialog.ShowDialog()
            PPDialog.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        ' The overview is laid out for portrait pages.
        PrintDocument1.DefaultPageSettings.Landscape = False
    End Sub

    ''' <summary>
    ''' Draws the case overview on one page: the logo above the top margin, the patient picture in
    ''' the right 30% of the page, fifteen label/value rows, the three diagnoses stacked by their
    ''' measured height, and the notes filling the rest. HasMorePages is never set, so output stops
    ''' after this page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim mLeft As Integer
        Dim mTop As Integer
        Dim mHeight As Integer
        Dim mWidth As Integer
        Dim LineHeight As Integer
        Dim r As RectangleF

        Dim mytext As String = ""
        Dim mytitle As String = ""
        Dim ndx As Integer

        Dim fBrush As New SolidBrush(Color.Black)
        Dim fRegular As Font = New Font("Arial", 10)
        Dim fBold As Font = New Font("Arial", 10, FontStyle.Bold)
        Dim iFontHeight As Integer

        Try
            mLeft = e.MarginBounds.Left
            mTop = e.MarginBounds.Top
            mHeight = e.MarginBounds.Height
            mWidth = e.MarginBounds.Width
            iFontHeight = fRegular.Height
            Dim m_bmp As Image = LoadResource()

            If Not IsNothing(m_bmp) Then
                ' Places the logo so its right edge meets the right margin and its bottom edge
                ' meets the top margin.
                e.Graphics.DrawImage(m_bmp, New Rectangle(mLeft + mWidth - m_bmp.Width, mTop - m_bmp.Height, m_bmp.Width, m_bmp.Height))
            End If

            If IO.File.Exists(Image1.Tag) Then
                ' The picture is drawn 30% of the margin width wide, with its height scaled by
                ' Image1's on-screen aspect. With a margin width of 650 and Image1 at 200x150, it
                ' is 195 wide and 146.25 high, one row below the top margin.
                r = New RectangleF(mLeft + (mWidth * 0.7), mTop + iFontHeight, mWidth * 0.3, (Image1.Height * mWidth * 0.3) / Image1.Width)
                Using img As Image = Image.FromFile(CStr(Image1.Tag))
                    e.Graphics.DrawImage(img, r)
                End Using
            ElseIf IO.File.Exists(ApplicationFolder & "Cases\" & Image1.Tag) Then
                r = New RectangleF(mLeft + (mWidth * 0.7), mTop + iFontHeight, mWidth * 0.3, (Image1.Height * mWidth * 0.3) / Image1.Width)
                Using img As Image = Image.FromFile(ApplicationFolder & "Cases\" & Image1.Tag)
                    e.Graphics.DrawImage(img, r)
                End Using
            End If

            ' Each row sits one font height below the last. Labels take the left 15% of the width,
            ' and values run from 15% to 65%, clear of the picture column at 70%.
            For ndx = 0 To 14
                Select Case ndx
                    Case 0
                        mytext = GetLocalString("ID")
                        mytitle = TxtSSID.Text
                    Case 1
                        mytext = GetLocalString("First name")
                        mytitle = TxtFirstName.Text
                    Case 2
                        mytext = GetLocalString("Last name")
                        mytitle = TxtLastName.Text
                    Case 3
                        mytext = GetLocalString("Title")
                        mytitle = TxtOtherName.Text
                    Case 4
                        mytext = GetLocalString("Address")
                        mytitle = TxtAddressLine1.Text
                    Case 5
                        mytext = ""
                        mytitle = TxtAddressLine2.Text
                    Case 6
                        mytext = GetLocalString("City")
                        mytitle = TxtCity.Text
                    Case 7
                        mytext = GetLocalString("Postcode")
                        mytitle = Txtzip.Text
                    Case 8
                        mytext = GetLocalString("Country")
                        mytitle = TxtCountry.Text
                    Case 9
                        mytext = GetLocalString("Phone")
                        mytitle = TxtPhone.Text
                    Case 10
                        mytext = GetLocalString("Mobile/Cell")
                        mytitle = TxtMobile.Text
                    Case 11
                        mytext = GetLocalString("Email")
                        mytitle = TxtEmail.Text
                    Case 12
                        mytext = GetLocalString("Gender")
                        mytitle = CmbSex.Text
                    Case 13
                        mytext = GetLocalString("Date of Birth")
                        mytitle = FormatDateTime(UcDate1.dReturn, DateFormat.ShortDate)
                    Case 14
                        mytext = GetLocalString("Occupation")
                        mytitle = TxtOccupation.Text
                End Select
                ' The label box is two rows tall, so a long localised label can wrap into the row
                ' below.
                r = New RectangleF(mLeft, mTop + (iFontHeight * ndx), mWidth * 0.15, iFontHeight * 2)
                e.Graphics.DrawString(mytext, fRegular, fBrush, r)

                r = New RectangleF(mLeft + mWidth * 0.15, mTop + (iFontHeight * ndx), mWidth * 0.5, iFontHeight)
                e.Graphics.DrawString(mytitle, fBold, fBrush, r)
            Next

            'Diagnosis
            LineHeight = iFontHeight * ndx
            ' After the loop, ndx is 15, so the diagnosis block starts on the sixteenth row.
            r = New RectangleF(mLeft, mTop + LineHeight, mWidth * 0.15, iFontHeight * 2)
            e.Graphics.DrawString("Diagnosis", fRegular, fBrush, r)

            'Diagnosis 1
            r = New RectangleF(mLeft + mWidth * 0.15, mTop + LineHeight, mWidth * 0.5, iFontHeight * 5)
            mytitle = TxtDiag1.Text
            e.Graphics.DrawString(mytitle, fBold, fBrush, r)

            'Get height of the text block
            LineHeight += e.Graphics.MeasureString(mytitle, fBold, CInt(r.Width)).Height

            'Diagnosis 2
            r = New RectangleF(mLeft, mTop + LineHeight, mWidth * 0.15, iFontHeight * 2)
            ' Each following diagnosis starts below the measured height of the previous one,
            ' wrapped at the value column's width.
            e.Graphics.DrawString("", fRegular, fBrush, r)

            mytitle = TxtDiag2.Text
            r = New RectangleF(mLeft + mWidth * 0.15, mTop + LineHeight, mWidth * 0.5, iFontHeight * 5)
            e.Graphics.DrawString(mytitle, fBold, fBrush, r)

            'Get height of the text block
            LineHeight += e.Graphics.MeasureString(mytitle, fBold, CInt(r.Width)).Height

            'Diagnosis 3
            r = New RectangleF(mLeft, mTop + LineHeight, mWidth * 0.15, iFontHeight * 2)
            e.Graphics.DrawString("", fRegular, fBrush, r)
            mytitle = TxtDiag3.Text
            r = New RectangleF(mLeft + mWidth * 0.15, mTop + LineHeight, mWidth * 0.5, iFontHeight * 5)
            e.Graphics.DrawString(mytitle, fBold, fBrush, r)

            'Get height of the text block
            LineHeight += e.Graphics.MeasureString(mytitle, fBold, CInt(r.Width)).Height

            'Notes

            'there are no diagnoses, let's have a blank line
            If LineHeight = iFontHeight * ndx Then LineHeight += iFontHeight

            ' If the three measured heights added nothing, LineHeight was moved down one row
            ' before this, leaving a blank line above Notes.
            r = New RectangleF(mLeft, mTop + LineHeight, mWidth, iFontHeight)
            e.Graphics.DrawString(GetLocalString("Notes"), fRegular, fBrush, r)
            LineHeight += iFontHeight

            ' The notes use the full margin width and whatever height is left above the bottom
            ' margin.
            r = New RectangleF(mLeft, mTop + LineHeight, mWidth, mHeight - LineHeight)
            e.Graphics.DrawString(TxtNotes.Text, fBold, fBrush, r)

        Catch err As Exception
            MsgBox(err.Message, MsgBoxStyle.OkOnly, err.Source)
        Finally
            ' The brush and both fonts are released even if drawing throws.
            fBrush.Dispose()
            fRegular.Dispose()
            fBold.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the embedded logo PNG. Returns Nothing on any failure, such as a missing resource, so
    ''' the print page simply omits the logo.
    ''' </summary>
    Function LoadResource() As Image
        Try
            Dim ms As IO.Stream
            ms = Me.[GetType]().Assembly.GetManifestResourceStream("GalroVex.Draleza.Logo.PNG")
            Dim b As Byte() = New Byte(CInt(ms.Length)) {}
            ms.Read(b, 0, CInt(ms.Length))
            ' Reading the stream into b moves its position to the end. Resetting it lets
            ' Image.FromStream read from the first byte.
            ms.Position = 0
            Return Image.FromStream(ms)
        Catch
            Return Nothing
        End Try
    End Function

#End Region

#Region " Validate mobile / phone numbers "

    ''' <summary>
    ''' Every change to the mobile text runs ValidateTextBox with the digit/space/hyphen filter and
    ''' the SizeOfPhoneNumber limit.
    ''' </summary>
    Private Sub TxtMobile_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtMobile.TextChanged
        Call ValidateTextBox(TxtMobile, FilterCriteria.filterDigitwithSpacewithHyphen, SizeOfPhoneNumber)
    End Sub

    ''' <summary>
    ''' Applies the same filter and length limit to the phone number.
    ''' </summary>
    Private Sub TxtPhone_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtPhone.TextChanged
        Call ValidateTextBox(TxtPhone, FilterCriteria.filterDigitwithSpacewithHyphen, SizeOfPhoneNumber)
    End Sub

#End Region

    Private Sub FrmCVMain_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Re-hides the form whenever it becomes visible while the repertorisation chart is
        ' showing.
        If bShowingRepChart Then Me.Visible = False
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Builds and shows the patient history through PrintHistory.
        PrintHistory()
        Try
        Catch
            Dim PPDialog As New CoolPrintPreviewDialog
            PPDialog.Document = PrintDocument2
            Cursor.Current = Cursors.Default
            Try
                PPDialog.ShowDialog()
                PPDialog.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Builds the patient history as rich text: a bold personal-details section, the diagnoses and
    ''' notes, then each consultation in date order. It saves the result to "Patient history.rtf" in
    ''' sAppPath, shows it in FrmTxtView with a VisitsToolBar, and deletes the file after the viewer
    ''' closes.
    ''' </summary>
    Public Sub PrintHistory()
        Dim i As Integer
        Dim str1 As String
        Dim f As FrmTxtView
        Dim txtCaseNotes As RichTextBoxEx
        Dim rtbHistory As RichTextBoxEx
        Dim iNewline As Integer
        Dim toolHistory As Toolbar.VisitsToolBar
        Dim s As String = "SELECT Patient.*, Consultation.* FROM Consultation INNER JOIN (Patient INNER JOIN [athena active patient] ON Patient.[unique id] = [athena active patient].[patient id]) ON Consultation.[Unique Id] = [athena active patient].[consultation id];"
        dvSymenex = FillDataView(s, oleConn)
        ' In the joined view, the patient id column is named "Patient.Unique ID". Sorting on Date
        ' then Time puts consultations in chronological order.
        dvSymenex.RowFilter = "[Patient.Unique ID] = " & CInt(LvPatient.SelectedItems(0).SubItems(2).Text)
        dvSymenex.Sort = "[Date], [Time]"
        Try
            str1 = ""
            s = ""

            f = New FrmTxtView

            txtCaseNotes = New RichTextBoxEx()
            rtbHistory = New RichTextBoxEx()
            rtbHistory.Font = New Font("Arial", 14)
            rtbHistory.Clear()

            'add heading for patient details
            s = GetLocalString("Personal information")
            rtbHistory.AppendText(s.ToUpper & Environment.NewLine)
            ' Bolds the heading by selecting its first s.Length characters, which is the
            ' uppercased heading just appended at offset 0.
            rtbHistory.Select(0, s.Length)
            rtbHistory.SelectionFont = New Font(rtbHistory.SelectionFont, FontStyle.Bold)

            ' The toolbar is bound to the history text and given the viewer form before it is
            ' docked into that form further down.
            toolHistory = New Toolbar.VisitsToolBar(rtbHistory)
            toolHistory.PrintForm = f
            toolHistory.Dock = DockStyle.Top

            For i = 0 To 14
                Select Case i
                    Case 0
                        s = GetLocalString("ID")
                        str1 = TxtSSID.Text
                    Case 1
                        s = GetLocalString("First name")
                        str1 = TxtFirstName.Text
                    Case 2
                        s = GetLocalString("Last name")
                        str1 = TxtLastName.Text
                    Case 3
                        s = GetLocalString("Title")
                        str1 = TxtOtherName.Text
                    Case 4
                        s = GetLocalString("Address")
                        str1 = TxtAddressLine1.Text
                    Case 5
                        s = ""
                        str1 = TxtAddressLine2.Text
                    Case 6
                        s = GetLocalString("City")
                        str1 = TxtCity.Text
                    Case 7
                        s = GetLocalString("Postcode")
                        str1 = Txtzip.Text
                    Case 8
                        s = GetLocalString("Country")
                        str1 = TxtCountry.Text
                    Case 9
                        s = GetLocalString("Phone")
                        str1 = TxtPhone.Text
                    Case 10
                        s = GetLocalString("Mobile/Cell")
                        str1 = TxtMobile.Text
                    Case 11
                        s = GetLocalString("Email")
                        str1 = TxtEmail.Text
                    Case 12
                        s = GetLocalString("Gender")
                        str1 = CmbSex.Text
                    Case 13
                        s = GetLocalString("Date of Birth")
                        str1 = FormatDateTime(UcDate1.dReturn, DateFormat.ShortDate)
                    Case 14
                        s = GetLocalString("Occupation")
                        str1 = TxtOccupation.Text
                End Select
                ' Each detail becomes a "label<Tab>value" line in the same order as the printed
                ' overview.
                rtbHistory.AppendText(s & vbTab & str1 & Environment.NewLine)
            Next

            s = GetLocalString("Diagnosis")
            rtbHistory.AppendText(s & Environment.NewLine)
            s = TxtDiag1.Text
            rtbHistory.AppendText(s & Environment.NewLine)
            str1 = TxtDiag2.Text
            If str1.Length > 0 Then rtbHistory.AppendText(str1 & Environment.NewLine)
            str1 = TxtDiag3.Text
            If str1.Length > 0 Then rtbHistory.AppendText(str1 & Environment.NewLine)

            s = GetLocalString("Notes")
            rtbHistory.AppendText(s & Environment.NewLine)
            s = TxtNotes.Text & vbCrLf
            rtbHistory.AppendText(s & Environment.NewLine)

            ' Records where the Consultations heading starts so only that heading is made bold.
            iNewline = rtbHistory.TextLength

            s = GetLocalString("Consultations")
            rtbHistory.AppendText(s.ToUpper & Environment.NewLine)
            rtbHistory.Select(iNewline, s.Length)
            rtbHistory.SelectionFont = New Font(rtbHistory.SelectionFont, FontStyle.Bold)
            ' Starts at nSymenexCtr, which is 0 unless changed, so every filtered consultation is
            ' listed and numbered from 1.
            For i = nSymenexCtr To dvSymenex.Count - 1
                s = GetLocalString("Consultation") & " " & (i + 1).ToString & vbCrLf
                rtbHistory.AppendText(s & Environment.NewLine)
                str1 = FormatDateTime(dvSymenex(i)("Date").ToString, DateFormat.ShortDate)
                str1 = str1 & " " & FormatDateTime(dvSymenex(i)("Time").ToString, DateFormat.ShortTime)
                rtbHistory.AppendText(str1 & Environment.NewLine)

                s = GetLocalString("Remedies")
                rtbHistory.AppendText(s & Environment.NewLine)
                str1 = dvSymenex(i)("Rx prescribed").ToString & ": " & GetLocalString(dvSymenex(i)("Potency").ToString)
                str1 = str1 & ": " & GetLocalString(dvSymenex(i)("Frequency").ToString)
                ' The two ": " separators alone are four characters, so a remedy line is added
                ' only when its parts contribute text beyond them.
                If str1.Length > 4 Then rtbHistory.AppendText(str1 & Environment.NewLine)

                str1 = dvSymenex(i)("Rx prescribed 2").ToString & ": " & GetLocalString(dvSymenex(i)("Potency 2").ToString)
                str1 = str1 & ": " & GetLocalString(dvSymenex(i)("Frequency 2").ToString)
                If str1.Length > 4 Then rtbHistory.AppendText(str1 & Environment.NewLine)

                str1 = dvSymenex(i)("Rx prescribed 3").ToString & ": " & GetLocalString(dvSymenex(i)("Potency 3").ToString)
                str1 = str1 & ": " & GetLocalString(dvSymenex(i)("Frequency 3").ToString)
                If str1.Length > 4 Then rtbHistory.AppendText(str1 & Environment.NewLine)

                s = GetLocalString("Case Notes")
                rtbHistory.AppendText(s & Environment.NewLine)
                str1 = dvSymenex(i)("Case Notes").ToString
                ' The Case Notes column holds either a path to an RTF file, whose plain text is
                ' appended, or the notes text itself.
                If IO.File.Exists(str1) Then
                    txtCaseNotes.LoadFile(str1, RichTextBoxStreamType.RichText)
                    str1 = txtCaseNotes.Text
                    rtbHistory.AppendText(str1 & Environment.NewLine)
                Else
                    s = str1
                    rtbHistory.AppendText(s & Environment.NewLine)
                End If
                str1 = GetLocalString("Wellbeing") & ": " & GetLocalString(dvSymenex(i)("Wellbeing").ToString)
                rtbHistory.AppendText(str1 & Environment.NewLine)

                str1 = GetLocalString("Confidence") & ": " & GetLocalString(dvSymenex(i)("Confidence").ToString)
                rtbHistory.AppendText(str1 & Environment.NewLine)
            Next

            ' The viewer receives the history as a file path. The file is deleted once its modal
            ' dialog closes.
            rtbHistory.SaveFile(sAppPath & "Patient history.rtf", RichTextBoxStreamType.RichText)

            f.sFilename = sAppPath & "Patient history.rtf"
            f.Controls.Add(toolHistory)
            f.ShowDialog()
            File.Delete(sAppPath & "Patient history.rtf")
        Catch ex As Exception
            s = ex.Message
            MsgBox(s, MsgBoxStyle.OkOnly, ex.Source)
        Finally
            ' Resets the print offset and disposes the viewer, toolbar and both rich text boxes,
            ' whichever were created.
            nPrintFrom = 0
            If f IsNot Nothing Then f.Dispose()
            If toolHistory IsNot Nothing Then toolHistory.Dispose()
            If txtCaseNotes IsNot Nothing Then txtCaseNotes.Dispose()
            If rtbHistory IsNot Nothing Then rtbHistory.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Prepares a history print. It resets the page counters, reloads the filtered consultations,
    ''' and fills a fresh rtbCopy with plain text for PrintPage to lay out.
    ''' </summary>
    Private Sub PrintDocument2_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument2.BeginPrint
        PrintDocument2.DefaultPageSettings.Landscape = False
        nSymenexPage = 0
        nSymenexCtr = 0

        Dim s As String = "SELECT Patient.*, Consultation.* FROM Consultation INNER JOIN (Patient INNER JOIN [athena active patient] ON Patient.[unique id] = [athena active patient].[patient id]) ON Consultation.[Unique Id] = [athena active patient].[consultation id];"
        dvSymenex = FillDataView(s, oleConn)
        dvSymenex.RowFilter = "[Patient.Unique ID] = " & CInt(LvPatient.SelectedItems(0).SubItems(2).Text)
        dvSymenex.Sort = "[Date], [Time]"
        rtbCopy = New RichTextBoxEx()


        Try
            Dim i As Integer
            Dim str1 As String
            str1 = ""
            s = ""


            Dim r1 As RichTextBoxEx = New RichTextBoxEx()
            For i = 0 To 14
                Select Case i
                    Case 0
                        s = GetLocalString("ID")
                        str1 = TxtSSID.Text
                    Case 1
                        s = GetLocalString("First name")
                        str1 = TxtFirstName.Text
                    Case 2
                        s = GetLocalString("Last name")
                        str1 = TxtLastName.Text
                    Case 3
                        s = GetLocalString("Title")
                        str1 = TxtOtherName.Text
                    Case 4
                        s = GetLocalString("Address")
                        str1 = TxtAddressLine1.Text
                    Case 5
                        s = ""
                        str1 = TxtAddressLine2.Text
                    Case 6
                        s = GetLocalString("City")
                        str1 = TxtCity.Text
                    Case 7
                        s = GetLocalString("Postcode")
                        str1 = Txtzip.Text
                    Case 8
                        s = GetLocalString("Country")
                        str1 = TxtCountry.Text
                    Case 9
                        s = GetLocalString("Phone")
                        str1 = TxtPhone.Text
                    Case 10
                        s = GetLocalString("Mobile/Cell")
                        str1 = TxtMobile.Text
                    Case 11
                        s = GetLocalString("Email")
                        str1 = TxtEmail.Text
                    Case 12
                        s = GetLocalString("Gender")
                        str1 = CmbSex.Text
                    Case 13
                        s = GetLocalString("Date of Birth")
                        str1 = FormatDateTime(UcDate1.dReturn, DateFormat.ShortDate)
                    Case 14
                        s = GetLocalString("Occupation")
                        str1 = TxtOccupation.Text
                End Select
                rtbCopy.AppendText(s & vbTab)
                rtbCopy.AppendText(str1 & vbCrLf)
            Next

            rtbCopy.AppendText("Diagnosis" & vbCrLf)
            rtbCopy.AppendText(TxtDiag1.Text & vbCrLf)
            str1 = TxtDiag2.Text
            rtbCopy.AppendText(str1 & vbCrLf)
            str1 = TxtDiag3.Text
            rtbCopy.AppendText(str1 & vbCrLf)

            rtbCopy.AppendText(GetLocalString("Notes") & vbCrLf)
            rtbCopy.AppendText(TxtNotes.Text & vbCrLf)

            rtbCopy.AppendText(GetLocalString("Consultations") & vbCrLf)
            For i = nSymenexCtr To dvSymenex.Count - 1
                s = dvSymenex(i)("Case Notes").ToString
                ' When Case Notes names an existing file, its text replaces the path and every
                ' "Document1" in it is removed. Otherwise the column text is used as it is.
                If IO.File.Exists(s) Then
                    r1.LoadFile(s)
                    r1.SelectAll()
                    s = (r1.SelectedText).Replace("Document1", "")
                End If
                rtbCopy.AppendText(GetLocalString("Consultation") & " " & CStr(i + 1) & vbCrLf)
                rtbCopy.AppendText(GetLocalString("Date") & vbTab)
                str1 = FormatDateTime(dvSymenex(i)("Date").ToString, DateFormat.ShortDate)
                rtbCopy.AppendText(str1 & vbTab)
                str1 = FormatDateTime(dvSymenex(i)("Time").ToString, DateFormat.ShortTime)
                rtbCopy.AppendText(str1 & vbCrLf)
                rtbCopy.AppendText(GetLocalString("Remedies") & vbCrLf)

                str1 = dvSymenex(i)("Rx prescribed").ToString & ": " & dvSymenex(i)("Potency").ToString
                ' The ": " separator is two characters, so a remedy line is appended only when the
                ' remedy or its potency has text.
                If str1.Length > 2 Then rtbCopy.AppendText(str1 & vbCrLf)

                str1 = dvSymenex(i)("Rx prescribed 2").ToString & ": " & dvSymenex(i)("Potency 2").ToString
                If str1.Length > 2 Then rtbCopy.AppendText(vbTab & str1 & vbCrLf)
                str1 = dvSymenex(i)("Rx prescribed 3").ToString & ": " & dvSymenex(i)("Potency 3").ToString
                If str1.Length > 2 Then rtbCopy.AppendText(vbTab & str1 & vbCrLf)

                rtbCopy.AppendText(vbCrLf & GetLocalString("Case Notes") & vbCrLf)
                rtbCopy.AppendText(s & vbCrLf & vbCrLf)

                str1 = GetLocalString("Wellbeing")
                rtbCopy.AppendText(str1 & vbTab)
                str1 = dvSymenex(i)("Wellbeing").ToString
                rtbCopy.AppendText(str1 & vbCrLf)

                str1 = GetLocalString("Confidence")
                rtbCopy.AppendText(str1 & vbTab)
                str1 = dvSymenex(i)("Confidence").ToString
                rtbCopy.AppendText(str1 & vbCrLf & vbCrLf)
            Next

            ' Selecting everything makes SelectionStart plus SelectionLength the end offset that
            ' PrintPage prints up to.
            rtbCopy.SelectAll()

        Catch ex As Exception
        Finally
            ' Starts the first page at character 0.
            nPrintFrom = 0
        End Try
    End Sub

    ''' <summary>
    ''' Lays out rtbCopy from nPrintFrom up to the end of the selection. The returned value becomes
    ''' the next page's start, and another page is requested while it falls short of the end.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        nPrintFrom = rtbCopy.FormatRange(False, e, nPrintFrom, (rtbCopy.SelectionStart + rtbCopy.SelectionLength), 0)
        If (nPrintFrom < (rtbCopy.SelectionStart + rtbCopy.SelectionLength)) Then
            e.HasMorePages = True
            nSymenexPage += 1
        Else
            e.HasMorePages = False
        End If
    End Sub

    Private Sub PrintDocument2_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument2.EndPrint
        ' Ends the layout run and empties the print text once printing finishes.
        rtbCopy.FormatRangeDone()
        rtbCopy.Clear()
    End Sub

End Class
