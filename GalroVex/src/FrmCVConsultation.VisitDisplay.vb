' Loads one consultation record into the form, fills the case notes, text boxes, combo boxes,
' pictures, date and time, then records each field's starting text so edits can be detected, and
' also handles window sizing, a time-change flag and an enlarged image view. Display clears the
' text boxes, reads the row by its unique id, and if the case-image path is not in the data
' folder's CaseImages folder it rewrites the path, saves it and rereads the row. Option Compare
' Text makes the "txt" and "cmb" name checks case-insensitive, so controls named "Txt..." and
' "Cmb..." match.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class FrmCVConsultation
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------
    ' This is the code for the screen to enter consultations.
    '------------------------------------------------------------------

    Sub Display(ByVal ID As Short)
        Try
            Dim ctlctl As Control
            RecordChanged = False

            ' For a new entry the previous and next buttons keep whatever state they already had.
            If Not IsNewEntry Then
                'enable the previous and next buttons unless this is the first or last ID
                BtnPrevious.Enabled = (ID <> FirstID)
                BtnNextVisit.Enabled = (ID <> LastID)
            End If

            CurrentID = ID

            ' Me.Controls holds only the form's direct children, so text boxes inside panels or
            ' group boxes are neither cleared here nor captured in the loop at the end.
            For Each ctlctl In Me.Controls
                ' Names of three characters or fewer are skipped, so Substring never runs on too
                ' short a name.
                If ctlctl.Name.Length > 3 Then If ctlctl.Name.Substring(0, 3) = "txt" Then ctlctl.Text = ""
            Next

            strSQL = "Select * from Consultation where [unique id]=" & CStr(ID)

            dv = FillDataView(strSQL, oleConn)

            ' If the query returns no row, dv.Item(0) throws and the Catch block reports the
            ' error, leaving the form partly cleared.
            If Not IsDBNull(dv.Item(0).Item("Case notes")) Then
                Dim fn As String
                fn = dv.Item(0).Item("Case notes").ToString
                If System.IO.File.Exists(fn) Then
                    RichTextView1.LoadFile(fn, RichTextBoxStreamType.RichText)
                Else
                    RichTextView1.Clear()
                End If
            Else
                RichTextView1.Clear()
            End If
            ' Modified is reset after loading so that filling the box is not taken for a user
            ' edit.
            RichTextView1.Modified = False

            If Not IsDBNull(dv.Item(0).Item("other rx")) Then
                TxtOtherRx.Text = dv.Item(0).Item("other rx")
            Else
                TxtOtherRx.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Fee")) Then
                TxtFeeCharged.Text = dv.Item(0).Item("Fee")
            Else
                TxtFeeCharged.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Height")) Then
                TxtHeight.Text = dv.Item(0).Item("Height")
            Else
                TxtHeight.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Weight")) Then
                TxtWeight.Text = dv.Item(0).Item("Weight")
            Else
                TxtWeight.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("blood pressure")) Then
                TxtBloodPressure.Text = dv.Item(0).Item("blood pressure")
            Else
                TxtBloodPressure.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("setting")) Then
                CmbSetting.Text = ModLocal.GetLocalString(dv.Item(0).Item("setting"))
            Else
                ' The selection is dropped before the text is blanked, so no item left over from
                ' the previous record stays selected.
                CmbSetting.SelectedIndex = -1
                CmbSetting.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Rx Prescribed")) Then
                CmbRxPrescribed.Text = ModLocal.GetLocalString(dv.Item(0).Item("Rx Prescribed"))
            Else
                CmbRxPrescribed.SelectedIndex = -1
                CmbRxPrescribed.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Potency")) Then
                CmbPotency.Text = ModLocal.GetLocalString(dv.Item(0).Item("Potency"))
            Else
                CmbPotency.SelectedIndex = -1
                CmbPotency.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Frequency")) Then
                CmbFrequency.Text = ModLocal.GetLocalString(dv.Item(0).Item("Frequency"))
            Else
                CmbFrequency.SelectedIndex = -1
                CmbFrequency.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Wellbeing")) Then
                CmbWellbeing.Text = ModLocal.GetLocalString(dv.Item(0).Item("Wellbeing"))
            Else
                CmbWellbeing.SelectedIndex = -1
                CmbWellbeing.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Rx prescribed 2")) Then
                CmbRx2.Text = ModLocal.GetLocalString(dv.Item(0).Item("Rx prescribed 2"))
            Else
                CmbRx2.SelectedIndex = -1
                CmbRx2.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Potency 2")) Then
                ' An empty string is treated like a null here, so a stored "" clears the selection
                ' instead of being passed to GetLocalString.
                If Len(dv.Item(0).Item("Potency 2")) > 0 Then
                    CmbPot2.Text = ModLocal.GetLocalString(dv.Item(0).Item("Potency 2"))
                Else
                    CmbPot2.SelectedIndex = -1
                    CmbPot2.Text = ""
                End If
            Else
                CmbPot2.SelectedIndex = -1
                CmbPot2.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Frequency 2")) Then
                If Len(dv.Item(0).Item("Frequency 2")) > 0 Then
                    CmbFre2.Text = ModLocal.GetLocalString(dv.Item(0).Item("Frequency 2"))
                Else
                    CmbFre2.SelectedIndex = -1
                    CmbFre2.Text = ""
                End If
            Else
                CmbFre2.SelectedIndex = -1
                CmbFre2.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Rx Prescribed 3")) Then
                CmbRx3.Text = ModLocal.GetLocalString(dv.Item(0).Item("Rx Prescribed 3"))
            Else
                CmbRx3.SelectedIndex = -1
                CmbRx3.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Potency 3")) Then
                If Len(dv.Item(0).Item("Potency 3")) > 0 Then
                    CmbPot3.Text = ModLocal.GetLocalString(dv.Item(0).Item("Potency 3"))
                Else
                    CmbPot3.SelectedIndex = -1
                    CmbPot3.Text = ""
                End If
            Else
                CmbPot3.SelectedIndex = -1
                CmbPot3.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Frequency 3")) Then
                If Len(dv.Item(0).Item("Frequency 3")) > 0 Then
                    CmbFre3.Text = ModLocal.GetLocalString(dv.Item(0).Item("Frequency 3"))
                Else
                    CmbFre3.SelectedIndex = -1
                    CmbFre3.Text = ""
                End If
            Else
                CmbFre3.SelectedIndex = -1
                CmbFre3.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Confidence")) Then
                CmbConfidence.Text = ModLocal.GetLocalString(dv.Item(0).Item("Confidence"))
            Else
                CmbConfidence.SelectedIndex = -1
                CmbConfidence.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Hering")) Then
                ' DataView.Find needs the view sorted on the searched column, so the Hering lookup
                ' is sorted on ID first.
                dvh.Sort = "ID"
                ' When no row matches, CmbHering is not changed. A match shows the ID and the
                ' Hering column joined by a space, for example "3 " followed by that row's text.
                If dvh.Find(dv.Item(0).Item("Hering")) > -1 Then
                    CmbHering.Text = dvh.Item(dvh.Find(dv.Item(0).Item("Hering"))).Item("ID") & " " & dvh.Item(dvh.Find(dv.Item(0).Item("Hering"))).Item("Hering")
                End If
            Else
                CmbHering.SelectedIndex = -1
                CmbHering.Text = ""
            End If

            'Check if the image file is in the CaseImages folder. If not, update the database.
            If Not IsDBNull(dv.Item(0).Item("RepCImage")) Then
                Dim ImgPath As String
                ImgPath = dv.Item(0).Item("RepCImage")
                ' String.Compare is a framework call, not governed by Option Compare, so this
                ' comparison is case-sensitive. For example, a stored "D:\Old\pic.jpg" with a data
                ' folder of "C:\Data\" differs and becomes "C:\Data\CaseImages\pic.jpg". Only the
                ' stored path changes here, not the file.
                If String.Compare(System.IO.Path.GetDirectoryName(ImgPath), GalroVex.modDeclare.sDataBaseFolder & "CaseImages") <> 0 Then
                    ImgPath = sDataBaseFolder & "CaseImages\" & System.IO.Path.GetFileName(ImgPath)
                    ' This local strSQL hides the form's strSQL, so the query text used at the top
                    ' of Display is not overwritten.
                    Dim strSQL As String
                    strSQL = "Update Consultation Set RepCImage = """ & ImgPath & """ where [unique id] = " & ID.ToString
                    ModGlobal.ExecuteNonQuery(strSQL)
                    ' The row is reread so the fields read after this point come from the updated
                    ' record.
                    dv = FillDataView("Select * from Consultation where [unique id]=" & ID.ToString, oleConn)
                End If
                ModGlobal.DisplayImage(PictureBox1, "", ImgPath, Panel2)
            Else
                PictureBox1.Image = Nothing
                Me.Refresh()
            End If

            If Not IsDBNull(dv.Item(0).Item("Repertorisation File Name")) Then
                TxtCaseFile.Text = dv.Item(0).Item("Repertorisation File Name") 'filename - for repertorisation program
            Else
                TxtCaseFile.Text = ""
            End If

            If Not IsDBNull(dv.Item(0).Item("Image")) Then
                ' Image1.Tag is read after DisplayImage and shown as the file name. Image1_Click
                ' later uses the same Tag to open the large view.
                ModGlobal.DisplayImage(Image1, dv.Item(0).Item("Image"), Panel1)
                TxtImageFileName.Text = Image1.Tag
            Else
                Image1.Image = Nothing
                TxtImageFileName.Text = ""
                Me.Refresh()
            End If

            UcDateCtl1.SetDate(dv(0).Item("Date"), 0, 100)
            ' A null Time value makes this conversion throw, and the Catch block handles it.
            DateTimePicker2.Value = CType(dv.Item(0).Item("Time"), Date)

            ' This runs last, after every control is filled, so each Tag holds the text as loaded
            ' and not a value from the previous record.
            For Each ctlctl In Me.Controls
                'OK, now that everything's been set, we need to save the original
                'value of all txt & cmb boxes, so we can see if something's changed...
                If ctlctl.Name.Length > 3 Then
                    If ctlctl.Name.Substring(0, 3) = "txt" Then
                        ctlctl.Tag = ctlctl.Text
                    ElseIf ctlctl.Name.Substring(0, 3) = "cmb" Then
                        ctlctl.Tag = ctlctl.Text
                    End If
                End If
            Next

        Catch ex As Exception
            ' Inside a Catch block VB fills the Err object from the caught exception, so
            ' Err.Number and Err.Description describe ex.
            MsgBox(Err.Number & " " & Err.Description & " (in Display function)", , Err.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Whenever the client area is wider than 800 pixels the form goes back to Normal state, so a
    ''' maximize on a wide screen is undone. The first-time check does the same based on screen
    ''' width.
    ''' </summary>
    Private Sub FrmConsultation_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        If FirstTime Then
            FirstTime = False

            If ModGlobal.GetScreenResolution.Width > 800 Then
                Me.WindowState = System.Windows.Forms.FormWindowState.Normal
            End If
        End If

        If Me.ClientRectangle.Width > 800 Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        End If
    End Sub
    ''' <summary>
    ''' While Loaded is False, time changes made during loading do not mark the record as changed.
    ''' </summary>
    Private Sub Time_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        RecordChanged = Loaded
    End Sub


    Private Sub Image1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Image1.Click
        ' With Option Strict Off, a Nothing Tag compares equal to "", so a picture with no file
        ' name opens no dialog.
        If Image1.Tag <> "" Then
            Dim d As New FrmCVImg
            DisplayImage(d.Image1, Image1.Tag, d.Panel1)
            d.Text = ModLocal.GetLocalString("Large View")
            d.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            d.Dispose()
        End If
    End Sub

End Class
