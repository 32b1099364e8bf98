' Event handlers and helpers for the options form's fonts, colours and author-list pages. Font and
' colour buttons open a FontDialog or ColorDialog seeded from the button or a shared ModDeclare
' value. The choice is written back to the button, to the shared arrays fntStd and fntPane or to
' ModDeclare colour fields, and Apply is enabled. Most handlers also mark the arrDirty cell for
' that setting. The author page holds two ListViews: FillListBox fills List1 from the database and
' List2 from the INI "Author" section, double-clicks move items between them, and SaveListBox
' writes List2 back. SaveListBox relies on OldList, which FillListBox sets, so FillListBox must
' run first.
Partial Friend Class FrmOptions
    Inherits System.Windows.Forms.Form

    'index from to select which form state is dirty
    'first is set font ; second is style of text; third is back colour; fourth is set foreground colour
    'fifth is toolbar dirty flag 1 is front end 0 front and back end
    'sixth is Print descriptions
    'seventh is Toolcards
    'Ten is wizzard dirty

    Private Sub List1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.DoubleClick, List2.DoubleClick
        ' The Tag of the double-clicked list selects the direction: 1 moves List1's selection into
        ' List2, 2 moves List2's selection into List1.
        Dim Index As Short = eventSender.tag
        Dim j, i As Short

        ' Any exception, such as a double-click with no selected item, is swallowed, and the
        ' Finally block still enables Apply.
        Try 'ugly without error trapping

            Select Case Index
                Case 1 'must be list2
                    'need to put into sorted order
                    For j = 0 To List2.Items.Count - 1
                        ' Finds the first item whose text sorts after the moved item. For example,
                        ' with List2 holding "12" and "30", moving "25" stops at j = 1 and is
                        ' inserted between them. If no item sorts after it, the loop ends with j
                        ' equal to Count and the item is appended. The comparison is on text, so
                        ' "100" sorts before "25".
                        If (String.Compare(List2.Items(j).Text, List1.SelectedItems(0).Text)) > 0 Then Exit For
                    Next
                    If j > List2.Items.Count Then j = List2.Items.Count
                    i = j
                    ' A clone is inserted into the target list before the original is removed from
                    ' the source list.
                    List2.Items.Insert(i, CType(List1.SelectedItems(0).Clone(), ListViewItem))
                    List1.Items.Remove(List1.SelectedItems(0))

                Case 2 'must be list 1

                    For j = 0 To List1.Items.Count - 1
                        If (String.Compare(List1.Items(j).Text, List2.SelectedItems(0).Text)) > 0 Then Exit For
                    Next
                    If j > List1.Items.Count Then j = List1.Items.Count
                    i = j
                    List1.Items.Insert(i, CType(List2.SelectedItems(0).Clone(), ListViewItem))
                    List2.Items.Remove(List2.SelectedItems(0))
            End Select
        Catch ex As Exception
        Finally
            'arrDirty() not needed as no update in database until apply button pressed
            CmdApply.Enabled = True
        End Try

    End Sub

    Private Sub LstSelect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstSelect.SelectedIndexChanged
        ' Each index shows one group of buttons and hides the others. Any index other than 0, 1 or
        ' 2 leaves visibility as it is.
        Dim Index As Short = LstSelect.SelectedIndex
        Select Case Index
            Case 0
                SsFont15.Visible = True
                SsFont16.Visible = False
                SsFont17.Visible = False
                SsFont18.Visible = False
                SsFont19.Visible = False
                ' With BoundsSpecified.Location, only the position is applied and the zero width
                ' and height are ignored.
                SsFont15.SetBounds(SsFont15.Left, SsFont15.Top, 0, 0, BoundsSpecified.Location)
                SsBCK0.Visible = False
                SsBCK5.Visible = False
                SsWiz0.Visible = False
                SsWiz1.Visible = False
                SsWiz2.Visible = False
                SsWiz3.Visible = False

            Case 1
                SsFont15.Visible = False
                SsFont16.Visible = False
                SsFont17.Visible = False
                SsFont18.Visible = True
                SsFont19.Visible = True
                ' SsFont18 and SsFont19 take the screen positions of SsFont15 and SsFont16, which
                ' are hidden in this case.
                SsFont18.SetBounds(SsFont15.Left, SsFont15.Top, 0, 0, BoundsSpecified.Location)
                SsFont19.SetBounds(SsFont16.Left, SsFont16.Top, 0, 0, BoundsSpecified.Location)
                SsBCK0.Visible = False
                SsBCK5.Visible = False
                SsWiz0.Visible = False
                SsWiz1.Visible = False
                SsWiz2.Visible = False
                SsWiz3.Visible = False

            Case 2
                SsFont15.Visible = False
                SsFont16.Visible = False
                SsFont17.Visible = False
                SsFont18.Visible = False
                SsFont19.Visible = False
                SsBCK0.Visible = False
                SsBCK5.Visible = False
                SsWiz0.Visible = True
                SsWiz1.Visible = True
                SsWiz2.Visible = True
                SsWiz3.Visible = True
        End Select
    End Sub


    Private Sub SsBck_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SsBCK0.Click, SsBCK5.Click
        ' The index is read from the control name after its fifth character. For example, "SsBCK5"
        ' gives 5.
        Dim Index As Short = CShort(Mid(eventSender.name, 6))
        Dim dialogColor As New ColorDialog
        Try

            dialogColor.AllowFullOpen = True
            dialogColor.FullOpen = True
            ' Custom colours are stored in ModDeclare.nCustomColour and shared by every colour
            ' dialog on the form, so custom colours picked in one dialog appear in the others.
            dialogColor.CustomColors = ModDeclare.nCustomColour
            dialogColor.Color = eventSender.ForeColor

        Catch ex As Exception

        End Try

        ' If the chosen back colour equals the button's foreground, the button's back colour is
        ' set to white so the text stays readable. fntPane still receives the colour that was
        ' chosen.
        If dialogColor.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ModDeclare.nCustomColour = dialogColor.CustomColors
            eventSender.BackColor = dialogColor.Color
            If eventSender.ForeColor.Equals(eventSender.BackColor) = True Then eventSender.BackColor = Color.White
            fntPane(Index) = dialogColor.Color
        End If

        'BackColor of backgrounds held in array
        arrDirty(3, Index) = True

        ' The arrDirty flag above and Apply are both set even when the dialog is cancelled.
        CmdApply.Enabled = True

    End Sub

    Private Sub SsFont_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SsFont15.Click, SsFont16.Click, SsFont17.Click, SsFont18.Click, SsFont19.Click
        ' The index is read from the name after the sixth character. For example, "SsFont15" gives
        ' 15.
        Dim Index As Short = CShort(Mid(eventSender.name, 7))
        Dim oSetFont As New FontDialog

        ' A failing statement is skipped and execution continues, so the size checks, dirty flag
        ' and Apply still run after an error.
        On Error Resume Next

        If Index <= 13 Or Index >= 15 Then

            ' The style is built by adding FontStyle flags. Bold is 1, Italic 2 and Underline 4,
            ' so a bold underlined font gives 5. Adding distinct flags gives the same result as
            ' combining them with Or.
            nStyle = FontStyle.Regular

            ' Index 15 seeds the dialog from the shared fntStd(15) settings. Every other index
            ' uses the clicked button's own font and foreground colour.
            If Index = 15 Then
                nStyle = FontStyle.Regular
                If fntStd(15).Bold Then nStyle += FontStyle.Bold
                If fntStd(15).Italic Then nStyle += FontStyle.Italic
                If fntStd(15).Underline Then nStyle += FontStyle.Underline
                oSetFont.Font = New Font(fntStd(15).Name, fntStd(15).Size, nStyle)
                oSetFont.Color = fntStd(15).Colour
            Else

                If eventSender.Font.Bold = True Then nStyle += FontStyle.Bold
                If eventSender.Font.Italic = True Then nStyle += FontStyle.Italic
                If eventSender.Font.Underline = True Then nStyle += FontStyle.Underline
                oSetFont.Font = New Font(CStr(eventSender.Font.Name), CSng(eventSender.font.size), nStyle)

                oSetFont.Color = eventSender.foreColor

            End If

            oSetFont.ShowColor = True
            If oSetFont.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                nStyle = FontStyle.Regular
                If oSetFont.Font.Bold Then nStyle += FontStyle.Bold
                If oSetFont.Font.Italic Then nStyle += FontStyle.Italic
                If oSetFont.Font.Underline Then nStyle += FontStyle.Underline
                ' The font is rebuilt from name, size and the recomputed style, and the button
                ' shows the result.
                eventSender.font = New Font(oSetFont.Font.Name, oSetFont.Font.Size, nStyle)
                eventSender.ForeColor = oSetFont.Color

                If Index = 13 Then
                    ' Index 13 marks the flag in column 14 rather than 13.
                    arrDirty(1, 14) = True
                Else
                    If Index = 17 Then
                        ' Repainting PicLabel redraws its captions through PicLabel_Paint1.
                        PicLabel.Refresh()
                    Else
                        If Index = 15 Then
                            'set fonts for all text panels
                            nStyle = FontStyle.Regular
                            ' The chosen font is copied field by field into fntStd(15), which
                            ' seeds this dialog the next time index 15 is clicked.
                            fntStd(15).Bold = oSetFont.Font.Bold
                            fntStd(15).Italic = oSetFont.Font.Italic
                            fntStd(15).Underline = oSetFont.Font.Underline
                            fntStd(15).Name = oSetFont.Font.Name
                            fntStd(15).Size = oSetFont.Font.Size
                            fntStd(15).Colour = oSetFont.Color
                        End If
                    End If
                End If
            End If
        End If


        'see if font not too small
        If Index < 2 Then
            ' A font below index 2 may not be smaller than the one after it. For example, if index
            ' 0 is 10 pt and index 1 is 12 pt, a message is shown and index 0 becomes 13 pt with
            ' index 1's name and style.
            If aSSFont(Index).Font.Size < aSSFont(Index + 1).Font.Size Then
                MsgBox(CType(aSSFont(Index), Button).Text & " font cannot be smaller than " & CType(aSSFont(Index + 1), Button).Text)
                nStyle = FontStyle.Regular
                If aSSFont(Index + 1).Font.Bold Then nStyle += FontStyle.Bold
                If aSSFont(Index + 1).Font.Italic Then nStyle += FontStyle.Italic
                If aSSFont(Index + 1).Font.Underline Then nStyle += FontStyle.Underline
                aSSFont(Index).Font = New Font(aSSFont(Index + 1).Font.Name, aSSFont(Index + 1).Font.Size + 1, nStyle)
            End If
        End If

        'or larger than induvidual 00 Row
        If Index < 3 And Index > 0 Then
            'make sure Top case and 00 not too small
            If aSSFont(Index).Font.Size > aSSFont(Index - 1).Font.Size Then
                ' Indexes 1 and 2 may not be larger than the one before. For example, if index 2
                ' is 14 pt and index 1 is 12 pt, index 2 becomes 11 pt with index 1's name and
                ' style.
                MsgBox(CType(aSSFont(Index), Button).Text & " font cannot be larger than " & CType(aSSFont(Index - 1), Button).Text)
                nStyle = FontStyle.Regular
                If aSSFont(Index - 1).Font.Bold Then nStyle += FontStyle.Bold
                If aSSFont(Index - 1).Font.Italic Then nStyle += FontStyle.Italic
                If aSSFont(Index - 1).Font.Underline Then nStyle += FontStyle.Underline
                aSSFont(Index).Font = New Font(aSSFont(Index - 1).Font.Name, aSSFont(Index - 1).Font.Size - 1, nStyle)


            End If

        End If

        'Index 1 is Style of text and not the font = not dirty font
        arrDirty(1, Index) = True
        ' Apply is enabled and the dialog is disposed whether or not OK was chosen.
        CmdApply.Enabled = True
        oSetFont.Dispose()

    End Sub

    Private Sub SsWiz_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SsWiz0.Click, SsWiz1.Click, SsWiz2.Click, SsWiz3.Click
        ' The index is read from the name after the fifth character. For example, "SsWiz3" gives
        ' 3. Only the button's foreground colour is changed, and no arrDirty flag is set here.
        Dim Index As Short = CShort(Mid(eventSender.name, 6))
        Dim dialogColor As New ColorDialog
        Try

            dialogColor.AllowFullOpen = True
            dialogColor.FullOpen = True
            dialogColor.CustomColors = ModDeclare.nCustomColour
            dialogColor.Color = eventSender.ForeColor

        Catch ex As Exception

        End Try

        If dialogColor.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ModDeclare.nCustomColour = dialogColor.CustomColors
            eventSender.ForeColor = dialogColor.Color
        End If
        CmdApply.Enabled = True
        dialogColor.Dispose()

    End Sub

    Private Sub TbsOptions_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TbsOptions.Click
        ' Tab 2 needs ModDeclare.bFull. Without it, FullRestriction is called and the selection is
        ' forced back to tab 1.
        If Not ModDeclare.bFull And TbsOptions.SelectedIndex = 2 Then
            FullRestriction()
            TbsOptions.SelectedIndex = 1
        Else
            ' Restore is available on every tab except tab 9.
            CmdRestore.Enabled = If(TbsOptions.SelectedIndex <> 9, True, False)
        End If
        If TbsOptions.SelectedIndex = 3 Then TextBox1.Focus()

    End Sub
    Public Sub FillListBox()
        Dim nLen As Short
        Dim j As Short
        Dim xLoc As Short

        Dim oData As DataTable = Nothing
        Dim dv As DataView = Nothing

        Dim lvi As ListViewItem

        Try

            List1.Items.Clear()
            List2.Items.Clear()
            ' The command and adapter are stored in shared ModDeclare fields, replaced on each
            ' call and disposed in the Finally block.
            ModDeclare.oledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT [Author Number], [Author Name] From [Authors & Books];", ModDeclare.OledbConnection1)
            oData = New DataTable
            ModDeclare.oledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(ModDeclare.oledbCommand1)
            ModDeclare.oledbDataAdapter1.Fill(oData)

            dv = New DataView(oData)
            ' The DataView sorts the rows by the sort expression held in sOrder before they are
            ' added, so List1 follows that order.
            dv.Sort = sOrder
            If dv.Count > 0 Then
                For j = 0 To dv.Count - 1
                    ' Rows with a null author number are skipped. The name passes through
                    ' NulltoBlank before Trim.
                    If Not IsDBNull(dv.Item(j).Item("Author Number")) Then
                        lvi = New ListViewItem(Format(dv.Item(j).Item("Author Number"), "####"))
                        lvi.SubItems.Add(NulltoBlank(dv.Item(j).Item("Author Name")).Trim)
                        List1.Items.Add(lvi)
                    End If
                Next
            End If

            lpFileName = sAppPath & "DRAVIRIO.INI"
            lpReturnstring = Space(128)
            nLen = 128
            j = 1
            ' INI keys are read as "1", "2", "3" and so on. The loop stops at the first key that
            ' returns an empty string, so a gap in the numbering ends the list.
            lpReturnstring = GetStringValue("Author", CStr(j), "")
            Do While lpReturnstring.Length <> 0
                If lpReturnstring.Length <> 0 Then
                    Dim sParts() As String
                    ' Each entry is stored as the number, then a tab, then the name, which is the
                    ' format SaveListBox writes.
                    sParts = lpReturnstring.Split(vbTab)
                    lvi = New ListViewItem(sParts(0))
                    ' An entry without a tab still gets an empty name sub-item, so SubItems(1)
                    ' exists when SaveListBox reads it.
                    If sParts.GetLength(0) > 1 Then
                        lvi.SubItems.Add(sParts(1).Trim)
                    Else
                        lvi.SubItems.Add("")
                    End If
                    List2.Items.Add(lvi)

                    'find authors number in list 1
                    xLoc = FindLVI(List1, lvi)
                    ' An author already in List2 is removed from List1, so it appears in only one
                    ' list. A result of -1 is treated as not found.
                    If xLoc <> -1 Then List1.Items.RemoveAt(xLoc)

                End If
                j = j + 1
                lpReturnstring = GetStringValue("Author", CStr(j), "")
            Loop

            ' OldList is the number of entries read. For example, if keys 1 to 3 exist and key 4
            ' is empty, the loop ends with j = 4 and OldList = 3.
            OldList = j - 1

        Catch ex As Exception 'no author list has yet been selected
        Finally
            'dispose off
            If Not IsNothing(dv) Then dv.Dispose()
            ' The data objects and shared OleDb objects are disposed whether or not the load
            ' succeeded.
            If Not IsNothing(oData) Then oData.Dispose()
            If Not IsNothing(ModDeclare.oledbDataAdapter1) Then ModDeclare.oledbDataAdapter1.Dispose()
            If Not IsNothing(ModDeclare.oledbCommand1) Then ModDeclare.oledbCommand1.Dispose()
        End Try
    End Sub
    Public Sub SaveListBox()
        Dim j As Short
        lpFileName = sAppPath & "DRAVIRIO.INI"

        ' Keys "1" to "OldList+1" of the Author section (read by FillListBox and LoadAuthEx) are
        ' blanked first, so a shorter new list leaves no stale trailing entries. For example, with
        ' OldList = 5 and 3 items, keys 1 to 6 are cleared and then 1 to 3 are rewritten.
        For j = 0 To OldList
            Call WriteSettingsFile("Author", CStr(j + 1), "")
        Next

        'write out new list 2
        If List2.Items.Count > 0 Then
            For j = 0 To List2.Items.Count - 1
                ' Each entry is written as the number, then a tab, then the name, under keys
                ' numbered from 1, matching what FillListBox reads back.
                Call WriteSettingsFile("Author", CStr(j + 1), List2.Items(j).Text & vbTab & List2.Items(j).SubItems(1).Text)
            Next
        End If

    End Sub
    Private Sub Text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
        ' Command20 is enabled only while Text1 contains text.
        Command20.Enabled = If(Len(Text1.Text) > 0, True, False)
    End Sub
    Private Sub Panel1_Paint(sender As Object, e As PaintEventArgs) Handles Panel1.Paint
        ' Six localized captions are drawn at the left edge of Panel1, each 24 pixels above its
        ' NumUD control. If a NumUD control moves, its caption moves with it on the next paint.
        Dim Caption As String = LocGetStr(ELocGuruStringID.Hardcode67_str)

        ' Using disposes the font and brush once drawing ends.
        Using fnt As New Font("Arial", 9), br As New SolidBrush(Color.Black)
        e.Graphics.DrawString(Caption, fnt, br, 0, NumUD1.Top - 24)

        Caption = LocGetStr(ELocGuruStringID.Hardcode68_str)
        e.Graphics.DrawString(Caption, fnt, br, 0, NumUD2.Top - 24)

        Caption = LocGetStr(ELocGuruStringID.Hardcode69_str)
        e.Graphics.DrawString(Caption, fnt, br, 0, NumUD3.Top - 24)

        Caption = LocGetStr(ELocGuruStringID.Hardcode70_str)
        e.Graphics.DrawString(Caption, fnt, br, 0, NumUD4.Top - 24)

        Caption = LocGetStr(ELocGuruStringID.Hardcode71_str)
        e.Graphics.DrawString(Caption, fnt, br, 0, NumUD5.Top - 24)

        Caption = LocGetStr(ELocGuruStringID.Hardcode72_str)
        e.Graphics.DrawString(Caption, fnt, br, 0, NumUD6.Top - 24)
        End Using
    End Sub

    Private Sub PicLabel_Paint1(sender As Object, e As PaintEventArgs) Handles PicLabel.Paint
        Dim Caption As String = LocGetStr(ELocGuruStringID.HardCode49_str)
        Using fnt As New Font("Arial", 8), br As New SolidBrush(Color.Black)
        e.Graphics.DrawString(Caption, fnt, br, 0, 0)
        Caption = LocGetStr(ELocGuruStringID.HardCode39_str)
        ' The second caption starts at 55% of the control's width. For example, a width of 200
        ' puts it at x = 110.
        e.Graphics.DrawString(Caption, fnt, br, sender.width * 0.55, 0)
        End Using
    End Sub

    Private Sub ColourBackLeftButton_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim dialogColor As New ColorDialog

        With dialogColor
            .AllowFullOpen = True
            .FullOpen = True
            .CustomColors = ModDeclare.nCustomColour
            ' The dialog is seeded with the current ModDeclare value. That value changes only when
            ' OK is chosen.
            .Color = ModDeclare.cBackColorLeft
            If .ShowDialog = DialogResult.OK Then
                ModDeclare.nCustomColour = .CustomColors
                ModDeclare.cBackColorLeft = .Color
            End If
        End With

        ' PnlWindow is repainted and the button's back colour is updated to show the current
        ' value. Both happen, and Apply is enabled, even when the dialog is cancelled.
        PnlWindow.Refresh()

        Button13.BackColor = ModDeclare.cBackColorLeft
        CmdApply.Enabled = True
        dialogColor.Dispose()
    End Sub

    Private Sub ColourBackRightButton_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim dialogColor As New ColorDialog

        With dialogColor
            .AllowFullOpen = True
            .FullOpen = True
            .CustomColors = ModDeclare.nCustomColour
            ' This handler follows the same steps as the left back colour handler, but for
            ' cBackColorRight.
            .Color = ModDeclare.cBackColorRight
            If .ShowDialog = DialogResult.OK Then
                ModDeclare.nCustomColour = .CustomColors
                ModDeclare.cBackColorRight = .Color
            End If
        End With

        PnlWindow.Refresh()

        Button14.BackColor = ModDeclare.cBackColorRight
        CmdApply.Enabled = True
        dialogColor.Dispose()
    End Sub

    Private Sub ColourForeLeftButton_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Dim dialogColor As New ColorDialog

        With dialogColor
            .AllowFullOpen = True
            .FullOpen = True
            .CustomColors = ModDeclare.nCustomColour
            ' This handler follows the same steps for cForeColorLeft. The button's back colour
            ' shows the chosen foreground colour.
            .Color = ModDeclare.cForeColorLeft
            If .ShowDialog = DialogResult.OK Then
                ModDeclare.nCustomColour = .CustomColors
                ModDeclare.cForeColorLeft = .Color
            End If
        End With
        PnlWindow.Refresh()

        Button15.BackColor = ModDeclare.cForeColorLeft
        CmdApply.Enabled = True
    End Sub

    Private Sub ColourForeRightButton_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Dim dialogColor As New ColorDialog

        With dialogColor
            .AllowFullOpen = True
            .FullOpen = True
            .CustomColors = ModDeclare.nCustomColour
            ' This handler follows the same steps for cForeColorRight.
            .Color = ModDeclare.cForeColorRight
            If .ShowDialog = DialogResult.OK Then
                ModDeclare.nCustomColour = .CustomColors
                ModDeclare.cForeColorRight = .Color
            End If
        End With

        PnlWindow.Refresh()

        Button16.BackColor = ModDeclare.cForeColorRight
        CmdApply.Enabled = True
    End Sub

    Private Sub ColourHighLightButton_Click(sender As Object, e As EventArgs) Handles BtnHighLight.Click
        Dim dialogColor As New ColorDialog

        With dialogColor
            .AllowFullOpen = True
            .FullOpen = True
            .CustomColors = ModDeclare.nCustomColour
            ' This handler follows the same steps for cCBHighLight.
            .Color = ModDeclare.cCBHighLight
            If .ShowDialog = DialogResult.OK Then
                ModDeclare.nCustomColour = .CustomColors
                ModDeclare.cCBHighLight = .Color
            End If
        End With

        PnlWindow.Refresh()

        BtnHighLight.BackColor = ModDeclare.cCBHighLight
        CmdApply.Enabled = True
    End Sub
End Class
