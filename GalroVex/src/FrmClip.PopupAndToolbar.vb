' Draws the clipboard form's remedy popup and its title strip, and handles the toolbar and menu
' commands, most of which pass straight to other methods of the form. The paint handler reads
' shared state set elsewhere. nPopupValue picks the mode: 1 lists the remedy's source authors and
' publications, and -1 shows an English translation. PicRemPopup.Tag holds "first|second" text
' segments, and VscRemPopup.Value sets how far the content is scrolled. Toolbar handlers act on
' the clipboard chosen by clipindex, and the display controls are refreshed so the change shows at
' once.
Option Compare Text

Imports System.IO

Partial Public Class FrmClip
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paints the popup from top to bottom by moving one layout rectangle (rF) down after each
    ''' block of text. GetPrintLimit measures each block, and its Y value sets how far to move. Any
    ''' exception ends painting silently through the outer empty Catch, so the popup can be left
    ''' partly drawn.
    ''' </summary>
    Private Sub PicRemPopup_Paint(ByVal sender As Object, ByVal e As _
        System.Windows.Forms.PaintEventArgs) Handles PicRemPopup.Paint
        Dim nAuth As Integer = Nothing
        Dim sTxt As String = ""
        Dim dRem As Drug = Nothing
        Dim rClip As Rectangle
        Dim rF As RectangleF
        Dim pLimit As PointF
        Dim fStyle(3) As Font
        Try
            rClip.X = 0
            ' Subtracting 1 keeps the one-pixel border inside the control's client area.
            rClip.Width = (sender.Width - 1)
            rClip.Y = 0
            rClip.Height = (sender.Height - 1)
            Using pBorder As New Pen(Color.DarkSlateGray, 1)
                e.Graphics.DrawRectangle(pBorder, rClip)
            End Using

            'Set the remedy text
            If nPopupValue = 1 Then
                ' The selected hyperlink entry supplies the author code, the text to show and the
                ' remedy object. If the remedy cannot be read, dRem stays Nothing.
                If Not IsNothing(arrRLink) Then
                    nAuth = CType(arrRLink(nRemSel), Hyper).AuthorCode
                    sTxt = CType(arrRLink(nRemSel), Hyper).hypertext
                    Try
                        dRem = CType(arrRLink(nRemSel), Hyper).dRem
                    Catch
                        dRem = Nothing
                    End Try
                End If
                ' Four styles are built from the same base font (index 19): underline for the
                ' "Source" heading, bold for authors, italic for titles and regular for the other
                ' lines. They are released in the Finally block.
                SetColorFont(19, fFont, False, False, False)
                fStyle(0) = New Font(fntStd(19).Name, fntStd(19).Size, FontStyle.Underline)
                fStyle(1) = New Font(fntStd(19).Name, fntStd(19).Size, FontStyle.Bold)
                fStyle(2) = New Font(fntStd(19).Name, fntStd(19).Size, FontStyle.Italic)
                fStyle(3) = New Font(fntStd(19).Name, fntStd(19).Size, FontStyle.Regular)

                'Display title
                rClip.X = 0
                ' The frame stops short of the scroll bar so the bar is not drawn over.
                rClip.Width = PicRemPopup.Width - VscRemPopup.Width
                rClip.Y = 0
                rClip.Height = PicRemPopup.Height
                Using pFrame As New Pen(Color.DarkSlateGray, 2)
                    e.Graphics.DrawRectangle(pFrame, rClip)
                End Using
                rClip.Height = fFont.Height
                Dim trsize As SizeF
                trsize = e.Graphics.MeasureString(sender.tag, fFont)

                rF.X = 0
                ' Scrolling moves all content up by whole font-height lines. For example, Value 2,
                ' font height 15 and title panel height 20 give Y = -30 + 20 + 4 = -6, so the
                ' first line sits partly above the top edge.
                rF.Y = (-(VscRemPopup.Value) * fFont.Height) + PnlRPUTitle.Height + 4
                rF.Width = (sender.Width - 5)
                rF.Height = 50
                If sTxt.Length > 0 Then
                    pLimit = GetPrintLimit(sTxt, fFont, rF, e.Graphics)
                End If
                ' Keeps a non-zero layout height before DrawString.
                If rF.Height = 0 Then rF.Height = 10
                e.Graphics.DrawString(sTxt, fFont, bBr, rF)
                ' Moves down by the measured text height plus one more font line, which leaves a
                ' blank line between blocks.
                If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fFont.Height))

                'Display second line if available
                If CStr(sender.tag).Split("|").GetLength(0) > 1 Then
                    sTxt = CStr(sender.tag).Split("|")(1)
                    If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fFont, rF, e.Graphics)
                    If rF.Height = 0 Then rF.Height = 10
                    e.Graphics.DrawString(sTxt, fFont, bBr, rF)
                    If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fFont.Height))
                End If

                ' Without the author and publication views there is nothing more to list. Exit Sub
                ' still runs the Finally block, so the style fonts are disposed.
                If IsNothing(dvAuth) Then Exit Sub
                If IsNothing(dvPub) Then Exit Sub

                ' bVersion2 chooses between listing every linked publication and looking up a
                ' single author.
                If bVersion2 Then
                    If dRem.iLibCt > 0 Then
                        Dim i As Integer

                        sTxt = GetLocalString("Source")
                        If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(0), rF, e.Graphics)
                        If rF.Height = 0 Then rF.Height = 10
                        e.Graphics.DrawString(sTxt, fStyle(0), bBr, rF)
                        If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fFont.Height))

                        ' Allows about five lines per publication plus two for the heading. For
                        ' example, 3 publications set Maximum to 17. The num variable is then
                        ' reused as the loop counter.
                        Dim num As Integer = (dRem.iLibCt * 5) + 2
                        If num < 0 Then num = 0
                        VscRemPopup.Maximum = num

                        For num = 0 To (dRem.iLibCt - 1)
                            ' Publications are numbered in sequence from dRem.iLibNum. Each one is
                            ' resolved for the loaded chapter, and the key that comes back is
                            ' looked up in dvPub's sort order. Find returns -1 when the key is not
                            ' there.
                            nAuth = GetPublication(dRem.iLibNum + num, nLoadedChapter)
                            i = dvPub.Find(nAuth)
                            If i > -1 Then
                                'Author
                                sTxt = NulltoBlank(dvPub(i)("Author"))
                                If Not IsDBNull(dvPub(i)("Author ID")) Then
                                    sTxt = sTxt & " (" & dvPub(i)("Author ID") & ")"
                                End If
                                If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(1), rF, e.Graphics)
                                rF.X = 0
                                ' Each field grows the rectangle's height by its measured height,
                                ' so long entries keep room to wrap.
                                rF.Height = (rF.Height + pLimit.Y)
                                If rF.Height = 0 Then rF.Height = 10
                                e.Graphics.DrawString(sTxt, fStyle(1), bBr, rF)
                                If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fStyle(1).Height))

                                'Title
                                sTxt = NulltoBlank(dvPub(i)("Title"))
                                If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(2), rF, e.Graphics)
                                ' The indents are 0 for the author, 10 for the title and 15 for
                                ' the magazine and year, which shows the fields as nested under
                                ' the author.
                                rF.X = 10
                                rF.Height = (rF.Height + pLimit.Y)
                                If rF.Height = 0 Then rF.Height = 10
                                e.Graphics.DrawString(sTxt, fStyle(2), bBr, rF)
                                If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fStyle(2).Height))

                                'Magazine
                                sTxt = NulltoBlank(dvPub(i)("Magazine"))
                                If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(3), rF, e.Graphics)
                                rF.X = 15
                                rF.Height = (rF.Height + pLimit.Y)
                                If rF.Height = 0 Then rF.Height = 10
                                e.Graphics.DrawString(sTxt, fStyle(3), bBr, rF)
                                If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fStyle(3).Height))

                                'Year,Month
                                sTxt = NulltoBlank(dvPub(i)("Year"))
                                If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(3), rF, e.Graphics)
                                rF.X = 15
                                rF.Height = (rF.Height + pLimit.Y)
                                If rF.Height = 0 Then rF.Height = 10
                                e.Graphics.DrawString(sTxt, fStyle(3), bBr, rF)
                                If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fStyle(3).Height))

                                ' Stops once the next line would start below the control, so
                                ' entries past the visible area are never drawn or measured.
                                If rF.Y > sender.height Then
                                    Exit For
                                End If
                            End If

                        Next
                    Else
                        'User added reference and there is only one author
                        If dRem.iAuCt = 1 And dRem.bUserAdded = True Then
                            sTxt = GetLocalString("Source")
                            If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(0), rF, e.Graphics)
                            If rF.Height = 0 Then rF.Height = 10
                            e.Graphics.DrawString(sTxt, fStyle(0), bBr, rF)
                            If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fFont.Height))

                            Dim num As Integer = (dRem.iLibCt * 5) + 2

                            'Author
                            nAuth = dRem.iAuNum
                            ' The author is searched in dvAuth first. If it is not found, the
                            ' search moves to the user-defined author array.
                            Dim iAuth As Integer = dvAuth.Find(nAuth)
                            If iAuth > -1 Then
                                'Author
                                sTxt = NulltoBlank(dvAuth(iAuth)("Author"))
                                If Not IsDBNull(dvPub(iAuth)("Author ID")) Then
                                    sTxt = sTxt & " (" & dvPub(iAuth)("Author ID") & ")"
                                End If
                                If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(1), rF, e.Graphics)
                                rF.X = 0
                                rF.Height = (rF.Height + pLimit.Y)
                                If rF.Height = 0 Then rF.Height = 10
                                e.Graphics.DrawString(sTxt, fStyle(1), bBr, rF)
                                If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fStyle(1).Height))

                                'Title
                                sTxt = NulltoBlank(dvPub(iAuth)("Title"))
                                If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(2), rF, e.Graphics)
                                rF.X = 10
                                rF.Height = (rF.Height + pLimit.Y)
                                If rF.Height = 0 Then rF.Height = 10
                                e.Graphics.DrawString(sTxt, fStyle(2), bBr, rF)
                                If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fStyle(2).Height))

                                'Magazine
                                sTxt = NulltoBlank(dvPub(iAuth)("Magazine"))
                                If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(3), rF, e.Graphics)
                                rF.X = 15
                                rF.Height = (rF.Height + pLimit.Y)
                                If rF.Height = 0 Then rF.Height = 10
                                e.Graphics.DrawString(sTxt, fStyle(3), bBr, rF)
                                If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fStyle(3).Height))

                                'Year,Month
                                sTxt = NulltoBlank(dvPub(iAuth)("Year"))
                                If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(3), rF, e.Graphics)
                                rF.X = 15
                                rF.Height = (rF.Height + pLimit.Y)
                                If rF.Height = 0 Then rF.Height = 10
                                e.Graphics.DrawString(sTxt, fStyle(3), bBr, rF)
                                If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fStyle(3).Height))
                            Else

                                'Find author in user authors
                                System.Array.Sort(aUAuth, New AuthorSorternum)
                                nAuth = System.Array.BinarySearch(aUAuth, nAuth, New AuthorFindernum)
                                If nAuth > -1 Then
                                    'Author
                                    sTxt = NulltoBlank(aUAuth(nAuth).sName)
                                    If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(1), rF, e.Graphics)
                                    rF.X = 0
                                    rF.Height = (rF.Height + pLimit.Y)
                                    If rF.Height = 0 Then rF.Height = 10
                                    e.Graphics.DrawString(sTxt, fStyle(1), bBr, rF)
                                    If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fStyle(3).Height))
                                End If

                            End If
                        End If
                    End If

                Else
                    'Find author in the datatable
                    Dim iA As Integer = dvAuth.Find(nAuth)
                    If iA > -1 Then
                        ' Draws a fixed localized heading with the header font.
                        sTxt = LocGetStr(ELocGuruStringID.HardCode36_str)
                        If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(0), rF, e.Graphics)
                        If rF.Height = 0 Then rF.Height = 10
                        e.Graphics.DrawString(sTxt, fStyle(0), bBr, rF)
                        If sTxt.Length > 0 Then rF.Y = (rF.Y + pLimit.Y)

                        If Not IsDBNull(dvAuth(iA)("Author Name")) Then
                            rF.X = 0
                            ' Resets the rectangle to the full width and a height of 50. It then
                            ' moves down one header line plus 2 pixels before the author name.
                            rF.Y = rF.Top + fStyle(0).Height + 2
                            rF.Width = (sender.Width - 5)
                            rF.Height = 50
                            sTxt = dvAuth(iA)("Author Name")
                            If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(1), rF, e.Graphics)
                            rF.Height = (rF.Height + pLimit.Y)
                            If rF.Height = 0 Then rF.Height = 10
                            e.Graphics.DrawString(sTxt, fStyle(1), bBr, rF)
                            If sTxt.Length > 0 Then rF.Y = (rF.Y + pLimit.Y)
                        End If
                    Else
                        'Find author in user authors
                        System.Array.Sort(aUAuth, New AuthorSorternum)
                        ' In this fallback the key comes from the remedy's own author number, not
                        ' from the hyperlink.
                        nAuth = dRem.iAuNum
                        nAuth = System.Array.BinarySearch(aUAuth, nAuth, New AuthorFindernum)
                        If nAuth > -1 Then
                            'Author
                            sTxt = NulltoBlank(aUAuth(nAuth).sName)
                            If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fStyle(1), rF, e.Graphics)
                            rF.X = 0
                            rF.Height = (rF.Height + pLimit.Y)
                            If rF.Height = 0 Then rF.Height = 10
                            e.Graphics.DrawString(sTxt, fStyle(1), bBr, rF)
                            If sTxt.Length > 0 Then rF.Y = (rF.Y + (pLimit.Y + fStyle(3).Height))
                        End If
                    End If
                End If

                Try
                    For nAuth = 0 To 3
                        fStyle(nAuth).Dispose()
                    Next
                Catch ex As Exception

                End Try

            ElseIf nPopupValue = -1 Then

                'Display the English translation
                Dim s As New StringFormat
                s.Alignment = StringAlignment.Near
                rF.X = 0
                rF.Width = PicRemPopup.Width
                rF.Y = PnlRPUTitle.height
                rF.Height = PicRemPopup.Height
                SetColorFont(19, False, False, False)

                'Display title
                sTxt = sender.tag.split("|")(0)
                If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fFont, rF, e.Graphics)
                If rF.Height = 0 Then rF.Height = fFont.Height
                e.Graphics.DrawString(sTxt, fFont, bBr, rF)
                If sTxt.Length > 0 Then rF.Y = (rF.Y + pLimit.Y)

                rF.Y = rF.Y + (fFont.Height * 2)

                sTxt = sEnglish
                If sTxt.Length > 0 Then pLimit = GetPrintLimit(sTxt, fFont, rF, e.Graphics)

                If rF.Height = 0 Then rF.Height = fFont.Height
                e.Graphics.DrawString(sTxt, fFont, bBr, rF)
                If sTxt.Length > 0 Then rF.Y = (rF.Y + pLimit.Y)
            End If
        Catch ex As Exception
        Finally
            ' Only fonts that were created are disposed. In translation mode every slot is still
            ' Nothing.
            For Each fDone As Font In fStyle
                If fDone IsNot Nothing Then fDone.Dispose()
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Refresh repaints at once, so the new scroll value is used in the Y offset of the paint
    ''' handler.
    ''' </summary>
    Private Sub VscRemPopup_Scroll1(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VscRemPopup.Scroll
        PicRemPopup.Refresh()
    End Sub

    Private Sub VscRemPopup_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VscRemPopup.ValueChanged
        PicRemPopup.Refresh()
    End Sub

    ''' <summary>
    ''' The popup hides itself when focus leaves it.
    ''' </summary>
    Private Sub PicRemPopup_Leave(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles PicRemPopup.Leave
        sender.visible = False
    End Sub

    ''' <summary>
    ''' Draws the popup's title strip. In remedy mode it shows the first tag segment, and in
    ''' translation mode a bold localized "Translation" heading. Any other nPopupValue leaves only
    ''' the frame.
    ''' </summary>
    Private Sub PnlRPUTitle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles PnlRPUTitle.Paint
        Dim rF As RectangleF
        Dim rClick As Rectangle
        rClick.X = 0
        rClick.Width = (sender.Width - 2)
        rClick.Y = 0
        rClick.Height = (sender.Height - 2)
        Using pTitle As New Pen(Color.DarkSlateGray, 2)
            e.Graphics.DrawRectangle(pTitle, rClick)
        End Using
        rF.X = 0
        rF.Width = (sender.Width - 2)
        rF.Y = 0
        rF.Height = (sender.Height - 2)
        If nPopupValue = 1 Then
            e.Graphics.DrawString(PicRemPopup.Tag.split("|")(0), fFont, bBr, rF)
        ElseIf nPopupValue = -1 Then
            Using fBold As New Font(fFont.Name, fFont.Size, FontStyle.Bold)
                e.Graphics.DrawString(GetLocalString("Translation"), fBold, bBr, rF)
            End Using
        End If
    End Sub

    Private Sub FrmClip_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Repaints the main display after each resize.
        PicDisplay.Refresh() ' Just in case!
    End Sub

    Private Sub TsbMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbMoveUp.Click
        ' 0 moves the rubrics up and 1 moves them down.
        MoveRubrics(0)
    End Sub

    Private Sub TsbMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbMoveDown.Click
        MoveRubrics(1)
    End Sub

    ''' <summary>
    ''' Toggles the selection: if any rubric in the current clipboard's row of ClipSymp is
    ''' highlighted, all are cleared. Otherwise all are selected. For example, one highlighted
    ''' rubric out of ten leads to SelectNone.
    ''' </summary>
    Private Sub TsbSelect_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        TsbSelect.ButtonClick, TsmSelect.Click
        'select all / none selected rubrics

        For i As Integer = 0 To ClipSymp.GetUpperBound(1)
            If ClipSymp(clipindex, i).bHighlight Then
                SelectNone()
                Exit Sub
            End If
        Next
        SelectAll()

    End Sub

    Private Sub TsmSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsmSelectAll.Click
        SelectAll()
    End Sub

    Private Sub TsmSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsmSelectNone.Click
        SelectNone()
    End Sub

    Private Sub TsbPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbPrint.Click
        PrintClipboard()
    End Sub

    Private Sub TsbCombine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbCombine.Click

        ' Combines rubrics in the current clipboard, then repaints so the merged rows appear.
        CombineRubrics(False, clipindex)

        PicDisplay.Refresh()
    End Sub

    Private Sub TsbUncombine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbUncombine.Click
        ' Uses both the current clipboard and the row index picrowindex to choose what to split.
        UnCombineRubrics(clipindex, picrowindex)

        PicDisplay.Refresh()
    End Sub

    Private Sub TsbDelete_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbDelete.ButtonClick, DeleteCurrentToolStripMenuItem.Click
        DeleteRubric()
        ' Flags the clipboards as changed after the delete so the change is recorded.
        bChangedClipboards = True
    End Sub

    Private Sub DeleteAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles DeleteAllToolStripMenuItem.Click
        DeleteAllRubrics()
        bChangedClipboards = True
    End Sub

    Private Sub DeleteAllRubricsFromAllClipboardsToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                                        ByVal e As System.EventArgs) _
        Handles DeleteAllRubricsFromAllClipboardsToolStripMenuItem.Click
        ' Passes to Newcase on the fDRAVIRIO instance, then repaints this whole form.
        fDRAVIRIO.Newcase(False, True)
        Me.Refresh()
    End Sub

    Private Sub TsbMM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ShowMM()

    End Sub

    Private Sub TsbShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsbShow.Click, _
        TsbHide.Click
        ' The Show and Hide buttons share this handler. The sender is passed on so
        ' ShowHideRemedies can tell which one was clicked.
        ShowHideRemedies(sender)
    End Sub

    Private Sub TsbCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbCopy.ButtonClick, TsmCopyRubric.Click
        ' False copies the current rubric. The copy-all menu item below passes True.
        CopyToWClipboard(False)
    End Sub

    Private Sub TsbCopyAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsmCopy.Click
        CopyToWClipboard(True)
    End Sub

    Private Sub TsbRep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsbRep.ButtonClick, _
        ChartToolStripMenuItem.Click
        'Open the repertorisation form
        If cClipForm.Count = 0 Then
            MsgBox(LocGetStr(ELocGuruStringID.Hardcode104_str))
        Else
            ShowRepertorisation(clipindex)
        End If

    End Sub

    Private Sub TsbFamChart_Click(sender As Object, e As EventArgs) Handles FamiliesToolStripMenuItem.Click
        ' Passes the current clipboard's Username from gaCBSet along with its index.
        ShowRepertorisation2(clipindex, gaCBSet(clipindex).Username)
    End Sub


    Private Sub TsbCaus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbCaus.Click
        MarkCausative()
    End Sub

    Private Sub TsbRuleOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbRuleOut.Click
        MarkRuleOut()
    End Sub

    Private Sub TsbElim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbElim.Click
        MarkEliminative()
    End Sub

    Private Sub TsbWt_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbWt.ButtonClick
        ' Clicking the button part of the split button applies weight 1.
        SetWeight(1)
    End Sub

    Private Sub TsbWt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbWt.Click, TsmWt0.Click, TsmWt1.Click, TsmWt2.Click, TsmWt3.Click, TsmWt4.Click, TsmWt5.Click
        ' Each weight menu item carries its weight in Tag. The late-bound Tag is converted to
        ' Integer here.
        Dim tagnum As Integer = sender.tag
        SetWeight(tagnum)
    End Sub

    Private Sub TsbUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbUndo.Click
        UndoAction()
    End Sub

    Private Sub TsbFam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TsbFam.Click
        ' Looks up the external program's folder in the settings file first. If that is empty, it
        ' checks three registry keys in turn, and the first key with an InstallDir value wins.
        Dim sFamFile As String = GetStringValue("Settings", "Families location", "", sAppPath & "DRAVIRIOLink.ini")

        If sFamFile.Length = 0 Then
            If sFamFile.Length = 0 Then
                If My.Computer.Registry.GetValue _
                   ("HKEY_LOCAL_MACHINE\Software\Draleza Ltd\Families v3", "InstallDir", Nothing) Is Nothing Then
                    If My.Computer.Registry.GetValue _
                       ("HKEY_LOCAL_MACHINE\Software\Draleza Ltd\Families v2", "InstallDir", Nothing) Is Nothing Then
                        If My.Computer.Registry.GetValue _
                           ("HKEY_LOCAL_MACHINE\Software\Draleza Ltd\Families", "InstallDir", Nothing) Is Nothing Then
                            MsgBox("Families not found.")
                        Else
                            sFamFile = CStr(My.Computer.Registry.GetValue _
                                            ("HKEY_LOCAL_MACHINE\Software\Draleza Ltd\Families", "InstallDir", ""))
                        End If
                    Else
                        sFamFile = CStr(My.Computer.Registry.GetValue _
                                        ("HKEY_LOCAL_MACHINE\Software\Draleza Ltd\Families v2", "InstallDir", ""))
                    End If
                Else
                    sFamFile = CStr(My.Computer.Registry.GetValue _
                                    ("HKEY_LOCAL_MACHINE\Software\Draleza Ltd\Families v3", "InstallDir", ""))
                End If
            End If
        End If

        If sFamFile.Length > 0 Then
            ' Adds a trailing separator so the executable name can be appended. For example,
            ' "C:\Fam" becomes "C:\Fam\".
            If Not sFamFile.EndsWith(Path.DirectorySeparatorChar) Then sFamFile = sFamFile & Path.DirectorySeparatorChar
        End If

        ' If the executable exists, the current clipboard's non-empty rubrics are written one per
        ' line to a temp file in the application folder. The program is then started with /f: and
        ' that file path, maximized, without waiting for it to finish. Otherwise a modal link
        ' dialog is shown and then disposed.
        If System.IO.File.Exists(sFamFile & "Families.exe") Then
            Dim nFF As Integer = FreeFile()
            Dim sFFile As String = sAppPath & "Tempfile.txt"
            Try
                ' Any failure to delete the old temp file is ignored.
                System.IO.File.Delete(sFFile)
            Catch
            End Try
            FileOpen(nFF, sFFile, OpenMode.Binary)
            Dim RetVal As Integer
            For i As Integer = 0 To ClipSymp.GetUpperBound(1)
                If Not IsNothing(ClipSymp(clipindex, i).strRubric) Then
                    If ClipSymp(clipindex, i).strRubric.Length > 0 Then FilePut(nFF, ClipSymp(clipindex, i).strRubric & vbCrLf)
                End If
            Next
            FileClose(nFF)
            RetVal = Shell(Chr(34) & sFamFile & "Families.exe" & Chr(34) & " /f:" & Chr(34) & sFFile & Chr(34), AppWinStyle.MaximizedFocus, False)
        Else
            Dim fFamLink As New FrmFamLink
            fFamLink.ShowDialog(Me)
            fFamLink.Dispose()
        End If

    End Sub

    Private Sub Tsdd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Tsdd1.Click
        ' Toggles the preferences panel. SettingsClick runs just before the panel is shown.
        If PnlPref.Visible Then
            PnlPref.Visible = False
        Else
            SettingsClick()
            PnlPref.Visible = True
        End If
    End Sub

End Class
