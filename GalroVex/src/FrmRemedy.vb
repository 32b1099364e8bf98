' Displays the heading sRemedy followed by a wrapped list of remedy abbreviations, drawn by hand
' onto Picture1 and scrolled with VsbScroll. The caller fills the public fields before showing the
' form, and sSource picks whether the list comes from the owning FrmRSDisp in compare mode or from
' the ClipRem array. Picture1_Paint rebuilds the list on every paint, looks up each remedy's
' abbreviation in the Remedies table, styles each entry by its grade, and then resizes the scroll
' range to the drawn height. Navigation keys, the mouse wheel, scroll events and resizing move
' VsbScroll or force a repaint.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Friend Class FrmRemedy
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Used as the window title and drawn as the heading; an empty value stops Paint before the
    ''' list is drawn.
    ''' </summary>
    Public sRemedy As String
    ''' <summary>
    ''' "Compare" takes remedies from the owner, and the localized Feature7 string takes them from
    ''' ClipRem; any other value leaves only the single slot created at the start of Paint.
    ''' </summary>
    Public sSource As String
    ''' <summary>
    ''' Number of remedies fetched from the owner in compare mode.
    ''' </summary>
    Public nLast As Integer
    Public nFirst As Integer
    ''' <summary>
    ''' Index into the owner's l_aRSSymp; -1 makes Paint draw nothing.
    ''' </summary>
    Public nItemCtr As Integer
    Private RemRemedy() As Drug
    Private RemSymptom() As Symptom
    ''' <summary>
    ''' Row of fntClipStd whose column 1 supplies the list font.
    ''' </summary>
    Private clipindex As Integer


    Private Sub FrmRemedy_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim dummy As Double

        Select Case KeyCode
            ' Opens the help file in the HTML Help viewer, maximized, without waiting for it to
            ' close.
            Case System.Windows.Forms.Keys.F1 : dummy = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus, False) : eventArgs.Handled = True
            Case System.Windows.Forms.Keys.Escape : Me.Close()
            ' Keyboard steps keep Value between Minimum and the highest reachable top, which is
            ' Maximum - LargeChange + 1; a step that would cross a limit is ignored rather than
            ' clamped.
            Case System.Windows.Forms.Keys.PageUp
                If Not (VsbScroll.Value < VsbScroll.Minimum + VsbScroll.LargeChange) Then VsbScroll.Value = VsbScroll.Value - VsbScroll.LargeChange
            ' With Maximum 549 and LargeChange 50 the reachable top is 500, so PageDown acts only
            ' while Value is at most 450.
            Case System.Windows.Forms.Keys.PageDown
                If Not (VsbScroll.Value > VsbScroll.Maximum - VsbScroll.LargeChange + 1 - VsbScroll.LargeChange) Then VsbScroll.Value = VsbScroll.Value + VsbScroll.LargeChange
            Case System.Windows.Forms.Keys.End
                VsbScroll.Value = VsbScroll.Maximum - VsbScroll.LargeChange + 1
            Case System.Windows.Forms.Keys.Home
                VsbScroll.Value = VsbScroll.Minimum
            Case System.Windows.Forms.Keys.Up
                If Not (VsbScroll.Value < VsbScroll.Minimum + VsbScroll.SmallChange) Then VsbScroll.Value = VsbScroll.Value - VsbScroll.SmallChange
            Case System.Windows.Forms.Keys.Down
                If Not (VsbScroll.Value > VsbScroll.Maximum - VsbScroll.LargeChange + 1 - VsbScroll.SmallChange) Then VsbScroll.Value = VsbScroll.Value + VsbScroll.SmallChange
            ' Clearing KeyCode means unhandled keys cause no repaint.
            Case Else : KeyCode = 0
        End Select
        ' The IsDisposed check keeps the repaint from running after Escape has closed the form.
        If KeyCode <> 0 AndAlso Not Me.IsDisposed Then Picture1.Refresh()
    End Sub

    Private Sub FrmRemedy_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        SetLocalText(Me)
        Me.Text = sRemedy
    End Sub


    Private Sub Toolbar1_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles Toolbar1.ButtonClick
        Dim Button As System.Windows.Forms.ToolBarButton = eventArgs.Button
        Select Case Button.Text
            ' Matches either the English caption or its localized form.
            Case "Close", ModLocal.GetLocalString("Close")
                ' Resets the scroll to 1 when the range allows it, otherwise to 0, then hides the
                ' form rather than closing it, so the instance and its public fields remain.
                If VsbScroll.Maximum - VsbScroll.LargeChange + 1 >= 1 Then
                    VsbScroll.Value = 1
                Else
                    VsbScroll.Value = 0
                End If
                Me.Hide()
        End Select

    End Sub
    Private Sub Picture1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        Dim nStartXX, nStartYY, nGap, nCtr, nRes, nListInd As Integer
        Dim sText, sAuths As String
        Dim dt As DataTable = Nothing
        Dim dv As DataView = Nothing
        Dim nRemGap As Single
        Dim rct As RectangleF
        Dim [rem] As Drug
        Dim bAuthEx As Boolean
        Dim remt1() As Drug
        Dim nGrade As Short

        Dim ft As Font = Nothing


        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor ' show wait cursor
            ReDim remt1(0)
            ' set title
            Me.Text = sRemedy
            ' Exiting here still runs Finally, which restores the arrow cursor.
            If nItemCtr = -1 Then Exit Sub
            If sSource = "Compare" Then
                ' this code works out which remedies to redisplay in compare mode
                With CType(Me.Owner, FrmRSDisp)
                    ReDim remt1(nLast - 1)
                    For nCtr = 0 To nLast - 1
                        ' The third argument is lOrdRef integer-divided by 1000000, so 23004567
                        ' gives 23.
                        remt1(nCtr) = GetRemedies(.l_aRSSymp(nItemCtr).iNumRem, nCtr, .l_aRSSymp(nItemCtr).lOrdRef \ 1000000, False)
                    Next
                    nFirst = 0
                End With
            ElseIf sSource = LocGetStr(ModLocal.ELocGuruStringID.Feature7_str) Then
                ' were recalling remedy clips
                ReDim remt1(ClipRem.GetUpperBound(0))
                For nCtr = 0 To ClipRem.GetUpperBound(0)
                    remt1(nCtr) = ClipRem(nCtr)
                Next
            End If
            nRemGap = 20
            ft = New Font(fntClipStd(clipindex, 1).Name, fntClipStd(clipindex, 1).Size)
            If Len(sRemedy) = 0 Then Exit Sub
            sText = sRemedy
            ' the Top coordinate From the top of the picture box
            ' add the negative value to put in the scroll factor
            nStartYY = -VsbScroll.Value
            bBr.Color = fntStd(0).Colour
            ' The heading wraps across the full width, because nStartXX is still 0 at this point.
            rct.Height = e.Graphics.MeasureString(sText & ",", ft, Picture1.ClientRectangle.Width - nStartXX).Height
            rct.X = nStartXX
            rct.Y = nStartYY
            rct.Width = Picture1.ClientRectangle.Width - nStartXX
            e.Graphics.DrawString(sText & ",", ft, bBr, rct)
            ' If the heading's unwrapped width overruns the box, the heading has wrapped, so x
            ' moves to an indent of 1.5 tab widths and y moves below the wrapped heading.
            nStartXX = nStartXX + e.Graphics.MeasureString(sText & ",", ft).Width + 1
            If nStartXX > Picture1.ClientRectangle.Width Then
                nStartXX = e.Graphics.MeasureString(vbTab, ft).Width * 1.5
                nStartYY = nStartYY + e.Graphics.MeasureString(sText & ",", ft, rct.Width).Height
            End If
            If nRes = -1 Then Exit Sub

            ' get remedies
            OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Remedies;", OledbConnection1)
            dt = New DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dt)
            dv = New DataView(dt)
            dv.Sort = "Remedy_Number"
            For nCtr = nFirst To remt1.GetUpperBound(0)
                sAuths = ""
                [rem] = remt1(nCtr)
                ' test if this author is not allowed
                bAuthEx = asAuthEx.IndexOf([rem].iCodeSrc) > -1
                If Not bAuthEx Then
                    ' The lookup key is iCodeRem Mod 10000, so 30125 looks up 125; remedies with
                    ' no matching row are not drawn.
                    nListInd = dv.Find([rem].iCodeRem Mod 10000)
                    If nListInd > -1 Then

                        ' Before an entry is drawn, the line wraps once x passes 85% of the
                        ' picture width, and y moves down by the fixed 20-pixel nRemGap.
                        If nStartXX > Picture1.Width * 0.85 Then
                            SetColorFont(2, False, False, False)
                            nStartXX = e.Graphics.MeasureString(vbTab, ft).Width * 1.5
                            nStartYY = nStartYY + nRemGap
                        End If
                        ' The grade picks the SetColorFont flags, and grades 3 to 5 are drawn in
                        ' upper case.
                        nGrade = GetGradeValue([rem].iCodeRem)
                        Select Case nGrade
                            Case 1
                                SetColorFont(2, False, False, False)
                                sText = dv(nListInd)("Abbreviation")
                            Case 2
                                SetColorFont(2, False, True, False)
                                sText = dv(nListInd)("Abbreviation")
                            Case 3
                                SetColorFont(2, True, False, False)
                                sText = CStr(dv(nListInd)("Abbreviation")).ToUpper()
                            Case 4
                                SetColorFont(2, False, False, True)
                                sText = CStr(dv(nListInd)("Abbreviation")).ToUpper()
                            Case 5
                                SetColorFont(2, False, True, True)
                                sText = CStr(dv(nListInd)("Abbreviation")).ToUpper()
                        End Select
                        ' The brush colour is fntCol at the grade minus one, so grade 1 uses
                        ' fntCol(0).
                        bBr.Color = fntCol(nGrade - 1)
                        If nStartXX + e.Graphics.MeasureString(CStr(dv(nListInd)("Abbreviation")), ft).Width > Picture1.Width Then
                            SetColorFont(2, False, False, False)
                        End If
                        e.Graphics.DrawString(sText, ft, bBr, nStartXX, nStartYY)
                        ' refresh the current x coordinate For the graphics
                        nStartXX = nStartXX + e.Graphics.MeasureString(sText, ft).Width
                        ' The author code is drawn 2 points smaller just after the abbreviation,
                        ' and each replaced font is disposed at once. The font set afterwards
                        ' takes fntStd(2)'s face and size, so later entries are drawn with it
                        ' instead of the clip font.
                        If [rem].iCodeSrc <> -1 And bShowAuthors Then
                            ' reduce the font size by 2 to print the authors
                            Dim ftOld As Font = ft
                            ft = New Font(ft.Name, ft.Size - 2, ft.Style)
                            ftOld.Dispose()
                            ' print author code
                            sAuths = sAuths & [rem].iCodeSrc
                            sText = CStr([rem].iCodeSrc)
                            e.Graphics.DrawString(sText, ft, bBr, nStartXX, nStartYY)
                            nStartXX = nStartXX + e.Graphics.MeasureString(sText, ft).Width
                            ftOld = ft
                            ft = New Font(fntStd(2).Name, fntStd(2).Size, ft.Style)
                            ftOld.Dispose()
                        End If
                        SetColorFont(2, False, False, False)
                        sText = ", "
                        ' Each drawn entry ends with a comma separator, and x advances past it for
                        ' the next entry.
                        e.Graphics.DrawString(sText, ft, bBr, nStartXX, nStartYY)
                        nStartXX = nStartXX + e.Graphics.MeasureString(sText, ft).Width
                    End If
                    If sAuths <> "" Then sText = sText & ", " & sAuths
                End If

            Next
            ' nStartYY + Value is the absolute top of the last line, and adding LargeChange - 1
            ' makes that the highest reachable Value; the update is skipped above 32755.
            If nStartYY + VsbScroll.Value <= 32755 Then VsbScroll.Maximum = nStartYY + VsbScroll.Value + VsbScroll.LargeChange - 1
            ' calculate the new max page
            If (VsbScroll.Maximum - VsbScroll.LargeChange + 1) \ 50 > 0 Then
                VsbScroll.SmallChange = (VsbScroll.Maximum - VsbScroll.LargeChange + 1) \ 50
            Else
                VsbScroll.SmallChange = 1
            End If
            nGap = VsbScroll.SmallChange * 10
            'New scroll max
            VsbScroll.Maximum = VsbScroll.Maximum + nGap - VsbScroll.LargeChange
            VsbScroll.LargeChange = nGap
        Catch
        Finally
            ' Any exception ends the paint without a message, and these disposals run either way;
            ' this includes the form-level adapter and command, which are rebuilt on the next
            ' paint.
            If Not IsNothing(ft) Then ft.Dispose()
            If Not IsNothing(dv) Then dv.Dispose()
            If Not IsNothing(dt) Then dt.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
            remt1 = Nothing
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
        End Try
    End Sub


    Private Sub VsbScroll_Change(ByVal newScrollValue As Integer)
        Picture1.Refresh()
    End Sub


    Private Sub VsbScroll_Scroll_Renamed(ByVal newScrollValue As Integer)
        'Paint the picture control with the current scroll position
        Picture1.Refresh()
    End Sub

    ''' <summary>
    ''' Dragging the thumb repaints continuously, and EndScroll repaints once more; other scroll
    ''' event types are not handled here.
    ''' </summary>
    Private Sub VsbScroll_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VsbScroll.Scroll
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                VsbScroll_Scroll_Renamed(eventArgs.NewValue)
            Case System.Windows.Forms.ScrollEventType.EndScroll
                VsbScroll_Change(eventArgs.NewValue)
        End Select
    End Sub

    Private Sub FrmRemedy_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Repaints the form and its child controls so the list rewraps at the new width.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Handles wheel events from both the picture box and the form, so the list scrolls from
    ''' either.
    ''' </summary>
    Private Sub Picture1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseWheel, MyBase.MouseWheel
        ' One wheel notch (Delta 120) moves the value by 20 in the opposite direction, clamped to
        ' Minimum and the highest value the user can reach.
        Dim nStep As Integer = CInt(-e.Delta / 6)
        If VsbScroll.Value + nStep > VsbScroll.Maximum - VsbScroll.LargeChange + 1 Then
            VsbScroll.Value = VsbScroll.Maximum - VsbScroll.LargeChange + 1
        ElseIf VsbScroll.Value + nStep < VsbScroll.Minimum Then
            VsbScroll.Value = VsbScroll.Minimum
        Else
            VsbScroll.Value += nStep
        End If
        Picture1.Refresh()

    End Sub



End Class
