' Edits, reorders, undoes and prints the rubrics of the clipboard selected by clipindex. It works
' on the paired arrays ClipSymp (rubric text, highlight) and ClipData (book, chapter, flags,
' weight), both indexed (clipboard, row), so every move or restore must touch both to keep them in
' step. The menu handlers pass into these routines, and most of them act on the first highlighted
' row. Printing runs through PrintDocument1: BeginPrint fixes the row range, then PrintPage draws
' a header and as many rows as fit, storing the next row in nPrintFrom so the following page
' resumes there.
Option Compare Text

Imports GalroVex.ModLocal
Imports System.Math
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class FrmClip
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region

#Region "used only in main app"
    ''' <summary>
    ''' Applies the weight index to the highlighted rubrics. With g_bWeighting on, the weight also
    ''' goes to every clipboard holding the same rubric text; otherwise only the highlighted rows of
    ''' the current clipboard change.
    ''' </summary>
    Private Sub SetWeight(ByVal index as integer)
        Dim j as integer
        Dim i as integer, x As Integer
        If g_bWeighting Then
            ' sv collects copies of the highlighted rows; ng stays -1 when none are highlighted,
            ' so the x loop below runs zero times.
            Dim sv(0) As Symptom
            Dim ng As Integer = - 1

            For j = 0 To ClipSymp.GetUpperBound(1)
                If ClipSymp(clipindex, j).bHighlight Then
                    ng = ng + 1
                    ReDim Preserve sv(ng)
                    sv(ng) = ClipSymp(clipindex, j)
                End If
            Next

            For x = 0 To ng
                For i = 0 To ClipSymp.GetUpperBound(0)
                    For j = 0 To ClipSymp.GetUpperBound(1)
                        ' Option Compare Text makes this match case-insensitive. Exit For leaves
                        ' only the j loop, so each clipboard gets the weight on its first matching
                        ' row only.
                        If ClipSymp(i, j).strRubric = sv(x).strRubric Then
                            ClipData(i, j).Weight = index
                            Exit For
                        End If
                    Next
                Next i

            Next

        Else
            For j = 0 To ClipSymp.GetUpperBound(1)
                If ClipSymp(clipindex, j).bHighlight Then ClipData(clipindex, j).Weight = index
            Next
        End If

        ' Both views are redrawn and bChangedClipboards is set so the change is treated as
        ' unsaved.
        PicClips.Refresh()
        PicDisplay.Refresh()
        bChangedClipboards = True
    End Sub


    ''' <summary>
    ''' Restores the most recent snapshot pushed onto aDelSympList and aDelDataList, which act as
    ''' paired stacks. Both must hold an entry, and both are popped together.
    ''' </summary>
    Private Sub UndoAction()
        Dim j, i As Integer, ts As ToolStripButton
        Dim OldClipSymp(,) As Symptom, OldClipData(,) As ClipItem
        Dim frm As FrmClip


        Try
            ' A Return here still runs the Finally block, but it skips setting bChangedClipboards
            ' at the end.
            If aDelSympList.Count = 0 Then Return
            If aDelDataList.Count = 0 Then Return
            OldClipSymp = aDelSympList.Item(aDelSympList.Count - 1)
            OldClipData = aDelDataList.Item(aDelDataList.Count - 1)
            ' ClipSymp and ClipData get fresh arrays sized like the snapshot, so the copies below
            ' never write into the snapshot arrays themselves.
            ReDim ClipSymp(OldClipSymp.GetUpperBound(0), OldClipSymp.GetUpperBound(1))
            ReDim ClipData(OldClipData.GetUpperBound(0), OldClipData.GetUpperBound(1))

            aDelSympList.RemoveAt(aDelSympList.Count - 1)
            aDelDataList.RemoveAt(aDelDataList.Count - 1)
            ts = TsbUndo
            ' The undo button stays enabled only while further snapshots remain.
            ts.Enabled = (aDelSympList.Count > 0)

            For i = 0 To ClipSymp.GetUpperBound(0)
                For j = 0 To ClipSymp.GetUpperBound(1)
                    ClipSymp(i, j) = OldClipSymp(i, j)
                Next
            Next
            For i = 0 To ClipData.GetUpperBound(0)
                For j = 0 To ClipData.GetUpperBound(1)
                    ClipData(i, j) = OldClipData(i, j)
                Next
            Next i

        Catch
        Finally
            ' Every open clipboard form is redrawn, because the restored arrays may be shown in
            ' other windows. Any error while updating the button is ignored.
            For Each frm In cClipForm
                frm.PicDisplay.Refresh()
                Try
                    ts = TsbUndo
                    ts.Enabled = (aDelSympList.Count > 0)
                Catch
                End Try
            Next
            PicDisplay.Refresh()

        End Try
        bChangedClipboards = True
    End Sub

    ''' <summary>
    ''' Opens a print preview of PrintDocument1. If ShowDialog throws, the preview is shown modeless
    ''' instead.
    ''' </summary>
    Private Sub PrintClipboard()
        Cursor.Current = Cursors.WaitCursor
        Dim ppvw As New CoolPrintPreviewDialog
        Dim ex As Exception
        ppvw.Document = Me.PrintDocument1
        Cursor.Current = Cursors.Default
        Try
            ppvw.ShowDialog()
            ppvw.Close()
        Catch ex
            ppvw.Show()
        End Try
    End Sub


    ''' <summary>
    ''' Draws one page. The header holds a localized title and the file name, both right-aligned.
    ''' Next comes an optional patient line from the case database, then the clipboard label. After
    ''' that come rows nPrintFrom..nPrintTo, each with its optional info prefix, its rubric and,
    ''' unless suppressed, its remedies.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim recordFont As Font = New Font("Arial", 10)
        Dim stng As String
        Dim stringFormat As StringFormat = New StringFormat()
        Dim scolor As SolidBrush = New SolidBrush(Color.Black)
        Dim j, top As Single
        Dim rectString As RectangleF
        Dim nfontsize As Single
        Dim bReversebrush As Boolean = 1 = 0
        Dim ODBC As OleDbConnection
        Dim dstable As DataTable
        Dim dsview As DataView
        Try
            stringFormat.Alignment = StringAlignment.Far
            e.PageSettings.Landscape = PrintDocument1.DefaultPageSettings.Landscape
            recordFont = New Font("Arial", 10)
            SetLocalColorFont(recordFont, 0, fntClipStd(clipindex, 0).Bold, fntClipStd(clipindex, 0).Italic, 1 = 0)
            ' nfontsize is read after SetLocalColorFont, so every later size (x1.2, +1, -1) scales
            ' from the font that call leaves.
            nfontsize = recordFont.Size
            stng = LocGetStr(ELocGuruStringID.HardCode53_str)
            rectString.X = e.MarginBounds.Left
            rectString.Y = e.MarginBounds.Top
            rectString.Height = recordFont.Height
            rectString.Width = e.MarginBounds.Width
            If bReversebrush Then Scolor = New SolidBrush(Color.Red)
            e.Graphics.DrawString(stng, recordFont, scolor, rectString, stringFormat)

            If Len(SaveFileName) > 0 Then
                ' Dir returns only the file name without its folder, or an empty string if the
                ' file does not exist.
                stng = Dir(SaveFileName)
            Else
                stng = ""
            End If
            ' InStr is 1-based. For "case.cdt" (length 8) ".cdt" is found at 5 = 8-3, so the last
            ' 4 characters are cut, leaving "case".
            If InStr(stng, ".cdt", vbTextCompare) = Len(stng) - 3 Then
                stng = stng.Substring(0, Len(stng) - 4)
            End If
            rectString.X = e.MarginBounds.Left
            rectString.Y = rectString.Bottom
            rectString.Height = recordFont.Height
            rectString.Width = e.MarginBounds.Width


            rectString.Width = e.MarginBounds.Width
            If bReversebrush Then scolor = New SolidBrush(Color.Red)

            e.Graphics.DrawString(stng, recordFont, scolor, rectString, stringFormat)


            recordFont = ReplaceFont(recordFont, New Font(recordFont.Name, nfontsize * 1.2))

            If bReversebrush Then Scolor = New SolidBrush(Color.Black)


            stng = ""
            ' In detail mode the first record of the Current Patient join supplies the name, date
            ' and time. The line is drawn left-aligned one line below the top margin, with the
            ' clipboard number (clipindex + 1) on the next line.
            If bShowDetail Then
                recordFont = ReplaceFont(recordFont, New Font(recordFont.Name, nfontsize * 1.2 + 2))

                If File.Exists(sDataBaseFolder & "cases.mdb") Then
                    ODBC = New OleDbConnection
                    ODBC.ConnectionString = "Jet OLEDB:Global Partial Bulk Ops=2;" & "Jet OLEDB:Registry Path=;" & "Jet OLEDB:Database Locking Mode=0;" & "Jet OLEDB:Database Password=;" & "Data Source=""" & sDataBaseFolder & "cases.mdb"";" & "Password=;" & "Jet OLEDB:Engine Type=4;" & "Jet OLEDB:Global Bulk Transactions=1;" & "Provider=""Microsoft.Jet.OLEDB.4.0"";" & "Jet OLEDB:System database=;" & "Jet OLEDB:SFP=False;" & "Extended Properties=;" & "Mode=Share Deny None;" & "Jet OLEDB:New Database Password=;" & "Jet OLEDB:Create System Database=False;" & "Jet OLEDB:Don't Copy Locale on Compact=False;" & "Jet OLEDB:Compact Without Replica Repair=False;" & "User ID=Admin;" & "Jet OLEDB:Encrypt Database=False"


                    OledbCommand1 = New OleDbCommand("SELECT * FROM ([Current Patient] INNER JOIN Patient ON Patient.[unique id]=[Current Patient].[Patient unique id]) LEFT JOIN Consultation ON Consultation.[unique id]=[Current Patient].[Visit unique id];", ODBC)
                    dstable = New DataTable

                    OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(dstable)

                    dsview = New DataView(dstable)
                    ' If no record exists, only the clipboard label is printed in this branch.
                    If dsview.Count > 0 Then
                        If bLog Then LogData("Open from Case Recorder")
                        stng = dsview.Item(0).Item("last name") & ", " & dsview.Item(0).Item("first name") & ". " & dsview.Item(0).Item("Date") & " " & dsview.Item(0).Item("Time")
                    End If
                    ODBC.Close()
                End If

                stng = stng & ControlChars.CrLf & LocGetStr(ELocGuruStringID.Feature7_str) & " " & clipindex + 1
                rectString.X = e.MarginBounds.Left
                rectString.Y = e.MarginBounds.Top + recordFont.Height
                rectString.Height = recordFont.Height
                rectString.Width = e.MarginBounds.Width
                e.Graphics.DrawString(stng, recordFont, Scolor, rectString)

            Else
                stng = LocGetStr(ELocGuruStringID.Feature7_str) & " " & clipindex + 1
                rectString.X = e.MarginBounds.Left
                rectString.Y = e.MarginBounds.Top
                rectString.Height = recordFont.Height
                rectString.Width = e.MarginBounds.Width
                e.Graphics.DrawString(stng, recordFont, Scolor, rectString, stringFormat)
            End If


            recordFont = ReplaceFont(recordFont, New Font(recordFont.Name, nfontsize + 1, FontStyle.Regular))

            ' The row area starts 1.2 line heights below whichever header line was drawn last.
            top = rectString.Bottom

            top = top + recordFont.Height * 1.2
            rectString.X = e.MarginBounds.Left
            rectString.Width = e.MarginBounds.Width

            stringFormat.Alignment = StringAlignment.Near

            ' nPrintFrom carries across pages. BeginPrint resets it to 0, and the break test below
            ' moves it forward.
            For j = nPrintFrom To nPrintTo
                If j > ClipSymp.GetUpperBound(1) Then Exit For
                rectString.X = e.MarginBounds.Left
                rectString.Width = e.MarginBounds.Width
                recordFont = ReplaceFont(recordFont, New Font(recordFont.Name, nfontsize + 1, FontStyle.Regular))
                stng = ""
                If bShowInfo Then
                    recordFont = ReplaceFont(recordFont, New Font(recordFont.Name, recordFont.Size, FontStyle.Regular))
                    stng = ClipData(clipindex, j).Book & " "
                    stng = stng & ClipData(clipindex, j).Chapter
                    If ClipData(clipindex, j).Elim Then stng = stng & ", Eliminative"
                    If ClipData(clipindex, j).Caus Then stng = stng & ", Causative"
                    If ClipData(clipindex, j).RuleOut Then stng = stng & ", Rule Out"
                    ' Weights of 0 or 1 are left off the prefix; only weights above 1 are printed.
                    If ClipData(clipindex, j).Weight > 1 Then stng = stng & ", Weight " & CType(ClipData(clipindex, j).Weight, Integer)
                    stng = stng & ": "
                End If
                stng = stng + ClipSymp(clipindex, j).strRubric

                If Len(stng) > 0 Then
                    rectString.Y = top
                    rectString.Height = recordFont.Height
                    rectString.Width = e.MarginBounds.Width
                    ' The rectangle takes its height from the measured text wrapped to the margin
                    ' width, so a long rubric grows downward and pushes top further.
                    rectString.Size = e.Graphics.MeasureString(stng, recordFont, rectString.Width)
                    e.Graphics.DrawString(stng, recordFont, Scolor, rectString, stringFormat)
                    ' The smaller font is used only for the gaps around the remedy block and for
                    ' the page-break test that follows.
                    recordFont = ReplaceFont(recordFont, New Font(recordFont.Name, nfontsize - 1, FontStyle.Regular))
                    rectString.X = e.MarginBounds.Left

                    Dim npos As Integer = 0

                    top = rectString.Bottom
                    top = top + recordFont.Height * 0.4

                    If bShowClipNoRem = False Then
                        Drawremedies(j, e, rectString.Left + 50, rectString.Left + 50, top, vClipScale, j, npos, ClipSymp(clipindex, j).sNode)
                        top = top + recordFont.Height * 0.4
                    End If

                    top = top + recordFont.Height
                    rectString.X = e.MarginBounds.Left
                    rectString.Y = top
                End If
                ' The test runs after the row has been drawn, so a row that crosses the limit
                ' still prints on this page. For example, margin top 100, height 900 and font
                ' height 15 give a limit of 100 + 891 + 15 = 1006. Printing resumes at j + 1.
                If top >= e.MarginBounds.Top + (e.MarginBounds.Height * 0.99) + recordFont.Height Then
                    nPrintFrom = j + 1

                    ' When the break falls on the last row, no further page is requested. If the
                    ' loop ends without a break, HasMorePages keeps its default of False.
                    If nPrintFrom <= nPrintTo Then
                        e.HasMorePages = True
                    Else
                        e.HasMorePages = False
                    End If
                    Exit For
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message & " in fP.DrawMM", MsgBoxStyle.OkOnly, "Vision")
        Finally
            ' Only the current font needs disposing here, since ReplaceFont has already disposed
            ' each one it replaced.
            scolor.Dispose()
            recordFont.Dispose()
            stringFormat.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Disposes the outgoing font and returns the new one, so each font swap in PrintPage releases
    ''' the old font's handle in a single statement.
    ''' </summary>
    Private Shared Function ReplaceFont(ByVal oldFont As Font, ByVal newFont As Font) As Font
        If oldFont IsNot Nothing Then oldFont.Dispose()
        Return newFont
    End Function

    ''' <summary>
    ''' Sets the print range to rows 0 through the row before the first Nothing or empty rubric in
    ''' the current clipboard. If every row is filled, the range runs to the upper bound. If the
    ''' first row is empty, nPrintTo becomes -1 and only the header prints.
    ''' </summary>
    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        Dim i As Integer
        nPrintFrom = 0
        nPrintTo = ClipSymp.GetUpperBound(1)
        For i = 0 To ClipSymp.GetUpperBound(1)
            If IsNothing(ClipSymp(clipindex, i).strRubric) Then
                nPrintTo = i - 1
                Exit For
            End If
            If ClipSymp(clipindex, i).strRubric.Length = 0 Then
                nPrintTo = i - 1
                Exit For
            End If
        Next

    End Sub

#End Region

#Region "used to move rubrics up or down"


    ''' <summary>
    ''' Moves the first highlighted row of the current clipboard. Index -1 moves it to the top, 0 up
    ''' one, 1 down one and 2 to the bottom. RowIndex follows the moved row so it can be moved
    ''' again.
    ''' </summary>
    Private Sub MoveRubrics(ByVal Index As Integer)
        Dim TmpRow As ClipItem
        Dim TmpRow0 As Symptom
        Dim i As Integer
        Try
            ' If no row is highlighted, RowIndex keeps its earlier value; a negative value is
            ' clamped to 0.
            For i = 0 To ClipSymp.GetUpperBound(1)
                If i > ClipSymp.GetUpperBound(1) Then
                    RowIndex = -1
                    Exit For
                End If
                If ClipSymp(clipindex, i).bHighlight Then
                    RowIndex = i
                    Exit For
                End If
            Next
            If RowIndex < 0 Then RowIndex = 0
            ' The row is saved in both arrays before shifting, because the shifts overwrite its
            ' slot.
            TmpRow = ClipData(clipindex, RowIndex)
            TmpRow0 = ClipSymp(clipindex, RowIndex)
            Select Case Index

                Case -1 'move to top
                    If RowIndex = 0 Then Exit Sub
                    ' Rows 0..RowIndex-1 shift down one place, then the saved row fills slot 0.
                    For i = RowIndex To 1 Step -1
                        ClipData(clipindex, i) = ClipData(clipindex, i - 1)
                        ClipSymp(clipindex, i) = ClipSymp(clipindex, i - 1)
                    Next
                    ClipData(clipindex, 0) = TmpRow
                    ClipSymp(clipindex, 0) = TmpRow0
                    RowIndex = 0


                Case 0 'Move up
                    If RowIndex = 0 Then Exit Sub
                    ClipData(clipindex, RowIndex) = ClipData(clipindex, RowIndex - 1)
                    ClipData(clipindex, RowIndex - 1) = TmpRow
                    ClipSymp(clipindex, RowIndex) = ClipSymp(clipindex, RowIndex - 1)
                    ClipSymp(clipindex, RowIndex - 1) = TmpRow0
                    RowIndex -= 1


                Case 1 'Move down

                    If RowIndex + 1 > ClipData.GetUpperBound(1) Then Exit Sub
                    ' A row cannot move below the last filled row; a Nothing rubric marks the end
                    ' of the filled rows.
                    If IsNothing(ClipSymp(clipindex, RowIndex + 1).strRubric) Then Exit Sub
                    ClipData(clipindex, RowIndex) = ClipData(clipindex, RowIndex + 1)
                    ClipData(clipindex, RowIndex + 1) = TmpRow
                    ClipSymp(clipindex, RowIndex) = ClipSymp(clipindex, RowIndex + 1)
                    ClipSymp(clipindex, RowIndex + 1) = TmpRow0
                    RowIndex += 1


                Case 2 'move to bottom
                    Dim EndRow As Integer

                    EndRow = ClipData.GetUpperBound(1)
                    If RowIndex + 1 > ClipData.GetUpperBound(1) Then Exit Sub
                    ' Following rows shift up one place until the first empty rubric. The saved
                    ' row then goes into the last filled slot. For example, rows A,B,C,D,(empty)
                    ' with B selected become A,C,D,D after the loop; EndRow = 3 gives A,C,D,B.
                    For i = RowIndex + 1 To ClipData.GetUpperBound(1)
                        If IsNothing(ClipSymp(clipindex, i)) OrElse IsNothing(ClipSymp(clipindex, i).strRubric) Then
                            EndRow = i - 1
                            Exit For
                        End If
                        ClipData(clipindex, i - 1) = ClipData(clipindex, i)
                        ClipSymp(clipindex, i - 1) = ClipSymp(clipindex, i)
                    Next
                    ClipData(clipindex, EndRow) = TmpRow
                    ClipSymp(clipindex, EndRow) = TmpRow0
                    RowIndex = EndRow


            End Select
        Catch ex As Exception
            MsgBox("Error: " & ex.Message & " at row index: " & RowIndex.ToString)
        Finally
            PicDisplay.Refresh()
        End Try
        bChangedClipboards = True
    End Sub

#End Region

#Region "handle mouse wheel in picdisplay"


    ''' <summary>
    ''' The scrollbar value is clamped to its Minimum and Maximum, so fast wheel turns stop at
    ''' either end instead of throwing.
    ''' </summary>
    Private Sub PicDisplay_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel, PicDisplay.MouseWheel
        Dim wDelta As Integer
        ' One wheel notch is 120 and the sign is reversed, so -240 scrolls by 2. CInt rounds, so a 60 delta gives 0.
        wDelta = -CInt(e.Delta / 120)

        If (Me.VScrollBar1.Value + wDelta) > Me.VScrollBar1.Maximum Then
            Me.VScrollBar1.Value = Me.VScrollBar1.Maximum
        ElseIf (Me.VScrollBar1.Value + wDelta) < Me.VScrollBar1.Minimum Then
            Me.VScrollBar1.Value = Me.VScrollBar1.Minimum
        Else
            Me.VScrollBar1.Value += wDelta
        End If


    End Sub

    Private Sub MnuRemAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRemAll.Click
        DeleteAllRubrics()
    End Sub

    Private Sub MnuRemCB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRemCB.Click
        DeleteRubric()
    End Sub

    ''' <summary>
    ''' Opens the edit form for the first highlighted row only.
    ''' </summary>
    Private Sub MnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEdit.Click
        Dim i As Integer
        For i = 0 To ClipSymp.GetUpperBound(1)
            If ClipSymp(clipindex, i).bHighlight Then
                OpenEditForm(i)
                Exit For
            End If
        Next
    End Sub

    Private Sub MnuElim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuElim.Click
        MarkEliminative()
    End Sub

    Private Sub MnuRuleOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRuleOut.Click
        MarkRuleOut()
    End Sub


    Private Sub MnuMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMoveDown.Click
        MoveRubrics(1)
    End Sub

    Private Sub MnuMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMoveUp.Click
        MoveRubrics(0)
    End Sub


    Private Sub MnuMultiMedia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMultiMedia.Click
        ShowMM()
    End Sub


    ''' <summary>
    ''' Shows the media for the first highlighted row, if any exists. If no row is highlighted,
    ''' picrowindex keeps its earlier value.
    ''' </summary>
    Public Sub ShowMM()
        Dim j As Integer
        Dim nfilename As String
        Dim vf As New FrmImage

        For j = 0 To ClipSymp.GetUpperBound(1)
            If ClipSymp(clipindex, j).bHighlight Then
                picrowindex = j
                Exit For
            End If
        Next

        If picrowindex > ClipSymp.GetUpperBound(1) Then vf.Dispose() : Exit Sub

        ' The base name is "r" plus lOrdRef padded to nine digits, for example lOrdRef 1234 gives
        ' Media\r000001234. MediaFileExists fills sMovie, sPicture and sSound, which are cleared
        ' first.
        nfilename = sAppPath & "Media\" & "r" & Format(ClipSymp(clipindex, picrowindex).lOrdRef, "000000000")

        sMovie = "" : sPicture = "" : sSound = ""
        MediaFileExists(nfilename, sMovie, sPicture, sSound)
        ' FrmImage opens only when at least one media path was found, with the rubric as its
        ' caption.
        If sPicture.Length > 0 Or sSound.Length > 0 Or sMovie.Length > 0 Then
            vf.Text = ClipSymp(clipindex, picrowindex).strRubric
            vf.ShowDialog()
            vf.Close()
        End If
        vf.Dispose()
    End Sub

    Private Sub MnuCaus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCaus.Click
        MarkCausative()
    End Sub

    Private Sub MnuCombAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCombAll.Click
        CombineRubrics(1 = 1, clipindex)
        PicDisplay.Refresh()

    End Sub

    Private Sub MnuUncombine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuUncombine.Click
        ' Works on picrowindex as last set, for example by ShowMM, not on a fresh scan for the
        ' highlight.
        UnCombineRubrics(clipindex, picrowindex)
        PicDisplay.Refresh()
    End Sub





    ''' <summary>
    ''' The weight comes from the clicked menu item's caption through a late-bound Text call, so
    ''' each caption must convert to an integer: a caption of "3" sets weight 3.
    ''' </summary>
    Private Sub MnuWt1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuWt0.Click, MnuWt1.Click, MnuWt3.Click, MnuWt4.Click, MnuWt5.Click, MnuWt2.Click
        SetWeight(sender.text)
    End Sub


    Private Sub MnuCopyWin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCopyWin.Click
        CopyToWClipboard(1 = 0)
    End Sub

#End Region

End Class
