' Handles the clipboard form's menu and toolbar actions: a popup that shows either a remedy's long
' name or a rubric's English translation, moving remedies, importing a case from clipboard text,
' painting the tool strip, and keeping the set of default clipboards. The popup and translate code
' share several values: the last mouse position (mseX, mseY), the current clipboard (clipindex)
' and the ClipSymp array, indexed by clipboard and then rubric. ContextMenu1_Popup decides whether
' Translate is enabled before the menu opens. MnuTranslate_Click then finds what lies under the
' mouse and fills PicRemPopup.Tag with "title|body" text before sizing and showing the popup.
Imports System.Collections, System.Collections.Generic
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class FrmClip
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in two stages: it sets nPopupValue to 1 for a remedy link or -1 for a rubric clip,
    ''' then builds and places the popup for that case; any exception ends the handler without
    ''' showing anything new.
    ''' </summary>
    Private Sub MnuTranslate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuTranslate.Click
        Try
            Dim Nlnk As Integer
            Dim tmpHyper As Hyper
            Dim bWasLink As Boolean = False

            ' The first link in arrRLink whose area contains the mouse wins.
            For Nlnk = 0 To arrRLink.Count - 1
                tmpHyper = CType(arrRLink.Item(Nlnk), Hyper)       ' get the next object in the array
                If tmpHyper.IsHit(CType(mseX, Integer), CType(mseY, Integer)) Then
                    ' the mouse is on a link
                    nPopupValue = 1                    ' set the value
                    Exit For
                End If
            Next Nlnk
            If nPopupValue = 0 Then
                ' need to check through the clips also (repertorising case)
                For Nlnk = intFirst To intLast

                    ' AndAlso short-circuits, so a rubric with no lPosn is skipped before it is
                    ' indexed; IsHit receives lPosn entries 2, 3, 0 and 1 in that order, then the
                    ' mouse position.
                    If intLast <= ClipSymp.GetUpperBound(1) AndAlso Not IsNothing(ClipSymp(clipindex, Nlnk).lPosn) _
                    AndAlso IsHit(ClipSymp(clipindex, Nlnk).lPosn(2), ClipSymp(clipindex, Nlnk).lPosn(3), ClipSymp(clipindex, Nlnk).lPosn(0), ClipSymp(clipindex, Nlnk).lPosn(1), mseX, mseY) Then
                        nPopupValue = -1                    ' set the value
                        Exit For
                    End If

                Next Nlnk
            End If
            ' Scrolls the popup back to its top for the new text.
            VscRemPopup.Value = 0
            If nPopupValue = 1 Then
                If bShowClipNoRem = False Then
                    ' get the value of the next object in the array
                    For Nlnk = 0 To arrRLink.Count - 1
                        tmpHyper = CType(arrRLink.Item(Nlnk), Hyper)       ' get the next object in the array
                        If tmpHyper.IsHit(CType(mseX, Integer), CType(mseY, Integer)) Then
                            nRemSel = Nlnk
                            Try
                                ' The link's nMkr picks the rubric that the remedy belongs to, and
                                ' that rubric's text becomes the title part before "|".
                                PicRemPopup.Tag = ClipSymp(clipindex, tmpHyper.nMkr).strRubric     ' the rubric
                                Using gMeasure As Graphics = PnlRPUTitle.CreateGraphics
                                    ' The title is measured as wrapped text at half the display
                                    ' width, plus 2 pixels; the next line keeps it at least one
                                    ' font line high.
                                    PnlRPUTitle.Height = gMeasure.MeasureString(PicRemPopup.Tag, fFont, CType(PicDisplay.Width / 2, Integer)).Height + 2
                                End Using
                                If PnlRPUTitle.Height < fFont.Height Then PnlRPUTitle.Height = fFont.Height + 2

                                Dim rs As DataView
                                ' OleDb matches ? placeholders by position, so the parameter name
                                ' added below does not matter.
                                OledbCommand1 = New OleDbCommand("SELECT * FROM Remedies WHERE Abbreviation=?;", OledbConnection1)
                                OledbCommand1.Parameters.AddWithValue("@Abbreviation", tmpHyper.hypertext)
                                Dim RemTable = New DataTable
                                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                                OledbDataAdapter1.Fill(RemTable)
                                rs = New DataView(RemTable)
                                ' If the abbreviation is not in Remedies, the Tag holds only the
                                ' rubric, with no "|".
                                If rs.Count > 0 Then
                                    PicRemPopup.Tag = PicRemPopup.Tag & "|" & rs(0).Item("Long_name")                   ' the remedy (if one is found)
                                End If
                                rs.Dispose()
                                RemTable.Dispose()
                                Dim x As Single, y As Single
                                ' The popup is 150 pixels tall, so y is clamped to keep it inside
                                ' the display: with a height of 600 and mseY of 500, y becomes
                                ' 450.
                                If mseY + 150 > PicDisplay.Height Then
                                    y = PicDisplay.Height - 150
                                Else
                                    y = mseY
                                End If
                                ' With 2 columns and a width of 800, a link whose left edge is at
                                ' 500 gets x = 400 and a popup 400 wide; a link in the first
                                ' column gets x = 0.
                                If nRepColumns > 1 And tmpHyper.Rect.Left > (PicDisplay.Width / nRepColumns) Then
                                    x = CType(PicDisplay.Width / nRepColumns, Single)
                                Else
                                    x = 0
                                End If
                                PicRemPopup.SetBounds(CType(x, Integer), CType(y, Integer), CType(PicDisplay.Width / nRepColumns, Integer), 150)
                                PicRemPopup.Visible = True
                                ' Only the first matching link is shown; if the inner Try catches
                                ' an error, the loop goes on to the next link that is hit.
                                Exit For
                            Catch ex As Exception
                            End Try
                        End If
                    Next Nlnk
                End If
            ElseIf nPopupValue = -1 Then
                ' Finds the first highlighted rubric; if there is none, Nlnk ends one past the
                ' upper bound, which the next test catches.
                For Nlnk = 0 To ClipSymp.GetUpperBound(1)
                    If ClipSymp(clipindex, Nlnk).bHighlight = True Then
                        Exit For
                    End If
                Next Nlnk

                If Nlnk <= ClipSymp.GetUpperBound(1) Then
                    ' lOrdRef packs two numbers: for 12000345, integer division gives file
                    ' "sye00012" and the remainder 345 is passed as the first argument to
                    ' GetEnglish.
                    If FileExists(sAppPath & "Data\sye" & Format(CType(ClipSymp(clipindex, Nlnk).lOrdRef \ 1000000, Long), "00000")) Then
                        PicRemPopup.Tag = ClipSymp(clipindex, Nlnk).strRubric
                        ' A translation title is always given a fixed one-line height instead of
                        ' being measured.
                        PnlRPUTitle.Height = fFont.Height + 2
                        sEnglish = GetEnglish(CType(ClipSymp(clipindex, Nlnk).lOrdRef Mod 1000000, Integer), CType(ClipSymp(clipindex, Nlnk).lOrdRef \ 1000000, Integer), True)
                        PicRemPopup.Tag = PicRemPopup.Tag & "|" & sEnglish
                        Dim x As Single, y As Single
                        If mseY + 150 > PicDisplay.Height Then
                            y = PicDisplay.Height - 150
                        Else
                            y = mseY
                        End If
                        If nRepColumns > 1 And ClipSymp(clipindex, Nlnk).lPosn(2) > (PicDisplay.Width / nRepColumns) Then
                            x = CType(PicDisplay.Width / nRepColumns, Single)
                        Else
                            x = 0
                        End If
                        PicRemPopup.BringToFront()
                        PicRemPopup.SetBounds(CType(x, Integer), CType(y, Integer), CType(PicDisplay.Width / nRepColumns, Integer), 150)
                        ' The popup appears only when GetEnglish returned some text.
                        PicRemPopup.Visible = sEnglish.Length > 0
                    End If
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only hides the popup; its Tag keeps the last text.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPopup.Click
        PicRemPopup.Visible = False ' hide the current window
    End Sub

    Private Sub MnuMoveTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuMoveTop.Click
        'Put these remedies to the top of the rubrics containing those remedies
        MoveRubrics(-1)
    End Sub

    Private Sub MnuMoveBottom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuMoveBottom.Click
        'Put these remedies to the bottom of the rubrics containing those remedies
        MoveRubrics(2)
    End Sub

    Private Sub TsbImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsbImport.Click
        ' An empty clipboard has no data object on Mono.
        ImportMacRepCase(CType(Clipboard.GetDataObject()?.GetData(DataFormats.StringFormat), String))
        bChangedClipboards = True
        Me.Refresh()
    End Sub

    Private Sub ToolStrip2_Paint(
     ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
     Handles ToolStrip2.Paint

        ' The gradient runs vertically from cBackColorLeft at the top to cBackColorRight at the
        ' bottom of this rectangle.
        Dim rectGradientArea As Rectangle = _
           New Rectangle(ToolStrip2.Location, ToolStrip2.Size)
        Dim brushLinearGradient As System.Drawing.Drawing2D.LinearGradientBrush = _
           New System.Drawing.Drawing2D.LinearGradientBrush(rectGradientArea, cBackColorLeft, cBackColorRight, _
           System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(brushLinearGradient, rectGradientArea)
        ' A new brush is made on each paint, so it is disposed here.
        brushLinearGradient.Dispose()

    End Sub

    Private Sub ChkDefault_CheckedChanged(sender As Object, e As EventArgs) Handles ChkDefault.CheckedChanged
        If ChkDefault.Checked = True Then
            'Set the current clipboard index as part of the default set
            If Not LDefCB.Contains(clipindex) Then LDefCB.Add(clipindex)
            ' LDefCB and fDRAVIRIO.aCPHL are kept in step, and the Contains checks stop duplicate
            ' entries.
            If Not fDRAVIRIO.aCPHL.Contains("CB" & clipindex.ToString) Then fDRAVIRIO.aCPHL.Add("CB" & clipindex.ToString)
        Else
            'Remove the current clipboard index from the default set
            If LDefCB.Contains(clipindex) Then LDefCB.Remove(clipindex)
            If fDRAVIRIO.aCPHL.Contains("CB" & clipindex.ToString) Then fDRAVIRIO.aCPHL.Remove("CB" & clipindex.ToString)
        End If
        ' The default set is saved colon-separated: indexes 0 and 3 give "0:3", and an empty set
        ' saves "".
        Dim sDefCB As String = ""
        For Each nDefCB As Integer In LDefCB
            If sDefCB.Length > 0 Then sDefCB &= ":"
            sDefCB &= nDefCB.ToString
        Next
        WriteSettingsFile("Settings", "Default clipboard", sDefCB)
        ' Repaints the clip picture on fDRAVIRIO so it reflects the changed default set.
        fDRAVIRIO.PicClips.Refresh()
    End Sub

    Private Sub ContextMenu1_Popup(sender As Object, e As EventArgs) Handles ContextMenu1.Popup
        'enable translate only if one rubric is selected and its translation file is not empty
        Dim nNum As Integer
        Dim nSel As Integer
        ' Counts the highlighted rubrics; Translate can be enabled only when exactly one is
        ' highlighted.
        For nNum = 0 To ClipSymp.GetUpperBound(1)
            If ClipSymp(clipindex, nNum).bHighlight Then nSel += 1
        Next
        If nSel = 1 Then
            Dim sEng As String = ""
            For nNum = 0 To ClipSymp.GetUpperBound(1)
                If ClipSymp(clipindex, nNum).bHighlight Then
                    ' sEng is passed to FileExists and afterwards opened as the file path.
                    If FileExists(sAppPath & "Data\sye" & Format(CType(ClipSymp(clipindex, nNum).lOrdRef \ 1000000, Long), "00000"), sEng) Then
                        ' Only the length is read; FileShare.ReadWrite lets the file open even
                        ' while another handle has it open for writing.
                        Dim fs As FileStream = New FileStream(sEng, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        MnuTranslate.Enabled = fs.Length > 0
                        fs.Close()
                        fs.Dispose()
                        GC.Collect()
                    Else
                        MnuTranslate.Enabled = False
                    End If
                    Exit For
                End If
            Next
        Else
            MnuTranslate.Enabled = False
        End If
    End Sub

End Class
