' Prints a consultation record and checks remedy, potency and frequency entries typed into the
' form's combo boxes. BeginPrint builds the printable text in rtbcopy by putting a header of visit
' fields ahead of the case notes loaded from file. It also resets nPage and nPrintFrom, which
' PrintPage then uses to track the page number and the character offset. When the record has a
' repertorisation chart path, PrintPage gives page 0 to that chart and prints the text on the
' following pages; otherwise the text starts on page 0. The Validating handlers accept blank or
' listed text, otherwise ask the user, may add the value to its table, and reload the combos;
' CheckTable creates the Remedy table before remedy inserts.
Option Compare Text

Imports System.IO
Imports System.Data.OleDb

Partial Public Class FrmCVConsultation
    Inherits System.Windows.Forms.Form

    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        Dim oString As System.Text.StringBuilder
        Try
            ' The first page is landscape only when the record has a chart image path; any error
            ' reading the row, such as an empty view, falls back to portrait.
            PrintDocument1.DefaultPageSettings.Landscape = Not IsDBNull(dv(0)("RepCImage"))
        Catch ex As Exception
            PrintDocument1.DefaultPageSettings.Landscape = False
        End Try

        ' Resetting both counters here lets each print job start at page 0 and character 0,
        ' because PrintPage advances them across its repeated calls.
        nPage = 0

        nPrintFrom = 0

        rtbcopy.Clear()
        Try
            ' The "Case notes" column holds a file path; if loading fails, the error is swallowed
            ' and printing continues with only the header below.
            rtbcopy.LoadFile(dv(0)("Case notes").ToString)
            If rtbcopy.Rtf.Contains("Document1") Then
                ' Strips any "Document1" text from the RTF markup before the notes are printed.
                rtbcopy.Rtf = rtbcopy.Rtf.Replace("Document1", "")
            End If
            ' Puts a localised "Notes" heading line in front of the loaded notes.
            rtbcopy.Text = rtbcopy.Text.Insert(0, GetLocalString("Notes") & vbCrLf)
        Catch ex As Exception
        End Try
        ' Each header item is a label line followed by a value line, so the header can be put
        ' ahead of the notes as one block.
        oString = New System.Text.StringBuilder
        oString.Append(TextName.Text & vbCrLf)
        oString.Append("#" & PatientID.ToString & vbCrLf)
        oString.Append(GetLocalString("Visit") & vbCrLf)
        oString.Append(FormatDateTime(UcDateCtl1.dReturn, DateFormat.ShortDate) & vbCrLf)
        oString.Append(DateTimePicker2.Text & vbCrLf)
        oString.Append(GetLocalString("Setting") & ":" & vbCrLf)
        oString.Append(CmbSetting.Text & vbCrLf)
        oString.Append(GetLocalString("Height") & ":" & vbCrLf)
        oString.Append(TxtHeight.Text & vbCrLf)
        oString.Append(GetLocalString("Weight") & ":" & vbCrLf)
        oString.Append(TxtWeight.Text & vbCrLf)
        oString.Append(GetLocalString("B/P") & ":" & vbCrLf)
        oString.Append(TxtBloodPressure.Text & vbCrLf)
        oString.Append(GetLocalString("Fee") & ":" & vbCrLf)
        ' The fee value is printed after Text1's text, with a space between them.
        oString.Append(Text1.Text & " " & TxtFeeCharged.Text & vbCrLf)
        oString.Append(GetLocalString("Wellbeing") & ":" & vbCrLf)
        oString.Append(CmbWellbeing.Text & vbCrLf)

        oString.Append(GetLocalString("Confidence") & ":" & vbCrLf)
        oString.Append(CmbConfidence.Text & vbCrLf)


        oString.Append(GetLocalString("Hering") & ":" & vbCrLf)
        oString.Append(CmbHering.Text & vbCrLf)

        oString.Append(GetLocalString("Prescription") & ":" & vbCrLf)
        oString.Append(CmbRxPrescribed.Text & vbCrLf)
        oString.Append(CmbPotency.Text & vbCrLf)
        oString.Append(CmbFrequency.Text & vbCrLf)

        ' The second and third prescription rows follow without their own labels.
        oString.Append(CmbRx2.Text & vbCrLf)
        oString.Append(CmbPot2.Text & vbCrLf)
        oString.Append(CmbFre2.Text & vbCrLf)
        oString.Append(CmbRx3.Text & vbCrLf)
        oString.Append(CmbPot3.Text & vbCrLf)
        oString.Append(CmbFre3.Text & vbCrLf)

        oString.Append(GetLocalString("Other") & ":" & vbCrLf)
        oString.Append(TxtOtherRx.Text & vbCrLf)

        If oString.ToString.Length > 0 Then
            rtbcopy.Text = rtbcopy.Text.Insert(0, oString.ToString)
        End If
        ' The selection runs from the start up to and including the first "Notes" found, which is
        ' 5 characters long; for example, a match at index 200 gives length 205. If the localised
        ' heading has no "Notes", only the header length is used.
        If rtbcopy.Text.IndexOf("Notes") = -1 Then
            rtbcopy.SelectionLength = oString.ToString.Length
        Else
            rtbcopy.SelectionLength = rtbcopy.Text.IndexOf("Notes") + 5
        End If
        ' Only the selected header part gets Arial 12 here.
        rtbcopy.SelectionFont = New Font("Arial", 12)
        ' The selection is widened to the whole text because PrintPage uses SelectionStart plus
        ' SelectionLength as the end of what it prints.
        rtbcopy.SelectionLength = rtbcopy.TextLength

    End Sub

    ''' <summary>
    ''' Runs once per printed page and keeps being called while HasMorePages is True, with nPage
    ''' deciding whether this call prints the chart or the next block of text.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim nMarginLeft As Integer
        Dim nMarginTop As Integer
        Dim nMarginHeight As Integer
        Dim nMarginWidth As Integer
        Dim OurLabelRect As RectangleF
        Dim nLineHeight As Integer
        Dim oBrush As New SolidBrush(Color.Black)
        ' Both fonts are Arial 12, one of them bold; the regular one also sets the line height,
        ' and all three drawing objects are disposed in Finally.
        Dim _Times08 As New Font("Arial", 12)
        Dim _Times08B As New Font("Arial", 12, FontStyle.Bold)

        Try

            nMarginLeft = e.MarginBounds.Left
            nMarginTop = e.MarginBounds.Top
            nMarginHeight = e.MarginBounds.Height
            nMarginWidth = e.MarginBounds.Width
            nLineHeight = _Times08.Height


            'Bitmap...
            Dim bmp As Image = LoadResource()
            ' The logo is drawn on every page with its right edge on the right margin and its
            ' bottom on the top margin, so it sits in the top margin area; for example, left 100
            ' and width 650 with a 120-pixel-wide logo put it at x 630.
            If Not IsNothing(bmp) Then
                e.Graphics.DrawImage(bmp, New Rectangle(nMarginLeft + nMarginWidth - bmp.Width, nMarginTop - bmp.Height, bmp.Width, bmp.Height))
                bmp.Dispose()
            End If

            ' The chart page happens only on the first call and only when a chart path exists; if
            ' the file is missing, the page still counts but shows only the logo.
            If nPage = 0 And Not IsDBNull(dv(0)("RepCImage")) Then
                nMarginLeft = e.MarginBounds.Left
                nMarginTop = e.MarginBounds.Top
                nMarginHeight = e.MarginBounds.Height
                nMarginWidth = e.MarginBounds.Width

                Dim imageFile As String = dv(0)("RepCImage").ToString()
                If System.IO.File.Exists(imageFile) Then
                    ' The caption sits one line height above the top margin, and the chart is
                    ' stretched to the full margin bounds without keeping its aspect ratio.
                    OurLabelRect = New RectangleF(nMarginLeft, nMarginTop - nLineHeight, nMarginWidth, nMarginHeight)
                    e.Graphics.DrawString(GetLocalString("Repertorisation Chart"), _Times08B, oBrush, OurLabelRect)

                    Using img As Image = Bitmap.FromFile(imageFile)
                        e.Graphics.DrawImage(img, New RectangleF(nMarginLeft, nMarginTop, nMarginWidth, nMarginHeight))
                    End Using
                End If
                ' After the chart, the next page is set to portrait and another page is asked for
                ' only if there is text to print.
                nPage += 1
                e.PageSettings.Landscape = False
                e.HasMorePages = (rtbcopy.TextLength > 0)
            Else
                ' An empty selection means the whole text is printed; FormatRange then stores its
                ' return value in nPrintFrom as the next start, which is checked against the
                ' selection end below.
                If rtbcopy.SelectionLength <= 0 Then
                    rtbcopy.SelectionStart = 0
                    rtbcopy.SelectionLength = rtbcopy.TextLength
                End If
                '            Documents include Notes
                nPrintFrom = rtbcopy.FormatRange(False, e, nPrintFrom, rtbcopy.SelectionStart + rtbcopy.SelectionLength, 0)
                ' The patient photo goes only on the first text page: page 1 when a chart came
                ' before it, page 0 otherwise.
                If (nPage = 1 And Not IsDBNull(dv(0)("RepCImage"))) Or (nPage = 0 And IsDBNull(dv(0)("RepCImage"))) Then
                    If System.IO.File.Exists(TxtImageFileName.Text) Then
                        ' The photo fills the right 30 percent of the margin width, one line below
                        ' the top, and its height follows Image1's aspect ratio; for example,
                        ' Image1 at 400 by 300 with a margin width of 700 gives width 210 and
                        ' height 300*210/400 = 157.5.
                        OurLabelRect = New RectangleF(nMarginLeft + nMarginWidth * 0.7, nMarginTop + nLineHeight, nMarginWidth * 0.3, Image1.Height * nMarginWidth * 0.3 / Image1.Width)
                        Using oPhoto As Image = Bitmap.FromFile(TxtImageFileName.Text)
                            e.Graphics.DrawImage(oPhoto, OurLabelRect)
                        End Using
                    Else
                        ' If the stored name is not a path that exists, it is tried as a file in
                        ' the Cases folder under sDataBaseFolder.
                        If System.IO.File.Exists(sDataBaseFolder & "Cases\" & TxtImageFileName.Text) Then
                            OurLabelRect = New RectangleF(nMarginLeft + nMarginWidth * 0.7, nMarginTop + nLineHeight, nMarginWidth * 0.3, Image1.Height * nMarginWidth * 0.3 / Image1.Width)
                            Using oPhoto As Image = Bitmap.FromFile(sDataBaseFolder & "Cases\" & TxtImageFileName.Text)
                                e.Graphics.DrawImage(oPhoto, OurLabelRect)
                            End Using
                        End If
                    End If
                End If


                ' Printing goes on until the offset returned by FormatRange reaches the end of the
                ' selection.
                If nPrintFrom < rtbcopy.SelectionStart + rtbcopy.SelectionLength Then
                    e.HasMorePages = True
                Else
                    e.HasMorePages = False
                End If
                nPage += 1
                ' Later pages are always portrait, so only the chart page can be landscape.
                e.PageSettings.Landscape = False
            End If
        Catch ex As Exception
            ' Any drawing or file error ends the job after the current page and shows the message.
            e.HasMorePages = False
            MessageBox.Show(ex.Message, "Vision", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oBrush.Dispose()
            _Times08.Dispose()
            _Times08B.Dispose()

        End Try

    End Sub

    Public Function LoadResource() As Image
        Dim mystream As Stream
        Dim Binary() As Byte
        Dim bmp As Image

        Try

            ' GetManifestResourceStream returns Nothing for an unknown name; the Length access
            ' below then throws, and the Catch returns Nothing, which PrintPage skips.
            mystream = Me.GetType().Assembly.GetManifestResourceStream("GalroVex.Draleza.Logo.PNG")

            ReDim Binary(CInt(mystream.Length))
            mystream.Read(Binary, 0, CInt(mystream.Length))
            ' The stream is rewound after the full read so that FromStream decodes from its first
            ' byte.
            mystream.Position = 0
            ' The decoded image is copied so that the stream can be closed once it is read.
            Using oImg As Image = Bitmap.FromStream(mystream)
                ' The caller owns the returned bitmap and must dispose it, as PrintPage does.
                bmp = New Bitmap(oImg)
            End Using
            mystream.Close()

            LoadResource = bmp
        Catch ex As Exception
            LoadResource = Nothing
        End Try

    End Function

    Private Sub CmdNewConsult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdNewConsult.Click
        Dim sDir As String
        Dim s2 As String
        Dim i As Integer

        ' Marks the form as a new entry and clears the prescription and visit fields, keeping the
        ' patient.
        IsNewEntry = True
        fCon.BtnRepertorise.Enabled = True
        UcDateCtl1.SetDate(Today, 0, 100)
        DateTimePicker2.Value = Now
        CmbFrequency.Text = ""
        CmbPotency.Text = ""
        CmbRxPrescribed.Text = ""
        CmbFre2.Text = ""
        CmbPot2.Text = ""
        CmbRx2.Text = ""
        CmbFre3.Text = ""
        CmbPot3.Text = ""
        CmbRx3.Text = ""
        CmbSetting.Text = ""
        CmbWellbeing.Text = ""
        RichTextView1.Clear()
        TxtOtherRx.Text = ""
        TxtFeeCharged.Text = ""
        ' A previous case file can be copied for the new consultation; declining, or having none,
        ' leaves the consultation without a case file.
        If TxtCaseFile.TextLength > 0 Then
            If MessageBox.Show(GetLocalString("Do you want your previous consultation rubrics copied to this consultation?"), GetLocalString("New consultation"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                If File.Exists(TxtCaseFile.Text) Then
                    ' The new consultation's id is fetched first because it becomes part of the
                    ' copied file's name.
                    CurrentID = GetAvailableValue("unique id", "Select * from consultation")
                    sDir = Path.GetDirectoryName(TxtCaseFile.Text)
                    If Not sDir.EndsWith(Path.DirectorySeparatorChar) Then
                        sDir = sDir & Path.DirectorySeparatorChar
                    End If
                    ' The name is PatientID, the id, the patient name and the date as dd.MM.yyyy,
                    ' joined as shown; for example, patient 12 and id 57 give "12.57." then the
                    ' name then the date.
                    sDir = sDir & PatientID & "." & CurrentID & "." & TextName.Text & Format(Today, "dd.MM.yyyy")
                    s2 = ""
                    ' Tries no suffix, then 1, 2 and so on until the name is free; if base.cdt and
                    ' base1.cdt exist, base2.cdt is used.
                    Do While File.Exists(sDir & s2 & ".cdt")
                        i = i + 1
                        s2 = i.ToString
                    Loop
                    sDir = sDir & s2 & ".cdt"
                    ' If the source file was removed after the check above, the copy throws and
                    ' the handler stops here.
                    File.Copy(TxtCaseFile.Text, sDir, True)
                    TxtCaseFile.Text = sDir
                End If
            Else
                TxtCaseFile.Text = ""
            End If
        Else
            TxtCaseFile.Text = ""
        End If
        CmbSetting.Text = ""
        Image1.Image = Nothing
        TxtImageFileName.Text = ""
        PictureBox1.Image = Nothing
        CmbHering.Text = ""
        CmbHering.SelectedIndex = -1
        CmbConfidence.Text = ""
        ' Clearing RecordChanged keeps these resets from counting as unsaved edits.
        RecordChanged = False
    End Sub
    ''' <summary>
    ''' Shared by the three remedy combos; sender is used late-bound, so Items and Text are resolved
    ''' on the combo at run time.
    ''' </summary>
    Private Sub CmbRemedy_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CmbRx3.Validating, CmbRx2.Validating, CmbRxPrescribed.Validating
        Dim bCancel As Boolean
        Dim bFound As Boolean
        Dim bShow As Boolean
        Dim _Result As DialogResult
        ' Starting from e.Cancel keeps an existing cancel, except that blank text always lets the
        ' user leave the field.
        bCancel = e.Cancel

        bFound = (sender.Items.IndexOf(sender.Text) > -1)


        If sender.Text.Length = 0 Then
            bCancel = False
        ElseIf Not bFound Then
            ' When the "do not show again" setting is on, the prompt is skipped and the
            ' close-match dialog opens at once.
            bShow = GetBoolValue("Settings", "Do not show again Remedies", False)
            If Not bShow Then
                With New FrmMessage
                    .sKeyName = "Do not show again Remedies"
                    .CheckBox1.Visible = True
                    .Button1.SetBounds(40, 112, 0, 0, BoundsSpecified.Location)
                    .Button2.SetBounds(120, 112, 0, 0, BoundsSpecified.Location)
                    .Button3.SetBounds(200, 112, 0, 0, BoundsSpecified.Location)
                    .Button3.Visible = True
                    .Text = "Vision"
                    .Label1.Text = "'" & sender.Text & "' " & GetLocalString("is not in the database. Do you wish Vision to look for close matches for you?")
                    _Result = .ShowDialog()
                    ' Cancel adds nothing and lets focus move on; No stores the typed text as a
                    ' new remedy; any other result opens the close-match search.
                    If _Result = DialogResult.Cancel Then
                    ElseIf _Result = DialogResult.No Then
                        CheckTable("Remedy")
                        ' Doubling each double quote keeps the typed text inside the SQL string
                        ' literal.
                        AddRecordtoDB("INSERT INTO Remedy (Remedy) Values (""" & CStr(sender.text).Replace("""", """""") & """)", "Adding to Remedy table")
                    Else
                        CheckTable("Remedy")
                        With New FrmNewRx
                            .Text = "Vision"
                            .sRem = sender.Text
                            .fOwner = Me
                            _Result = .ShowDialog()
                            ' Yes puts sNewrem into the combo, No stores the typed text, and any
                            ' other result cancels validation so focus stays in the combo.
                            If _Result = DialogResult.Yes Then
                                sender.text = sNewrem
                            ElseIf _Result = DialogResult.No Then
                                AddRecordtoDB("INSERT INTO Remedy (Remedy) Values (""" & CStr(sender.text).Replace("""", """""") & """)", "Adding to Remedy table")
                            Else
                                bCancel = True
                            End If
                        End With
                    End If
                End With
            Else
                CheckTable("Remedy")
                With New FrmNewRx
                    .Text = "Vision"
                    .sRem = sender.Text
                    .fOwner = Me
                    _Result = .ShowDialog()
                    If _Result = DialogResult.Yes Then
                        sender.text = sNewrem
                    ElseIf _Result = DialogResult.No Then
                        AddRecordtoDB("INSERT INTO Remedy (Remedy) Values (""" & CStr(sender.text).Replace("""", """""") & """)", "Adding to Remedy table")
                    Else
                        bCancel = True
                    End If
                End With
            End If
            ' All three remedy combos are reloaded on every unlisted path, including cancels, so a
            ' newly stored remedy shows in each of them.
            FillRxCombo(CmbRxPrescribed, "Abbreviation", "Select * from Remedies ORDER BY Abbreviation", False)
            FillRxCombo(CmbRx2, "Abbreviation", "Select * from Remedies ORDER BY Abbreviation", False)
            FillRxCombo(CmbRx3, "Abbreviation", "Select * from Remedies ORDER BY Abbreviation", False)

        End If

        e.Cancel = bCancel
    End Sub

    ''' <summary>
    ''' Works like the remedy handler for the three potency combos, but with a plain yes/no
    ''' confirmation and no close-match search.
    ''' </summary>
    Private Sub CmbPotency_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CmbPot3.Validating, CmbPot2.Validating, CmbPotency.Validating
        Dim bCancel As Boolean
        Dim bFound As Boolean
        Dim bShow As Boolean
        Dim _Result As DialogResult

        bCancel = e.Cancel
        bFound = (sender.Items.IndexOf(sender.Text) > -1)

        If sender.Text.Length = 0 Then
            bCancel = False
        ElseIf Not bFound Then
            bShow = GetBoolValue("Settings", "Do not show again Potency", False)
            If Not bShow Then
                With New FrmMessage
                    .sKeyName = "Do not show again Potency"
                    .CheckBox1.Visible = True
                    ' Only two buttons are shown, so they are spaced apart and Button3 is hidden.
                    .Button1.SetBounds(72, 112, 0, 0, BoundsSpecified.Location)
                    .Button2.SetBounds(168, 112, 0, 0, BoundsSpecified.Location)
                    .Button3.Visible = False
                    .Text = "Vision"
                    .Label1.Text = GetLocalString("You have typed in a new value") & ": " & sender.Text & vbCrLf & GetLocalString("This will be added to Vision for future use. OK to proceed?")
                    _Result = .ShowDialog()
                    ' No keeps focus in the combo; any other result stores the typed value.
                    If _Result = DialogResult.No Then
                        bCancel = True
                    Else
                        AddRecordtoDB("INSERT INTO Potency (Potency) Values (""" & CStr(sender.text).Replace("""", """""") & """)", "Adding to Potency table")
                    End If
                End With
            Else
                ' With the prompt turned off, unlisted values are stored without asking.
                AddRecordtoDB("INSERT INTO Potency (Potency) Values (""" & CStr(sender.text).Replace("""", """""") & """)", "Adding to Potency table")
            End If
            ' The potency combos are reloaded only when the value was accepted.
            If Not bCancel Then
                FillCombo(CmbPotency, "Potency", "Select * from Potency", False)
                FillCombo(CmbPot2, "Potency", "Select * from Potency", False)
                FillCombo(CmbPot3, "Potency", "Select * from Potency", False)
            End If

        End If
        e.Cancel = bCancel
    End Sub

    ''' <summary>
    ''' Same flow as the potency handler, applied to the Frequency table and the three frequency
    ''' combos.
    ''' </summary>
    Private Sub CmbFrequency_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CmbFre3.Validating, CmbFre2.Validating, CmbFrequency.Validating
        Dim bCancel As Boolean
        Dim bFound As Boolean
        Dim bShow As Boolean
        Dim _Result As DialogResult

        bCancel = e.Cancel
        bFound = (sender.Items.IndexOf(sender.Text) > -1)

        If sender.Text.Length = 0 Then
            bCancel = False
        ElseIf Not bFound Then
            bShow = GetBoolValue("Settings", "Do not show again Frequency", False)
            If Not bShow Then
                With New FrmMessage
                    .sKeyName = "Do not show again Frequency"
                    .CheckBox1.Visible = True
                    .Button1.SetBounds(72, 112, 0, 0, BoundsSpecified.Location)
                    .Button2.SetBounds(168, 112, 0, 0, BoundsSpecified.Location)
                    .Button3.Visible = False
                    .Text = "Vision"
                    .Label1.Text = GetLocalString("You have typed in a new value") & ": " & sender.Text & vbCrLf & GetLocalString("This will be added to Vision for future use. OK to proceed?")
                    _Result = .ShowDialog()
                    If _Result = DialogResult.No Then
                        bCancel = True
                    Else
                        AddRecordtoDB("INSERT INTO Frequency (Frequency) Values (""" & CStr(sender.text).Replace("""", """""") & """)", "Adding to Frequency table")
                    End If
                End With
            Else
                AddRecordtoDB("INSERT INTO Frequency (Frequency) Values (""" & CStr(sender.text).Replace("""", """""") & """)", "Adding to Frequency table")
            End If
            If Not bCancel Then
                FillCombo(CmbFrequency, "Frequency", "Select * from Frequency", False)
                FillCombo(CmbFre2, "Frequency", "Select * from Frequency", False)
                FillCombo(CmbFre3, "Frequency", "Select * from Frequency", False)
            End If
        End If
        e.Cancel = bCancel
    End Sub
    Private Sub CheckTable(sTable As String)
        Dim sSQL As String

        ' One flag covers every table name, so after any successful call all later calls return at
        ' once; here it is only called with "Remedy".
        If bHasRemedyTable = True Then Return
        Try
            If oleConn.State <> ConnectionState.Open Then
                oleConn.Open()
            End If
            ' The restriction array is catalog, schema, table name and table type, so an empty
            ' result means no user table with that name exists.
            If oleConn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, sTable, "TABLE"}).Rows.Count = 0 Then
                ' Creates one nullable varchar(20) column that has the same name as the table,
                ' which the INSERT statements fill.
                sSQL = "CREATE TABLE [" & sTable & "] ([" & sTable & "] varchar(20) NULL)"

                OledbCommand1 = New OleDbCommand(sSQL, oleConn)

                OledbCommand1.ExecuteNonQuery()
            End If
            ' The flag is set once the table is known to exist. If this fails, the error is
            ' ignored and the attempt repeats on the next call.
            bHasRemedyTable = True
        Catch ex As Exception

        Finally
            ' The connection is closed on every path, including when it was already open before
            ' the call.
            oleConn.Close()
        End Try

    End Sub
End Class
