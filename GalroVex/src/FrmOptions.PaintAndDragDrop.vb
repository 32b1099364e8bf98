' Handles the options form's colour preview, the labels painted above its lists, the settings
' written as soon as a checkbox changes, drag-and-drop reordering in three list boxes, and
' tooltips and column sorting for two list views. A reorder has a fixed order of events: MouseDown
' stores the picked row's index and text in TxtDrag, MouseMove with the left button down starts
' the drag, DragEnter/DragOver set the effect, and DragDrop hands Dragtomove the list and its own
' dirty flag. The colour fields set by BtnReset are read back by PnlWindow_Paint. Option Compare
' Text makes every string comparison here case-insensitive, including the ones in FindLVI.
Option Compare Text
Imports System.Drawing
Partial Friend Class FrmOptions
    Inherits System.Windows.Forms.Form

    Private Sub BtnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReset.Click
        Dim left As String()
        Dim strColors As String, strTmp As String

        ' Fallback used when the defaults file has no entry: four ARGB integers in the order
        ' back-left, back-right, fore-left, fore-right, joined by semicolons.
        strColors = Color.CornflowerBlue.ToArgb & ";" & Color.White.ToArgb & ";" & Color.Gold.ToArgb & ";" & Color.White.ToArgb
        ' lpFileName points at the defaults file only around this one read and is then set to the
        ' main settings file, whatever it named before.
        lpFileName = sAppPath & "DRAVIRIODefault.INI"
        strTmp = GetStringValue("Display", "Default Colours", strColors)
        lpFileName = sAppPath & "DRAVIRIO.INI"

        ' Each colour is parsed in its own Try, so one bad entry does not affect the others. If
        ' the string has fewer than four entries, the missing colours keep their current values
        ' unless those are zero. For example, "123;456" sets only the two background colours.
        left = strTmp.Split(";"c)
        Try
            'check we have values that can be converted to colors
            cBackColorLeft = Color.FromArgb(CInt(left(0)))
            ' An ARGB of 0 (fully transparent black) counts as unusable and is replaced. Text that
            ' CInt cannot convert, or that is outside the Integer range, goes to the Catch
            ' instead.
            If cBackColorLeft.ToArgb = 0 Then cBackColorLeft = Color.CornflowerBlue
        Catch
            'no, add default
            cBackColorLeft = Color.CornflowerBlue
        End Try
        Try
            'check we have values that can be converted to colors
            If left.GetUpperBound(0) >= 1 Then cBackColorRight = Color.FromArgb(CInt(left(1)))
            If cBackColorRight.ToArgb = 0 Then cBackColorRight = Color.White
        Catch
            'no, add default
            cBackColorRight = Color.White
        End Try
        Try
            'check we have values that can be converted to colors
            If left.GetUpperBound(0) >= 2 Then cForeColorLeft = Color.FromArgb(CInt(left(2)))
            If cForeColorLeft.ToArgb = 0 Then cForeColorLeft = Color.Gold
        Catch
            'no, add default
            cForeColorLeft = Color.Gold
        End Try
        Try
            'check we have values that can be converted to colors
            If left.GetUpperBound(0) >= 3 Then cForeColorRight = Color.FromArgb(CInt(left(3)))
            If cForeColorRight.ToArgb = 0 Then cForeColorRight = Color.White
        Catch
            'no, add default
            cForeColorRight = Color.White
        End Try
        ' The four buttons work as colour swatches, and Refresh repaints the preview with the new
        ' colours.
        Button13.BackColor = cBackColorLeft
        Button14.BackColor = cBackColorRight
        Button15.BackColor = cForeColorLeft
        Button16.BackColor = cForeColorRight
        PnlWindow.Refresh()
        CmdApply.Enabled = True
    End Sub

#Region "Dialog Layout Events"
    ''' <summary>
    ''' Paints a preview: the left half gets the background gradient and the right half the
    ''' foreground gradient, each running vertically from the "Left" colour at the top to the
    ''' "Right" colour at the bottom. For an odd width such as 101, CInt rounds 50.5 to 50, so the
    ''' halves start at 0 and 50 and are each 50 wide.
    ''' </summary>
    Private Sub PnlWindow_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlWindow.Paint
        Dim idx As System.Drawing.Drawing2D.LinearGradientBrush = Nothing
        Dim rDraw As Rectangle

        'create the background color gradient
        rDraw = New Rectangle(0, 0, CInt(sender.Width / 2), CInt(sender.Height))
        ' LinearGradientBrush throws on a rectangle with zero width or height, which happens when
        ' the panel is collapsed.
        If rDraw.Width > 0 And rDraw.Height > 0 Then
            idx = New System.Drawing.Drawing2D.LinearGradientBrush(rDraw, cBackColorLeft, cBackColorRight, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(idx, rDraw)
            idx.Dispose()
        End If
        'create the foreground colour gradient for the border
        rDraw = New Rectangle(CInt(sender.Width / 2), 0, CInt(sender.Width / 2), CInt(sender.Height))
        If rDraw.Width > 0 And rDraw.Height > 0 Then
            idx = New System.Drawing.Drawing2D.LinearGradientBrush(rDraw, cForeColorLeft, cForeColorRight, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(idx, rDraw)
        End If
        ' The second brush is created only when the right half is non-empty. If it was not
        ' created, idx still refers to the first brush.
        If IsNothing(idx) = False Then idx.Dispose()
    End Sub

    ''' <summary>
    ''' Each caption goes in a box two font-heights tall sitting just above its button and as wide
    ''' as it, so long translations wrap within the button's width.
    ''' </summary>
    Private Sub PicOptions4_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicOptions4.Paint
        Dim ft As New System.Drawing.Font("Arial", 8)
        Dim bu As New System.Drawing.SolidBrush(Color.Black)

        e.Graphics.DrawString(GetLocalString("Main theme"), ft, bu, New RectangleF(Button13.Left, Button13.Top - (ft.Height * 2), Button13.Width, ft.Height * 2))
        e.Graphics.DrawString(GetLocalString("Highlighter"), ft, bu, New RectangleF(Button15.Left, Button15.Top - (ft.Height * 2), Button15.Width, ft.Height * 2))
        bu.Dispose()
        ft.Dispose()
    End Sub

    ''' <summary>
    ''' Written to the settings file at once, without waiting for Apply.
    ''' </summary>
    Private Sub ChkShowUnclassed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkShowUnclassed.CheckedChanged
        bShowUnclassed = ChkShowUnclassed.Checked
        WriteSettingsFile("Settings", "Show Unclassed Remedies in Generals Filter", bShowUnclassed.ToString)
    End Sub

    ''' <summary>
    ''' A single handler for all twelve spin boxes. It only enables Apply and writes nothing itself.
    ''' </summary>
    Private Sub Num_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumUD1.ValueChanged, NumUD2.ValueChanged, NumUD3.ValueChanged, NumUD4.ValueChanged, NumUD5.ValueChanged, _
    NumUD6.ValueChanged, NumEUD6.ValueChanged, NumEUD5.ValueChanged, NumEUD4.ValueChanged, NumEUD3.ValueChanged, NumEUD2.ValueChanged, NumEUD1.ValueChanged
        CmdApply.Enabled = True
    End Sub

    ''' <summary>
    ''' MMdirty is also set by a reorder in ListBox1. MMSDirty (ListBox3) and RepDirty (LstBook)
    ''' follow the same pattern in the next two handlers.
    ''' </summary>
    Private Sub ChkMMBrOrder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkMMBrOrder.CheckedChanged
        MMdirty = True
        CmdApply.Enabled = True
    End Sub

    Private Sub ChkMMsrchOrder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkMMSrchOrder.CheckedChanged
        MMSDirty = True
        CmdApply.Enabled = True
    End Sub

    Private Sub ChkUseOriginalOrder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkUseOriginalOrder.CheckedChanged
        RepDirty = True
        CmdApply.Enabled = True
    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only for controls attached to it with AddHandler.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        CmdApply.Enabled = True
        bImageDirty = True
    End Sub

    ''' <summary>
    ''' Each caption is drawn one font-height above its list box, in tab-page coordinates.
    ''' TabPage11, TabPage12 and Frame1 repeat this for their own lists.
    ''' </summary>
    Private Sub TabPage10_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TabPage10.Paint
        Dim ft As New System.Drawing.Font("Arial", 8)
        Dim bu As New System.Drawing.SolidBrush(Color.Black)

        e.Graphics.DrawString(GetLocalString("Order"), ft, bu, LstBook.Left, LstBook.Top - ft.Height)
        e.Graphics.DrawString(GetLocalString("Excluding"), ft, bu, LstExclude.Left, LstExclude.Top - ft.Height)

        ft.Dispose()
        bu.Dispose()
    End Sub

    Private Sub TabPage11_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TabPage11.Paint
        Dim ft As New System.Drawing.Font("Arial", 8)
        Dim bu As New System.Drawing.SolidBrush(Color.Black)

        e.Graphics.DrawString(GetLocalString("Order"), ft, bu, ListBox1.Left, ListBox1.Top - ft.Height)
        e.Graphics.DrawString(GetLocalString("Excluding"), ft, bu, ListBox2.Left, ListBox2.Top - ft.Height)

        ft.Dispose()
        bu.Dispose()
    End Sub

    Private Sub TabPage12_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TabPage12.Paint
        Dim ft As New System.Drawing.Font("Arial", 8)
        Dim bu As New System.Drawing.SolidBrush(Color.Black)

        e.Graphics.DrawString(GetLocalString("Order"), ft, bu, ListBox3.Left, ListBox3.Top - ft.Height)
        e.Graphics.DrawString(GetLocalString("Excluding"), ft, bu, ListBox4.Left, ListBox4.Top - ft.Height)

        ft.Dispose()
        bu.Dispose()
    End Sub

    Private Sub Frame1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Frame1.Paint
        Dim ft As New System.Drawing.Font("Arial", 8)
        Dim bu As New System.Drawing.SolidBrush(Color.Black)

        e.Graphics.DrawString(GetLocalString("Excluding"), ft, bu, List2.Left, List2.Top - ft.Height)

        ft.Dispose()
        bu.Dispose()
    End Sub

    ''' <summary>
    ''' The row under the pointer is estimated as the top visible row plus Y divided by the font
    ''' height, which assumes each row is one font-height tall. For example, with TopItem 10, Y 37
    ''' and Font.Height 13, the row is 10 + 2 = 12.
    ''' </summary>
    Private Sub List12_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List2.MouseMove, List1.MouseMove
        Dim idx As Integer
        Dim sList As String

        If sender.items.count > 0 Then
            idx = sender.TopItem.Index + (e.Y \ sender.Font.Height)
            ' mseY keeps the last row handled, so the tooltip is reset only when the pointer moves
            ' to a different row.
            If Not mseY = idx Then
                Try
                    ' A row past the end, or an item with no second subitem, throws; that is
                    ' swallowed. mseY still records the row, so it is not tried again until the
                    ' pointer leaves it.
                    sList = sender.items(idx).text & ": " & sender.items(idx).subitems(1).text
                    Me.ToolTip1.SetToolTip(sender, sList)
                Catch ex As Exception

                End Try
                mseY = idx
            End If
        End If
    End Sub

    ''' <summary>
    ''' A failure while writing the setting is swallowed, and the flag keeps the new checked state.
    ''' </summary>
    Private Sub ChkShowRxPopup_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkShowRxPopUp.CheckedChanged
        Try
            bShowRxPopUp = ChkShowRxPopUp.Checked
            WriteSettingsFile("Settings", "Show remedy sources on mouseover", bShowRxPopUp.ToString)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LstBook_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LstBook.MouseDown, ListBox1.MouseDown, ListBox3.MouseDown
        Dim idx As Integer

        Try
            ' A click below the last item gives -1, and Items(-1) throws. The catch then leaves
            ' TxtDrag empty with a Tag of -1.
            idx = sender.IndexFromPoint(New System.Drawing.Point(e.X, e.Y))
            ' Text is cleared before the lookup so a failed lookup cannot leave the previous
            ' drag's text behind. TxtDrag is the only carrier shared by all three lists.
            TxtDrag.Text = ""
            TxtDrag.Tag = idx
            TxtDrag.Text = sender.Items(idx)
        Catch

        End Try
    End Sub

    Private Sub LstBook_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LstBook.MouseMove, ListBox3.MouseMove, ListBox1.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Any move with the left button held starts a drag, and the TxtDrag control itself is
            ' the drag data. DoDragDrop does not return until the drag ends.
            sender.DoDragDrop(Me.TxtDrag, DragDropEffects.All)
        End If
    End Sub

    Private Sub LstBook_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LstBook.DragDrop
        ' Each list passes its own dirty flag ByRef, so Dragtomove sets the flag that belongs to
        ' that list.
        Dragtomove(sender, e.Y, RepDirty)
    End Sub

    Private Sub ListBox1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBox1.DragDrop
        Dragtomove(sender, e.Y, MMdirty)
    End Sub

    Private Sub ListBox3_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBox3.DragDrop
        Dragtomove(sender, e.Y, MMSDirty)
    End Sub

    Public Sub Dragtomove(ByVal sender As Object, ByVal y As Integer, ByRef bChanged As Boolean)
        Dim idx As Integer, tidx As Integer

        Try
            ' The drop Y arrives in screen coordinates. To turn it into list coordinates, the code
            ' subtracts the Top of the list, six of its ancestors in turn, and the form. This
            ' works only with exactly that depth of nesting; a missing ancestor throws, the catch
            ' absorbs it, and nothing moves. X is fixed at 10 pixels inside the list.
            idx = sender.IndexFromPoint(New System.Drawing.Point(10, (y - sender.Top) - sender.Parent.Top - sender.Parent.Parent.Top - sender.Parent.Parent.Parent.Top - sender.Parent.Parent.Parent.Parent.Top - sender.Parent.Parent.Parent.Parent.Parent.Top - sender.Parent.Parent.Parent.Parent.Parent.Parent.Top - Me.Top))
            tidx = TxtDrag.Tag
            ' Dropping on the source row, or below the last item, makes no change. A Tag of -1
            ' from an empty-area MouseDown makes RemoveAt throw, which the catch absorbs.
            If idx <> tidx AndAlso idx > -1 Then
                Dim text As String = TxtDrag.Text
                Dim index As Int16 = tidx
                sender.Items.RemoveAt(tidx)
                ' The item goes one row above the drop row after removal, or to the top for a drop
                ' on the first row. For example, dragging
                ' row 2 onto row 5 removes index 2 and inserts at 4; dragging row 5 onto row 2
                ' inserts at 1.
                sender.Items.Insert(Math.Max(idx - 1, 0), text)
                ' Selecting the inserted row keeps the moved item highlighted.
                sender.SelectedIndex = Math.Max(idx - 1, 0)
                CmdApply.Enabled = True
                ' Because the argument is ByRef, this sets the caller's dirty field directly.
                bChanged = True
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Handles both DragEnter and DragOver for the three lists. An effect other than None is needed
    ''' for DragDrop to be raised.
    ''' </summary>
    Private Sub LstBook_Dragenter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LstBook.DragEnter, ListBox1.DragEnter, ListBox3.DragEnter, LstBook.DragOver, ListBox3.DragOver, ListBox1.DragOver
        With TxtDrag
            If e.Data.GetDataPresent(DataFormats.Text) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.All
            End If
        End With
    End Sub
#End Region

    Private Sub ChkColour_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkColour.CheckedChanged
        bColourPrinter = DirectCast(sender, CheckBox).Checked
        WriteSettingsFile("Settings", "Colour Printer", bColourPrinter.ToString)
    End Sub

    Private Sub ChkSrchProgress_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkSrchProgress.CheckedChanged
        ' CInt(True) is -1 in Visual Basic, so the stored value is "-1" or "0" and not "1" or "0".
        WriteSettingsFile("Settings", "Search Progress", CStr(CInt(ChkSrchProgress.Checked)))
    End Sub

    ''' <summary>
    ''' Clicking the sorted column again flips its direction, and clicking a new column starts
    ''' ascending. For example, clicking column 1 twice gives ascending and then descending. Sort
    ''' uses the ListView's item sorter with these settings.
    ''' </summary>
    Private Sub List1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles List1.ColumnClick
        ' Determine whether the column is the same as the last column clicked.
        If e.Column = lvwColumnSorter1.SortColumn Then
            ' Reverse the current sort direction for this column.
            If lvwColumnSorter1.Order = SortOrder.Ascending Then
                lvwColumnSorter1.Order = SortOrder.Descending
            Else
                lvwColumnSorter1.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter1.SortColumn = e.Column
            lvwColumnSorter1.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        List1.Sort()
    End Sub

    Private Sub List2_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles List2.ColumnClick
        ' Determine whether the column is the same as the last column clicked.
        If e.Column = lvwColumnSorter2.SortColumn Then
            ' Reverse the current sort direction for this column.
            If lvwColumnSorter2.Order = SortOrder.Ascending Then
                lvwColumnSorter2.Order = SortOrder.Descending
            Else
                lvwColumnSorter2.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter2.SortColumn = e.Column
            lvwColumnSorter2.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        List2.Sort()
    End Sub

    ''' <summary>
    ''' Linear search for the first item whose first-column text and second-subitem text both match
    ''' lvi, compared without regard to case. It returns that item's index, or -1 if there is none.
    ''' An item with fewer than two subitems makes SubItems(1) throw, and that exception is not
    ''' caught here. The parameter List1 hides the form's List1 control inside this function.
    ''' </summary>
    Private Function FindLVI(ByVal List1 As ListView, ByVal lvi As ListViewItem) As Integer

        Dim lvw As ListViewItem

        FindLVI = -1
        For Each lvw In List1.Items
            If lvw.Text = lvi.Text Then
                If lvw.SubItems(1).Text = lvi.SubItems(1).Text Then
                    FindLVI = lvw.Index
                    Exit For
                End If
            End If
        Next

    End Function

End Class
