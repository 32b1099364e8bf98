''' <summary>
''' Shows one symptom's rubric with its list of drugs. On load and on resize, Panel2's height is set
''' to fit the rubric text wrapped at the panel's width, and Panel2_Paint draws that text. Panel3's
''' paint handler calls Drawremedies. Drawremedies builds a set of fonts, leaves out drugs whose
''' authors are all excluded, and writes each remaining name in its grade's style and colour,
''' followed by an author marker and a separator, wrapping to new lines. Symp and aRem are read
''' during load and paint, so the caller must set them before the form is shown.
''' </summary>
Public Class FrmPolarity

    ''' <summary>
    ''' The rubric shown in Panel2. Its lCrossRef value gates whether any drugs are drawn and sets
    ''' where the separator is dropped.
    ''' </summary>
    Friend Symp As Symptom
    ''' <summary>
    ''' The drugs drawn in Panel3, in array order. Entries whose iCodeRem is zero or negative are
    ''' skipped.
    ''' </summary>
    Friend aRem() As Drug

    ''' <summary>
    ''' Used only by Panel2_Paint and released in the Disposed handler.
    ''' </summary>
    Dim br As New SolidBrush(Color.Black)
    ''' <summary>
    ''' Measurement reused by Drawremedies to move the pen to the right after each piece of text.
    ''' </summary>
    Dim nRetSx As SizeF
    Dim xPos, ypos As Single

    ''' <summary>
    ''' The rubric is measured with the width limited to the panel, so the measured height covers
    ''' every wrapped line. Two pixels are added as a margin.
    ''' </summary>
    Private Sub FrmPolarity_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call SetLocalText(Me)
        Me.Icon = fDRAVIRIO.Icon
        Panel2.Font = New Font(fntStd(0).Name, fntStd(0).Size)
        Dim nRetSize As SizeF
        Using g As Graphics = Panel2.CreateGraphics
            nRetSize = g.MeasureString(Symp.strRubric, Panel2.Font, Panel2.Size.Width)
        End Using
        Panel2.Height = CInt(nRetSize.Height + 2)

    End Sub

    Private Sub Panel3_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
        ' Starts each paint at the origin. Drawremedies sets x from the indent, so only y = 0
        ' carries through.
        Drawremedies(sender, e, 0, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' x, y and rowctr are passed ByRef, so a caller can read back the final pen position and the
    ''' number of wrapped rows. vScale is overwritten with the line height, whatever value is passed
    ''' in.
    ''' </summary>
    Public Sub Drawremedies(ByVal picSource As Object, ByVal e As System.Windows.Forms.PaintEventArgs, ByRef x As Single, ByRef y As Single, ByVal indentlevel As Integer, ByVal vScale As Integer, ByRef rowctr As Integer)

        Dim n, ctr, i, j, ct, lIdx, nIndent, upBnd As Integer
        Dim s1, s2, s3 As String
        Dim bAuSupp As Boolean
        Dim nwd As Integer = ClientSize.Width
        Dim bBrAsp As New SolidBrush(Color.Black)
        Dim tfnt(5) As Font
        Dim tsfnt(5) As Font
        Dim ufnt(5) As Font
        Dim remFind As New clsCompare.RLFinder
        Dim lno As Integer
        ' Index into fntStd for the drug font: 2 normally, 22 when booCompressRubric is set.
        lno = 2
        If booCompressRubric Then
            lno = 22
        End If
        Try
            ' Builds one font per grade index: 0 and 1 regular, 2 italic, 3 bold, 4 bold
            ' underline, 5 italic underline. tsfnt uses the same styles at 75% size for author
            ' labels.
            For n = 0 To 5
                Select Case n
                    Case 1
                        nStyle = FontStyle.Regular
                    Case 2
                        nStyle = FontStyle.Italic
                    Case 3
                        nStyle = FontStyle.Bold
                    Case 4
                        nStyle = FontStyle.Bold Or FontStyle.Underline
                    Case 5
                        nStyle = FontStyle.Italic Or FontStyle.Underline
                    Case Else
                        nStyle = FontStyle.Regular
                End Select
                tfnt(n) = New Font(fntStd(lno).Name, fntStd(lno).Size, nStyle)
                tsfnt(n) = New Font(fntStd(lno).Name, CSng(fntStd(lno).Size * 0.75), nStyle)
                ' Resetting the style here makes every ufnt font regular, so separators are never
                ' styled.
                nStyle = FontStyle.Regular
                ufnt(n) = New Font(fntStd(lno).Name, fntStd(lno).Size, nStyle)
            Next


            vScale = tfnt(0).Height + 2
            ' Indent from the tab width W: W*2*((indentlevel*nIndentFactor/2)+0.5)/2. At
            ' indentlevel 0 this gives W/2, and at indentlevel 2 it gives W*(nIndentFactor+0.5).
            nIndent = e.Graphics.MeasureString(vbTab, tfnt(1)).Width * 2 * ((indentlevel * nIndentFactor / 2) + 0.5) / 2
            If booPointer Then
                x = 35 + nIndent
            Else
                x = 15 + nIndent
            End If

            If Symp.lCrossRef Then
                s3 = ", "
                ct = 1 ' ctr index into colour array
                lIdx = aRem.GetUpperBound(0)
                For i = 0 To lIdx
                    ' From index lCrossRef-1 onward the separator stays empty. If lCrossRef is 3,
                    ' only the first two drugs get ", " after them.
                    If i = Symp.lCrossRef - 1 Then
                        s3 = ""
                    End If
                    If aRem(i).iCodeRem > 0 Then
                        Try

                            s2 = ""
                            bAuSupp = False
                            ' bAuSupp = True means the drug is hidden. s2 collects the author
                            ' label written after the name.
                            If bShowAuthors Then
                                If bVersion2 Then
                                    ' Zero or one author: the drug is hidden if that author is in
                                    ' asAuthEx. Otherwise the author number becomes the label,
                                    ' unless GetAuthor returned -1.
                                    If aRem(i).iAuCt < 2 Then
                                        ctr = GetAuthor(aRem(i).iAuNum)
                                        bAuSupp = asAuthEx.IndexOf(ctr) > -1
                                        If Not bAuSupp Then
                                            If ctr > -1 Then
                                                s2 = CStr(ctr)
                                            End If
                                        End If
                                    ElseIf aRem(i).iAuCt > 1 Then
                                        ' Several authors: hidden only if every author is
                                        ' excluded, because the flag starts True and is ANDed for
                                        ' each author. n counts the valid authors that are not
                                        ' excluded. With three authors, one of them excluded, n =
                                        ' 2, so s2 becomes "-1" and a square is drawn instead of a
                                        ' number.
                                        bAuSupp = True
                                        n = 0
                                        For j = 0 To aRem(i).iAuCt - 1
                                            ctr = GetAuthor(aRem(i).iAuNum + j)
                                            If asAuthEx.IndexOf(ctr) < 0 And ctr > -1 Then
                                                n += 1
                                            End If
                                            bAuSupp = bAuSupp And asAuthEx.IndexOf(ctr) > -1 ' any author chosen to exclude?
                                            If (asAuthEx.IndexOf(ctr) < 0) And (ctr > -1) Then s2 = CStr(ctr)
                                        Next j
                                        If n > 1 Then
                                            s2 = "-1"  ' MULTIPLE AUTHORS
                                        End If
                                    End If
                                Else    ' version 1 databases
                                    ' Version 1 entries keep their author in iCodeSrc. A value of
                                    ' -1 leaves the drug visible with no label.
                                    If aRem(i).iCodeSrc = -1 Then

                                    Else
                                        bAuSupp = asAuthEx.IndexOf(aRem(i).iCodeSrc) > -1
                                        If Not bAuSupp Then
                                            s2 = CStr(aRem(i).iCodeSrc)
                                        End If
                                    End If
                                End If
                            Else
                                ' With author display off, the same hiding rules apply but s2
                                ' stays empty, so no labels are drawn.
                                If bVersion2 Then
                                    If aRem(i).iAuCt < 2 Then
                                        ctr = GetAuthor(aRem(i).iAuNum)
                                        bAuSupp = (asAuthEx.IndexOf(ctr) > -1)
                                    ElseIf aRem(i).iAuCt > 1 Then
                                        bAuSupp = True
                                        For j = 0 To aRem(i).iAuCt - 1
                                            ctr = GetAuthor(aRem(i).iAuNum + j)
                                            bAuSupp = bAuSupp And (asAuthEx.IndexOf(ctr) > -1)
                                        Next j
                                    End If
                                Else    ' version 1 databases
                                    If aRem(i).iCodeSrc <> -1 Then
                                        bAuSupp = asAuthEx.IndexOf(aRem(i).iCodeSrc) > -1
                                    End If
                                End If
                            End If
                            If Not bAuSupp Then ' Add remedy to infopanel's collection
                                ' The grade picks the font, the colour and the case: grades 3 and
                                ' 4 are drawn in upper case, the rest in lower case. The name is
                                ' found by a binary search on the code Mod 10000, so 30123 looks
                                ' up 123. Any exception for one drug is swallowed by the inner
                                ' Catch, and only that drug is skipped.
                                n = GetGradeValue(aRem(i).iCodeRem)
                                Select Case n
                                    Case 1
                                        s1 = CType(Remedy(Remedy.BinarySearch(aRem(i).iCodeRem Mod 10000, remFind)), RemedyList).sRem.ToLower
                                    Case 2
                                        s1 = CType(Remedy(Remedy.BinarySearch(aRem(i).iCodeRem Mod 10000, remFind)), RemedyList).sRem.ToLower
                                    Case 3
                                        s1 = CType(Remedy(Remedy.BinarySearch(aRem(i).iCodeRem Mod 10000, remFind)), RemedyList).sRem.ToUpper
                                    Case 4
                                        s1 = CType(Remedy(Remedy.BinarySearch(aRem(i).iCodeRem Mod 10000, remFind)), RemedyList).sRem.ToUpper
                                    Case 5
                                        s1 = CType(Remedy(Remedy.BinarySearch(aRem(i).iCodeRem Mod 10000, remFind)), RemedyList).sRem.ToLower
                                    Case Else
                                        s1 = CType(Remedy(Remedy.BinarySearch(aRem(i).iCodeRem Mod 10000, remFind)), RemedyList).sRem.ToLower
                                End Select
                                bBr.Color = fntCol(n - 1)  'Grade = 1 for clear,2= ital etc, 3=clear capital,4=ital capital,5 = bold
                                ' The wrap test measures name, label and separator together in the
                                ' regular font against the source control's width. On overflow the
                                ' pen moves down one line and back to the left margin.
                                If (x + e.Graphics.MeasureString(s1 & s2 & s3, tfnt(1)).Width > picSource.Width) Then
                                    ct += 1
                                    y += vScale
                                    If booPointer Then
                                        x = 35 + nIndent
                                    Else
                                        x = 15 + nIndent
                                    End If
                                    rowctr += 1
                                End If
                                nRetSx = e.Graphics.MeasureString(s1, tfnt(n))
                                e.Graphics.DrawString(s1, tfnt(n), bBr, x, y)
                                ' The measured width is trimmed by 6.5 pixels for grade 3 and by 3
                                ' pixels otherwise, which closes up the gap left after each name.
                                If n = 3 Then
                                    x += nRetSx.Width - 6.5 ' otherwise using width of text as written
                                Else
                                    x += nRetSx.Width - 3    ' for case conversion - give er away
                                End If

                                nStyle = FontStyle.Regular
                                If bVersion2 Then
                                    ' The label is drawn 3 pixels higher in the small font, like a
                                    ' superscript, and y is restored afterwards. The "-1" marker
                                    ' is drawn as a 4x4 filled square at the normal line position.
                                    y -= 3
                                    If String.Compare(s2, "-1", True) <> 0 Then
                                        nRetSx = e.Graphics.MeasureString(s2, tsfnt(n))
                                        e.Graphics.DrawString(s2, tsfnt(n), bBr, x, y)
                                        If s2.Length > 0 Then x += nRetSx.Width - 3
                                    Else
                                        e.Graphics.FillRectangle(bBrAsp, x, y + 3, 4, 4)
                                    End If
                                    y += 3
                                Else    ' version 1 database
                                    y -= 3
                                    nRetSx = e.Graphics.MeasureString(s2, tsfnt(n))
                                    e.Graphics.DrawString(s2, tsfnt(n), bBr, x, y)
                                    If s2.Length > 0 Then x += nRetSx.Width - 3
                                    y += 3
                                End If
                                ' The separator is drawn in the regular font, and the pen advances
                                ' by its full measured width.
                                nRetSx = e.Graphics.MeasureString(s3, ufnt(n))
                                e.Graphics.DrawString(s3, ufnt(n), bBr, x, y)
                                x += nRetSx.Width
                            End If

                        Catch exp As Exception
                        End Try

                    End If
                Next i
            End If
            y += 1
            ' Restores the shared colour and font state for later drawing.
            Call SetColorFont(1, False, False, False) ' reset for subsequent displays
        Catch ex As Exception   'catastrophic error processing rubric -terminate
            MsgBox(ex.Message, , "Display Remedies")
        Finally
            ' The null checks allow for failures partway through the font loop, when only some
            ' fonts exist.
            For n = 0 To 5
                If Not IsNothing(tfnt(n)) Then tfnt(n).Dispose()
                If Not IsNothing(tsfnt(n)) Then tsfnt(n).Dispose()
                If Not IsNothing(ufnt(n)) Then ufnt(n).Dispose()
            Next
            If Not IsNothing(bBrAsp) Then bBrAsp.Dispose()
        End Try

    End Sub

    Private Sub Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        ' Uses the panel's own font, which was set in Load, so the text matches the height
        ' measured there.
        e.Graphics.DrawString(Symp.strRubric, sender.Font, br, New RectangleF(0, 0, Panel2.Size.Width, Panel2.Size.Height))
    End Sub

    ''' <summary>
    ''' Repeats the Load measurement so the rubric panel keeps fitting its text after the width
    ''' changes.
    ''' </summary>
    Private Sub FrmPolarity_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim nRetSize As SizeF
        Using g As Graphics = Panel2.CreateGraphics
            nRetSize = g.MeasureString(Symp.strRubric, Panel2.Font, Panel2.Size.Width)
        End Using
        Panel2.Height = CInt(nRetSize.Height + 2)
    End Sub

    Private Sub VScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Panel3.Refresh()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub FrmPolarity_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Releases the form-level brush that Panel2_Paint uses.
        br.Dispose()
    End Sub

End Class
