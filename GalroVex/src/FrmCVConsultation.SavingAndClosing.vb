' Saving, lookup and closing logic for the consultation form. SaveVisit writes the form's fields
' to the Consultation table with SQL text built in pieces. It then stores the case notes as an RTF
' file and saves that file's path in the record. It also takes a Tag snapshot of the txt/cmb
' controls, which the Closing handler later compares with their current text to decide whether to
' offer a save. FillRxCombo and GetFirstandLastRecord both overwrite the shared dv view, and the
' Families button reads its first row, so which query last filled dv decides what that button
' sees.
Option Compare Text
Option Explicit On
Imports System.IO
Imports Microsoft.Win32
Imports System.Text
Partial Public Class FrmCVConsultation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Doubles every occurrence of the chosen delimiter so the value can sit inside a SQL literal
    ''' quoted with that same character, e.g. it's with "'" becomes it''s and 5"10 with """" becomes
    ''' 5""10; Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function SqlEscape(ByVal value As String, ByVal quote As String) As String
        If value Is Nothing Then Return value
        Return value.Replace(quote, quote & quote)
    End Function

#Region "Saves the visit details"
    ''' <summary>
    ''' Builds an INSERT for a new visit or an UPDATE for an existing one, saves the rich text notes
    ''' to disk, and records the file path in the row.
    ''' </summary>
    Private Sub SaveVisit()

        'this sub saves the text entered at the details screen to the case notes field

        On Error GoTo err_save
        Dim SB As New Text.StringBuilder
        ' Progress counter shown in the error message; the new-entry branch adds 10000 first and
        ' the end adds 1000, so a value of 10001 or more points into the insert branch, and values
        ' near 1000 mean the update branch had already finished.
        Dim Track As Integer = 1
        Dim sPath As String
        Dim i As Integer

        If IsNewEntry = True Then
            Track += 10000
            ' The id is fetched before anything is written so the INSERT, the RTF file name and
            ' the patient link row all use the same number.
            CurrentID = GetAvailableValue("unique id", "Select * from consultation")
            Track = Track + 1
            ' The column list and the VALUES list are built in the same order with the same
            ' emptiness tests; any field added to one must be added to the other in the same
            ' place, or the counts stop matching.
            SB.Append("INSERT INTO Consultation ([Unique id]")
            Track = Track + 1
            If Len(TxtOtherRx.Text) > 0 Then SB.Append(", [other rx]")
            Track = Track + 1
            If Len(TxtFeeCharged.Text) > 0 Then SB.Append(", Fee")
            Track = Track + 1
            If Len(TxtImageFileName.Text) > 0 Then SB.Append(", [Image]")
            Track = Track + 1
            If Len(TxtHeight.Text) > 0 Then SB.Append(", Height")
            Track = Track + 1
            If Len(TxtWeight.Text) > 0 Then SB.Append(", Weight")
            Track = Track + 1
            If Len(TxtBloodPressure.Text) > 0 Then SB.Append(", [blood pressure]")
            Track = Track + 1
            If CmbSetting.Text.Length > 0 Then SB.Append(", setting")
            Track = Track + 1
            If Len(CmbRxPrescribed.Text) > 0 Then SB.Append(", [Rx Prescribed]")
            Track = Track + 1
            If Len(CmbPotency.Text) > 0 Then SB.Append(", Potency")
            Track = Track + 1
            If Len(CmbFrequency.Text) > 0 Then SB.Append(", Frequency")
            Track = Track + 1
            If Len(CmbWellbeing.Text) > 0 Then SB.Append(", Wellbeing")
            Track = Track + 1
            If Len(CmbRx2.Text) > 0 Then SB.Append(", [Rx prescribed 2]")
            Track = Track + 1
            If Len(CmbPot2.Text) > 0 Then SB.Append(", [Potency 2]")
            Track = Track + 1
            If Len(CmbFre2.Text) > 0 Then SB.Append(", [Frequency 2]")
            Track = Track + 1
            If Len(CmbRx3.Text) > 0 Then SB.Append(", [Rx Prescribed 3]")
            Track = Track + 1
            If Len(CmbPot3.Text) > 0 Then SB.Append(", [Potency 3]")
            Track = Track + 1
            If Len(CmbFre3.Text) > 0 Then SB.Append(", [Frequency 3]")
            Track = Track + 1
            If Len(CmbConfidence.Text) > 0 Then SB.Append(", [Confidence]")
            Track = Track + 1
            If Len(CmbHering.Text) > 0 Then SB.Append(", [Hering]")
            Track = Track + 1
            If TxtCaseFile.TextLength > 0 Then SB.Append(", [Repertorisation File Name]")
            Track = Track + 1
            SB.Append(", [Date]")
            Track = Track + 1
            SB.Append(", [Time]")
            Track = Track + 1


            SB.Append(") VALUES (")
            Track = Track + 1
            SB.Append(CurrentID)
            Track = Track + 1
            If Len(TxtOtherRx.Text) > 0 Then SB.Append(", """ & SqlEscape(TxtOtherRx.Text, """") & """")
            Track = Track + 1
            ' Val reads the leading number and Str always writes it with a dot, so "12.5x" is
            ' stored as 12.5 whatever the regional decimal separator; anything Val cannot read
            ' becomes 0.
            If Len(TxtFeeCharged.Text) > 0 Then SB.Append(", " & Str(Val(TxtFeeCharged.Text)) & "")
            Track = Track + 1
            ' Image is quoted with single quotes and the others with double quotes; each SqlEscape
            ' call doubles only the delimiter its own literal uses.
            If Len(TxtImageFileName.Text) > 0 Then SB.Append(", '" & SqlEscape(TxtImageFileName.Text, "'") & "'")
            Track = Track + 1
            If Len(TxtHeight.Text) > 0 Then SB.Append(", """ & SqlEscape(TxtHeight.Text, """") & """")
            Track = Track + 1
            If Len(TxtWeight.Text) > 0 Then SB.Append(", """ & SqlEscape(TxtWeight.Text, """") & """")
            Track = Track + 1
            If Len(TxtBloodPressure.Text) > 0 Then SB.Append(", """ & SqlEscape(TxtBloodPressure.Text, """") & """")
            Track = Track + 1
            If CmbSetting.Text.Length > 0 Then SB.Append(", """ & SqlEscape(GetUKString(CmbSetting.Text), """") & """")
            Track = Track + 1
            If Len(CmbRxPrescribed.Text) > 0 Then SB.Append(", """ & SqlEscape(CmbRxPrescribed.Text, """") & """")
            Track = Track + 1
            If Len(CmbPotency.Text) > 0 Then SB.Append(", """ & SqlEscape(GetUKString(CmbPotency.Text), """") & """")
            Track = Track + 1
            If Len(CmbFrequency.Text) > 0 Then SB.Append(", """ & SqlEscape(GetUKString(CmbFrequency.Text), """") & """")
            Track = Track + 1
            If Len(CmbWellbeing.Text) > 0 Then SB.Append(", """ & SqlEscape(GetUKString(CmbWellbeing.Text), """") & """")
            Track = Track + 1
            If Len(CmbRx2.Text) > 0 Then SB.Append(", """ & SqlEscape(CmbRx2.Text, """") & """")
            Track = Track + 1
            If Len(CmbPot2.Text) > 0 Then SB.Append(", """ & SqlEscape(GetUKString(CmbPot2.Text), """") & """")
            Track = Track + 1
            If Len(CmbFre2.Text) > 0 Then SB.Append(", """ & SqlEscape(GetUKString(CmbFre2.Text), """") & """")
            Track = Track + 1
            If Len(CmbRx3.Text) > 0 Then SB.Append(", """ & SqlEscape(CmbRx3.Text, """") & """")
            Track = Track + 1
            If Len(CmbPot3.Text) > 0 Then SB.Append(", """ & SqlEscape(GetUKString(CmbPot3.Text), """") & """")
            Track = Track + 1
            If Len(CmbFre3.Text) > 0 Then SB.Append(", """ & SqlEscape(GetUKString(CmbFre3.Text), """") & """")
            Track = Track + 1
            ' The Confidence column was added above whenever this text is non-empty, so a value
            ' must always follow, even an empty one.
            If Len(CmbConfidence.Text) > 0 Then
                Dim s As String = GetUKString(CmbConfidence.Text)
                Track = Track + 1
                ' Text longer than 20 characters is stored as an empty string rather than
                ' truncated.
                If s.Length > 20 Then s = ""
                Track = Track + 1
                SB.Append(", """ & SqlEscape(s, """") & """")
                Track = Track + 1
            End If
            If Len(CmbHering.Text) > 0 Then
                ' DataView.Find needs the Sort key set; the first space-separated word of the
                ' combo text is looked up as an ID, e.g. "3 Some text" searches for 3, and no
                ' match inserts Null.
                dvh.Sort = "ID"
                i = dvh.Find(CmbHering.Text.Split(New Char() {" "c})(0))
                Track = Track + 1
                If i > -1 Then SB.Append(", " & dvh(i)("ID")) Else SB.Append(", Null")
                Track = Track + 1
            End If
            If Len(TxtCaseFile.Text) > 0 Then SB.Append(", """ & SqlEscape(TxtCaseFile.Text, """") & """")
            Track = Track + 1
            ' The "/" in the format pattern is replaced by the regional date separator, so it is
            ' swapped back, e.g. a dot separator becomes a slash, giving the month-first #...#
            ' literal Jet expects.
            SB.Append(", #" & Format(UcDateCtl1.dReturn, "MM/dd/yyyy").Replace(dregion.DateSeparator, "/") & "#")
            Track = Track + 1
            SB.Append(", #" & Format(DateTimePicker2.Value, "HH:mm") & "#)")
            Track = Track + 1
            ExecuteNonQuery(SB.ToString)
            Track = Track + 1
            ' The file name joins the patient id, the new consultation id and TextName, so one
            ' patient's visits get distinct files.
            sPath = sDataBaseFolder & "Cases" & Path.DirectorySeparatorChar & "Patients" & Path.DirectorySeparatorChar & PatientID.ToString & "_" & CurrentID.ToString & TextName.Text & ".rtf"
            Track = Track + 1
            RichTextView1.SaveFile(sPath, RichTextBoxStreamType.RichText)
            Track = Track + 1
            SB = New Text.StringBuilder
            Track = Track + 1
            ' A second statement is needed because the path is only known after the row exists and
            ' the file is written.
            SB.Append("UPDATE Consultation")
            Track = Track + 1
            SB.Append(" " & "SET ")
            Track = Track + 1
            SB.Append("[Case notes]='" & SqlEscape(sPath, "'") & "' ")
            Track = Track + 1
            SB.Append(" where [unique id]=" & CurrentID.ToString & "")
            Track = Track + 1
            ExecuteNonQuery(SB.ToString)
            Track = Track + 1
        Else

            strSQL = "Select * from Consultation where [unique id]=" & CurrentID
            Track = Track + 1
            SB.Append("UPDATE Consultation")
            Track = Track + 1
            SB.Append(" " & "SET ")
            Track = Track + 1
            ' For an existing visit the file is written first and its path goes straight into the
            ' SET list.
            Dim sFilePath As String = sDataBaseFolder & "Cases\Patients" & Path.DirectorySeparatorChar & PatientID.ToString & "_" & CurrentID.ToString & TextName.Text & ".rtf"
            Track = Track + 1
            RichTextView1.SaveFile(sFilePath, RichTextBoxStreamType.RichText)
            Track = Track + 1
            SB.Append("[Case notes]='" & SqlEscape(sFilePath, "'") & "', ")
            Track = Track + 1
            ' Empty fields in this first group are left out, so the stored value stays as it was,
            ' while the Height and Weight fields below are cleared to Null when empty.
            If Len(TxtOtherRx.Text) > 0 Then SB.Append("[other rx]='" & SqlEscape(TxtOtherRx.Text, "'") & "', ")
            Track = Track + 1
            If Len(TxtFeeCharged.Text) > 0 Then SB.Append("[Fee]=" & Str(Val(TxtFeeCharged.Text)) & ", ")
            Track = Track + 1
            If Len(TxtImageFileName.Text) > 0 Then SB.Append("[Image]='" & SqlEscape(TxtImageFileName.Text, "'") & "', ")
            Track = Track + 1
            If Len(TxtHeight.Text) > 0 Then
                SB.Append("[Height]=""" & SqlEscape(TxtHeight.Text, """") & """, ")
            Else
                SB.Append("[Height]=Null, ")
            End If
            Track = Track + 1
            If Len(TxtWeight.Text) > 0 Then
                SB.Append("[Weight]=""" & SqlEscape(TxtWeight.Text, """") & """, ")
            Else
                SB.Append("[Weight]=Null, ")
            End If
            Track = Track + 1
            If Len(TxtBloodPressure.Text) > 0 Then SB.Append("[blood pressure]='" & SqlEscape(TxtBloodPressure.Text, "'") & "', ")
            Track = Track + 1
            If CmbSetting.Text.Length > 0 Then SB.Append("[setting]=""" & SqlEscape(GetUKString(CmbSetting.Text), """") & """, ")
            Track = Track + 1
            If Len(CmbRxPrescribed.Text) > 0 Then SB.Append("[Rx Prescribed]=""" & SqlEscape(CmbRxPrescribed.Text, """") & """, ")
            Track = Track + 1
            If Len(CmbPotency.Text) > 0 Then SB.Append("[Potency]=""" & SqlEscape(GetUKString(CmbPotency.Text), """") & """, ")
            Track = Track + 1
            If Len(CmbFrequency.Text) > 0 Then SB.Append("[Frequency]=""" & SqlEscape(GetUKString(CmbFrequency.Text), """") & """, ")
            Track = Track + 1
            If Len(CmbWellbeing.Text) > 0 Then SB.Append("[Wellbeing]=""" & SqlEscape(GetUKString(CmbWellbeing.Text), """") & """, ")
            Track = Track + 1
            ' The second and third remedy fields, Confidence and Hering are always written, so
            ' emptying them in the form clears the stored value.
            If Len(CmbRx2.Text) > 0 Then
                SB.Append("[Rx prescribed 2]=""" & SqlEscape(CmbRx2.Text, """") & """, ")
            Else
                SB.Append("[Rx Prescribed 2]='', ")
            End If
            Track = Track + 1
            If Len(CmbPot2.Text) > 0 Then
                SB.Append("[Potency 2]=""" & SqlEscape(GetUKString(CmbPot2.Text), """") & """, ")
            Else
                SB.Append("[Potency 2]='', ")
            End If
            Track = Track + 1
            If Len(CmbFre2.Text) > 0 Then
                SB.Append("[Frequency 2]=""" & SqlEscape(GetUKString(CmbFre2.Text), """") & """, ")
            Else
                SB.Append("[Frequency 2]='', ")
            End If
            Track = Track + 1
            If Len(CmbRx3.Text) > 0 Then
                SB.Append("[Rx Prescribed 3]=""" & SqlEscape(CmbRx3.Text, """") & """, ")
            Else
                SB.Append("[Rx Prescribed 3]='', ")
            End If
            Track = Track + 1
            If Len(CmbPot3.Text) > 0 Then
                SB.Append("[Potency 3]=""" & SqlEscape(GetUKString(CmbPot3.Text), """") & """, ")
            Else
                SB.Append("[Potency 3]='', ")
            End If
            Track = Track + 1
            If Len(CmbFre3.Text) > 0 Then
                SB.Append("[Frequency 3]=""" & SqlEscape(GetUKString(CmbFre3.Text), """") & """, ")
            Else
                SB.Append("[Frequency 3]='', ")
            End If
            Track = Track + 1
            If Len(CmbConfidence.Text) > 0 Then
                Dim s As String = GetUKString(CmbConfidence.Text)
                Track = Track + 1
                If s.Length > 20 Then s = ""
                Track = Track + 1
                SB.Append("[Confidence]=""" & SqlEscape(s, """") & """, ")
                Track = Track + 1
            Else
                SB.Append("[Confidence]='', ")
                Track = Track + 1
            End If
            If Len(CmbHering.Text) > 0 Then
                dvh.Sort = "ID"
                Track = Track + 1
                Dim j As Integer = dvh.Find(CmbHering.Text.Split(New Char() {" "c})(0))
                Track = Track + 1
                ' If the ID is not found, no Hering clause is appended and the stored value is
                ' left as it was.
                If j > -1 Then SB.Append("[Hering]=" & dvh(j)("ID") & ", ")
                Track = Track + 1
            Else
                SB.Append("[Hering]=Null, ")
                Track = Track + 1
            End If

            ' Every SET fragment above ends with ", ", and Time is the one clause without it, so
            ' the WHERE clause follows a complete list.
            SB.Append("[Date]=#" & Format(UcDateCtl1.dReturn, "MM/dd/yyyy").Replace(dregion.DateSeparator, "/") & "#, ")
            Track = Track + 1
            SB.Append("[Time]=#" & Format(DateTimePicker2.Value, "HH:mm") & "#")
            Track = Track + 1
            SB.Append(" where [unique id]=" & CurrentID.ToString & "")
            Track = Track + 1
            ExecuteNonQuery(SB.ToString)
            Track = Track + 1
        End If
        ' Cleared only after the statements run; an error jumps to err_save first, so a failed
        ' save still counts as unsaved at closing.
        RecordChanged = False

        ' New visits are tied to the patient through this link table, which GetFirstandLastRecord
        ' joins on.
        If IsNewEntry = True Then
            SB = New Text.StringBuilder
            Track = Track + 1
            SB.Append("INSERT INTO [athena active patient] ([patient id], [consultation id])")
            Track = Track + 1
            SB.Append(" " & "VALUES (")
            Track = Track + 1
            SB.Append(PatientID.ToString & ", " & CurrentID.ToString & ")")
            Track = Track + 1
            ExecuteNonQuery(SB.ToString)
            Track = Track + 1
        End If

        Track = Track + 1000

        Dim Controle As Control
        ' Snapshot of the saved values: each top-level control whose name starts with txt or cmb
        ' stores its text in Tag. Under Option Compare Text the prefix test ignores case, so names
        ' like TxtWeight match. The Closing handler compares against this snapshot.
        For Each Controle In Controls
            If Controle.Name.Length > 3 Then
                If Controle.Name.Substring(0, 3) = "txt" Then Controle.Tag = Controle.Text
            End If
            If Controle.Name.Length > 3 Then
                If Controle.Name.Substring(0, 3) = "cmb" Then Controle.Tag = Controle.Text
            End If
        Next

        Exit Sub

' Reached on any runtime error; the remaining steps are skipped, including the snapshot.
err_save:
        MsgBox(Err.Number & " " & Err.Description & " (in Save Visit function)" & Track.ToString, , Err.Source)
    End Sub
#End Region

    ''' <summary>
    ''' Fills the combo from the given query's field, optionally adds every Remedy name, then sorts.
    ''' SQL is ByRef and is overwritten with the Remedy query when that table exists, so the
    ''' caller's variable changes too.
    ''' </summary>
    Private Sub FillRxCombo(ByRef combo As ComboBox, ByRef field As String, ByRef SQL As String, Optional ByRef SelectFirst As Boolean = True)

        On Error GoTo err_fill
        Dim oleConList As New Data.OleDb.OleDbConnection
        ' A separate connection object is built for the list query; the Remedy query below uses
        ' the shared oleConn instead.
        oleConList.ConnectionString = "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:Database Locking Mode=0;Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER;Data Source=" & Chr(34) & ApplicationFolder & "msmc62.dll" & Chr(34) & ";Password=;Jet OLEDB:Engine Type=4;Jet OLEDB:Global Bulk Transactions=1;Provider=" & Chr(34) & "Microsoft.Jet.OLEDB.4.0" & Chr(34) & ";Jet OLEDB:System database=;Jet OLEDB:SFP=False;Extended Properties=;Mode=Share Deny None;Jet OLEDB:New Database Password=;Jet OLEDB:Create System Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Compact Without Replica Repair=False;User ID=Admin;Jet OLEDB:Encrypt Database=False"
        Dim iCount As Integer

        dv = FillDataView(SQL, oleConList)

        combo.Items.Clear()
        ' Sorting is off while items are added and switched on once at the end, so the combined
        ' list is sorted in one pass.
        combo.Sorted = False
        For iCount = 0 To dv.Count - 1
            combo.Items.Add(dv(iCount)(field))
        Next iCount
        If bHasRemedyTable Then
            'add any remedies
            SQL = "SELECT Remedy.Remedy from Remedy"
            ' dv is the form-level view, so this call replaces whatever it held before.
            dv = FillDataView(SQL, oleConn)

            For iCount = 0 To dv.Count - 1
                combo.Items.Add(dv(iCount)("Remedy"))
            Next iCount
        End If
        combo.Sorted = True
        ' Selects the first sorted item only when asked and when the list is not empty, since
        ' SelectedIndex 0 on an empty list would fail.
        If SelectFirst And combo.Items.Count > 0 Then combo.SelectedIndex = 0

        Exit Sub

err_fill:
        MsgBox(Err.Number & " " & Err.Description & " (in FillCombo function)", , Err.Source)
    End Sub

#Region "Finds the ID of the very first and last records for this patients"
    Private Sub GetFirstandLastRecord()

        On Error GoTo err_GetFirstandLastRecord

        'this Sub finds the very first and last records for this patient.
        'Stores the ID's of these records in two form-level variables:
        'FirstID and LastId.


        strSQL = "select [unique id] as ID from Consultation,[athena active patient] where Consultation.[unique id]=[athena active patient].[consultation id] and [patient id]=" & PatientID & " order by Date,time"

        ' Rows come back in date then time order, so row 0 is the earliest visit and the last row
        ' is the latest.
        dv = FillDataView(strSQL, oleConn)

        ' With no visits for this patient, FirstID and LastID keep their previous values.
        If dv.Count > 0 Then
            FirstID = dv(0)("ID")
            LastID = dv(dv.Count - 1)("ID")
        End If

        Exit Sub

err_GetFirstandLastRecord:
        MsgBox(Err.Number & " " & Err.Description & " (in Get First and Last function)", , Err.Source)
    End Sub
#End Region

    ''' <summary>
    ''' Hands the current case notes to the external program as plain text, or opens the link dialog
    ''' when its executable is not found.
    ''' </summary>
    Private Sub BtnFamilies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFamilies.Click
        'for old version of Families just load up the patient and show their case notes

        Dim sFamiliesFolder As String = GetStringValue("Settings", "Families location", "", sAppPath & "DRAVIRIOLink.ini")

        ' An empty ini setting falls back to the registry lookup, which has its own default
        ' folder.
        If sFamiliesFolder.Length = 0 Then sFamiliesFolder = GetRegistryKeyValue()

        ' Adds a trailing separator so the executable name can be appended directly.
        If Not sFamiliesFolder.EndsWith(Path.DirectorySeparatorChar) Then sFamiliesFolder = sFamiliesFolder & Path.DirectorySeparatorChar

        If File.Exists(sFamiliesFolder & "Families.exe") Then

            'first save the rich text box to a temp file
            'then pass the filename to Families
            Dim s As String
            Try
                ' Case notes normally holds an RTF file path, loaded to get its plain text; if
                ' loading fails, the field's own text is sent instead.
                rtbcopy.LoadFile(dv(0)("Case notes").ToString)
                s = rtbcopy.Text
            Catch
                s = dv(0)("Case notes").ToString
            End Try

            Dim iFam As Integer = FreeFile()

            Dim sTempFileName As String = ApplicationFolder & "Tempfile.txt"

            ' Binary mode doesn't truncate: an earlier, longer file goes first, as FrmClip does.
            Try
                File.Delete(sTempFileName)
            Catch
            End Try
            FileOpen(iFam, sTempFileName, OpenMode.Binary)
            FilePut(iFam, s)
            FileClose(iFam)

            ' Wait is True, so this blocks until the program exits; only then is the temporary
            ' file deleted.
            Dim iFAMResult As Integer = Shell(Chr(34) & sFamiliesFolder & "Families.exe" & Chr(34) & " /f:" & Chr(34) & sTempFileName & Chr(34), AppWinStyle.MaximizedFocus, True)
            Try
                File.Delete(sTempFileName)
            Catch
            End Try

        Else

            Dim fFamLink As New FrmFamLink
            fFamLink.ShowDialog(Me)
            fFamLink.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Reads the program name from the ini file and returns the InstallDir value from its key under
    ''' HKEY_LOCAL_MACHINE, or the default folder when the key or value is missing.
    ''' </summary>
    Public Function GetRegistryKeyValue() As String
        Dim regKey As RegistryKey
        Dim sFamiliesFilename As String = ""

        sFamiliesFilename = GetStringValue("Settings", "Families", "", sAppPath & "DRAVIRIOLink.ini")

        Dim sKeyPath As String = "Software\\Draleza Ltd\\" & sFamiliesFilename & "\\"
        ' Opened read-only; a missing key returns Nothing, which leads to the default path.
        regKey = Registry.LocalMachine.OpenSubKey(sKeyPath, False)
        If regKey Is Nothing = False Then

            GetRegistryKeyValue = regKey.GetValue("InstallDir", "C:\Families")
            regKey.Close()
        Else
            GetRegistryKeyValue = "C:\Families"
        End If
    End Function

#Region "Confirms the user wishes to quit if case notes have not been saved on closing"
    ''' <summary>
    ''' Compares each txt/cmb control with the Tag snapshot to find unsaved edits, offers to save,
    ''' then hides the form.
    ''' </summary>
    Private Sub FrmConsultation_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim quit As DialogResult
        Dim Controle As Control
        'check the text to see if change has been made
        For Each Controle In Controls
            If Controle.Name.Length > 3 Then
                If Controle.Name.Substring(0, 3) = "txt" Then
                    If Not (Controle.Tag = Controle.Text) Then RecordChanged = True
                End If
            End If
            If Controle.Name.Length > 3 Then
                If Controle.Name.Substring(0, 3) = "cmb" Then
                    If Not (Controle.Tag = Controle.Text) Then RecordChanged = True
                End If
            End If
        Next

        ' Ask the user whether to save the changes, unless this is a trial version
        If (RecordChanged = True And bIstrial = False) Then
            ' Answering No discards the edits; nothing further is written.
            quit = MsgBox(GetLocalString("Do you want to save your changes?"), MsgBoxStyle.YesNo)
            If quit = DialogResult.Yes Then
                'save the visit
                SaveVisit()
            End If
        End If

        ' Closing is cancelled and the form only hidden, so this instance and its field values stay
        ' alive for reuse; a dialog closes (see FrmPatient_Closing), its values kept all the same.
        e.Cancel = Not Modal ' cancel the closing event
        ' Runs whether or not the close was cancelled.
        Me.Hide()
    End Sub
#End Region

#Region "allows the user to view the picture in a form"
    ''' <summary>
    ''' Opens a modal, maximised viewer for the image whose location is held in PictureBox1.Tag, and
    ''' disposes it when closed.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Dim FrmVRC As New FrmCVImg
        DisplayImage(FrmVRC.Image1, "", PictureBox1.Tag, FrmVRC.Panel1)
        FrmVRC.WindowState = FormWindowState.Maximized
        FrmVRC.Text = GetLocalString("View only of Repertorisation chart")
        FrmVRC.ShowDialog()
        FrmVRC.Dispose()
    End Sub
#End Region

#Region "Print consultation detials"
    ''' <summary>
    ''' Opens a print preview of PrintDocument1 limited to nPage pages; Fpar gives the preview a
    ''' reference back to this form.
    ''' </summary>
    Private Sub BtnPrintVisit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrintVisit.Click

        Dim FrmPreview As New FrmCVPreview

        FrmPreview.PrintPreviewControl1.Document = PrintDocument1
        FrmPreview.PrintPreviewControl1.StartPage = 0
        FrmPreview.NumericUpDown1.Maximum = nPage
        FrmPreview.Fpar = Me

        Cursor.Current = Cursors.Default

        Try
            FrmPreview.ShowDialog()
            FrmPreview.Close()
        Catch ex As Exception
            ' If the modal display throws, the preview is shown modeless instead.
            FrmPreview.Show()
        End Try
        FrmPreview.Dispose()

    End Sub
#End Region
End Class
