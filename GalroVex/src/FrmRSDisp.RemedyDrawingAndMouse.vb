' Handles the remedy strip and the rubric list of this form. A click on a remedy column toggles
' its selection and loads its record, family names and general names into form fields that other
' parts of the form read. Painting fits fonts to szRxCaraBlock, shades the selected columns, draws
' the names vertically and draws two value blocks under each remedy. DrawRem sets nRemWid and
' nLineHt, and the mouse handlers hit-test against them, so a paint must run first. MouseDown on
' the rubric pane sets loading, which arms a drag in MouseMove, and MouseUp clears it.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Data.Odbc
Imports System.Windows.Forms.DataFormats
Imports PVS.MediaPlayer
Partial Friend Class FrmRSDisp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the clicked column by X. With nRemWid 40, X=95 satisfies 80 &lt; X &lt;= 120, so the
    ''' column is 2, shifted by HScrollBar2.Value for scrolling. Without Control held, the other
    ''' selections are cleared. A right click forces the column selected and opens CmRemedy, while a
    ''' left click toggles it. A column left selected fills lngPos(0), intRemedy, strFamCaption,
    ''' intSCN2 and column 10 of intFam.
    ''' </summary>
    Private Sub PicRem_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicRem.MouseDown
        ' MouseButtons.Left is &H100000 and Right is &H200000, so integer division gives 1 for
        ' left and 2 for right.
        Dim Button As Short = eventArgs.Button \ &H100000
        ' Keys.Shift, Control and Alt are &H10000, &H20000 and &H40000, so this gives 1, 2 and 4,
        ' summed for combinations. A value of 2 therefore means Control alone.
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        Dim i As Integer
        Dim j As Integer
        Dim nRepCnt As Integer
        Dim strRem As String
        Dim aTblChgs As DataTable = Nothing
        Dim aTblFams As DataTable
        Dim aTblGens As DataTable
        Dim aDvChgs As DataView = Nothing
        '
        OledbCommand1 = New OleDbCommand("SELECT * FROM Families", OledbConnection1)
        aTblFams = New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(aTblFams)
        Dim aDvFams As New DataView(aTblFams)
        aDvFams.Sort = "Family Code"

        'get generals
        OledbCommand1 = New OleDbCommand("SELECT * FROM Generals", OledbConnection1)
        aTblGens = New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(aTblGens)
        Dim aDvGens As New DataView(aTblGens)
        aDvGens.Sort = "Generals Code"

        ' Starts as Nothing so that the toolbar buttons are disabled when no column is hit or the
        ' click deselects the column.
        strRemedy = Nothing
        For nRepCnt = 0 To l_asRemSort.GetUpperBound(1)    '//find remedy user indicated
            If X <= nRemWid * (nRepCnt + 1) And X > nRemWid * (nRepCnt) Then
                'is this Cell populated ie. has valid remedy text?
                If (nRepCnt + HScrollBar2.Value) > (l_asRemSort.GetUpperBound(1)) Then Exit For
                'deselect the other Rems
                If Shift <> 2 Then
                    ' Every flag except the clicked remedy's is cleared, so its own state survives
                    ' for the toggle below.
                    For i = 0 To aBnRemRSSelect.GetUpperBound(0)
                        If l_asRemSort(1, nRepCnt + HScrollBar2.Value) <> i Then aBnRemRSSelect(i) = False
                    Next i
                End If
                ' A right click always selects, so the context menu acts on a selected remedy.
                If Button = 2 Then
                    aBnRemRSSelect(l_asRemSort(1, nRepCnt + HScrollBar2.Value)) = True
                Else
                    aBnRemRSSelect(l_asRemSort(1, nRepCnt + HScrollBar2.Value)) = Not aBnRemRSSelect(l_asRemSort(1, nRepCnt + HScrollBar2.Value))
                End If
                PicRem.Refresh()
                If aBnRemRSSelect(l_asRemSort(1, nRepCnt + HScrollBar2.Value)) = True Then
                    ' Row 1 of l_asRemSort is the remedy's index into aBnRemRSSelect and into
                    ' l_RepRemSort, and row 0 of l_RepRemSort holds the text matched against
                    ' Abbreviation.
                    strRemedy = l_RepRemSort(0, l_asRemSort(1, nRepCnt + HScrollBar2.Value))

                    ' Column names are spliced in brackets from the form's name fields.
                    ' Classifications is a LEFT join, but both sub-class joins are INNER, so a
                    ' remedy with no sub-class match returns no row and takes the Else branch.
                    strRem = "SELECT Remedies.*, Remedies.[Sub-Class 2] AS SCN2, Classifications.[" & sClassText & "], [Sub Class 1].[" & sSubClass1Name & "] , Classifications.[" & sClassText & "], [Sub Class 1].[" & sSubClass1Name & "], [Sub Class 2].[" & sSubClass2Name & "]"
                    strRem = strRem & " FROM ((Remedies LEFT JOIN Classifications ON Remedies.Classification = Classifications.[Class Code]) INNER JOIN [Sub Class 1] ON Remedies.[Sub-Class 1] = [Sub Class 1].[Sub Class 1 Ref]) INNER JOIN [Sub Class 2] ON Remedies.[Sub-Class 2] = [Sub Class 2].[Sub-Class 2 Ref]"

                    OledbCommand1 = New OleDbCommand(strRem, OledbConnection1)
                    aTblChgs = New DataTable
                    OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(aTblChgs)

                    aDvChgs = New DataView(aTblChgs)
                    ' Apostrophes are doubled for the filter literal, so a'b becomes 'a''b'.
                    aDvChgs.RowFilter = "Abbreviation='" & Replace(strRemedy, "'", "''") & "'"
                    ' Families take indexes 1 to nCntFamilies, and generals follow them. The
                    ' column is zeroed first so that codes from a previous remedy do not linger.
                    For j = 1 To nCntFamilies + nCntGenerals : intFam(10, j) = 0 : Next j
                    If aDvChgs.Count > 0 Then
                        With aDvChgs
                            ' The header fields come from the first matching row.
                            lngPos(0).sLongname = NulltoBlank(.Item(0)("Long_Name"))
                            lngPos(0).sCommonname = NulltoBlank(.Item(0)("Common Name"))
                            lngPos(0).sAbb = CStr(.Item(0)("Abbreviation"))
                            intRemedy = CShort(.Item(0)("Remedy_Number"))
                            ' The caption starts with the sub-class 2 name, and family and general
                            ' names are appended after commas.
                            strFamCaption = CStr(.Item(0)(sSubClass2Name))
                            intSCN2 = CShort(.Item(0)("SCN2"))
                            For i = 0 To .Count - 1
                                For j = 1 To nCntFamilies
                                    If Not IsDBNull(.Item(i)("Family_" & CStr(j))) Then
                                        ' Only codes above 1 count, so 0 and 1 are treated like an
                                        ' empty cell.
                                        If .Item(i)("Family_" & CStr(j)) > 1 Then
                                            ' The column counter is reused for the Find result.
                                            ' The column loop is left right after this block, and
                                            ' X and Y are used for the menu position, so this does
                                            ' not change which column was handled.
                                            nRepCnt = aDvFams.Find(.Item(i)("Family_" & CStr(j)))
                                            ' Find returns -1 for an unknown code. The name is
                                            ' then skipped, but the code is still stored below;
                                            ' for example, family 3 holding 7 gives
                                            ' intFam(10,3)=7.
                                            If nRepCnt > -1 Then strFamCaption = strFamCaption & ", " & aDvFams(nRepCnt).Item(sFamilyText)
                                            intFam(10, j) = CInt(.Item(i)("Family_" & CStr(j)))
                                        End If
                                    End If
                                Next j
                                For j = 1 To nCntGenerals
                                    If Not IsDBNull(.Item(i)("General_" & CStr(j))) Then
                                        If .Item(i)("General_" & CStr(j)) > 1 Then
                                            nRepCnt = aDvGens.Find(.Item(i)("General_" & CStr(j)))
                                            If nRepCnt > -1 Then strFamCaption = strFamCaption & ", " & aDvGens(nRepCnt).Item(sGeneralsText)
                                            ' Generals are stored after the families, so with 5
                                            ' families, general 2 goes to index 7.
                                            intFam(10, j + nCntFamilies) = CInt(.Item(i)("General_" & CStr(j)))
                                        End If
                                    End If
                                Next j
                            Next i
                        End With
                    Else
                        ' When no record is found, the abbreviation is kept and the numeric ids
                        ' become -1.
                        lngPos(0).sLongname = ""
                        lngPos(0).sCommonname = ""
                        lngPos(0).sAbb = strRemedy
                        intRemedy = -1
                        strFamCaption = ""
                        intSCN2 = -1
                    End If
                    TSLabel.Text = lngPos(0).sLongname & "; " & lngPos(0).sCommonname
                    If Button = 2 Then CmRemedy.Show(CType(eventSender, Control), New System.Drawing.Point(CInt(X), CInt(Y)))
                End If
                ' Only one column can match, so the search stops here.
                Exit For
            End If
        Next nRepCnt
        TsbFamMembers.Enabled = Not IsNothing(strRemedy)
        TsbRxInfo.Enabled = Not IsNothing(strRemedy)
        TsbMMRx.Enabled = Not IsNothing(strRemedy)
        '
        If Not IsNothing(aDvChgs) Then aDvChgs.Dispose()
        If Not IsNothing(aTblChgs) Then aTblChgs.Dispose()
        If Not IsNothing(aDvFams) Then aDvFams.Dispose()
        If Not IsNothing(aTblFams) Then aTblFams.Dispose()
        If Not IsNothing(aDvGens) Then aDvGens.Dispose()
        If Not IsNothing(aTblGens) Then aTblGens.Dispose()
        If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
        If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
    End Sub
    ''' <summary>
    ''' Every repaint goes through DrawRem, which also resizes PicAna and PicRem.
    ''' </summary>
    Private Sub PicRem_Paint(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PicRem.Paint
        DrawRem(eventArgs)
    End Sub
    ''' <summary>
    ''' Steps, in order: fit the fonts to szRxCaraBlock, measure the longest remedy name to size the
    ''' label area, fix nRemWid once, shade the selected columns, draw the names rotated, shrink one
    ''' font until every value fits, then draw two blocks per remedy with a non-zero value. The
    ''' empty Catch discards any exception, so a failure leaves the drawing partly done.
    ''' </summary>
    Public Sub DrawRem(ByVal e As PaintEventArgs)
        Dim vrtMax As RectangleF
        Dim strStr As String
        Dim szMeasure As System.Drawing.SizeF
        Dim fntRemedyText As Font
        Dim bBrLin As LinearGradientBrush
        Dim minlen As Double
        Dim strRepInSub As String
        Dim nRepCnt As Integer
        Dim nCnt As Integer
        Dim nRepCnt0 As Integer
        Dim xn As Integer
        Dim nRemTextWid As Integer
        Dim szTxt As Single
        Dim dFontLoad As Single
        Dim tDash As PointF
        Dim rHt As Single
        Dim r As Single
        Dim dBase As Single
        Dim sFormat As New StringFormat
        '
        Try
            PicRem.BackColor = fntCol(5)
            '
            SetColorFont(14, False, False, False)
            '
            'get font size
            If (nRxCaraBlock = 0 Or nRxCaraBlock = 1) Then
                ' Grows the font a point at a time until its Height reaches the block width plus
                ' 2, then steps down, then bumps up once if it ends up short. If the target is 20,
                ' 11pt gives height 19 and 12pt gives 21, the result is 12pt, the smallest size
                ' that reaches the target. The dFontLoad check stops the loops when a size step
                ' does not change Size.
                dFontLoad = fFont.Size
                While fFont.Height < (szRxCaraBlock.Width + 2)
                    fFont = New System.Drawing.Font(fFont.Name, fFont.Size + 1, nStyle)
                    If dFontLoad = fFont.Size Then Exit While
                    dFontLoad = fFont.Size
                End While
                If fFont.Height > (szRxCaraBlock.Width + 2) Then fFont = New System.Drawing.Font(fFont.Name, fFont.Size - 1, nStyle)
                While fFont.Height > (szRxCaraBlock.Width + 2)
                    fFont = New System.Drawing.Font(fFont.Name, fFont.Size - 1, nStyle)
                    If dFontLoad = fFont.Size Then Exit While
                    dFontLoad = fFont.Size
                End While
                If fFont.Height < (szRxCaraBlock.Width + 2) Then fFont = New System.Drawing.Font(fFont.Name, fFont.Size + 1, nStyle)
            End If
            ' Holds the widest name in pixels during the loop, then is turned into the label
            ' offset.
            nRemHt = 0
            minlen = 90

            For nRepCnt0 = 0 To l_asRemSort.GetUpperBound(1)
                ' Only remedies with a positive row 0 value are measured.
                If l_asRemSort(0, nRepCnt0) > 0 Then
                    strStr = l_RepRemSort(0, l_asRemSort(1, nRepCnt0))
                    szMeasure = e.Graphics.MeasureString(strStr, fFont)
                    nRemTextWid = CInt(szMeasure.Width)
                    If nRemTextWid > nRemHt Then nRemHt = nRemTextWid
                End If
            Next nRepCnt0
            ' minlen is at least 90. It sets the height of the shaded columns and of the two
            ' pictures.
            If nRemHt > minlen Then minlen = nRemHt
            ' The offset shrinks as names get longer. A widest name of 120 gives 50, and one of 60
            ' gives 110, capped at 70.
            nRemHt = 170 - nRemHt
            If nRemHt > 70 Then nRemHt = 70
            '
            If nRemWid = 0 Then
                nRemWid = CInt(fFont.Height * 2.2)
                If (nRxCaraBlock = 0 Or nRxCaraBlock = 1) Then
                    If nRemWid > (szRxCaraBlock.Width + 2) Then
                        nRemWid = CInt(szRxCaraBlock.Width + 2)
                    ElseIf nRemWid < (szRxCaraBlock.Width + 2) Then
                        nRemWid = CInt(szRxCaraBlock.Width + 2)
                    End If
                End If
            End If
            '
            SetColorFont(13, False, False, False)
            '
            'get font size
            If (nRxCaraBlock = 0 Or nRxCaraBlock = 1) Then
                dFontLoad = fFont.Size
                ' The same fitting as above, but against the block height, and the result sets
                ' nLineHt, the row height.
                While fFont.Height < (szRxCaraBlock.Height + 2)
                    fFont = New System.Drawing.Font(fFont.Name, fFont.Size + 1, nStyle)
                    If dFontLoad = fFont.Size Then Exit While
                    dFontLoad = fFont.Size
                End While
                If fFont.Height > (szRxCaraBlock.Height + 2) Then fFont = New System.Drawing.Font(fFont.Name, fFont.Size - 1, nStyle)
                While fFont.Height > (szRxCaraBlock.Height + 2)
                    fFont = New System.Drawing.Font(fFont.Name, fFont.Size - 1, nStyle)
                    If dFontLoad = fFont.Size Then Exit While
                    dFontLoad = fFont.Size
                End While
                If fFont.Height < (szRxCaraBlock.Height + 2) Then fFont = New System.Drawing.Font(fFont.Name, fFont.Size + 1, nStyle)
            End If
            nLineHt = fFont.Height
            '
            SetColorFont(14, False, False, False)
            ' Both are zero here, so their terms drop out of the positions and sizes below.
            nFntCorrn = 0
            rHt = 0
            xn = HScrollBar2.Value
            nRepCnt0 = -1
            For nRepCnt = 0 To l_asRemSort.GetUpperBound(1)
                nRepCnt0 = nRepCnt0 + 1
                ' The shading covers 90% of a selected column's width, so a gap shows between
                ' neighbours.
                If aBnRemRSSelect(l_asRemSort(1, nRepCnt)) = True Then
                    vrtMax.X = (nRemWid * ((nRepCnt0) - (xn)))
                    vrtMax.Y = (0)
                    vrtMax.Width = nRemWid * 0.9
                    vrtMax.Height = minlen + 68
                    bBrLin = New LinearGradientBrush(vrtMax, cForeColorLeft, cForeColorRight, LinearGradientMode.Vertical)
                    e.Graphics.FillRectangle(bBrLin, vrtMax)
                    bBrLin.Dispose()
                End If
                ' Columns are drawn up to the first one that starts past the picture's right edge.
                If (nRemWid * ((nRepCnt0) - (xn))) > PicRem.Width Then Exit For
            Next nRepCnt
            '
            e.Graphics.RotateTransform(270)
            e.Graphics.TranslateTransform(-160, 5)
            If (nRxCaraBlock = 0 Or nRxCaraBlock = 1) Then
                dFontLoad = fFont.Size
                While fFont.Height < (szRxCaraBlock.Width + 2)
                    fFont = New System.Drawing.Font(fFont.Name, fFont.Size + 1, nStyle)
                    If dFontLoad = fFont.Size Then Exit While
                    dFontLoad = fFont.Size
                End While
                If fFont.Height > (szRxCaraBlock.Width + 2) Then fFont = New System.Drawing.Font(fFont.Name, fFont.Size - 1, nStyle)
                While fFont.Height > (szRxCaraBlock.Width + 2)
                    fFont = New System.Drawing.Font(fFont.Name, fFont.Size - 1, nStyle)
                    If dFontLoad = fFont.Size Then Exit While
                    dFontLoad = fFont.Size
                End While
                If fFont.Height < (szRxCaraBlock.Width + 2) Then fFont = New System.Drawing.Font(fFont.Name, fFont.Size + 1, nStyle)
            End If
            ' The spare width of the block beyond the font height shifts each name within its
            ' column.
            r = szRxCaraBlock.Width - fFont.Height
            nCnt = -1
            ' Every entry's name is drawn in lower case, including those whose value is zero.
            For nRepCnt = 0 To l_asRemSort.GetUpperBound(1)
                nCnt = nCnt + 1
                strRepInSub = l_RepRemSort(0, l_asRemSort(1, nRepCnt)).ToLower
                tDash = New PointF(nRemHt - rHt, (nRemWid * ((nCnt) - (xn))) + r)
                e.Graphics.DrawString(strRepInSub, fFont, bBr, tDash)
                If (nRemWid * ((nCnt) - (xn))) > PicRem.Width Then Exit For
            Next nRepCnt
            e.Graphics.ResetTransform()
            '// -----------------------------------------------------------
            fFont = Combo2.Font
            SetColorFont(13, False, False, False)
            '
            'get font size
            If (nRxCaraBlock = 0 Or nRxCaraBlock = 1) Then
                dFontLoad = fFont.Size
                While fFont.Height < (szRxCaraBlock.Height + 2)
                    fFont = New System.Drawing.Font(fFont.Name, fFont.Size + 1, nStyle)
                    If dFontLoad = fFont.Size Then Exit While
                    dFontLoad = fFont.Size
                End While
                If fFont.Height > (szRxCaraBlock.Height + 2) Then fFont = New System.Drawing.Font(fFont.Name, fFont.Size - 1, nStyle)
                While fFont.Height > (szRxCaraBlock.Height + 2)
                    fFont = New System.Drawing.Font(fFont.Name, fFont.Size - 1, nStyle)
                    If dFontLoad = fFont.Size Then Exit While
                    dFontLoad = fFont.Size
                End While
                If fFont.Height < (szRxCaraBlock.Height + 2) Then fFont = New System.Drawing.Font(fFont.Name, fFont.Size + 1, nStyle)
            End If
            '
            dBase = fFont.Height 'get baseline
            ' The baseline is at least the row height set earlier.
            If dBase < nLineHt Then dBase = nLineHt
            'get font size
            nStyle = FontStyle.Regular
            If fFont.Bold = True Then nStyle = nStyle + FontStyle.Bold
            If fFont.Italic = True Then nStyle = nStyle + FontStyle.Italic
            If fFont.Underline = True Then nStyle = nStyle + FontStyle.Underline
            fFont = New System.Drawing.Font(fFont, nStyle)
            dFontLoad = fFont.Size
            ' Grows the font until its height reaches 0.9 × dBase, then drops one point if it
            ' overshoots. With dBase 20 the target is 18.
            While fFont.Height < (nFntCorrn / 2) + (dBase * 0.9)
                fFont = New System.Drawing.Font(fFont.Name, fFont.Size + 1, nStyle)
                If dFontLoad = fFont.Size Then Exit While
                dFontLoad = fFont.Size
            End While
            If fFont.Height > (nFntCorrn / 2) + (dBase * 0.9) Then fFont = New System.Drawing.Font(fFont.Name, fFont.Size - 1, nStyle)
            ' Value text must fit 70% of a column; nRemWid 33 gives 23.1.
            vrtMax.Width = (nRemWid * 0.7)
            fntRemedyText = fFont
            '
            For nRepCnt = 0 To l_asRemSort.GetUpperBound(1)
                strStr = l_asRemSort(0, nRepCnt).ToString
                'get RxClass font size - paranoia!
                szTxt = CSng(e.Graphics.MeasureString(strStr, fntRemedyText).Width * 1.1)
                If szTxt > (vrtMax.Width) Then
                    fntRemedyText = New System.Drawing.Font(fntRemedyText.Name, fntRemedyText.Size, fntRemedyText.Style)
                    While szTxt > (vrtMax.Width) And fntRemedyText.Size > 1
                        fntRemedyText = New System.Drawing.Font(fntRemedyText.Name, fntRemedyText.Size - 1, fntRemedyText.Style)
                        szTxt = CSng(e.Graphics.MeasureString(strStr, fntRemedyText).Width * 1.1)
                    End While
                End If
                strStr = l_asRemSort(2, nRepCnt).ToString
                'get RxClass font size - paranoia!
                szTxt = CSng(e.Graphics.MeasureString(strStr, fntRemedyText).Width * 1.1)
                If szTxt > (vrtMax.Width) Then
                    fntRemedyText = New System.Drawing.Font(fntRemedyText.Name, fntRemedyText.Size, fntRemedyText.Style)
                    While szTxt > (vrtMax.Width) And fntRemedyText.Size > 1
                        fntRemedyText = New System.Drawing.Font(fntRemedyText.Name, fntRemedyText.Size - 1, fntRemedyText.Style)
                        szTxt = CSng(e.Graphics.MeasureString(strStr, fntRemedyText).Width * 1.1)
                    End While
                End If
            Next nRepCnt
            'draw them
            nCnt = -1
            sFormat.Alignment = StringAlignment.Center
            sFormat.LineAlignment = StringAlignment.Center
            For nRepCnt = 0 To l_asRemSort.GetUpperBound(1)
                ' Zero values are skipped, and nCnt counts only the entries that are drawn.
                If l_asRemSort(0, nRepCnt) <> 0 Then
                    nCnt = nCnt + 1
                    bBr.Color = fntCol(11)
                    ' Each block starts 7% into its column plus 5px. With nRemWid 33 and a column
                    ' offset of 2, that is 33 × 2.07 + 5 = 73.31.
                    vrtMax.X = (nRemWid * ((nCnt - xn) + 0.07) + 5)
                    ' The row 0 value block uses colour 11, and the row 2 block sits one line
                    ' height lower in colour 12.
                    vrtMax.Y = dx - nRemHt - rHt + 1
                    vrtMax.Height = (nFntCorrn / 2) + (dBase * 0.85)
                    vrtMax.Width = nRemWid * 0.7
                    DrawBlocks(e.Graphics, bBr, vrtMax, 1)
                    bBr.Color = fntStd(13).Colour
                    strStr = l_asRemSort(0, nRepCnt).ToString
                    ResizeRectF(e.Graphics, fntRemedyText, strStr, vrtMax)
                    e.Graphics.DrawString(strStr, fntRemedyText, bBr, vrtMax, sFormat)
                    bBr.Color = fntCol(12)
                    vrtMax.X = (nRemWid * ((nCnt - xn) + 0.07) + 5)
                    vrtMax.Y = dx - nRemHt + nLineHt - rHt + 1
                    vrtMax.Height = (nFntCorrn / 2) + (dBase * 0.85)
                    vrtMax.Width = nRemWid * 0.7
                    DrawBlocks(e.Graphics, bBr, vrtMax, 1)
                    bBr.Color = fntStd(13).Colour
                    strStr = l_asRemSort(2, nRepCnt).ToString
                    ResizeRectF(e.Graphics, fntRemedyText, strStr, vrtMax)
                    e.Graphics.DrawString(strStr, fntRemedyText, bBr, vrtMax, sFormat)
                    If (nRemWid * ((nCnt - xn))) > PicRem.Width Then Exit For
                End If
            Next nRepCnt
            ' Both pictures take the label length plus two line heights; minlen 120 and nLineHt 18
            ' give 156.
            PicAna.Height = CInt(minlen + (2 * nLineHt) + nFntCorrn)
            PicRem.Height = CInt(minlen + (2 * nLineHt) + nFntCorrn)
        Catch
        Finally
            ' The StringFormat is released even after a swallowed exception.
            If Not IsNothing(sFormat) Then sFormat.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Offers Copy for text data and every effect for anything else.
    ''' </summary>
    Private Sub PicSymp_Dragenter(ByVal sender As Object, ByVal e As DragEventArgs) Handles PicSymp.DragEnter
        With TxtDrag
            If e.Data.GetDataPresent(DataFormats.Text) = True Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.All
            End If
        End With
    End Sub
    ''' <summary>
    ''' Row n is hit when Y lies in (nLineHt × (n+0.1), nLineHt × (n+1)]. With nLineHt 20, Y=41
    ''' falls in the gap between rows 1 and 2 and selects nothing. After the clear, a row within the
    ''' cleared range is toggled to selected. A right click opens ContextMenu1 and returns without
    ''' arming a drag.
    ''' </summary>
    Private Sub PicSymp_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicSymp.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Y As Single = eventArgs.Y
        Dim nCnt As Integer
        Dim nRepCnt As Integer
        '
        For nRepCnt = 0 To l_aRSSymp.GetUpperBound(0)
            If Y <= nLineHt * (nRepCnt + 1) And Y > nLineHt * (nRepCnt + 0.1) Then
                For nCnt = 0 To l_aRSSymp.GetUpperBound(0) : aBnRubRSSelect(nCnt) = False : Next nCnt
                If (nRepCnt + VScrollBar1.Value) <= aBnRubRSSelect.GetUpperBound(0) Then aBnRubRSSelect(nRepCnt + VScrollBar1.Value) = Not aBnRubRSSelect(nRepCnt + VScrollBar1.Value)
                If Button = 2 Then
                    ContextMenu1.Show(PicSymp, New System.Drawing.Point(CInt(eventArgs.X), CInt(eventArgs.Y)))
                    Exit Sub
                End If
                Exit For
            End If
        Next nRepCnt
        ' Arms the drag that MouseMove starts while the left button is held.
        loading = True
        PicSymp.Refresh()
    End Sub
    Private Sub PicSymp_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicSymp.MouseMove
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        ' Converts pixels to a fractional row. Y=50 with nLineHt 20 and scroll 3 gives 5.5, which
        ' is row 5.
        Dim Y As Single = eventArgs.Y / nLineHt + VScrollBar1.Value
        Dim i As Integer
        Dim nPopUp As Integer
        '
        PicRemPopup.Visible = False
        TmrPopup.Stop()
        nPopupValue = 0
        nMseOver = -1
        '
        If bShowRxPopUp = True Then
            nPopUp = CInt(Int(Y))
            If nPopUp >= 0 And nPopUp <= UBound(l_RSItem) Then
                nMseOver = nPopUp
                nPopupValue = -1
                TmrPopup.Start()
                mseX = eventArgs.X
                mseY = eventArgs.Y
            End If
        End If
        If Y < 0 Then
            ToolTip1.SetToolTip(PicSymp, "")
        ElseIf Int(Y) <= UBound(l_RSItem) + 1 Then
            If Y >= 0 And Y <= UBound(l_RSItem) Then
                ToolTip1.SetToolTip(PicSymp, l_RSItem(CInt(Int(Y))).Book & " " & l_RSItem(CInt(Int(Y))).Chapter)
            End If
        Else
            ToolTip1.SetToolTip(PicSymp, "")
        End If
        If loading And eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then

            ' Only the first selected rubric is dragged. TxtDrag is widened to 1.5 times its text
            ' width and carries it.
            For i = 0 To l_aRSSymp.GetUpperBound(0)
                If aBnRubRSSelect(i) = True Then
                    With TxtDrag
                        .Parent = Me
                        Using gSymp As Graphics = PicSymp.CreateGraphics
                            .SetBounds(0, CInt(Y), CInt(1.5 * gSymp.MeasureString(l_aRSSymp(i).strRubric.Trim, fFont).Width), 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
                        End Using
                        ddObject = TxtDrag
                        fDRAVIRIO.PicDisplay.AllowDrop = True
                        eventSender.AllowDrop = True
                        ' DoDragDrop does not return until the drop ends or is cancelled.
                        .DoDragDrop(TxtDrag, DragDropEffects.All)
                    End With
                    Exit For
                End If
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Disarms dragging and turns off both drop targets that MouseMove enabled.
    ''' </summary>
    Private Sub PicSymp_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicSymp.MouseUp
        loading = False
        PicSymp.AllowDrop = False
        fDRAVIRIO.PicDisplay.AllowDrop = False
    End Sub
    ''' <summary>
    ''' Moving over the other panes cancels the pop-up that PicSymp_MouseMove set going for a rubric
    ''' and hides one that is shown, as in FrmRepert.
    ''' </summary>
    Private Sub PicAna_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicAna.MouseMove, PicData.MouseMove, PicRem.MouseMove
        TmrPopup.Stop()
        PicRemPopup.Visible = False
    End Sub
End Class
