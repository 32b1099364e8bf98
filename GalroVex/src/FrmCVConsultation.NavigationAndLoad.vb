' Edits a single consultation visit of a patient. Load fills every combo box from its lookup
' table, builds the rich-text editor, and then either blanks the fields for a new entry or shows
' the visit CurrentID. Edits are tracked through RecordChanged, which is assigned Loaded, so
' changes made while the form is still loading do not count. The next and previous buttons compare
' each control's Text with the baseline kept in its Tag, offer to save, and then move through the
' patient's visits ordered by date and time. Repertorise saves the visit, records it as the
' current patient, and hands control to fDRAVIRIO.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.IO

Partial Public Class FrmCVConsultation
    Inherits System.Windows.Forms.Form

    Private Sub BtnBrowse_Click(sender As Object, e As EventArgs) Handles BtnBrowse.Click
        Dim ofd As New OpenFileDialog()
        ofd.InitialDirectory = sAppPath & "Cases"
        ofd.Filter = "Image files|*.bmp;*.png;*.jpg;*.tiff|All files|*.*"

        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim fname As String = ofd.FileName
            ' dest keeps the chosen file name but swaps its folder for the Cases folder, so
            ' C:\Pics\a.jpg becomes the Cases folder's a.jpg.
            Dim dest As String = fname.Replace(System.IO.Path.GetDirectoryName(fname), ofd.InitialDirectory)

            ' If the image is not already in the Cases folder, copy it there under a free name.
            If Not System.IO.Path.GetDirectoryName(fname).Contains(ofd.InitialDirectory) Then
                Dim nr As String
                Dim i As Integer = 0
                While System.IO.File.Exists(dest)
                    i += 1
                    nr = i.ToString
                    ' Each clash inserts a counter before the extension, so a.jpg is tried as
                    ' a.1.jpg, then a.2.jpg, until an unused name is found.
                    dest = fname.Replace(System.IO.Path.GetDirectoryName(fname), ofd.InitialDirectory).Replace(System.IO.Path.GetExtension(fname), "." & nr & System.IO.Path.GetExtension(fname))
                End While
                System.IO.File.Copy(fname, dest)
            End If
            ' Only the bare file name is kept in the text box, and that name is what the image
            ' display call receives.
            TxtImageFileName.Text = System.IO.Path.GetFileName(dest)
            modGlobal.DisplayImage(Image1, TxtImageFileName.Text, Panel1)


            ' The record is flagged as changed only once the form has finished loading.
            RecordChanged = Loaded
        End If

    End Sub
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Dim ans As MsgBoxResult
        Dim ctl As Control

        If RecordChanged Then
            ans = MsgBox(GetLocalString("Are you sure you want to exit without saving?"), MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo)
            If (ans = MsgBoxResult.Yes) Then
                For Each ctl In Me.Controls
                    ' Option Compare Text makes the prefix test case-insensitive, so controls
                    ' named Txt… and Cmb… match. Copying Text into Tag makes the current values
                    ' the new baseline, so later change checks see nothing to save.
                    If ctl.Name.Length > 3 AndAlso ctl.Name.Substring(0, 3) = "txt" Or ctl.Name.Substring(0, 3) = "cmb" Then
                        ctl.Tag = ctl.Text
                    End If
                Next
                RecordChanged = False
                Me.Close()
            End If
        Else
            Me.Close()
        End If

    End Sub

    Private Sub BtnNextVisit_Click(sender As Object, e As EventArgs) Handles BtnNextVisit.Click
        Dim ctl As Control
        Dim ans As MsgBoxResult
        Dim i As Integer

        ' Any runtime error jumps to LocalError, which reports it and leaves the form as it is.
        On Error GoTo LocalError

        ' Unsaved edits are found by comparing each txt/cmb control's Text with the baseline held
        ' in its Tag.
        For Each ctl In Me.Controls
            If ctl.Name.Length > 3 Then
                If ctl.Name.Substring(0, 3) = "txt" Then
                    If Not ctl.Tag = ctl.Text Then RecordChanged = Loaded
                End If
            End If
            If ctl.Name.Length > 3 Then
                If ctl.Name.Substring(0, 3) = "cmb" Then
                    If Not ctl.Tag = ctl.Text Then RecordChanged = Loaded
                End If
            End If
        Next

        ' Trial users are never asked to save. Cancel aborts the move and leaves the edited fields
        ' untouched, while No discards the edits and moves on.
        If RecordChanged And Not bIsTrial Then
            ans = MsgBox(GetLocalString("Current Record Changed. Do you want to save it?"), MsgBoxStyle.YesNoCancel)
            If (ans = MsgBoxResult.Yes) Then
                SaveVisit()
            Else
                If ans = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If
        End If

        ' Lists the IDs of this patient's visits in date then time order. The ID alias is what the
        ' search loop below reads.
        strSQL = "select [unique id] as ID, Consultation.Date from Consultation,[athena active patient] where Consultation.[unique id]=[athena active patient].[consultation id] and [patient id]=" & PatientID & " ORDER BY Consultation.Date, Consultation.Time;"
        ' Fields are cleared before Display so values from the current visit cannot linger in the
        ' next one.
        For Each ctl In Me.Controls
            If ctl.Name.Length > 3 Then
                If ctl.Name.Substring(0, 3) = "txt" Then ctl.Text = ""
            End If
            If ctl.Name.Length > 3 Then
                If ctl.Name.Substring(0, 3) = "cmb" Then CType(ctl, ComboBox).SelectedIndex = -1
            End If
        Next
        dv = FillDataView(strSQL, oleConn)

        ' If CurrentID is not found, the loop ends with i equal to dv.Count. With three visits and
        ' CurrentID at index 1, i is 1 and index 2 is shown. At index 2 the else branch runs; if
        ' CurrentID is missing, i is 3 and the fields stay blank.
        For i = 0 To dv.Count - 1
            If dv.Item(i).Item("ID") = CurrentID Then
                Exit For
            End If
        Next i
        If (i < dv.Count - 1) Then
            Display(dv.Item(i + 1).Item("ID"))
            BtnPrevious.Enabled = True ' <- prev is obviously always true
        Else
            ' The fields were cleared above, so the current visit is shown again as stored.
            If i < dv.Count Then Display(CurrentID)
            ' The redisplayed visit matches what is stored, so it starts out unchanged.
            RecordChanged = False
            MsgBox(GetLocalString("No Next Visit found."))
        End If

        Exit Sub

LocalError:
        MsgBox(Err.Number & " " & Err.Description & " (in Next Visit Click function)", , Err.Source)
    End Sub
    Private Sub BtnPrevious_Click(sender As Object, e As EventArgs) Handles BtnPrevious.Click
        Dim ctl As Control
        Dim ans As MsgBoxResult
        Dim i As Integer

        On Error GoTo LocalError

        For Each ctl In Me.Controls
            If ctl.Name.Length > 3 Then
                If ctl.Name.Substring(0, 3) = "txt" Then
                    If Not ctl.Tag = ctl.Text Then RecordChanged = Loaded
                End If
            End If
            If ctl.Name.Length > 3 Then
                If ctl.Name.Substring(0, 3) = "cmb" Then
                    If Not ctl.Tag = ctl.Text Then RecordChanged = Loaded
                End If
            End If
        Next

        If RecordChanged And Not bIsTrial Then
            ans = MsgBox(GetLocalString("Current Record Changed. Do you want to save it?"), MsgBoxStyle.YesNoCancel)
            If (ans = MsgBoxResult.Yes) Then
                SaveVisit()
            Else
                If ans = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If
        End If

        ' Uses the same date/time order as the next-visit query, so the two buttons step through
        ' the same sequence.
        strSQL = "select [unique id] as ID from Consultation,[athena active patient] where Consultation.[unique id]=[athena active patient].[consultation id] and [patient id]=" & PatientID & " order by Date,Time"

        For Each ctl In Me.Controls
            If ctl.Name.Length > 3 Then
                If ctl.Name.Substring(0, 3) = "txt" Then ctl.Text = ""
            End If
            If ctl.Name.Length > 3 Then
                If ctl.Name.Substring(0, 3) = "cmb" Then
                    CType(ctl, ComboBox).SelectedIndex = -1
                End If
            End If
        Next
        dv = FillDataView(strSQL, oleConn)

        For i = 0 To dv.Count - 1
            If dv.Item(i).Item("ID") = CurrentID Then
                Exit For
            End If
        Next i

        ' An unfound CurrentID leaves i at dv.Count. With three visits that is 3, so the last
        ' visit (index 2) is shown. With no visits at all, i is 0 and CurrentID is redisplayed.
        If i > 0 Then
            Display(dv.Item(i - 1).Item("ID"))
            BtnNextVisit.Enabled = True 'Next by definition
        Else
            Display(CurrentID)
            RecordChanged = False
            MsgBox(GetLocalString("No Previous Visit found."))
        End If

        Exit Sub

LocalError:
        MsgBox(Err.Number & " " & Err.Description & " (in Previous Visit Click function)", , Err.Source)
    End Sub
    ''' <summary>
    ''' Save, look up the visit's repertorisation file, register it in [Current Patient], then close
    ''' this form and open the chart.
    ''' </summary>
    Private Sub BtnRepertorise_Click(sender As Object, e As EventArgs) Handles BtnRepertorise.Click
        Try
            Dim CurrRep As String = ""

            If Not bIsTrial Then SaveVisit() ' never save if it's a trial user

            'Save current repertorisation
            strSQL = "select [Repertorisation File Name] from Consultation where [Unique Id]=" & CurrentID
            dv = FillDataView(strSQL, oleConn)
            If Not IsDBNull(dv.Item(0).Item("Repertorisation File Name")) Then CurrRep = CType(dv.Item(0).Item("Repertorisation File Name"), String)
            ' A stored value with no file-name part, such as a path ending in a separator, is
            ' treated as no file at all.
            If CurrRep.Length > 0 AndAlso Path.GetFileName(CurrRep) = "" Then
                CurrRep = ""
            End If

            'Point database at appropriate repertorisation
            ExecuteNonQuery("Delete from [Current patient]")
            Dim sSQL As New System.Text.StringBuilder

            ' CurrRep starts as an empty string, so the empty case builds the default name.
            ' PatientID 12, CurrentID 40 and name "A B" give Cases\12.40.A.B.<date as
            ' dd.MM.yyyy>.cdt.
            If Not IsNothing(CurrRep) Then
                If CurrRep.Length = 0 Then
                    CurrRep = ApplicationFolder & "Cases\" & PatientID.ToString & "." & CurrentID.ToString & "." & TextName.Text.Replace(" ", ".") & "." & Format(UcDateCtl1.dReturn, "dd.MM.yyyy") & ".cdt"
                End If
            Else
                CurrRep = ApplicationFolder & "Cases\" & PatientID.ToString & "." & CurrentID.ToString & "." & TextName.Text.Replace(" ", ".") & "." & Format(UcDateCtl1.dReturn, "dd.MM.yyyy") & ".cdt"
            End If

            Try
                sSQL.Append("INSERT INTO [Current Patient] ([Patient Unique ID], [Visit Unique ID], [Rep File Name]")

                sSQL.Append(") VALUES (")
                ' Double quotes inside the path are doubled so the value stays a single quoted SQL
                ' literal.
                sSQL.Append(PatientID & ", " & CurrentID & ", """ & CurrRep.Replace("""", """""") & """)")
            Catch
                MsgBox(GetLocalString("The case name and location may be too long to save.  Try a shorter name or another, shorter location."))
            End Try
            ExecuteNonQuery(sSQL.ToString)

            'Show the repertorisation
            PictureBox1.Image = Nothing
            PictureBox1.Refresh()

            'Display the Repertorisation Chart
            Try
                ' The method keeps running after Close, so the hand-off below still happens.
                Me.Close()
                Dim c As String = CurrRep

                fDRAVIRIO.Setparams(c)
                fM.bShowingRepChart = True

            Catch ex As Exception
                MessageBox.Show(ex.Message)

            End Try

            fDRAVIRIO.TabControl3.TabPages(1).Enabled = True
            ' Packs both ids as "12|40" into the panel's Tag before LoadPnlVisits is called.
            fDRAVIRIO.PnlVisits.Tag = PatientID & "|" & CurrentID

            fDRAVIRIO.LoadPnlVisits()
            fDRAVIRIO.PnlVisits.Refresh()

            fDRAVIRIO.TabControl3.SelectTab(1)
            fDRAVIRIO.Show()

            fM.Hide()

            ' The shared connection is closed once the hand-off is done.
            If oleConn.State = ConnectionState.Open Then oleConn.Close()
        Catch
            MsgBox(Err.Number & " " & Err.Description & " (in Repertorise click function)", , Err.Source)
        End Try
    End Sub

    ''' <summary>
    ''' After saving, the baselines are reset and RecordChanged is cleared, so the cancel handler
    ''' closes the form without asking.
    ''' </summary>
    Private Sub BtnSaveVisit_Click(sender As Object, e As EventArgs) Handles BtnSaveVisit.Click
        SaveVisit()
        IsNewEntry = False
        Dim ctl As Control
        For Each ctl In Me.Controls
            If ctl.Name.Length > 3 AndAlso ctl.Name.Substring(0, 3) = "txt" Or ctl.Name.Substring(0, 3) = "cmb" Then
                ctl.Tag = ctl.Text
            End If
        Next
        RecordChanged = False
        BtnCancel_Click(BtnCancel, New System.EventArgs)
    End Sub
    ''' <summary>
    ''' Any date edit marks the record changed, but only once Loaded is set.
    ''' </summary>
    Private Sub Date_Renamed_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        RecordChanged = Loaded
    End Sub
    Private Sub FrmConsultation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Now disable the save buttons for the Trial version
        BtnSaveVisit.Enabled = Not bIsTrial

        Call SetLocalText(Me)
        ' The shared connection must be open before the schema query below.
        If oleConn.State <> ConnectionState.Open Then oleConn.Open()

        Dim dtTablesList As DataTable
        Dim sCurrSym As String

        'Check that the Remedy table exists
        dtTablesList = oleConn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        Dim dvTab As New DataView(dtTablesList)
        If dvTab.Count > 0 Then
            dvTab.Sort = "table_name"
            If dvTab.Find("Remedy") > -1 Then
                oleConn.Close()
                ' The connection is closed at this point only when a Remedy table exists.
                bHasRemedyTable = True 'This allows the queries to include Remedy and fill the appropriate fields at the end
            End If
        End If

        ' The currency symbol is shown beside the fee field.
        sCurrSym = GetCurrencySymbol()
        Text1.Text = sCurrSym
        FirstTime = True
        'Load the combo boxes of the Main Screen

        'Read Frequency Values into combobox.
        FillCombo(CmbFrequency, "Frequency", "Select * from Frequency", True)

        'Read Potency Values into Combobox
        FillCombo(CmbPotency, "Potency", "Select * from Potency", True)

        'Read Prescription Values into Combobox
        FillRxCombo(CmbRxPrescribed, "Abbreviation", "Select * from Remedies ORDER BY Abbreviation", False)

        'Read Frequency Values into combobox.
        FillCombo(CmbFre2, "Frequency", "Select * from Frequency", False)

        'Read Potency Values into Combobox
        FillCombo(CmbPot2, "Potency", "Select * from Potency", False)

        'Read Prescription Values into Combobox
        FillRxCombo(CmbRx2, "Abbreviation", "Select * from Remedies ORDER BY Abbreviation", False)

        'Read Frequency Values into combobox.
        FillCombo(CmbFre3, "Frequency", "Select * from Frequency", False)
        'Read Potency Values into Combobox
        FillCombo(CmbPot3, "Potency", "Select * from Potency", False)

        'Read Prescription Values into Combobox
        FillRxCombo(CmbRx3, "Abbreviation", "Select * from Remedies ORDER BY Abbreviation", False)

        'Read Settings Values into Combobox
        FillCombo(CmbSetting, "Settings", "Select * from Settings", True)

        FillCombo(CmbWellbeing, "outcome", "Select * from outcomes", True)
        FillCombo(CmbConfidence, "Confidence", "Select * from Confidence", True)
        ' Hering uses the overload with an extra column argument, and its rows are also kept in
        ' dvh.
        FillCombo(CmbHering, "ID", "Hering", "Select * from Hering Order by ID;", True)
        dvh = FillDataView("select * from Hering Order by ID;", oleConn)

        ' Only existing visits need the first/last record links.
        If Not IsNewEntry Then
            'Get the links to the first and last record for each patient
            GetFirstandLastRecord()
        End If

        UcDateCtl1.Setcolour(System.Drawing.Color.White)
        UcDateCtl1.SetDate(Now, 0, 100)
        DateTimePicker2.Value = Now

        'Adding RichTextBox Widget

        RichTextView1 = New RichTextBoxEx
        RichTextView1.ShortcutsEnabled = True
        ' The toolbar is built around the rich-text box so that its buttons act on that editor.
        ToolStrip1 = New Toolbar.ConsultationToolBar(RichTextView1)
        ToolStrip1.Name = "toolStrip1"
        PnlWidget.Controls.Add(ToolStrip1)

        ToolStrip1.Dock = System.Windows.Forms.DockStyle.Top

        RichTextView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' The editor sits just below the toolbar and fills the rest of the panel. Its bottom, left
        ' and right anchors let it stretch with the panel.
        RichTextView1.Location = New System.Drawing.Point(0, ToolStrip1.Height)
        RichTextView1.Size = New System.Drawing.Size(PnlWidget.Width, PnlWidget.Height - ToolStrip1.Height)


        PnlWidget.Controls.Add(RichTextView1)

        ' *****************************************************************************
        ' If IsNewEntry is true, then code from NewRecord :
        ' *****************************************************************************
        If IsNewEntry Then

            'Code goes here to fill the Consultation Fields with default values

            CmbFrequency.SelectedIndex = -1
            CmbFrequency.Text = "" 'first area ahead

            CmbPotency.SelectedIndex = -1
            CmbPotency.Text = "" 'Second area ahead

            CmbRxPrescribed.SelectedIndex = -1
            CmbRxPrescribed.Text = ""

            CmbFre2.SelectedIndex = -1
            CmbFre2.Text = "" 'first area ahead

            CmbPot2.SelectedIndex = -1
            CmbPot2.Text = "" 'Second area ahead

            CmbRx2.SelectedIndex = -1
            CmbRx2.Text = ""

            CmbFre3.SelectedIndex = -1
            CmbFre3.Text = "" 'first area ahead

            CmbPot3.SelectedIndex = -1
            CmbPot3.Text = "" 'Second area ahead

            CmbRx3.SelectedIndex = -1
            CmbRx3.Text = ""
            CmbSetting.SelectedIndex = -1
            CmbSetting.Text = "" 'fourth area ahead
            CmbWellbeing.SelectedIndex = -1
            CmbWellbeing.Text = "" 'third area ahead
            TxtOtherRx.Text = ""
            TxtFeeCharged.Text = ""
            TxtHeight.Text = ""
            TxtWeight.Text = ""
            TxtBloodPressure.Text = ""
            TxtCaseFile.Text = ""
            CmbSetting.Text = "" 'fourth area ahead
            Image1.Image = Nothing
            TxtImageFileName.Text = ""
            PictureBox1.Image = Nothing
            CmbHering.SelectedIndex = -1
            CmbHering.Text = ""
            CmbConfidence.SelectedIndex = -1
            CmbConfidence.Text = ""

            ' RecordChanged takes whatever Loaded is at this moment, since Loaded is set only at
            ' the end of this handler.
            RecordChanged = Loaded
            BtnPrevious.Enabled = False
            BtnNextVisit.Enabled = False
            ' The query result is stored in dvTab and used no further in this handler.
            strSQL = "Select * from Consultation where [unique id]=" & CurrentID

            dvTab = FillDataView(strSQL, oleConn)

        Else
            ' An existing visit is loaded from the database by its id.
            Display(CurrentID)

        End If

        ' A pending case file name is used once and then cleared, so the next opening of the form
        ' does not reuse it.
        If sRepFile.Length > 0 Then
            TxtCaseFile.Text = sRepFile
        End If
        sRepFile = ""

        ' Each label is right-aligned 2 pixels left of its control. A combo at Left 200 with a
        ' 60-wide label puts the label at 138.
        Label7.Left = CmbRxPrescribed.Left - Label7.Width - 2
        Label2.Left = CmbPotency.Left - Label2.Width - 2
        Label13.Left = CmbFrequency.Left - Label13.Width - 2
        Label14.Left = CmbSetting.Left - Label14.Width - 2
        Label5.Left = DateTimePicker2.Left - Label5.Width - 2

        ' Set last, so change handlers that fire during loading leave RecordChanged False.
        Loaded = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
    End Sub

End Class
