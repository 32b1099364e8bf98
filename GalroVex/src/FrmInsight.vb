' Shows a family list and a state list, each loaded from its own table, and lists the remedies
' whose rows match the family and state the user has picked. Choosing in either list rebuilds the
' shared filter in sql, empties the remedy list and starts TmrAnim. Each tick moves two drawn
' markers down the form, and once they pass LstRemedy.Top the Remedies table is filtered by sql
' into LstRemedy. The collections cState, cFamily and cRemedy map each list's display text back to
' its ID, which the hover tooltips and the filter both rely on. Double-clicking a remedy fills
' lngPos(0), calls MatMedLink and hides the form, while font choices are loaded on open and saved
' on close.
Option Compare Text
Option Explicit On

Friend Class FrmInsight
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' FamilyThemes rows, loaded once in Load; the hover handler re-sorts dvF by FamilyID so that
    ''' Find can look rows up by ID.
    ''' </summary>
    Dim dtF As System.Data.DataTable
    ''' <summary>
    ''' States rows, loaded once in Load and searched by StateType from LstState_MouseMove.
    ''' </summary>
    Dim dtS As System.Data.DataTable
    Dim dvF As System.Data.DataView
    Dim dvS As System.Data.DataView
    ''' <summary>
    ''' XVal is the sideways offset of the animated markers and yval their top edge; both are reset
    ''' on every selection and advanced by TmrAnim_Tick.
    ''' </summary>
    Dim XVal As Short
    Dim yval As Short
    ''' <summary>
    ''' Not a query but a DataView RowFilter expression, e.g. "FamilyTheme=3 AND StateType=2". It is
    ''' empty when neither list has a selection, and in that case the timer loads no remedies.
    ''' </summary>
    Dim sql As String
    ''' <summary>
    ''' Text drawn by PicTooltip_Paint; each list's MouseMove handler sets it before showing or
    ''' refreshing PicTooltip.
    ''' </summary>
    Dim sTooltip As String
    ''' <summary>
    ''' The key is the state's display text and the value is its StateType. Collection keys are
    ''' compared case-insensitively, and Add raises an error on a repeated key.
    ''' </summary>
    Dim cState As Collection = New Collection
    ''' <summary>
    ''' The key is the displayed (UpperLower) abbreviation and the value is Remedy_Number; it is
    ''' rebuilt alongside LstRemedy each time the timer loads remedies.
    ''' </summary>
    Dim cRemedy As Collection = New Collection
    Dim cFamily As Collection = New Collection
    Dim nDir As Integer
    Dim nMove As Integer
    ''' <summary>
    ''' Name of the Remedies column read for the remedy tooltip; Load switches it when nLangNum is
    ''' 2.
    ''' </summary>
    Private lSensation As String = "Sensation"

    Private Sub FrmInsight_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'F1 - Help File
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F1 Then
            ' The help path is wrapped in quote characters so that a path containing spaces
            ' reaches hh.exe as one argument.
            Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
            ' Marks the key as consumed so that F1 is not processed any further.
            eventArgs.Handled = True
            'ESC - Cancel
        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then
            Close()
        End If
    End Sub

    Private Sub FrmInsight_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        ' Localises the form's controls first; the split button's text is translated separately on
        ' the next line.
        SetLocalText(Me)
        ToolStripSplitButton1.Text = GetLocalString(ToolStripSplitButton1.Text)

        If nLangNum = 2 Then
            lSensation = "German Sensation"
        End If

        LoadFontSettings("Insights", fntInsight)

        ' FontStyle flags are distinct bits, so adding them works like Or: Bold (1) plus Italic
        ' (2) gives 3.
        Dim Style As FontStyle = FontStyle.Regular
        If fntInsight.Bold Then
            Style = Style + FontStyle.Bold
        End If
        If fntInsight.Italic Then
            Style = Style + FontStyle.Italic
        End If
        If fntInsight.Underline Then
            Style = Style + FontStyle.Underline
        End If
        LstState.Font = New Font(fntInsight.Name, fntInsight.Size, Style)
        ' RGB yields an OLE colour value that FromOle converts; each of the three lists gets its
        ' own pale tint.
        LstState.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(235, 235, 255))
        LstState.ForeColor = fntInsight.Colour

        Lstfamily.Font = New Font(fntInsight.Name, fntInsight.Size, Style)
        Lstfamily.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 255, 235))
        Lstfamily.ForeColor = fntInsight.Colour


        LstRemedy.Font = New Font(fntInsight.Name, fntInsight.Size, Style)
        LstRemedy.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 235, 235))
        LstRemedy.ForeColor = fntInsight.Colour

        OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM States;", OledbConnection1)
        dtS = New System.Data.DataTable
        OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dtS)
        dvS = New System.Data.DataView(dtS)
        ' A state row with a null display text is neither listed nor keyed in cState, so it can
        ' never be selected or used in the filter.
        If dvS.Count > 0 Then
            For i = 0 To dvS.Count - 1
                If Not IsDBNull(dvS.Item(i).Item(sStateTypeText)) Then
                    LstState.Items.Add(dvS.Item(i).Item(sStateTypeText))
                    ' Collection.Add takes the item first and the key second, so looking up a
                    ' list's text returns the StateType that the filter and tooltips use.
                    cState.Add(dvS.Item(i).Item("StateType"), dvS.Item(i).Item(sStateTypeText))
                End If
            Next i
        End If

        OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM FamilyThemes;", OledbConnection1)
        dtF = New System.Data.DataTable
        OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dtF)
        dvF = New System.Data.DataView(dtF)
        If dvF.Count > 0 Then
            For i = 0 To dvF.Count - 1
                If Not IsDBNull(dvF.Item(i).Item(sFamilyName)) Then
                    Lstfamily.Items.Add(dvF.Item(i).Item(sFamilyName))
                    ' Same mapping for families: the display name is the key and FamilyID is the
                    ' value.
                    cFamily.Add(dvF.Item(i).Item("FamilyID"), dvF.Item(i).Item(sFamilyName))
                End If
            Next i
        End If
        ' bBr is the shared brush for header text and tooltip text.
        bBr.Color = System.Drawing.Color.Black
        'Do SSPref
        Try
            ' Parks the preferences panel collapsed (height 0) near the bottom right;
            ' SettingsClick expands it and PnlPref_MouseUp collapses it again.
            With PnlPref
                .Left = Me.Width - .Width - 6
                .Top = Me.ClientSize.Height - 20
                .Height = 0
            End With

        Catch ex As Exception 'can fail if being loaded minimized
            ' Sizing can fail when the form loads minimized; the message is shown and loading
            ' carries on.
            MsgBox(ex.Message)

        End Try
    End Sub

    Private Sub FrmInsight_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Moving onto the bare form hides any list tooltip.
        PicTooltip.Visible = False
    End Sub

    Private Sub FrmInsight_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim XOrig As Short
        Dim i As Short
        Dim sTemp As String
        ' The format and font are created on every paint and disposed at the end of the handler.
        Dim tmpFormat As System.Drawing.StringFormat = New System.Drawing.StringFormat()
        Dim fntLarge As System.Drawing.Font = New System.Drawing.Font("Tahoma", 9)

        tmpFormat.Alignment = StringAlignment.Center
        tmpFormat.LineAlignment = StringAlignment.Center
        sTemp = LocGetStr(ELocGuruStringID.Feature24_str)
        ' Headings are centred in a band as tall as the font above the state and family lists; the
        ' remedy heading sits just above LstRemedy.
        eventArgs.Graphics.DrawString(sTemp, fntLarge, bBr, New RectangleF(LstState.Left, 0, LstState.Width, fntLarge.Height), tmpFormat)
        sTemp = LocGetStr(ELocGuruStringID.Feature20_str)
        eventArgs.Graphics.DrawString(sTemp, fntLarge, bBr, New RectangleF(Lstfamily.Left, 0, Lstfamily.Width, fntLarge.Height), tmpFormat)

        sTemp = LocGetStr(ELocGuruStringID.HardCode52_str)
        eventArgs.Graphics.DrawString(sTemp, fntLarge, bBr, New RectangleF(LstRemedy.Left, LstRemedy.Top - fntLarge.Height, LstRemedy.Width, fntLarge.Height), tmpFormat)

        ' Markers are drawn only while the timer runs, so the Refresh after the timer stops
        ' removes them.
        If TmrAnim.Enabled Then
            XOrig = CShort(LstState.Left + LstState.Width)
            eventArgs.Graphics.DrawRectangle(System.Drawing.Pens.DarkMagenta, CType(CShort(XVal + XOrig), Integer), yval, CType(20, Integer), CType(29, Integer))
            For i = 0 To 6
                eventArgs.Graphics.DrawLine(System.Drawing.Pens.DarkMagenta, CShort(XVal + XOrig) + 4, yval + 5 + i * 3, CShort(XVal + XOrig) + 12, yval + 5 + i * 3)
            Next i
            XOrig = CShort(Lstfamily.Left)
            ' The second marker mirrors the first, starting at Lstfamily.Left and moving left by
            ' XVal. Its lines run from 5 to 17 px to the left of the box.
            eventArgs.Graphics.DrawRectangle(System.Drawing.Pens.DarkMagenta, CType(CShort(-XVal + XOrig), Integer), yval, CType(20, Integer), CType(29, Integer))
            For i = 0 To 6
                eventArgs.Graphics.DrawLine(System.Drawing.Pens.DarkMagenta, CShort(-XVal + XOrig) - 5, yval + 5 + i * 3, CShort(-XVal + XOrig) - 17, yval + 5 + i * 3)
            Next i
        End If
        If Not IsNothing(tmpFormat) Then tmpFormat.Dispose()
        If Not IsNothing(fntLarge) Then fntLarge.Dispose()
    End Sub

    Private Sub Lstfamily_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Lstfamily.SelectedIndexChanged
        Try
            ' Only starts the animation; the remedy rows are loaded by TmrAnim_Tick once yval
            ' passes LstRemedy.Top.
            TmrAnim.Enabled = True
            XVal = 0
            yval = LstState.Top
            LstRemedy.Items.Clear()
            ' Collection indexes start at 1, so removing item 1 until Count is 0 empties it.
            Do While cRemedy.Count > 0
                cRemedy.Remove(1)
            Loop
            sql = ""
            If Lstfamily.SelectedIndex > -1 Then
                ' Builds the filter from both lists' current selections, so changing one list
                ' keeps the other's choice. IDs are inserted unquoted, so they are compared as
                ' numbers.
                sql = sql & "FamilyTheme=" & cFamily.Item(Lstfamily.Items(Lstfamily.SelectedIndex))
            End If
            If LstState.SelectedIndex > -1 Then
                If Len(sql) > 0 Then
                    sql = sql & " AND "
                End If
                sql = sql & "StateType=" & cState.Item(LstState.Items(LstState.SelectedIndex))
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Lstfamily_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As MouseEventArgs) Handles Lstfamily.MouseMove
        Dim i, j As Integer
        Try
            ' Turns the pointer's Y into an item index: with ItemHeight 15, Y 47 and TopIndex 10,
            ' this gives 47\15+10 = 13.
            j = eventArgs.Y \ Lstfamily.ItemHeight + Lstfamily.TopIndex
            If j > Lstfamily.Items.Count - 1 Then
                PicTooltip.Visible = False
            Else
                ' DataView.Find searches the Sort column, so the sort must be set to FamilyID
                ' before Find is called.
                dvF.Sort = "FamilyID"
                i = dvF.Find(cFamily.Item(Lstfamily.Items(j)))
                If i > -1 Then
                    ' Uses the sensation text when it is present; otherwise the family name is
                    ' repeated below the separator.
                    If NulltoBlank(dvF.Item(i).Item(sSensation)).Length > 0 Then
                        sTooltip = dvF.Item(i).Item(sFamilyName) & " " & LocGetStr(ELocGuruStringID.Hardcode159_str) & _
                                                                                vbCrLf & " - - - - - - - - - - - - - " & vbCrLf & dvF.Item(i).Item(sSensation)
                    Else
                        sTooltip = dvF.Item(i).Item(sFamilyName) & " " & LocGetStr(ELocGuruStringID.Hardcode159_str) & _
                                                                                vbCrLf & " - - - - - - - - - - - - - " & vbCrLf & dvF.Item(i).Item(sFamilyName)
                    End If
                    With PicTooltip
                        .Left = Lstfamily.Left - .Width
                        ' Places the tooltip level with the hovered row, but raises it so that its
                        ' bottom stays at least 150 px above the client area's bottom.
                        If Lstfamily.Top + (j - Lstfamily.TopIndex) * Lstfamily.ItemHeight + .Height + 150 > Me.ClientRectangle.Height Then
                            .Top = Me.ClientRectangle.Height - .Height - 150
                        Else
                            .Top = Lstfamily.Top + (j - Lstfamily.TopIndex) * Lstfamily.ItemHeight
                        End If
                        ' A tooltip that is already showing is only refreshed, so Paint redraws it
                        ' with the new sTooltip.
                        If .Visible = False Then
                            .Visible = True
                        Else
                            .Refresh()
                        End If
                    End With
                    PicTooltip.Refresh()
                Else
                    PicTooltip.Visible = False
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub LstRemedy_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstRemedy.DoubleClick

        Dim dtrem As System.Data.DataTable = Nothing
        Dim dvrem As System.Data.DataView = Nothing
        Try
            If LstRemedy.SelectedIndex > -1 Then
                ' Hands the chosen remedy to the rest of the program through lngPosMM, lngPos(0)
                ' and sRemed before MatMedLink is called.
                lngPosMM = 0
                lngPos(0).nCodeNo = 0
                lngPos(0).sAbb = LstRemedy.Items(LstRemedy.SelectedIndex)
                OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT Abbreviation, Long_Name, [Common Name] FROM Remedies;", OledbConnection1)
                dtrem = New System.Data.DataTable
                OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(dtrem)
                dvrem = New System.Data.DataView(dtrem)
                ' Single quotes are doubled so that an abbreviation containing one stays a valid
                ' filter literal. DataTable string comparison is case-insensitive by default, so
                ' the UpperLower casing still matches.
                dvrem.RowFilter = "Abbreviation='" & Replace(lngPos(0).sAbb, "'", "''") & "'"
                If dvrem.Count > 0 Then
                    ' Column 1 is Long_Name, by the column order of the SELECT. If no row matches,
                    ' both names are set blank.
                    lngPos(0).sLongname = dvrem.Item(0).Item(1)
                    lngPos(0).sCommonname = NulltoBlank(dvrem.Item(0).Item("Common Name"))
                Else
                    lngPos(0).sLongname = ""
                    lngPos(0).sCommonname = ""
                End If
                lngPos(0).Y = 0
                sRemed = LstRemedy.Items(LstRemedy.SelectedIndex)
                MatMedLink()
                ' The form is hidden, not closed, so the Closed handler does not run and the
                ' selections remain when the form is shown again.
                Me.Hide()
            End If
        Catch ex As Exception

        Finally
            If Not IsNothing(dtrem) Then dtrem.Dispose()
            If Not IsNothing(dvrem) Then dvrem.Dispose()
            ' The adapter and command are form-level members; they are disposed after each use and
            ' recreated on the next query.
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
        End Try

    End Sub

    Private Sub LstRemedy_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As MouseEventArgs) Handles LstRemedy.MouseMove
        Dim i, j As Integer

        Dim dtR As System.Data.DataTable = Nothing
        Dim dvR As System.Data.DataView = Nothing
        Try
            ' The whole Remedies table is reloaded and refiltered by sql on every mouse move over
            ' the list, so Find by Remedy_Number sees the same rows the timer listed.
            OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Remedies;", OledbConnection1)
            dtR = New System.Data.DataTable
            OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dtR)
            dvR = New System.Data.DataView(dtR)
            dvR.RowFilter = sql
            dvR.Sort = "Remedy_Number"
            i = eventArgs.Y \ LstRemedy.ItemHeight + LstRemedy.TopIndex
            If i > LstRemedy.Items.Count - 1 Then
                PicTooltip.Visible = False
            Else
                ' cRemedy turns the hovered text back into a Remedy_Number; Find returns -1 when
                ' no row in the filtered view has it.
                j = dvR.Find(cRemedy.Item(LstRemedy.Items(i)))

                If j > -1 Then
                    Try
                        ' Shows the lSensation column when it has text and falls back to Long_Name
                        ' otherwise; the inner Catch retries the choice with an IsDBNull test.
                        If NulltoBlank(dvR(j).Item(lSensation)).Length > 0 Then
                            sTooltip = dvR(j).Item("Abbreviation") & " Vital Sensation" & vbCrLf & " - - - - - - - - - - - - - " & vbCrLf & NulltoBlank(dvR(j).Item(lSensation))
                        Else
                            sTooltip = dvR(j).Item("Abbreviation") & " Vital Sensation" & vbCrLf & " - - - - - - - - - - - - - " & vbCrLf & NulltoBlank(dvR(j).Item("Long_Name"))
                        End If
                    Catch ex As Exception
                        If Not IsDBNull(dvR(j).Item(lSensation)) Then
                            sTooltip = dvR(j).Item("Abbreviation") & " Vital Sensation" & vbCrLf & " - - - - - - - - - - - - - " & vbCrLf & NulltoBlank(dvR(j).Item(lSensation))
                        Else
                            sTooltip = dvR(j).Item("Abbreviation") & " Vital Sensation" & vbCrLf & " - - - - - - - - - - - - - " & vbCrLf & NulltoBlank(dvR(j).Item("Long_Name"))
                        End If
                    End Try
                    With PicTooltip
                        ' This tooltip sits to the right of the remedy list, unlike the family
                        ' tooltip, which sits to the left of its list.
                        .Left = LstRemedy.Left + LstRemedy.Width
                        If LstRemedy.Top + (i - LstRemedy.TopIndex) * LstRemedy.ItemHeight + .Height + 150 > Me.ClientRectangle.Height Then
                            .Top = Me.ClientRectangle.Height - .Height - 150
                        Else
                            .Top = LstRemedy.Top + (i - LstRemedy.TopIndex) * LstRemedy.ItemHeight
                        End If
                        If .Visible = False Then
                            .Visible = True
                        Else
                            .Refresh()
                        End If
                    End With
                Else
                    PicTooltip.Visible = False
                End If
            End If
        Catch ex As Exception

        Finally
            If Not IsNothing(dtR) Then dtR.Dispose()
            If Not IsNothing(dvR) Then dvR.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
        End Try
    End Sub

    Private Sub LstState_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstState.SelectedIndexChanged
        Try
            ' Same reset and filter rebuild as the family handler, so both selections feed one
            ' filter.
            TmrAnim.Enabled = True
            LstRemedy.Items.Clear()
            Do While cRemedy.Count > 0
                cRemedy.Remove(1)
            Loop
            XVal = 0
            yval = LstState.Top
            sql = ""
            If Lstfamily.SelectedIndex > -1 Then
                sql = sql & "FamilyTheme=" & cFamily.Item(Lstfamily.Items(Lstfamily.SelectedIndex))
            End If
            If LstState.SelectedIndex > -1 Then
                If Len(sql) > 0 Then
                    sql = sql & " AND "
                End If
                sql = sql & "StateType=" & cState.Item(LstState.Items(LstState.SelectedIndex))
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub LstState_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As MouseEventArgs) Handles LstState.MouseMove
        Dim i, j As Integer
        Try
            j = eventArgs.Y \ LstState.ItemHeight + LstState.TopIndex
            If j > LstState.Items.Count - 1 Then
                PicTooltip.Visible = False
            Else

                ' Find needs the sort set to StateType before it can look up the value stored in
                ' cState.
                dvS.Sort = "StateType"
                i = dvS.Find(cState.Item(LstState.Items(j)))

                If i > -1 Then
                    ' Uses the description text when it is present; otherwise the state's name is
                    ' repeated below the separator.
                    If NulltoBlank(dvS.Item(i).Item(sDescription)).Length > 0 Then
                        sTooltip = dvS.Item(i).Item(sStateTypeText) & " " & LocGetStr(ELocGuruStringID.Hardcode159_str) & vbCrLf & " - - - - - - - - - - - - - " & vbCrLf & dvS.Item(i).Item(sDescription)
                    Else
                        sTooltip = dvS.Item(i).Item(sStateTypeText) & " " & LocGetStr(ELocGuruStringID.Hardcode159_str) & vbCrLf & " - - - - - - - - - - - - - " & vbCrLf & dvS.Item(i).Item(sStateTypeText)
                    End If
                    With PicTooltip
                        If LstState.Top + (j - LstState.TopIndex) * LstState.ItemHeight + .Height + 150 > Me.ClientRectangle.Height Then
                            .Top = Me.ClientRectangle.Height - .Height - 150
                        Else
                            .Top = LstState.Top + (j - LstState.TopIndex) * LstState.ItemHeight
                        End If
                        .Left = LstState.Left + LstState.Width
                        If .Visible = False Then
                            .Visible = True
                        Else
                            .Refresh()
                        End If
                    End With
                Else
                    PicTooltip.Visible = False
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub PicTooltip_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As MouseEventArgs) Handles PicTooltip.MouseMove
        ' Moving onto the tooltip itself hides it.
        PicTooltip.Visible = False
    End Sub

    Private Sub PicTooltip_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PicTooltip.Paint
        Dim rect1 As RectangleF
        Dim fntTip As System.Drawing.Font = New System.Drawing.Font("Tahoma", 9)
        With PicTooltip
            rect1.X = 2
            rect1.Y = 2
            rect1.Width = .Width - 6
            ' Measures the wrapped height of the text at the box width less 6; a 200 px wide box,
            ' for example, wraps the text at 194 px.
            rect1.Height = eventArgs.Graphics.MeasureString(sTooltip, fntTip, CInt(rect1.Width)).Height
            ' Resizes the box to the text height plus 2 px above and below. The resize causes a
            ' repaint, and on that pass the height already matches.
            If eventSender.height <> rect1.Height + 4 Then eventSender.height = rect1.Height + 4
            eventArgs.Graphics.DrawString(sTooltip, fntTip, bBr, rect1)
            fntTip.Dispose()
        End With
    End Sub


    Private Sub TmrAnim_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TmrAnim.Tick
        Dim dtR As System.Data.DataTable = Nothing
        Dim dvR As System.Data.DataView = Nothing
        Dim i As Integer
        Try

            ' The test runs before this tick's move, so remedies load on the first tick after the
            ' markers have passed LstRemedy.Top.
            If yval > LstRemedy.Top Then
                TmrAnim.Enabled = False
                If Len(sql) > 0 Then
                    OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Remedies;", OledbConnection1)
                    dtR = New System.Data.DataTable
                    OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(dtR)
                    dvR = New System.Data.DataView(dtR)
                    dvR.RowFilter = sql
                    dvR.Sort = "Remedy_Number"
                    If dvR.Count > 0 Then
                        Dim sTemp As String
                        ' Rows are added in Remedy_Number order. A repeated abbreviation makes
                        ' cRemedy.Add raise an error, and the empty Catch then ends the loop.
                        For i = 0 To dvR.Count - 1
                            sTemp = UpperLower(dvR.Item(i).Item("Abbreviation"))
                            LstRemedy.Items.Add(sTemp)
                            cRemedy.Add(dvR.Item(i).Item("Remedy_Number"), sTemp)
                        Next i
                    End If
                End If
            End If
        Catch ex As Exception

        Finally
            If Not IsNothing(dtR) Then dtR.Dispose()
            If Not IsNothing(dvR) Then dvR.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

            ' Runs on every tick, even the one that stops the timer. yval follows 5 + 0.02·XVal²,
            ' so XVal 50 gives 55 and XVal 100 gives 205, and the markers speed up as they fall.
            XVal = XVal + 2
            yval = 5 + 0.02 * (XVal * XVal)
            ' Repaints the whole form so that Paint draws the markers at the new XVal and yval.
            Refresh()
        End Try
    End Sub

    Private Sub FrmInsight_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' Stores whatever font the settings panel last applied, so the next Load picks it up.
        SaveFontSettings("Insights", fntInsight)
        If Not IsNothing(dtS) Then
            dtS.Dispose()
        End If
        If Not IsNothing(dvS) Then
            dvS.Dispose()
        End If
        If Not IsNothing(dtF) Then
            dtF.Dispose()
        End If
        If Not IsNothing(dvF) Then
            dvF.Dispose()
        End If
        If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
        If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
    End Sub

    Private Sub PnlPref_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlPref.MouseUp
        ' A release inside the 10 px square at the panel's top-right corner (the red box drawn in
        ' Paint) collapses the panel back to height 0.
        If e.X >= sender.width - 10 And e.Y <= 10 Then
            PnlPref.Height = 0
            PnlPref.Top = ClientSize.Height - 20
        End If
    End Sub

    Private Sub PnlPref_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlPref.Paint
        'Make the banding on the 'PnlPref.Panel' appear like the sunken item on a tool band
        Dim tempFont As New Font("Arial", 8)
        ColourBackground(sender, e)

        ' Draws the red close box with a white X in the top-right corner; its 10 px hit area is
        ' tested in PnlPref_MouseUp.
        e.Graphics.FillRectangle(New SolidBrush(Color.Red), sender.width - 11, 0, 10, 10)
        e.Graphics.DrawLine(New Pen(Color.White, 2.0!), sender.width - 10, 1, sender.width - 2, 8)
        e.Graphics.DrawLine(New Pen(Color.White, 2.0!), sender.width - 10, 8, sender.width - 2, 1)
        tempFont.Dispose()
    End Sub

    Private Sub SettingsClick()
        Dim Style As FontStyle
        Style = FontStyle.Regular
        If fntInsight.Bold Then
            Style = Style + FontStyle.Bold
        End If
        If fntInsight.Italic Then
            Style = Style + FontStyle.Italic
        End If
        If fntInsight.Underline Then
            Style = Style + FontStyle.Underline
        End If

        ' Shows the current list font and colour on the SsFont0 sample, so the font dialog opens
        ' from it.
        With SsFont0
            .Font = New Font(fntInsight.Name, fntInsight.Size, Style)
        End With
        SsFont0.ForeColor = fntInsight.Colour
        SsFont0.Text = GetLocalString("Font")

        ' Expands the panel to 48 px, placing it just above StatusStrip1.
        PnlPref.SetBounds(PnlPref.Left, StatusStrip1.Top - 48, PnlPref.Width, 48)
        PnlPref.Refresh()
    End Sub


    Private Sub SsFont_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SsFont0.Click
        Dim j As Short = eventSender.tag

        Dim ShowFont As System.Windows.Forms.FontDialog = New System.Windows.Forms.FontDialog
        Dim myColorDialog1 As ColorDialog = New ColorDialog()
        Dim ColVal As Drawing.Color


        Dim Style As FontStyle = FontStyle.Regular
        If eventSender.font.bold Then Style = Style + FontStyle.Bold
        If eventSender.font.italic Then Style = Style + FontStyle.Italic
        If eventSender.font.underline Then Style = Style + FontStyle.Underline

        ColVal = eventSender.forecolor
        ' Seeds the dialog with the sample's current font and colour; ShowColor lets the user pick
        ' a colour there too.
        ShowFont.Font = New System.Drawing.Font(CStr(eventSender.font.name), eventSender.font.size, Style)
        ShowFont.Color = ColVal
        ShowFont.ShowColor = True
        If ShowFont.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            Style = FontStyle.Regular
            If ShowFont.Font.Bold Then Style = Style + FontStyle.Bold
            If ShowFont.Font.Italic Then Style = Style + FontStyle.Italic
            If ShowFont.Font.Underline Then Style = Style + FontStyle.Underline

            eventSender.font = New System.Drawing.Font(ShowFont.Font.Name, ShowFont.Font.Size, Style)
            eventSender.ForeColor = ShowFont.Color
        End If

        ' Runs whether or not the dialog was confirmed; after Cancel it copies back the sample's
        ' unchanged font.
        With eventSender
            fntInsight.Bold = .font.bold
            fntInsight.Italic = .Font.Italic
            fntInsight.Underline = .Font.Underline
            fntInsight.Name = .font.name
            fntInsight.Size = .font.size
            fntInsight.Colour = .forecolor
        End With

        Style = FontStyle.Regular
        If fntInsight.Bold Then Style = Style + FontStyle.Bold
        If fntInsight.Italic Then Style = Style + FontStyle.Italic
        If fntInsight.Underline Then Style = Style + FontStyle.Underline

        'LstState
        LstState.Font = New Font(fntInsight.Name, fntInsight.Size, Style)
        LstState.ForeColor = fntInsight.Colour

        'Lstfamily
        Lstfamily.Font = New Font(fntInsight.Name, fntInsight.Size, Style)
        Lstfamily.ForeColor = fntInsight.Colour

        'LstRemedy
        LstRemedy.Font = New Font(fntInsight.Name, fntInsight.Size, Style)
        LstRemedy.ForeColor = fntInsight.Colour

        Lstfamily.Refresh()
        LstRemedy.Refresh()
        LstState.Refresh()


        ShowFont.Dispose()
        myColorDialog1.Dispose()

    End Sub

    Private Sub ToolStripSplitButton1_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButton1.ButtonClick
        ' The split button's main part only opens the preferences panel.
        SettingsClick()
    End Sub

End Class
