Imports VB = Microsoft.VisualBasic

''' <summary>
''' Modal pick list. Callers read nSelected, bSubstitute and bCombined after the form closes itself.
''' </summary>
Friend Class FrmXRef

    ''' <summary>
    ''' -1 means nothing chosen. Cancel, Combine All and Copy to CB1 set it.
    ''' </summary>
    Friend nSelected As Short '<- used in functions which call this form
    Friend bSubstitute As Boolean
    Friend sRubric As String
    Friend lOrdRef As Long
    Friend bCombined As Boolean

    Private Sub Button1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button1.Click

        CopyCombineXRefToClipboard(lOrdRef, sRubric)
        fDRAVIRIO.TsddRepertorise.Enabled = True
        nSelected = -1
        bSubstitute = False
        bCombined = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Shared by Jump, Cancel and Substitute. The button's Tag tells them apart: 0 is Jump, 1 is
    ''' Cancel, 2 is Substitute.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click, Command1.Click, Command0.Click
        Dim Index As Short = eventSender.tag
        bCombined = False
        ' Jump and Substitute keep the highlighted item in nSelected.
        If Index = 1 Then nSelected = -1
        If Index = 2 Then
            bSubstitute = True
        Else
            bSubstitute = False
        End If
        Me.Close()
    End Sub

    Private Sub FrmXRef_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        ' Any error in the layout below is skipped silently, leaving later steps to run with
        ' partial values.
        On Error Resume Next

        Me.Cursor = Cursors.Arrow

        Dim cItem As Short, pHeight As Integer
        Dim newRect As RectangleF
        Dim sText As String

        Dim bResizeForm As Boolean = True

        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
            bResizeForm = False
        End If

        'Use the settings in the form (colors, font) for the list box
        SetColorFont(2, False, False, False)

        ' Each item's Y is the previous rectangle's Bottom (Y + Height). Starting with Height 1
        ' puts the first item at Y = 1.
        newRect.Height = 1   'list items start at the very top of the picture box
        For cItem = 0 To asList.GetUpperBound(0)

            newRect.Y = newRect.Bottom
            newRect.X = 0 'Space at left of list items
            newRect.Width = Picture1.Width   'List item rectangles fill the display
            newRect.Height = newRect.Bottom + 5 'Size of item rectangle
            sText = asList(cItem).sName & " (" & CStr(asList(cItem).nCount) & ")"
            Using g As Graphics = CreateGraphics()
                newRect.Height = g.MeasureString(sText, fFont, newRect.Width).Height
            End Using
            asList(cItem).rPosn = newRect    'Save dimensions for later clicks

        Next cItem

        pHeight = (newRect.Bottom + newRect.Height) * nDPIy + 80 'Add a margin of about 5 mm

        ' Caps the form at 70% of the desktop, for example 700 on a 1000-high desktop.
        If pHeight > DeskTopRct.Height * 0.7 Then pHeight = DeskTopRct.Height * 0.7

        Me.Height = pHeight

        ' Moves the form up so its bottom edge stays on the desktop.
        If Me.Top + Me.Height > DeskTopRct.Height Then
            Me.Top = DeskTopRct.Height - Me.Height
        End If

        VScroll1.SetBounds(Picture1.Left + Picture1.Width, Picture1.Top, VScroll1.Width, Picture1.Height)

        ' Runs on every activation, so the highlight always returns to the first item.
        nSelected = 0    'highlight first item in list
        Command0.Focus()
        Picture1.Refresh()

    End Sub

    Private Sub FrmXRef_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.Up Then
            If nSelected > 0 Then
                nSelected = nSelected - 1
                Picture1.Refresh()
            End If
            KeyCode = 0
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            If asList.GetUpperBound(0) > nSelected Then
                nSelected = nSelected + 1
                Picture1.Refresh()
            End If
            KeyCode = 0
        End If
    End Sub

    Private Sub FrmXRef_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        SetLocalText(Me)

    End Sub

    Private Sub List1_DblClick()
        'react as if the OK button has been pressed
        Command1_Click(Command0, New System.EventArgs())
    End Sub

    Private Sub FrmXRef_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        VScroll1.SetBounds(Picture1.Left + Picture1.Width, Picture1.Top, VScroll1.Width, Picture1.Height)

    End Sub



    Private Sub Picture1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Picture1.DoubleClick
        Command1_Click(Command0, New System.EventArgs())
    End Sub

    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim nItem As Short

        ' Starts at the scroll offset because Paint stores on-screen rectangles only for items
        ' from there down. Strict comparisons mean a click exactly on an item edge selects
        ' nothing.
        For nItem = VScroll1.Value To CShort(asList.GetUpperBound(0))
            With asList(nItem)
                If X > .rPosn.Left And X < .rPosn.Right And Y > .rPosn.Top And Y < .rPosn.Bottom Then
                    nSelected = nItem ':An item has been clicked
                    Picture1.Refresh()
                    Exit For
                End If
            End With
        Next nItem

    End Sub

    Private Sub Picture1_MouseWheel(sender As Object, e As MouseEventArgs) Handles Picture1.MouseWheel, Me.MouseWheel

        ' One wheel notch is a Delta of 120, so a notch down (-120) gives +1. A half notch (60)
        ' rounds to 0.
        Dim Incr As Integer = -e.Delta / 120
        ' move down -> value increases, wheel goes down (delta is negative)
        ' move up -> value decrease, wheel goes up (delta is positive)
        If VScroll1.Value + Incr > VScroll1.Maximum Then
            VScroll1.Value = VScroll1.Maximum
        ElseIf VScroll1.Value + Incr < VScroll1.Minimum Then
            VScroll1.Value = VScroll1.Minimum
        Else
            VScroll1.Value += Incr
        End If
        Picture1.Refresh()
    End Sub

    Private Sub Picture1_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint


        Dim cItem As Short
        Dim newRect As RectangleF
        Dim sText As String
        Dim newFont As Font = Nothing : SetColorFont(2, newFont)
        Dim fgColour As Color = Picture1.ForeColor 'The Main List has no separate forecolour for selected items
        Dim bgColour As Color = Picture1.BackColor

        If IsNothing(asList) Then Exit Sub

        ' The first visible item is drawn at Y = 0, and each one below the last. Its rectangle is
        ' saved so MouseUp tests what is actually on screen.
        For cItem = VScroll1.Value To CShort(asList.GetUpperBound(0))

            bBr.Color = fgColour
            newRect.Y = newRect.Bottom
            newRect.X = 0    'No margin at left of list items (LHS of picture

            newRect.Width = Picture1.Width   'List item rectangles fill the display
            newRect.Height = Picture1.Height 'Initial value will be adjusted
            sText = asList(cItem).sName & " (" & CStr(asList(cItem).nCount) & ")"
            newRect.Height = eventArgs.Graphics.MeasureString(sText, newFont, newRect.Width).Height
            eventArgs.Graphics.DrawString(sText, newFont, bBr, newRect)

            asList(cItem).rPosn = newRect
            'Draw the highlight rectangle only if this item is selected
            If cItem = nSelected Then 'Draw a highlight rectangle here
                'Use the same colour 
                bBr.Color = fgColour
                ' Fills with the text colour, then redraws the text in the background colour, so
                ' the selected item appears inverted.
                eventArgs.Graphics.FillRectangle(bBr, newRect)
                'but use the background colour for the text on the highlight
                bBr.Color = bgColour
                eventArgs.Graphics.DrawString(sText, newFont, bBr, newRect)
            End If   'The selected item's highlighted

        Next cItem

        If Not IsNothing(newFont) Then newFont.Dispose()

    End Sub

    Private Sub VScroll1_Change(ByVal newScrollValue As Integer)

        Picture1.Refresh()

    End Sub

    Private Sub VScroll1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll1.Scroll
        Select Case eventArgs.Type
            ' Repaints only when a scroll finishes, not while the thumb is being dragged.
            Case System.Windows.Forms.ScrollEventType.EndScroll 'handles all cases for this events
                VScroll1_Change(eventArgs.NewValue)
            Case Else 'unknown events (handles all case for unknown events)
        End Select
    End Sub

    ''' <summary>
    ''' Hiding on focus loss leaves nSelected and the flags unchanged.
    ''' </summary>
    Private Sub FrmXRef_Deactivate(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Deactivate
        'If activation is back to main form
        Me.Hide() 'Disappear

    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        'There must be a cross reference selected in the left hand list
        If asList.GetLength(0) > 0 Then
            If nSelected > -1 Then
                ' lOrdref packs two numbers. For example, 3000042 gives 43 (remainder plus one)
                ' and 3 (quotient).
                CopySingleReptoClipboard(GetRepertory(asList(nSelected).lOrdref Mod 1000000 + 1, CInt(asList(nSelected).lOrdref \ 1000000), True), 0)
                nSelected = -1
                Me.Close()
            End If
        End If

    End Sub

End Class
