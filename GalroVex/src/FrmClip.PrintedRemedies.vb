' Draws the remedy list of one clipboard symptom onto a printed or previewed page, and hands the
' preview picture box's paint event to PaintPage. For a cross-referenced symptom, Drawremedies
' walks the clip's remedy range and checks whether each remedy's authors are excluded through
' asAuthEx. It draws each kept remedy with a style and letter case chosen by its grade, followed
' by an author superscript and a comma separator. Text flows rightward from x and wraps back to
' xpos1 near 95% of the margin width. Position and drawing state travel through the ByRef x and y
' arguments and the shared ypos, fFont, bBr and nStyle fields, which this method reassigns as it
' goes.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Drawing.Printing
Partial Public Class FrmClip
    Inherits System.Windows.Forms.Form
#Region "    One Page Preview "
    ''' <summary>
    ''' Receives the first entry of txtSymp once Drawremedies has finished drawing.
    ''' </summary>
    Dim aq As String
    Private Sub PicDisplay_Paint(sender As Object, e As PaintEventArgs) Handles PicDisplay.Paint
        PaintPage(sender, e)
    End Sub

    ''' <summary>
    ''' ctr selects the symptom row within clip clipindex. x and y are the drawing cursor and are
    ''' handed back to the caller, and xpos1 is the left edge used on a wrap. rowctr is ByVal, so
    ''' its increments stay local to this call.
    ''' </summary>
    Public Sub Drawremedies(ByVal ctr As Integer, ByVal e As PrintPageEventArgs, ByRef x As Single, ByRef xpos1 As Single, ByRef y As Single, vClipScale As Integer, rowctr As Integer, ByRef nfntOffset As Single, ByVal txtSymp() As String)

        Dim Rem1 As Drug, srChk, OrOrd As String, J, I As Integer, btemp As Boolean
        Dim strspace As String
        Dim z As Single
        Dim L As Integer
        ' Three-quarter-size superscript font, rebuilt for each remedy and released in Finally.
        Dim fntRelSuper As New System.Drawing.Font(fntStd(2).Name, CSng(fntStd(2).Size * 0.75))
        Dim Rfinder As New ClsCompare.RLFinder

'checking key master file for xref records and their authors
        Try
            ' Reads fFont.Height after SetColorFont styles 1 and 2 and pushes ypos down by fifteen
            ' times their positive difference; heights 18 and 16 give z = 2, so ypos grows by 30.
            fFont = New Font("Arial", 10)
            SetColorFont(1, False, False, False)
            z = fFont.Height
            SetColorFont(2, False, False, False)
            z = z - fFont.Height
            If z < 0 Then z = 0
            ypos = ypos + (z * 15)
            'getting remedy levels
            If ClipSymp(clipindex, ctr).lCrossRef Then
                For J = ClipData(clipindex, ctr).Firstrem To ClipData(clipindex, ctr).Lastrem
                    ' The book number is lOrdRef \ 1000000, padded to five digits, so lOrdRef
                    ' 12345678 checks sAppPath & "Data\SDA00012". Whether that file exists chooses
                    ' between GetAuthor lookups and the remedy's own iCodeSrc.
                    btemp = FileExists(sAppPath & "Data\SDA" & Format(ClipSymp(clipindex, ctr).lOrdRef \ 1000000, "00000"))
                    Rem1 = ClipRem(J)
                    ' Codes of zero or less are skipped. An exception while handling one remedy is
                    ' swallowed by the inner Catch, so the loop moves on to the next remedy.
                    If Rem1.iCodeRem > 0 Then
                        Try
                            Dim ctr2 As String, btAuth As Boolean
                            ctr2 = ""
                            btAuth = False
                            ' ctr2 becomes the superscript text and btAuth marks an excluded
                            ' remedy. GetAuthor takes the book number and the code's last four
                            ' digits, so code 20345 in book 12 queries GetAuthor(iAuNum, 12, 345).
                            If bShowAuthorsClip Then
                                If btemp Then
                                    If Rem1.iAuCt < 2 Then
                                        Dim iauthor As Integer = GetAuthor(Rem1.iAuNum, CInt(ClipSymp(clipindex, ctr).lOrdRef \ 1000000), Rem1.iCodeRem Mod 10000)
                                        btAuth = asAuthEx.IndexOf(iauthor) > -1
                                        If (Not btAuth) AndAlso iauthor > -1 Then
                                            ctr2 = iauthor
                                        End If
                                    ElseIf Rem1.iAuCt > 1 Then
                                        ' With several authors, the remedy is excluded only if
                                        ' every author is in asAuthEx. ctr2 is set to the marker
                                        ' "-1", which is later drawn as a square.
                                        btAuth = True
                                        For I = 0 To Rem1.iAuCt - 1
                                            Dim iauthor2 As Integer = GetAuthor(Rem1.iAuNum + I, CInt(ClipSymp(clipindex, ctr).lOrdRef \ 1000000), Rem1.iCodeRem Mod 10000)
                                            btAuth = btAuth And (asAuthEx.IndexOf(iauthor2) > -1)
                                        Next
                                        ctr2 = "-1"
                                    End If
                                Else
                                    ' Without the SDA file, iCodeSrc is tested against asAuthEx
                                    ' instead, and if it is not excluded it becomes the
                                    ' superscript; -1 means no source.
                                    If Rem1.iCodeSrc <> -1 Then
                                        btAuth = asAuthEx.IndexOf(Rem1.iCodeSrc) > -1
                                        If Not btAuth Then
                                            ctr2 = Rem1.iCodeSrc
                                        End If
                                    End If
                                End If
                            Else
                                ' With authors hidden, the same exclusion tests run but ctr2 stays
                                ' empty. Here a count of 0 means one lookup, and any positive
                                ' count requires all iAuCt authors to be excluded.
                                If btemp Then
                                    If Rem1.iAuCt = 0 Then
                                        Dim iauthor3 As Integer = GetAuthor(Rem1.iAuNum, CInt(ClipSymp(clipindex, ctr).lOrdRef \ 1000000), Rem1.iCodeRem Mod 10000)
                                        btAuth = asAuthEx.IndexOf(iauthor3) > -1
                                    ElseIf Rem1.iAuCt > 0 Then
                                        btAuth = True
                                        For I = 0 To Rem1.iAuCt - 1
                                            Dim iauthor4 As Integer = GetAuthor(Rem1.iAuNum + I, CInt(ClipSymp(clipindex, ctr).lOrdRef \ 1000000), Rem1.iCodeRem Mod 10000)
                                            btAuth = btAuth And (asAuthEx.IndexOf(iauthor4) > -1)
                                        Next
                                    End If
                                Else
                                    If Rem1.iCodeSrc <> -1 Then
                                        btAuth = asAuthEx.IndexOf(Rem1.iCodeSrc) > -1
                                    End If
                                End If
                            End If
                            'Print the remedy only if its authors are not excluded
                            If Not btAuth Then
                                ' Codes above 9999 are cut to their last four digits before the
                                ' binary search with RLFinder, so 20345 searches for 345. A
                                ' negative search result fails on indexing, and the remedy is
                                ' dropped by the inner Catch.
                                If Rem1.iCodeRem > 9999 Then
                                    srChk = CType(Remedy(Remedy.BinarySearch(Rem1.iCodeRem Mod 10000, Rfinder)), RemedyList).sRem
                                Else
                                    srChk = CType(Remedy(Remedy.BinarySearch(Rem1.iCodeRem, Rfinder)), RemedyList).sRem
                                End If
                                ' First wrap test, using x alone: x returns to xpos1 and the
                                ' shared ypos, not y, advances by vClipScale.
                                If x > (e.MarginBounds.Left + e.MarginBounds.Width * 0.95) Then
                                    x = xpos1
                                    ypos = ypos + vClipScale
                                    rowctr = rowctr + 1
                                End If
                                'now display remedy before grade code
                                SetClipColorFont(0)
                                nfntOffset = fFont.Height
                                ' Grades 3 and 4 draw upper case in bold, while 1, 2, 5 and any
                                ' other value draw lower case. L - 1 also indexes fntCol for the
                                ' brush colour.
                                L = GetGradeValue(Rem1.iCodeRem)
                                Select Case L
                                    Case 1
                                        nStyle = FontStyle.Regular
                                        srChk = srChk.ToLower
                                    Case 2
                                        nStyle = FontStyle.Italic
                                        srChk = srChk.ToLower
                                    Case 3
                                        nStyle = FontStyle.Bold
                                        srChk = srChk.ToUpper
                                    Case 4
                                        nStyle = FontStyle.Bold Or FontStyle.Underline
                                        srChk = srChk.ToUpper
                                    Case 5
                                        nStyle = FontStyle.Italic Or FontStyle.Underline
                                        srChk = srChk.ToLower
                                    Case Else
                                        nStyle = FontStyle.Regular
                                        srChk = srChk.ToLower
                                End Select
                                bBr.Color = fntCol(L - 1)
                                nfntOffset = nfntOffset - fFont.Height

                                If J < ClipData(clipindex, ctr).Lastrem Then
                                    strspace = ", "
                                Else
                                    strspace = ""
                                End If
                                ' Second wrap test, measuring the name, superscript and separator
                                ' together. y advances by vScale, or by one font height when
                                ' vScale is zero.
                                If x + e.Graphics.MeasureString(srChk & ctr2 & strspace, fFont).Width > (e.MarginBounds.Left + e.MarginBounds.Width * 0.95) Then
                                    y = y + vScale
                                    If vScale = 0 Then
                                        y = y + fFont.Height
                                    End If
                                    x = xpos1
                                    rowctr = rowctr + 1
                                End If
                                ' The old font is disposed before the grade-styled clip font
                                ' replaces it. The name is measured in that font, so the area
                                ' given to SetRemLink matches the drawn text.
                                fFont.Dispose()
                                fFont = New System.Drawing.Font(fntClipStd(clipindex, 2).Name, fntClipStd(clipindex, 2).Size, nStyle)
                                nRetSx = e.Graphics.MeasureString(srChk, fFont)
                                SetRemLink(srChk, x, y, nRetSx.Height, nRetSx.Width, Rem1, ctr)

                                e.Graphics.DrawString(srChk, fFont, bBr, x, y)
                                ' The advance is trimmed to offset MeasureString padding: by 6.5
                                ' for bold upper-case grade 3, and by 3 otherwise.
                                If L = 3 Then
                                    x = x + (nRetSx.Width - 6.5)
                                Else
                                    x = x + (nRetSx.Width - 3)
                                End If

                                nStyle = FontStyle.Regular
                                fntRelSuper.Dispose()
                                fntRelSuper = New Font(fntClipStd(clipindex, 2).Name, CSng(fntClipStd(clipindex, 2).Size * 0.75), nStyle)

                                '3.35.3.2.2 Add to Multiple Authors
                                'Add super script after the first author to represent all authors are having the same remedy.
                                If btemp Then
                                    ' The superscript sits 3 units above the line, and y is
                                    ' restored afterwards. The "-1" marker appears as a 4 by 4
                                    ' square at the original line height, and empty text leaves x
                                    ' unchanged.
                                    y = y - 3
                                    If String.Compare(ctr2, "-1", True) <> 0 Then
                                        nRetSx = e.Graphics.MeasureString(ctr2, fntRelSuper)
                                        e.Graphics.DrawString(ctr2, fntRelSuper, bBr, x, y)
                                        If ctr2.Length > 0 Then
                                            x = x + (nRetSx.Width - 3)
                                        End If
                                    Else
                                        'Draw a filled rectangle instead of -1
                                        e.Graphics.FillRectangle(bBr, x, y + 3, 4, 4)
                                    End If
                                    y = y + 3

                                Else
                                    ' In this branch ctr2 is never "-1", so it is always drawn as
                                    ' text, even when empty.
                                    y = y - 3
                                    nRetSx = e.Graphics.MeasureString(ctr2, fntRelSuper)
                                    e.Graphics.DrawString(ctr2, fntRelSuper, bBr, x, y)
                                    If ctr2.Length > 0 Then
                                        x = x + (nRetSx.Width - 3)
                                    End If
                                    y = y + 3
                                End If

                                ' The separator uses a fresh regular-style font, since nStyle was
                                ' reset, and advances x by its full width.
                                fFont.Dispose()
                                fFont = New System.Drawing.Font(fntClipStd(clipindex, 2).Name, fntClipStd(clipindex, 2).Size, nStyle)
                                nRetSx = e.Graphics.MeasureString(strspace, fFont)
                                e.Graphics.DrawString(strspace, fFont, bBr, x, y)
                                x = x + nRetSx.Width
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next J

            End If
            ' After the range, the cursor returns to the left edge and the clip font is reset with
            ' SetClipColorFont(1).
            x = xpos1
            SetClipColorFont(1)
            aq = txtSymp(0)
        Catch
        Finally
            ' Errors outside the per-remedy handler are swallowed by the bare Catch, and the
            ' superscript font is released either way.
            fntRelSuper.Dispose()
        End Try
    End Sub
#End Region
End Class
