' Runs a clipboard window that lists symptom rows for the clipboard slot given by clipindex, and
' draws each row's remedies. Loading translates the menus and toolbar items, applies the stored
' colours, fills the tooltip table and sizes the scrollbar to the second dimension of ClipSymp.
' Mouse clicks hit-test the row rectangles in arrCRep, change the bHighlight flags in ClipSymp,
' and then repaint PicDisplay. Drawremedies takes x, y, rowctr and nfntOffset by reference, so the
' caller's layout position carries on after the remedies it draws. Closing only hides the window
' and saves its placement, colours and fonts.
Imports System.ComponentModel

Partial Public Class FrmClip
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the first element of the txtSymp array last passed to Drawremedies; it is set only
    ''' after a row's remedies have been drawn without error.
    ''' </summary>
    Private ap As String

#Region "Display code"

    Private Sub FrmClip_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Resets intPage to a single element each time the form loads.
        ReDim intPage(0)

        Try
            If bLog Then LogData("CM Internationalisation")
            SetLocalText(Me) 'internationalisation
            SetColours(Me)
            ' Translates the context menu to three levels deep; any deeper submenus keep their
            ' design-time text.
            For Each menuitem As MenuItem In ContextMenu1.MenuItems
                menuitem.Text = GetLocalString(menuitem.Text)
                For Each menusub As MenuItem In menuitem.MenuItems
                    menusub.Text = GetLocalString(menusub.Text)
                    For Each menusubsub As MenuItem In menusub.MenuItems
                        menusubsub.Text = GetLocalString(menusubsub.Text)
                    Next
                Next
            Next
            ' The window title is the user-visible name stored in the settings record of this
            ' clipboard slot.
            Text = gaCBSet(clipindex).Username
            ToolStrip2.BackColor = cBackColorRight
            '=======================
            Try
                ' This inner Try swallows errors in toolbar translation, so one bad item stops the
                ' rest of the translation but not the setup that follows.
                Try
                    For Each tsb As ToolStripItem In ToolStrip2.Items
                        ' The plain "Weight" caption is looked up under the key "&Weight" instead
                        ' of its own text; every other item is looked up by its current text.
                        If String.Compare(tsb.Text, "Weight") = 0 Then
                            tsb.Text = GetLocalString("&Weight")
                        Else
                            tsb.Text = GetLocalString(tsb.Text)
                        End If
                    Next
                    For Each tsb As ToolStripItem In TsbCopy.DropDownItems
                        tsb.Text = GetLocalString(tsb.Text)
                    Next
                    For Each tsb As ToolStripItem In TsbDelete.DropDownItems
                        tsb.Text = GetLocalString(tsb.Text)
                    Next
                    For Each tsb As ToolStripItem In TsbSelect.DropDownItems
                        tsb.Text = GetLocalString(tsb.Text)
                    Next
                    For Each tsb As ToolStripItem In TsbRep.DropDownItems
                        tsb.Text = GetLocalString(tsb.Text)
                    Next
                    For Each tsb As ToolStripItem In TsbWt.DropDownItems
                        tsb.Text = GetLocalString(tsb.Text)
                    Next
                Catch
                End Try
                Tsdd1.Text = GetLocalString(Tsdd1.Text)
                ' Only one of the Show rx and Hide rx buttons is visible at a time, and
                ' bShowClipNoRem chooses which; when Im is Nothing both keep their design-time
                ' state.
                If Not IsNothing(Im) Then
                    If bShowClipNoRem Then
                        TsbShow.Text = GetLocalString("Show rx")
                        TsbShow.Visible = True
                        TsbHide.Visible = False
                    Else
                        TsbHide.Text = GetLocalString("Hide rx")
                        TsbShow.Visible = False
                        TsbHide.Visible = True
                    End If
                End If
                ' Undo is available only while aDelSympList holds deleted entries.
                TsbUndo.Enabled = (aDelSympList.Count > 0)
                '============

                MinimumSize = New Drawing.Size(MinimumSize.Width, MinimumSize.Height + 32)
            Catch ex As Exception
                ' A failure in the toolbar setup is reported to the user; a failure anywhere else
                ' in Load is silently ignored by the outer Catch.
                MsgBox(ex.Message)
            End Try

            ' Moves PicClips into Panel2 and fills it, so it resizes with the panel.
            Panel2.Controls.Add(PicClips)
            PicClips.Dock = DockStyle.Fill
            VScrollBar1.Value = 0
            ' KeyPreview lets the form see key presses before the focused control does.
            KeyPreview = True
            PicDisplay.ForeColor = fntClipStd(clipindex, 0).Colour
            PicDisplay.BackColor = fntClipCol(clipindex)
            sCToolTips(0) = LocGetStr(ELocGuruStringID.Hardcode137_str)
            sCToolTips(1) = LocGetStr(ELocGuruStringID.Hardcode138_str)
            sCToolTips(2) = LocGetStr(ELocGuruStringID.Hardcode139_str)
            sCToolTips(3) = LocGetStr(ELocGuruStringID.Hardcode140_str)
            sCToolTips(4) = LocGetStr(ELocGuruStringID.Hardcode141_str)
            sCToolTips(5) = LocGetStr(ELocGuruStringID.Hardcode142_str)
            sCToolTips(6) = LocGetStr(ELocGuruStringID.Hardcode143_str)
            sCToolTips(7) = LocGetStr(ELocGuruStringID.Hardcode144_str)
            sCToolTips(8) = LocGetStr(ELocGuruStringID.Hardcode145_str)
            sCToolTips(9) = LocGetStr(ELocGuruStringID.Hardcode146_str)
            sCToolTips(10) = LocGetStr(ELocGuruStringID.Hardcode147_str)
            sCToolTips(11) = LocGetStr(ELocGuruStringID.Hardcode148_str)
            ' Tooltips 12 to 16 share one localised string and differ only by the suffix 1 to 5.
            sCToolTips(12) = LocGetStr(ELocGuruStringID.Hardcode149_str) & " 1"
            sCToolTips(13) = LocGetStr(ELocGuruStringID.Hardcode149_str) & " 2"
            sCToolTips(14) = LocGetStr(ELocGuruStringID.Hardcode149_str) & " 3"
            sCToolTips(15) = LocGetStr(ELocGuruStringID.Hardcode149_str) & " 4"
            sCToolTips(16) = LocGetStr(ELocGuruStringID.Hardcode149_str) & " 5"
            sCToolTips(17) = LocGetStr(ELocGuruStringID.Hardcode150_str)
            sCToolTips(18) = LocGetStr(ELocGuruStringID.Hardcode151_str)
            sCToolTips(19) = LocGetStr(ELocGuruStringID.Hardcode152_str)
            PicClips.AllowDrop = True
            PicDisplay.Focus()
            ' A user-driven scroll stops at Maximum − LargeChange + 1, so adding LargeChange lets
            ' the value reach one past the last row index; for example, an upper bound of 49 and a
            ' LargeChange of 10 give Maximum 59 and a top reachable value of 50.
            VScrollBar1.Maximum = ClipSymp.GetUpperBound(1) + VScrollBar1.LargeChange
            ' The settings key uses the zero-based clipindex, while the sections written in
            ' FrmClip_Closing use clipindex + 1.
            bShowAuthorsClip = GetBoolValue("Settings", "Show authors clipboard " & clipindex.ToString, False)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Removes this window's "C" plus clipindex key from cClipForm so the entry no longer refers to
    ''' this form.
    ''' </summary>
    Private Sub FrmClip_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        'stop clipboard form loading again
        cClipForm.Remove("C" & clipindex)
        SaveClipboardSettings(Me)
    End Sub

    ''' <summary>
    ''' Cancelling the close keeps the form instance alive and merely hides it, so its state
    ''' survives for the next time it is shown.
    ''' </summary>
    Private Sub FrmClip_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        e.Cancel = True
        gaCBSet(clipindex).location = Location
        ' The outer Size, not ClientSize, is stored in the clientsize field.
        gaCBSet(clipindex).clientsize = Size
        gaCBSet(clipindex).Windowstate = WindowState
        Visible = False
        SaveClipboardSettings(Me)

        ' VB evaluates + before &, so clipindex 0 builds the section name "Clipboard 1 Bgd"; the
        ' colour is saved as a signed ARGB integer.
        WriteSettingsFile("Clipboard " & clipindex + 1 & " Bgd", "Background", fntClipCol(clipindex).ToArgb.ToString)
        ' Font slots 0, 1 and 2 are saved as Primary, Secondary and Remedy; Drawremedies draws
        ' remedy names with slot 2.
        SaveFontSettings("Font Clipboard " & clipindex + 1 & " Primary", fntClipStd(clipindex, 0))
        SaveFontSettings("Font Clipboard " & clipindex + 1 & " Secondary", fntClipStd(clipindex, 1))
        SaveFontSettings("Font Clipboard " & clipindex + 1 & " Remedy", fntClipStd(clipindex, 2))
        WriteSettingsFile("Clipboard", "Pointer", booPointer.ToString)
        WriteSettingsFile("Clipboard", "Apply Weighting", g_bWeighting.ToString)
    End Sub

    ''' <summary>
    ''' Right-click opens the context menu. Any other button changes the selection: no modifier
    ''' selects only the clicked row, Shift extends a block, and other modifiers toggle the clicked
    ''' row without clearing the rest.
    ''' </summary>
    Private Sub PicDisplay_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicDisplay.MouseUp
        'works out which symptom and highlights or shows menu if
        'appropriate for more detail to test synchronisation
        Dim ctr As Integer
        Dim strKey As Short
        Dim nStart As Integer
        Dim nEnd As Integer
        Dim nStep As Integer

        Try
            ' The click position is kept in mseX and mseY, with y lifted by 2, so the menu
            ' handlers can tell which row was clicked.
            If e.Button = MouseButtons.Right Then
                mseX = e.X ' For the context menu
                mseY = e.Y - 2
                nPopupValue = 0
                ContextMenu1.Show(CType(sender, Control), New Drawing.Point(e.X, e.Y))
            Else
                ' Keys.Shift is &H10000, Control &H20000 and Alt &H40000, so dividing gives 1 for
                ' Shift alone, 0 for no modifier, and 2 or more when Control or Alt is held.
                strKey = CType(ModifierKeys \ &H10000, Short)
                ' With no modifier, every highlight is cleared first and the Else branch below
                ' then toggles the clicked row, which leaves just that row selected.
                If strKey = 0 Then
                    For ctr = 0 To ClipSymp.GetUpperBound(1)
                        ClipSymp(clipindex, ctr).bHighlight = False
                    Next ctr
                End If
                If strKey = 1 Then
                    nStart = -1
                    nEnd = -1
                    ' The hit test stops at the last ClipSymp row, so rectangles in arrCRep beyond
                    ' the row count are ignored.
                    For ctr = 0 To arrCRep.GetUpperBound(0)
                        If ctr <= ClipSymp.GetUpperBound(1) Then
                            If e.X >= arrCRep(ctr).Left And e.X < (arrCRep(ctr).Left + arrCRep(ctr).Width) Then
                                If e.Y >= arrCRep(ctr).Top And e.Y < (arrCRep(ctr).Top + arrCRep(ctr).Height) Then
                                    nEnd = ctr
                                    Exit For
                                End If
                            End If
                        End If
                    Next ctr
                    ' Find the start of the block
                    For ctr = 0 To ClipSymp.GetUpperBound(1)
                        ' Takes the lowest-index highlighted row other than the clicked one as the
                        ' anchor. For example, with rows 2 and 8 highlighted, a Shift-click on row
                        ' 5 highlights rows 2 to 5 and leaves row 8 as it was.
                        If ClipSymp(clipindex, ctr).bHighlight = True And Not ctr = nEnd Then
                            nStart = ctr
                            Exit For
                        End If
                    Next ctr
                    ' When nothing else is highlighted, the block is only the clicked row.
                    If nStart = -1 Then nStart = nEnd ' No Previous block found
                    If nEnd = -1 Then Exit Sub ' No end found
                    nStep = 1
                    ' Walks downward when the anchor lies below the click; for example, anchor 4
                    ' and click 0 highlight rows 4, 3, 2, 1 and 0.
                    If nStart > nEnd Then nStep = -1
                    For ctr = nStart To nEnd Step nStep
                        ClipSymp(clipindex, ctr).bHighlight = True
                    Next ctr
                Else
                    For ctr = 0 To arrCRep.GetUpperBound(0)
                        If ctr <= ClipSymp.GetUpperBound(1) Then
                            If e.X >= arrCRep(ctr).Left And e.X < (arrCRep(ctr).Left + arrCRep(ctr).Width) Then
                                If e.Y >= arrCRep(ctr).Top And e.Y < (arrCRep(ctr).Top + arrCRep(ctr).Height) Then
                                    ' Rows with an empty rubric cannot be toggled, though the
                                    ' click still ends the search.
                                    If Len(ClipSymp(clipindex, ctr).strRubric) > 0 Then
                                        ClipSymp(clipindex, ctr).bHighlight = Not ClipSymp(clipindex, ctr).bHighlight
                                    End If
                                    Exit For
                                End If
                            End If
                        End If
                    Next ctr
                End If
                PicDisplay.Refresh()
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub VScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        PicDisplay.Refresh()
    End Sub

    Private Sub VScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        PicDisplay.Refresh()
    End Sub

#End Region

#Region "Remedies"

    ''' <summary>
    ''' Gathers the remedies of row ctr from ClipRem and the row's uRem list, leaves out those whose
    ''' authors are all in asAuthEx, and draws each name styled by its grade. An author label or
    ''' marker follows each name, and lines wrap at the picture's right edge. x, y, ypos and rowctr
    ''' keep advancing across calls; x returns to xpos1 when the row is done.
    ''' </summary>
    Public Sub Drawremedies(ByRef ctr As Integer, ByVal e As PaintEventArgs, ByRef x As Single, ByRef xpos1 As Single, ByRef y As Single, ByVal indentlevel As Integer, ByVal vClipScale As Integer, ByRef rowctr As Integer, ByRef nfntOffset As Single, ByVal txtSymp() As String)

        ' ARGUMENTS
        ' Ctr        = current row being displayed
        ' e          = paintevent from picturebox
        ' X          = current distance accross screen for next item to be plotted
        ' Y          = current distance down screen for next item to be plotted
        ' indentlevel= number of tabs to indent entries

        Dim aRemList As New List(Of Drug)
        Dim ctr1 As Integer
        Dim ctr2 As Integer
        Dim ctr3 As Integer
        Dim strRemedy As String
        Dim strAuth As String
        Dim strSep As String
        Dim booAuthor As Boolean
        Dim nWidth As Integer
        Dim vCurrRow As Single
        Dim nGrade As Integer
        ' The author label font is three quarters the size of the remedy font in slot 2.
        Dim fAuth As New Font(fntClipStd(clipindex, 2).Name, CSng(fntClipStd(clipindex, 2).Size * 0.75))


        ' Passed as the comparer to Remedy.BinarySearch to find a remedy entry from its numeric
        ' code.
        Dim objR As New ClsCompare.RLFinder()
        ' Draw Remedies for SDAs
        Dim bBrush As New SolidBrush(Color.Black)
        Dim booExist As Boolean

        Try
            fFont = New Font("Arial", 10)
            SetColorFont(1, False, False, False)
            ' vCurrRow becomes the height of colour-font 1 minus that of colour-font 2, clamped at
            ' zero; ypos moves down by fifteen times this difference.
            vCurrRow = fFont.Height
            ' vScale, the line step for wrapping, is set from the font height only while it is
            ' still zero.
            If vScale = 0 Then vScale = fFont.GetHeight
            SetColorFont(2, False, False, False)
            vCurrRow = vCurrRow - fFont.Height
            If vCurrRow < 0 Then vCurrRow = 0
            ypos += vCurrRow * 15
            ' Indent is one tab width times (indentlevel × nIndentFactor / 2 + 0.5); for example,
            ' indentlevel 1 with nIndentFactor 2 gives 1.5 tab widths.
            nWidth = CInt(e.Graphics.MeasureString(Chr(9), fFont).Width * ((indentlevel * nIndentFactor / 2) + 0.5))

            If ClipSymp(clipindex, ctr).lCrossRef <> 0 OrElse (Not IsNothing(ClipSymp(clipindex, ctr).uRem) AndAlso ClipSymp(clipindex, ctr).uRem.Count > 0) Then
                ' The row's stored remedies are the lCrossRef consecutive ClipRem entries starting
                ' at Firstrem. booExist stays False when lCrossRef is 0, because it is set only
                ' inside this loop.
                For ctr2 = ClipData(clipindex, ctr).Firstrem To ClipData(clipindex, ctr).Firstrem + ClipSymp(clipindex, ctr).lCrossRef - 1
                    ' The book number is lOrdRef divided by 1,000,000 and zero-padded to five
                    ' digits; for example, lOrdRef 12003456 checks for the file Data\SDA00012.
                    booExist = FileExists(sAppPath & "Data\SDA" & Format(ClipSymp(clipindex, ctr).lOrdRef \ 1000000, "00000"))
                    aRemList.Add(ClipRem(ctr2))
                Next
                If Not IsNothing(ClipSymp(clipindex, ctr).uRem) Then
                    ' The combined list is sorted alphabetically only when user remedies are
                    ' merged in or lOrdRefAdd is 1; otherwise the ClipRem order is kept.
                    If ClipSymp(clipindex, ctr).uRem.Count > 0 OrElse ClipSymp(clipindex, ctr).lOrdRefAdd = 1 Then
                        For ctr2 = 0 To ClipSymp(clipindex, ctr).uRem.Count - 1
                            aRemList.Add(ClipSymp(clipindex, ctr).uRem(ctr2))
                        Next ctr2
                        ' sort the remedy list alphabetically

                        Dim asRem As Drug() = aRemList.ToArray
                        Array.Sort(asRem, New ClsCompare.RemedyComparerAlpha)
                        aRemList.Clear()
                        aRemList.AddRange(asRem)
                    End If
                End If
                For ctr2 = 0 To aRemList.Count - 1
                    ' Entries with a remedy code of zero or less are skipped.
                    If aRemList(ctr2).iCodeRem > 0 Then
                        ' Any error while resolving or drawing one remedy is swallowed here, so
                        ' only that remedy is left out and the loop goes on.
                        Try
                            strAuth = ""
                            booAuthor = False
                            ' When author display is on, the code works out both whether to hide
                            ' the remedy (booAuthor) and the label text (strAuth); when it is off,
                            ' only whether to hide it.
                            If bShowAuthorsClip Then
                                If booExist Then ' Book exists 
                                    ' A user-added remedy with a single author uses iAuNum
                                    ' directly as the author number, with no lookup in the book.
                                    If aRemList(ctr2).iAuCt = 1 And aRemList(ctr2).bUserAdded Then
                                        ctr3 = aRemList(ctr2).iAuNum
                                        booAuthor = asAuthEx.IndexOf(ctr3) > -1
                                        If Not booAuthor AndAlso ctr3 > -1 Then strAuth = CStr(ctr3)
                                    Else
                                        If aRemList(ctr2).iAuCt < 2 Then
                                            ' GetAuthor receives the author index, the book number
                                            ' and the remedy code reduced modulo 10000.
                                            ctr3 = modMain.GetAuthor(aRemList(ctr2).iAuNum, CInt(ClipSymp(clipindex, ctr).lOrdRef \ 1000000), aRemList(ctr2).iCodeRem Mod 10000)
                                            booAuthor = asAuthEx.IndexOf(ctr3) > -1
                                            If Not booAuthor AndAlso ctr3 > -1 Then strAuth = CStr(ctr3)
                                        ElseIf aRemList(ctr2).iAuCt > 1 Then
                                            ' A remedy with several authors is hidden only if
                                            ' every one of them is in asAuthEx; its label is the
                                            ' marker "-1", drawn later as a small square.
                                            booAuthor = True
                                            For ctr1 = 0 To aRemList(ctr2).iAuCt - 1
                                                ctr3 = modMain.GetAuthor(aRemList(ctr2).iAuNum + ctr1, CInt(ClipSymp(clipindex, ctr).lOrdRef \ 1000000), aRemList(ctr2).iCodeRem Mod 10000)
                                                booAuthor = booAuthor And asAuthEx.IndexOf(ctr3) > -1
                                            Next
                                            strAuth = "-1"
                                        End If
                                    End If
                                Else
                                    ' Without a book file, iCodeSrc is the author number when it
                                    ' is 0 or more, and -2 means iAuNum holds it; any other value
                                    ' leaves the remedy shown with no label.
                                    If aRemList(ctr2).iCodeSrc > -1 Then
                                        booAuthor = asAuthEx.IndexOf(aRemList(ctr2).iCodeSrc) > -1
                                        If Not booAuthor Then strAuth = CStr(aRemList(ctr2).iCodeSrc)
                                    ElseIf aRemList(ctr2).iCodeSrc = -2 Then
                                        booAuthor = asAuthEx.IndexOf(aRemList(ctr2).iAuNum) > -1
                                        If Not booAuthor Then strAuth = CStr(aRemList(ctr2).iAuNum)
                                    End If
                                End If
                            Else
                                ' if book exists, search through array for current authors combined weighting for the displayed source.
                                ' If it exists then display it.
                                If booExist And Not aRemList(ctr2).bUserAdded Then
                                    If aRemList(ctr2).iAuCt = 0 Then
                                        ctr3 = modMain.GetAuthor(aRemList(ctr2).iAuNum, CInt(ClipSymp(clipindex, ctr).lOrdRef \ 1000000), aRemList(ctr2).iCodeRem Mod 10000)
                                        booAuthor = asAuthEx.IndexOf(ctr3) > -1
                                    ElseIf aRemList(ctr2).iAuCt > 0 Then
                                        booAuthor = True
                                        For ctr1 = 0 To aRemList(ctr2).iAuCt - 1
                                            ctr3 = modMain.GetAuthor(aRemList(ctr2).iAuNum + ctr1, CInt(ClipSymp(clipindex, ctr).lOrdRef \ 1000000), aRemList(ctr2).iCodeRem Mod 10000)
                                            booAuthor = booAuthor And asAuthEx.IndexOf(ctr3) > -1
                                        Next
                                    End If
                                Else
                                    If Not aRemList(ctr2).iCodeSrc = -1 Then booAuthor = asAuthEx.IndexOf(aRemList(ctr2).iCodeSrc) > -1
                                End If
                            End If
                            If Not booAuthor Then
                                If aRemList(ctr2).iCodeRem > 9999 Then
                                    ' Codes above 9999 are reduced modulo 10000 before the name
                                    ' lookup; for example, 30123 looks up remedy 123.
                                    strRemedy = CType(Remedy(Remedy.BinarySearch(aRemList(ctr2).iCodeRem Mod 10000, objR)), RemedyList).sRem
                                Else
                                    strRemedy = CType(Remedy(Remedy.BinarySearch(aRemList(ctr2).iCodeRem, objR)), RemedyList).sRem
                                End If
                                ' If the previous item already ran past the right limit, x returns
                                ' to the left margin (35 with the pointer column, 15 without, plus
                                ' the indent), and ypos moves down by vClipScale.
                                If x > PicDisplay.Width - VScrollBar1.Width - xpos1 Then
                                    If booPointer Then
                                        x = 35 + nWidth
                                    Else
                                        x = 15 + nWidth
                                    End If
                                    ypos += vClipScale
                                    rowctr += 1
                                End If
                                SetClipColorFont(0)
                                nfntOffset = fFont.Height
                                nGrade = GetGradeValue(aRemList(ctr2).iCodeRem)
                                ' The grade from GetGradeValue chooses the case and style; grade 0
                                ' and grades above 5 fall to regular lowercase.
                                Select Case nGrade
                                    Case 1  ' lowercase
                                        nStyle = FontStyle.Regular
                                        strRemedy = strRemedy.ToLower
                                    Case 2 ' lowercase italics
                                        nStyle = FontStyle.Italic
                                        strRemedy = strRemedy.ToLower
                                    Case 3 ' uppercase bold
                                        nStyle = FontStyle.Bold
                                        strRemedy = strRemedy.ToUpper
                                    Case 4  ' uppercase bold underline
                                        nStyle = FontStyle.Bold Or FontStyle.Underline
                                        strRemedy = strRemedy.ToUpper
                                    Case 5 ' lowercase italics underline
                                        nStyle = FontStyle.Italic Or FontStyle.Underline
                                        strRemedy = strRemedy.ToLower
                                    Case Else ' None of the above
                                        nStyle = FontStyle.Regular
                                        strRemedy = strRemedy.ToLower
                                End Select
                                ' Colours are indexed from zero, so grade 1 uses fntCol(0).
                                bBr.Color = fntCol(nGrade - 1)
                                nfntOffset = nfntOffset - fFont.Height
                                ' Every entry but the last in the list is followed by ", ".
                                If ctr2 < aRemList.Count - 1 Then
                                    strSep = ", "
                                Else
                                    strSep = ""
                                End If
                                ' Predicts overflow from the width of the name, the author label
                                ' and the separator together, and wraps by moving y down by vScale
                                ' before drawing.
                                If x + e.Graphics.MeasureString(strRemedy & strAuth & strSep, fFont).Width > (PicDisplay.Width - VScrollBar1.Width) - xpos1 Then
                                    y += vScale
                                    If booPointer Then
                                        x = 35 + nWidth
                                    Else
                                        x = 15 + nWidth
                                    End If
                                    rowctr += 1
                                End If
                                fFont.Dispose()
                                fFont = New Font(fntClipStd(clipindex, 2).Name, fntClipStd(clipindex, 2).Size, nStyle)
                                nRetSx = e.Graphics.MeasureString(strRemedy, fFont)
                                ' Passes the drawn name's position and measured size, with the
                                ' remedy and its row, to SetRemLink.
                                SetRemLink(strRemedy, x, y, nRetSx.Height, nRetSx.Width, aRemList(ctr2), ctr)
                                e.Graphics.DrawString(strRemedy, fFont, bBr, x, y)
                                ' The next x is pulled back 3 pixels from the measured width, or
                                ' 6.5 for grade 3, to close up the spacing that MeasureString
                                ' adds.
                                If nGrade = 3 Then
                                    x = CSng(x + (nRetSx.Width - 6.5))
                                Else
                                    x = x + (nRetSx.Width - 3)
                                End If
                                nStyle = FontStyle.Regular
                                fAuth.Dispose()
                                fAuth = New Font(fntClipStd(clipindex, 2).Name, CSng(fntClipStd(clipindex, 2).Size * 0.75), nStyle)
                                If booExist Then
                                    ' The author label is drawn 3 pixels above the remedy
                                    ' baseline, and y is restored afterwards.
                                    y -= 3
                                    If String.Compare(strAuth, "-1", True) <> 0 Then
                                        nRetSx = e.Graphics.MeasureString(strAuth, fAuth)
                                        e.Graphics.DrawString(strAuth, fAuth, bBr, x, y)
                                        If strAuth.Length > 0 Then x = x + (nRetSx.Width - 3)
                                    Else
                                        ' The "-1" multi-author marker is a 4×4 black square at
                                        ' the remedy's baseline, in place of text.
                                        e.Graphics.FillRectangle(bBrush, x, y + 3, 4, 4)
                                    End If
                                    y += 3
                                Else
                                    ' Author number
                                    y -= 3
                                    nRetSx = e.Graphics.MeasureString(strAuth, fAuth)
                                    e.Graphics.DrawString(strAuth, fAuth, bBr, x, y)
                                    If strAuth.Length > 0 Then x = x + (nRetSx.Width - 3)
                                    y += 3
                                End If
                                fFont.Dispose()
                                ' nStyle has been reset to Regular, so the separator is drawn
                                ' unstyled in the remedy font.
                                fFont = New Font(fntClipStd(clipindex, 2).Name, fntClipStd(clipindex, 2).Size, nStyle)
                                nRetSx = e.Graphics.MeasureString(strSep, fFont)
                                e.Graphics.DrawString(strSep, fFont, bBr, x, y)
                                x += nRetSx.Width
                            End If
                        Catch
                        End Try
                    End If
                Next ctr2
            End If
            ' Returns x to the caller's starting column and restores colour-font 1 for the text
            ' that follows.
            x = xpos1
            SetClipColorFont(1)
            ap = txtSymp(0)
        Catch

        Finally
            ' fFont is a shared field and is not disposed here; only the local brush and the
            ' author font are released.
            If Not IsNothing(bBrush) Then bBrush.Dispose()
            fAuth.Dispose()
        End Try
    End Sub
#End Region

End Class
