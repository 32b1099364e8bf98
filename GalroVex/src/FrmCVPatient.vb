Option Compare Text
Option Strict Off
Option Explicit On
Imports GalroVex.VB
Imports System.ComponentModel
''' <summary>
''' Dialog that collects a new patient's details and inserts one row into the patient table. It
''' reports the outcome through IsAdded and NewPatientID. When the form is not shown modally,
''' closing it only hides it, so the same instance can be shown again.
''' </summary>
Public Class FrmCVPatient
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reset to False on every Load and set to True only after the insert has run, so callers can
    ''' read it once the dialog is gone to learn whether a row was written.
    ''' </summary>
    Public IsAdded As Boolean
    ''' <summary>
    ''' Holds the ID that was inserted; it is meaningful only when IsAdded is True.
    ''' </summary>
    Public NewPatientID As Integer
    Private Sub BtnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the input, rejects an ID already in use, then builds and runs one INSERT. Any
    ''' runtime error jumps to L0, which shows the message and leaves the form open with IsAdded
    ''' unchanged.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnOK.Click

        Dim fil As String
        On Error GoTo L0
        If Trim(TxtLastName.Text) = "" Then
            MsgBox(GetLocalString("Last Name can't be left blank."))
            TxtLastName.Focus()
            Exit Sub
        End If

        If Len(TxtEmail.Text) > 0 Then

            If InStr(1, TxtEmail.Text, "@", CompareMethod.Text) = 0 Then
                MsgBox(GetLocalString("Invalid Email ID."))
                TxtEmail.Focus()
                Exit Sub

            ElseIf InStr(1, TxtEmail.Text, ".", CompareMethod.Text) = 0 Then
                MsgBox(GetLocalString("Invalid Email ID."))
                TxtEmail.Focus()
                Exit Sub
            End If

        End If


        ' If TxtID is empty, CInt raises an error, and the handler at L0 reports it.
        strSQL = "Select * from patient where [unique id]=" & CInt(TxtID.Text)

        dv = FillDataView(strSQL, oleConn)
        If dv.Count > 0 Then
            MsgBox(TxtID.Text & " " & GetLocalString("ID already exist in database."))
            TxtID.Focus()
            Exit Sub
        End If
        strSQL = "SELECT * FROM patient;"
        ' The column list and the value list are built by parallel conditions in the same order.
        ' Unique id comes first, and Last name and Date of birth always come last. An optional
        ' column is named only when its control has text, so blank fields are left out rather than
        ' written as empty strings. Any change to one list must be mirrored in the other.
        fil = "INSERT INTO Patient ([Unique id]"

        If TxtFirstName.Text.Length > 0 Then
            fil = fil & ", [first name]"
        End If
        If Len(TxtOtherName.Text) > 0 Then
            fil = fil & ", [other names]"
        End If
        If Len(TxtAddressLine1.Text) > 0 Then
            fil = fil & ", [Address 1]"
        End If
        If Len(TxtAddressLine2.Text) > 0 Then
            fil = fil & ", [Address 2]"
        End If

        If Len(TxtCity.Text) > 0 Then
            fil = fil & ", City"
        End If
        If Len(TxtZip.Text) > 0 Then
            fil = fil & ", Zip"
        End If
        If Len(TxtCountry.Text) > 0 Then
            fil = fil & ", Country"
        End If
        If Len(CmbSex.Text) > 0 Then
            fil = fil & ", sex"
        End If
        If Len(TxtPhone.Text) > 0 Then
            fil = fil & ", Phone"
        End If
        If Len(TxtMobile.Text) > 0 Then
            fil = fil & ", [Cell/Mobile]"
        End If
        If Len(TxtEmail.Text) > 0 Then
            fil = fil & ", Email"
        End If
        If Len(TxtNotes.Text) > 0 Then
            fil = fil & ", Notes"
        End If
        If Len(TxtSSID.Text) > 0 Then
            fil = fil & ", SSID"
        End If
        If Len(TxtOccupation.Text) > 0 Then
            fil = fil & ", Occupation"
        End If
        If Len(TxtDiagnosis1.Text) > 0 Then
            fil = fil & ", Diagnosis1"
        End If
        If Len(TxtDiagnosis2.Text) > 0 Then
            fil = fil & ", Diagnosis2"
        End If
        If Len(TxtDiagnosis3.Text) > 0 Then
            fil = fil & ", Diagnosis3"
        End If
        fil = fil & ", [Last name]"
        fil = fil & ", [Date of birth]"
        fil = fil & ") VALUES ("
        ' Each optional value is appended with a trailing ", " in the same order as its column.
        ' Embedded double quotes are doubled, so O"Neil becomes "O""Neil".
        fil = fil & CInt(TxtID.Text) & ", "

        If TxtFirstName.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtFirstName.Text, """", """""") & """, "
        End If
        If TxtOtherName.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtOtherName.Text, """", """""") & """, "
        End If
        If TxtAddressLine1.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtAddressLine1.Text, """", """""") & """, "
        End If
        If TxtAddressLine2.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtAddressLine2.Text, """", """""") & """, "
        End If

        If TxtCity.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtCity.Text, """", """""") & """, "
        End If
        If TxtZip.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtZip.Text, """", """""") & """, "
        End If
        If TxtCountry.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtCountry.Text, """", """""") & """, "
        End If
        If CmbSex.Text.Length > 0 Then
            ' Only the first character of the sex text is stored; for example, "Male" gives "M".
            fil = fil & """" & Replace(CmbSex.Text.Substring(0, 1), """", """""") & """, "
        End If
        If TxtPhone.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtPhone.Text, """", """""") & """, "
        End If
        If TxtMobile.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtMobile.Text, """", """""") & """, "
        End If
        If TxtEmail.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtEmail.Text, """", """""") & """, "
        End If
        If TxtNotes.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtNotes.Text, """", """""") & """, "
        End If
        If TxtSSID.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtSSID.Text, """", """""") & """, "
        End If
        If TxtOccupation.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtOccupation.Text, """", """""") & """, "
        End If
        If TxtDiagnosis1.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtDiagnosis1.Text, """", """""") & """, "
        End If
        If TxtDiagnosis2.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtDiagnosis2.Text, """", """""") & """, "
        End If
        If TxtDiagnosis3.Text.Length > 0 Then
            fil = fil & """" & Replace(TxtDiagnosis3.Text, """", """""") & """, "
        End If

        fil = fil & """" & Replace(TxtLastName.Text, """", """""") & """, "
        ' The date literal goes between # signs in month/day/year order. In the format pattern,
        ' "/" takes the current culture's separator. Replacing the separator held in dregion
        ' turns, for example, 03.07.1980 into #03/07/1980#.
        fil = fil & "#" & Format(UcDate1.dReturn, "MM/dd/yyyy").Replace(dregion.DateSeparator, "/") & "#)"


        ' The ID and IsAdded are set only after ExecuteNonQuery returns without raising an error,
        ' so a failed insert leaves them as they were.
        ExecuteNonQuery(fil)
        NewPatientID = CInt(TxtID.Text)
        IsAdded = True

        Me.Close()
        Exit Sub
L0:
        MsgBox(Err.Number & " " & Err.Description & " (in OK function)", , Err.Source)
    End Sub

    ''' <summary>
    ''' Runs on each Load, so a hidden instance that is shown again starts with IsAdded False and
    ''' cleared fields.
    ''' </summary>
    Private Sub FrmPatient_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        IsAdded = False
        SetLocalText(Me)
        CmbSex.Items.Add(GetLocalString("Male"))
        CmbSex.Items.Add(GetLocalString("Female"))
        CmbSex.SelectedIndex = 0
        Dim ctl As Control
        For Each ctl In Me.Controls
            ' Option Compare Text makes this comparison case-insensitive, so names beginning "Txt"
            ' match. Only controls placed directly on the form are cleared; controls inside
            ' containers are not reached.
            If ctl.Name.Substring(0, 3) = "txt" Then
                ctl.Text = ""
            End If
        Next ctl
        ' The ID is proposed after the clearing loop, so the loop cannot wipe it.
        TxtID.Text = GetAvailableValue("unique id", "Select * from patient")
        ' The default birth date is one year before today.
        UcDate1.SetDate(DateAdd(DateInterval.Year, -1, Now()), 0, 100)
        UcDate1.Setcolour(Color.White)
    End Sub

    Private Sub TxtEmail_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtEmail.TextChanged
        ValidateTextBox(TxtEmail, FilterCriteria.filterEmail, SizeOfTextFields)
    End Sub


    Private Sub TxtID_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtID.TextChanged
        ' The ID accepts digits only, up to 6 characters, so CInt in BtnOK_Click stays within
        ' Integer range.
        ValidateTextBox(TxtID, FilterCriteria.filterdigit, 6)
    End Sub

    Private Sub TxtMobile_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtMobile.TextChanged
        ValidateTextBox(TxtMobile, FilterCriteria.filterDigitwithSpacewithHyphen, SizeOfPhoneNumber)
    End Sub

    Private Sub TxtPhone_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtPhone.TextChanged
        ValidateTextBox(TxtPhone, FilterCriteria.filterDigitwithSpacewithHyphen, SizeOfPhoneNumber)
    End Sub

    ''' <summary>
    ''' When the form is not modal, closing is cancelled and the form is hidden instead. The
    ''' instance stays alive with its field values and IsAdded intact.
    ''' </summary>
    Private Sub FrmPatient_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' A dialog closes (only a closed one enables again, on Mono, the forms its ShowDialog disabled).
        If Modal Then Return
        e.Cancel = True
        Me.Hide()
    End Sub
End Class
