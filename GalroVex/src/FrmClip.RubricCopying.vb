' Builds a formatted rich-text copy of clipboard rubrics for the system clipboard, copies
' highlighted rubrics between this program's numbered clipboards, and handles this form's menu,
' checkbox and key events. All of it works on the shared two-dimensional ClipSymp and ClipData
' arrays, whose first index is the clipboard number (this form's clipindex) and whose second is
' the item slot; the two arrays are kept in step slot for slot. CopyToWClipboard reads the Books,
' Chapters and Remedies tables through OledbConnection1 and enforces each book's copy rules before
' writing anything. With Option Compare Text, string comparisons in this file ignore case.
Option Compare Text

Imports System.Data.OleDb

Partial Public Class FrmClip
    Inherits Form

    ''' <summary>
    ''' bAll True takes every non-empty rubric; False takes only highlighted ones. Each accepted
    ''' rubric becomes one line in the off-screen RichTextBox r: an optional book/chapter prefix,
    ''' the rubric text, its cross-reference in parentheses, then the remedy abbreviations styled by
    ''' grade. Refusals are gathered in sAlert and shown once at the end. A trial build shows the
    ''' limit dialog and copies nothing.
    ''' </summary>
    Public Sub CopyToWClipboard(bAll As Boolean)
        ' Counts the earlier selected rubrics that come from the same book as the current one.
        Dim p As Integer
        Dim ibookmaster As Integer
        ' Serves first as the loop index over lessSymp, then as the book's text-amount limit.
        Dim rCnt As Integer
        Dim indx As Integer
        Dim book As Drug
        Dim g As Integer
        Dim bnamed As Boolean
        Dim strmsg As String
        Dim bFound As Boolean
        ' Holds the rubrics accepted so far, so that adjacency can be checked against them.
        Dim lessSymp() As Symptom
        Dim sCheck As DataView
        Dim dCount As Integer
        Dim nCount As Integer
        Dim ex As Exception
        Dim SpSrc As String

        Dim tnbr As Integer
        Dim twstr As String
        Dim tstr As String
        ' Counts the rubrics accepted so far in this call, across all books.
        Dim tempWeightClip As Integer

        Dim rowindex As Integer

        'Alert to trial versions
        If bIstrial Then
            frmTrialLimit.ShowDialog()
        Else
            Dim d As DataTable = Nothing
            Dim view As DataView = Nothing
            Dim r As New RichTextBox
            Dim sAlert As New System.Text.StringBuilder

            Try
                'Open the data Book
                OledbCommand1 = New OleDbCommand("SELECT * From Books WHERE [Book Type]='Repertory';", OledbConnection1)
                d = New DataTable()
                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(d)

                ' Every book row is loaded once; each rubric then just refilters this view by book
                ' code.
                sCheck = New DataView(d)

                ' Slot 0 is only a placeholder. With indx at -1, the first accepted rubric is
                ' stored at index 0 and overwrites it.
                ReDim lessSymp(0)
                indx = -1
                tstr = ""
                twstr = ""
                SpSrc = ""

                For nCount = 0 To ClipSymp.GetUpperBound(1)
                    bFound = True
                    'check for lines that have been selected and test for non-contiguous book
                    If (ClipSymp(clipindex, nCount).bHighlight Or bAll) And Len(ClipSymp(clipindex, nCount).strRubric) > 0 Then
                        ' The book code is the top of the ordinal reference. For example, lOrdRef
                        ' 1203004567 \ 100000000 gives book 12.
                        sCheck.RowFilter = "[Book Code]=" & ClipSymp(clipindex, nCount).lOrdRef \ 100000000&

                        If sCheck.Count > 0 Then
                            ' If the book's "Copyable?" flag is false, the rubric is refused with
                            ' a localised notice. If no book row matches, a notice is still added.
                            If sCheck(0)("Copyable?") Then

                                'Next Code checks for bNoncontig
                                Try

                                    ' In a NonContiguous book, a rubric is refused if its lOrdRef
                                    ' differs by exactly 1 from any rubric already accepted. The
                                    ' IndexOf test keeps each book's message from being added
                                    ' twice.
                                    If sCheck(0)("NonContiguous") Then
                                        'if this is a nonsequent book then make sure
                                        'no adjacent selections
                                        For rCnt = 0 To lessSymp.GetUpperBound(0) Step 1
                                            'If this rubric is adjacent to another with the difference in ordref=1 then alert and dont add
                                            If Math.Abs(lessSymp(rCnt).lOrdRef - ClipSymp(clipindex, nCount).lOrdRef) = 1 Then
                                                strmsg = sCheck(0)("Book Name") & ": " & GetLocalString("The author of this work does not allow you to copy rubrics that are next to each other in the repertory. Please re-select.")
                                                If sAlert.ToString.IndexOf(strmsg) = -1 Then

                                                    sAlert.Append(strmsg)
                                                End If
                                                bFound = False
                                            End If
                                        Next

                                    End If
                                    ' A positive Text Amount caps how many selected rubrics of one
                                    ' book may be copied. The count covers earlier selected
                                    ' rubrics of that book, including ones refused for other
                                    ' reasons. With Text Amount 2, the 4th such rubric (3 before
                                    ' it, and 3 > 2) is the first one refused.
                                    If Not IsDBNull(sCheck(0)("Text Amount")) Then
                                        If CInt(sCheck(0)("Text Amount")) > 0 Then
                                            rCnt = sCheck(0)("Text Amount")
                                            p = 0
                                            For dCount = 0 To nCount - 1
                                                If (ClipSymp(clipindex, dCount).bHighlight Or bAll) And Len(ClipSymp(clipindex, dCount).strRubric) > 0 Then

                                                    If ClipSymp(clipindex, dCount).lOrdRef \ 100000000& = ClipSymp(clipindex, nCount).lOrdRef \ 100000000& Then
                                                        p = p + 1
                                                        If p > rCnt Then
                                                            strmsg = sCheck(0)("Book Name") & ": " & GetLocalString("The author of this work does not allow you to copy rubrics that are next to each other in the repertory. Please re-select.")
                                                            If sAlert.ToString.IndexOf(strmsg) = -1 Then

                                                                sAlert.Append(strmsg)
                                                            End If
                                                            bFound = False
                                                        End If
                                                    End If
                                                End If
                                            Next

                                        End If
                                    End If

                                Catch ex
                                End Try

                                If bFound Then
                                    indx = indx + 1

                                    ReDim Preserve lessSymp(indx)
                                    lessSymp(indx) = ClipSymp(clipindex, nCount)

                                    ' The limit is read again for output. A null or 0 Text Amount
                                    ' becomes -1, which means no limit.
                                    If Not IsDBNull(sCheck(0)("Text Amount")) Then
                                        rCnt = sCheck(0)("Text Amount")
                                    Else
                                        rCnt = -1
                                    End If
                                    If rCnt = 0 Then rCnt = -1

                                    'the text chapter is repeated in the summary indicating authors and which chapters
                                    ibookmaster = ClipSymp(clipindex, nCount).lOrdRef \ 1000000

                                    If ibookmaster > -1 Then

                                        ' The whole Chapters table is loaded for each accepted
                                        ' rubric and then filtered here. Columns 1 and 3 are read
                                        ' by position.
                                        OledbCommand1 = New OleDbCommand("SELECT * From Chapters", OledbConnection1)
                                        d = New DataTable()
                                        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                                        OledbDataAdapter1.Fill(d)
                                        view = New DataView(d)
                                        view.RowFilter = "[Chapter Code]=" & ibookmaster
                                        If view.Count > 0 Then

                                            If bShowBkCb Then
                                                twstr = view(0)(1)
                                            End If

                                            ' The separators join whichever parts are shown. Book
                                            ' and chapter give "book, chapter; ". Book alone gives
                                            ' "book, ; ". Chapter alone gives "chapter; ".
                                            If twstr.Length > 0 Then twstr = twstr & ", "

                                            If bShowChapCb Then
                                                twstr = twstr & view(0)(3)
                                            End If
                                            If twstr.Length > 0 Then twstr = twstr & "; "

                                        End If


                                        OledbCommand1.Dispose()
                                        OledbDataAdapter1.Dispose()

                                        'Open the remedies
                                        OledbCommand1 = New OleDbCommand("SELECT * From Remedies ORDER BY Remedy_Number", OledbConnection1)
                                        d = New DataTable()
                                        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                                        OledbDataAdapter1.Fill(d)
                                        view = New DataView(d)
                                        view.Sort = "Remedy_Number"

                                        ' twstr is emptied after each append, so it never carries
                                        ' text from one rubric into the next.
                                        r.AppendText(twstr)
                                        twstr = ""

                                        tempWeightClip = tempWeightClip + 1

                                        ' The rubric body and its remedies are written only while
                                        ' there is no limit (-1) or the running count
                                        ' tempWeightClip is within rCnt.
                                        If (rCnt = -1 Or rCnt >= tempWeightClip) Then
                                            'Filter out the Boenninhausen group
                                            If InStr(ClipSymp(clipindex, nCount).strRubric, vbNullChar) > 0 Then
                                                twstr = twstr & ApplyBoennFilter(ClipSymp(clipindex, nCount).strRubric.Substring(0, InStr(ClipSymp(clipindex, nCount).strRubric, vbNullChar) - 1))
                                            Else
                                                twstr = twstr & ApplyBoennFilter(ClipSymp(clipindex, nCount).strRubric)
                                            End If

                                            r.AppendText(twstr)
                                            twstr = ""

                                            twstr = " (" & ClipSymp(clipindex, nCount).lCrossRef.ToString & ") "
                                            r.AppendText(twstr)
                                            twstr = ""
                                            ' When bShowClipNoRem is set, only the rubric line is
                                            ' copied, ended by a line break.
                                            If Not bShowClipNoRem Then
                                                ' This item's remedies are the ClipRem entries from
                                                ' Firstrem to Lastrem, inclusive.
                                                For tnbr = ClipData(clipindex, nCount).Firstrem To ClipData(clipindex, nCount).Lastrem
                                                    tstr = ""

                                                    book = ClipRem(tnbr)
                                                    ' A remedy whose source code appears in asAuthEx is
                                                    ' skipped entirely, with no abbreviation and no
                                                    ' separator.
                                                    bnamed = asAuthEx.IndexOf(book.iCodeSrc) > -1


                                                    'don't include exclusions from FAR
                                                    If Not bnamed Then
                                                        ' The low four digits of iCodeRem are the Remedies
                                                        ' key; for example, 30452 Mod 10000 gives 452. If no
                                                        ' row is found, nothing is written, but the ", "
                                                        ' below is still appended.
                                                        rowindex = view.Find(book.iCodeRem Mod 10000)
                                                        If rowindex > -1 Then
                                                            tstr = CStr(view(rowindex)("Abbreviation")).ToLower
                                                            r.AppendText(tstr)
                                                            If bShowGrades Then
                                                                'Set the color and style
                                                                g = GetGradeValue(book.iCodeRem)
                                                                Select Case g
                                                                    Case 1
                                                                        ' Each style is applied by selecting the last
                                                                        ' tstr.Length characters, which is the abbreviation
                                                                        ' just appended.
                                                                        r.SelectionStart = r.TextLength - tstr.Length
                                                                        r.SelectionLength = tstr.Length
                                                                        r.SelectionFont = New Drawing.Font(r.Font, FontStyle.Regular)
                                                                    Case 2
                                                                        r.SelectionStart = r.TextLength - tstr.Length
                                                                        r.SelectionLength = tstr.Length
                                                                        r.SelectionFont = New Drawing.Font(r.Font, FontStyle.Italic)
                                                                    Case 3
                                                                        r.SelectionStart = r.TextLength - tstr.Length
                                                                        r.SelectionLength = tstr.Length
                                                                        ' Replacing SelectedText collapses the selection, so
                                                                        ' the abbreviation must be selected again before the
                                                                        ' font is set.
                                                                        r.SelectedText = r.SelectedText.ToUpper 'Uppercase, entire

                                                                        r.SelectionStart = r.TextLength - tstr.Length
                                                                        r.SelectionLength = tstr.Length
                                                                        r.SelectionFont = New Drawing.Font(r.Font, FontStyle.Bold)
                                                                    Case 4
                                                                        r.SelectionStart = r.TextLength - tstr.Length
                                                                        r.SelectionLength = tstr.Length
                                                                        r.SelectedText = r.SelectedText.ToUpper 'Uppercase, entire

                                                                        r.SelectionStart = r.TextLength - tstr.Length
                                                                        r.SelectionLength = tstr.Length
                                                                        r.SelectionFont = New Drawing.Font(r.Font, FontStyle.Bold Or FontStyle.Underline)
                                                                    Case 5
                                                                        r.SelectionStart = r.TextLength - tstr.Length
                                                                        r.SelectionLength = tstr.Length
                                                                        r.SelectionFont = New Drawing.Font(r.Font, FontStyle.Italic Or FontStyle.Underline)
                                                                End Select
                                                                ' The colour goes to whatever is selected at this
                                                                ' point. In every case that is the abbreviation, and
                                                                ' it is taken from fntCol at index g - 1.
                                                                r.SelectionColor = fntCol(g - 1)
                                                            End If
                                                        End If

                                                        ' The separator follows every written remedy,
                                                        ' including the last one, and the line break comes
                                                        ' after it.
                                                        r.AppendText(", ")
                                                    End If
                                                Next
                                                r.AppendText(vbNewLine)
                                            Else
                                                'Clipboard has no remedies
                                                r.AppendText(vbNewLine)
                                            End If
                                        End If
                                    End If
                                End If



                            Else
                                ' The book exists but does not allow copying.
                                sAlert.Append(sCheck(0)("Book Name") & ": " & ModLocal.LocGetStr(ELocGuruStringID.Hardcode101_str))
                            End If

                        Else
                            ' The rubric's book code has no row among the repertory books.
                            sAlert.Append(ModLocal.LocGetStr(ELocGuruStringID.Hardcode101_str))
                        End If
                    End If

                Next


                ' Nothing is placed on the system clipboard when no text was produced. Copy puts
                ' the formatted text, styles included, on the system clipboard.
                If r.TextLength > 0 Then
                    r.BackColor = Color.White
                    ' Mono's SelectAll selects nothing when the text ends in a line break.
                    r.Select(0, r.TextLength)
                    r.Copy()
                End If

                ' All refusals are reported together, once, after the loop.
                If sAlert.Length > 0 Then
                    MessageBox.Show(sAlert.ToString, GetLocalString("Copy"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch exCopy As Exception
                ' Any other failure ends the copy with a message box. Only what was appended
                ' before the failure was built, and since Copy is the last step, nothing reaches
                ' the system clipboard.
                MsgBox(exCopy.Message, MsgBoxStyle.OkOnly, "Copy to Windows Clipboard")
            Finally
                ' Only the DataTable and DataView assigned last are disposed here.
                If Not IsNothing(view) Then view.Dispose()
                If Not IsNothing(d) Then d.Dispose()
                r.Dispose()
                Cursor.Current = Cursors.Default
            End Try

        End If
    End Sub

    Private Sub MnuCombSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuCombSel.Click
        ' Combines the rubrics in this clipboard, then redraws it.
        CombineRubrics(False, clipindex)
        PicDisplay.Refresh()
    End Sub
    ''' <summary>
    ''' Menu item N copies the highlighted rubrics into clipboard N - 1.
    ''' </summary>
    Private Sub MnuCopy1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuCopy1.Click
        CopytoClipboard(0)
    End Sub

    Private Sub MnuCopy2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuCopy2.Click
        CopytoClipboard(1)
    End Sub

    Private Sub MnuCopy3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuCopy3.Click
        CopytoClipboard(2)
    End Sub

    Private Sub MnuCopy4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuCopy4.Click
        CopytoClipboard(3)
    End Sub

    Private Sub MnuCopy5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuCopy5.Click
        CopytoClipboard(4)
    End Sub

    Private Sub MnuCopy6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuCopy6.Click
        CopytoClipboard(5)
    End Sub

    Private Sub MnuCopy7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuCopy7.Click
        CopytoClipboard(6)
    End Sub

    Private Sub MnuCopy8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuCopy8.Click
        CopytoClipboard(7)
    End Sub

    Private Sub MnuCopy9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuCopy9.Click
        CopytoClipboard(8)
    End Sub

    Private Sub MnuCopy10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuCopy10.Click
        CopytoClipboard(9)
    End Sub


    ''' <summary>
    ''' Copies the highlighted rubrics of this clipboard into clipboard index. The copy happens only
    ''' if a FrmClip for that index is open and it is not this clipboard. Each rubric is appended
    ''' after the target's last used slot, if NewRubric accepts it for the target form.
    ''' </summary>
    Private Sub CopytoClipboard(ByVal index As Integer)
        Dim j As Integer
        Try
            Dim i As Integer
            Dim pntr As Integer
            Dim fclip As FrmClip = Nothing
            For Each aclip As FrmClip In cClipForm
                If aclip.clipindex = index Then
                    fclip = aclip
                    Exit For
                End If
            Next
            If index = clipindex Then Exit Sub
            If IsNothing(fclip) Then

            Else
                Cursor.Current = Cursors.WaitCursor

                'Count the highlights
                For i = 0 To ClipSymp.GetUpperBound(1)
                    ' j is the number of highlighted rubrics, used to size the target's arrays.
                    If ClipSymp(clipindex, i).bHighlight Then j += 1
                Next

                'Find the last used item of the target clipboard
                pntr = ClipData.GetUpperBound(1)
                For i = 0 To ClipData.GetUpperBound(1)
                    ' Counter = 0 marks the first empty slot. For example, if slots 0 to 4 are
                    ' used, pntr becomes 4 and the first copy goes to slot 5.
                    If ClipData(index, i).Counter = 0 Then
                        pntr = i - 1
                        Exit For
                    End If
                Next

                ' Only the last dimension can be changed with ReDim Preserve, so every clipboard
                ' gains slots together. For example, pntr 4, j 3 and upper bound 6 give 7 >= 6, so
                ' the arrays grow to 7.
                If pntr + j >= ClipData.GetUpperBound(1) Then
                    ReDim Preserve ClipData(UBound(ClipData, 1), j + pntr)
                    ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), pntr + j)
                End If

                For i = 0 To ClipData.GetUpperBound(1)
                    If ClipSymp(clipindex, i).bHighlight Then
                        If NewRubric(ClipSymp(clipindex, i), fclip) Then

                            pntr = pntr + 1
                            If picrowindex < 0 Then picrowindex = 0
                            ClipData(index, pntr) = ClipData(clipindex, i)
                            ' The copy gets weight nWeight, or 1 when nWeight is 0.
                            If nWeight = 0 Then ClipData(index, pntr).Weight = 1 Else ClipData(index, pntr).Weight = nWeight

                            ClipSymp(index, pntr) = ClipSymp(clipindex, i)
                            ' ypos ends up taken from the last rubric copied.
                            ypos = ClipSymp(clipindex, i).lPosn(0) / 10
                        End If
                    End If
                Next

                PicDisplay.Refresh()
                ' Every open clipboard form and the main form are redrawn, so each of them shows
                ' the new contents.
                For Each aclip As FrmClip In cClipForm
                    aclip.PicDisplay.Refresh()
                    aclip.PicClips.Refresh()
                Next
                fDRAVIRIO.PicDisplay.Refresh()
                fDRAVIRIO.PicClips.Refresh()
                bChangedClipboards = True
                Cursor.Current = Cursors.Arrow

            End If
            ' On the normal path the sub ends here. The line after End Try runs only after a
            ' caught exception.
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        bChangedClipboards = True
    End Sub

    Private Sub MnuSelNone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuSelNone.Click
        SelectNone()
    End Sub

    Private Sub MnuSelAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuSelAll.Click
        SelectAll()
    End Sub

    ''' <summary>
    ''' Reuses the FrmRepert already bound to this clipboard, or else creates one bound to it.
    ''' nRemHt is reset before the form is sized and shown.
    ''' </summary>
    Private Sub MnuRepertorise_Click(sender As Object, e As EventArgs) Handles MnuRepertorise.Click
        Dim flagfound As Boolean
        Dim frmrep As FrmRepert = Nothing

        nRemHt = 0

        For Each clipform As FrmRepert In cRepertForm
            If clipform.clipindex = clipindex Then
                frmrep = clipform
                flagfound = True
                Exit For
            End If
        Next
        If Not flagfound Then
            Dim newrepform As New FrmRepert With {
                .clipindex = clipindex
                }
            frmrep = newrepform
        End If

        If Not IsNothing(frmrep) Then
            ResizeRepForm(frmrep)
            frmrep.Show()
        End If

    End Sub

    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        ' Changes made while settings are loading are ignored, so filling the boxes from the
        ' settings does not write them back or redraw.
        If Not settingsload Then
            bShowBkCb = CheckBox3.Checked
            WriteSettingsFile("Settings", "Show book clipboard", bShowBkCb.ToString)
            PicDisplay.Refresh()
        End If
    End Sub

    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        If Not settingsload Then
            bShowRemCountClip = CheckBox4.Checked
            WriteSettingsFile("Settings", "Show Remedy Count Clipboard", bShowRemCountClip.ToString)
            PicDisplay.Refresh()
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If Not settingsload Then
            ' Unlike the book and chapter boxes, the weighting and pointer options are not written
            ' to the settings file.
            g_bWeighting = CheckBox1.Checked
            PicDisplay.Refresh()
        End If

    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If Not settingsload Then
            booPointer = CheckBox2.Checked
            PicDisplay.Refresh()
        End If

    End Sub

    Private Sub CheckBox5_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox5.CheckedChanged
        If Not settingsload Then
            bShowAuthorsClip = CheckBox5.Checked
            ' The authors option is saved under a key that includes the clipboard number, so each
            ' clipboard keeps its own value.
            WriteSettingsFile("Settings", "Show authors clipboard " & clipindex.ToString, bShowAuthorsClip.ToString)

            PicDisplay.Refresh()
        End If

    End Sub

    Private Sub CheckBox6_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox6.CheckedChanged
        If Not settingsload Then
            bShowClipNoRem = CheckBox6.Checked
            ' The value is also stored in this clipboard's gaCBSet entry. Only one of TsbShow and
            ' TsbHide is visible at a time, and the visible one offers the opposite action.
            gaCBSet(clipindex).bShowClipNoRem = bShowClipNoRem
            If bShowClipNoRem Then
                TsbShow.Text = GetLocalString("Show rx")
                TsbShow.Visible = True
                TsbHide.Visible = False
            Else
                TsbHide.Text = GetLocalString("Hide rx")
                TsbShow.Visible = False
                TsbHide.Visible = True
            End If

            PicDisplay.Refresh()
        End If
    End Sub

    Private Sub CheckBox7_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox7.CheckedChanged
        If Not settingsload Then
            bShowChapCb = CheckBox7.Checked
            WriteSettingsFile("Settings", "Show chapter clipboard", bShowChapCb.ToString)
            PicDisplay.Refresh()
        End If
    End Sub

    Private Sub MnuMyRep_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuMyRep.Click
        fDRAVIRIO.ShowMyRepertory(True, clipindex)
    End Sub

    ''' <summary>
    ''' Searches the main form for the first highlighted rubric only, using "chapter, rubric" as the
    ''' search text.
    ''' </summary>
    Private Sub MnuFindMM_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuFindMM.Click
        Dim tstr As String
        Dim pntr As Integer

        'find the first highlight
        For pntr = 0 To ClipSymp.GetUpperBound(1)

            If ClipSymp(clipindex, pntr).bHighlight Then
                tstr = ClipData(clipindex, pntr).Chapter + ", " + ClipSymp(clipindex, pntr).strRubric
                'handle "see also"
                If InStr(1, tstr, "(" & sSee, CompareMethod.Text) > 0 Then
                    tstr = tstr.Substring(0, InStr(1, tstr, "(" & sSee, CompareMethod.Text) - 1)
                End If
                ' On a successful search this form is minimised and the main form takes focus;
                ' otherwise this form keeps focus.
                If fDRAVIRIO.MMRepRemedySearch(tstr, Nothing, fDRAVIRIO.Panel1.Left, 0) Then
                    Me.WindowState = FormWindowState.Minimized
                    fDRAVIRIO.Select()
                Else
                    MyBase.Select()
                End If

                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns through sFont a font built from this clipboard's stored font number index, and
    ''' replaces bBr with a brush in its colour. A True argument forces that style; a False one
    ''' keeps the stored style.
    ''' </summary>
    Public Sub SetLocalColorFont(ByRef sFont As Font, ByVal index As Integer, Optional ByVal bBold As Boolean = False, Optional ByVal bItal As Boolean = False, Optional ByVal bUnderLine As Boolean = False)

        Try
            ' The previous brush is disposed before a new one is assigned.
            If Not IsNothing(bBr) Then bBr.Dispose()
            With fntClipStd(clipindex, index)
                ' The steps 1, 2 and 4 match the FontStyle values for Bold, Italic and Underline.
                ' For example, a stored italic font with bUnderLine True gives 2 + 4 = 6, which is
                ' Italic and Underline.
                nStyle = FontStyle.Regular
                If bBold Then nStyle += 1 Else If .Bold Then nStyle += 1
                If bItal Then nStyle += 2 Else If .Italic Then nStyle += 2
                If bUnderLine Then nStyle += 4 Else If .Underline Then nStyle += 4
                If .Size > 0 Then
                    sFont = New Font(.Name, .Size, nStyle)
                Else
                    sFont = New Font(.Name, .Size, nStyle)
                End If
                bBr = New SolidBrush(.Colour)
            End With
        Catch ex As Exception
            ' On any failure the font falls back to Arial 10 with the style built so far, and the
            ' brush falls back to black.
            sFont = New Font("Arial", 10, nStyle)
            bBr = New SolidBrush(Color.Black)
        End Try
    End Sub

    Private Sub MenuItem25_Click(sender As Object, e As EventArgs)
        SelectAll()
    End Sub

    Private Sub FrmClip_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape first closes an open preference panel by collapsing it below PicDisplay. Only
        ' when the panel is already closed does Escape hide the form.
        If e.KeyCode = Keys.Escape Then
            If PnlPref.Height > 0 Then
                PnlPref.Height = 0
                PnlPref.Top = PicDisplay.Height
            Else
                Me.Hide()
            End If
        ElseIf e.KeyCode = Keys.Delete Then
            DeleteRubric()

        ElseIf e.KeyCode = Keys.Space Then
            ' Space toggles the remedy display. Setting Handled keeps the key from reaching other
            ' handlers.
            ShowHideRemedies(TsbShow)
            e.Handled = True
        ElseIf e.Control And e.KeyCode = Keys.C Then

            ' Ctrl+C fills two parallel lists with the highlighted rubrics and their clip items,
            ' in the same order, replacing any earlier copy.
            LCopyClipItem = New List(Of ClipItem)
            LCopyRubrics = New List(Of Symptom)

            For i As Integer = 0 To ClipSymp.GetUpperBound(1)
                If ClipSymp(clipindex, i).bHighlight Then
                    LCopyRubrics.Add(ClipSymp(clipindex, i))
                    LCopyClipItem.Add(ClipData(clipindex, i))
                End If
            Next
        ElseIf e.Control And e.KeyCode = Keys.V Then

            ' Paste does nothing until something has been copied with Ctrl+C.
            If IsNothing(LCopyClipItem) OrElse IsNothing(LCopyRubrics) Then
                Exit Sub
            End If

            Dim nbr As Integer = -1

            ' Pasting starts at the first slot that has no rubric text, or one past the end when
            ' every slot is filled.
            For i As Integer = 0 To ClipSymp.GetUpperBound(1)
                If IsNothing(ClipSymp(clipindex, i)) OrElse IsNothing(ClipSymp(clipindex, i).strRubric) OrElse
                    ClipSymp(clipindex, i).strRubric.Length = 0 Then
                    nbr = i
                    Exit For
                End If
            Next

            If nbr = -1 Then
                nbr = ClipSymp.GetUpperBound(1) + 1
            End If

            For i As Integer = 0 To LCopyRubrics.Count - 1
                ' Only rubrics that NewRubric accepts for this form are pasted. They go into
                ' consecutive slots from nbr onward.
                If NewRubric(LCopyRubrics(i), Me) Then

                    If nbr > ClipSymp.GetUpperBound(1) Then
                        ' When nbr passes the end, both arrays grow together. For example, with an
                        ' upper bound of 9, nbr 10 and 3 rubrics, they grow to 13.
                        ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), nbr + LCopyRubrics.Count)
                        ReDim Preserve ClipData(ClipData.GetUpperBound(0), nbr + LCopyClipItem.Count)
                    End If

                    ClipSymp(clipindex, nbr) = LCopyRubrics(i)
                    ClipData(clipindex, nbr) = LCopyClipItem(i)
                    nbr += 1
                End If
            Next

            Me.Refresh()

        ElseIf e.Control And e.KeyCode = Keys.Z Then

            ' Ctrl+Z does the same as the Undo menu item.
            UndoAction()

        ElseIf e.Alt And e.KeyCode = Keys.F4 Then
            Me.Close()

        End If

    End Sub

    Private Sub MnuUndo_Click(sender As Object, e As EventArgs) Handles MnuUndo.Click
        UndoAction()
    End Sub

    Public Sub OpenEditForm(ByVal nindex As Integer)

        ' The editor is modal. It is disposed once it closes, and the display is redrawn to show
        ' any edits.
        With New FrmRubEdit
            .clipindex = clipindex
            .index = nindex
            .ShowDialog()
            .Dispose()
            PicDisplay.Refresh()
        End With

    End Sub

    Private Sub PicRemPopup_LostFocus(sender As Object, e As EventArgs) Handles PicRemPopup.LostFocus
        ' The remedy popup hides as soon as it loses focus.
        PicRemPopup.Visible = False
    End Sub

End Class
