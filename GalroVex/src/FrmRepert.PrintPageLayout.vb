' Lays out one printed page of a repertorisation: a header with title, date, patient details and
' page number, an analysis legend, and then a grid of remedy grades, one row per rubric.
' DrawRepData sizes the fonts and column width and calls DrawHeader. DrawHeader sets nDataTop and
' then draws the analysis, remedy and rubric sections. DrawRepData then walks the rubrics nStart
' to nEnd and the remedy columns nRemStart to nRemEnd, drawing a block and a grade for each cell.
' Paging lives in shared form fields: an overflowing row or column sets HasMorePages, and Finally
' moves nStart, or else nRemStart, for the next PrintPage call. Option Compare Text makes string
' comparisons here, such as the remedy name match, case-insensitive.
Option Compare Text
Imports System.Data.OleDb
Imports System.IO

Partial Friend Class FrmRepert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the repertorisation data
    ''' </summary>
    Sub DrawRepData(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim nPtr, nSr, nCod, i, nWord, nChr As Integer
        Dim sTemp As String
        ' Brush for the grade characters. It is replaced once the print colour is known, and the
        ' Finally block disposes it.
        Dim BrtxtBr As New SolidBrush(Color.Black)
        Dim PrtRect As RectangleF
        Dim Pts(3) As Point
        Dim cRab() As Integer
        Dim nSt, negpos As Single
        Dim PrtBrush As Brush
        Dim pcol As System.Drawing.Color
        Dim saf As StringFormat
        Dim fh, pc As Single  'Font Height
        Try
            ' Monochrome prints black; colour mode uses the colour of font slot 20. White is
            ' swapped for black so the grades stay visible on white paper.
            If Not bColour Then
                pcol = Color.Black
            Else
                pcol = fntstd(20).Colour
            End If
            If pcol.ToKnownColor = KnownColor.White Then pcol = Color.Black
            'use non-printing colours
            If pcol.Name = "ffffffff" Then pcol = Color.Black
            BrtxtBr = New SolidBrush(pcol)
            ' all margins halved
            nMLeft = CInt(ev.MarginBounds.Left / 2)
            nMTop = CInt(ev.MarginBounds.Top / 2)
            nMWidth = CInt(ev.MarginBounds.Width + nMLeft)
            nMHeight = CInt(ev.MarginBounds.Height + nMTop)

            ' Base print font from slot 20. DrawHeader changes PrtFont, so it is rebuilt after the
            ' header.
            PrtFont = New Font(fntstd(20).Name, fntstd(20).Size)
            If bLog Then
                LogData(PrtFont.Name & " " & PrtFont.Size)
            End If
            'Effectively sets minimum size below which characters are not to drop
            nSt = 15
            ' nPreHt is computed only while it is 0, and Finally resets it, so every page
            ' recomputes it. It is half the widest name among remedies with a positive score, with
            ' a floor of 3×Combo1.Height+5. Example: widest name 180 gives 90; a widest name of
            ' 100 gives 50, and if Combo1.Height is 21 that is below 63, so the floor makes it 68.
            ' DrawRepAna uses nPreHt for its line spacing.
            If nPreHt = 0 Then
                For nPtr = 0 To tmpasSort.GetUpperBound(1)
                    If tmpasSort(0, nPtr) > 0 Then
                        ' Find the maximum remedy name width
                        nWord = CInt(ev.Graphics.MeasureString(tmpRepSort(0, tmpasSort(1, nPtr)), PrtFont).Width)
                        If nWord > nPreHt Then
                            nPreHt = nWord
                        End If
                    End If
                Next
                nPreHt /= 2
                If nPreHt < 3 * Combo1.Height Then nPreHt = 3 * Combo1.Height + 5
            End If
            If bLog Then
                LogData(nPreHt)
            End If
            ' Column width is 2.2 × font height. When nCaraBlock is 0 or 1, both branches snap it
            ' to szCaraBlock.Width+2. Example: font height 19 gives 42, and a block width of 30
            ' replaces that with 32. Nothing shown resets nPreWid, so it carries over to later
            ' pages.
            If nPreWid = 0 Then
                nPreWid = CInt(PrtFont.Height * 2.2)
                'check for preferred character type and size
                If nCaraBlock = 0 Or nCaraBlock = 1 Then
                    If nPreWid > szCaraBlock.Width + 2 Then
                        nPreWid = CInt(szCaraBlock.Width + 2)
                    ElseIf nPreWid < szCaraBlock.Width + 2 Then
                        nPreWid = CInt(szCaraBlock.Width + 2)
                    End If
                End If
            End If
            If bLog Then LogData(nPreWid)

            ' draw the Header section
            DrawHeader(ev)

            If bLog Then LogData("Header drawn")

            ' PrtFont is rebuilt from slot 20 because DrawHeader left it at 12 pt.
            PrtFont = New Font(fntstd(20).Name, fntstd(20).Size)
            nStyle = FontStyle.Regular
            If PrtFont.Bold Then nStyle += FontStyle.Bold
            If PrtFont.Italic Then nStyle += FontStyle.Italic
            If PrtFont.Underline Then nStyle += FontStyle.Underline
            PrtFont = New Font(PrtFont, nStyle)

            ' The font is fitted to the row. After GrowFont, if the height still exceeds
            ' nFntCorrn/2 + 0.9×nPrtRectHt, it drops one point. Example: nFntCorrn 4 and
            ' nPrtRectHt 20 give a target of 2+18 = 20.
            GrowFont(PrtFont, nFntCorrn / 2 + nPrtRectHt * 0.9)
            If PrtFont.Height > nFntCorrn / 2 + nPrtRectHt * 0.9 Then PrtFont = New Font(PrtFont.Name, PrtFont.Size - 1, nStyle)
            If bLog Then LogData("Step 1: " & PrtFont.Size)

            ' For block styles 0 and 1 the font is fitted to the block height+2 from both sides.
            ' The final step raises it one point if it falls short, so it may end slightly above
            ' the target.
            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                GrowFont(PrtFont, szCaraBlock.Height + 2)
                If PrtFont.Height > szCaraBlock.Height + 2 Then PrtFont = New Font(PrtFont.Name, PrtFont.Size - 1, nStyle)
                ShrinkFont(PrtFont, szCaraBlock.Height + 2)
                If PrtFont.Height < szCaraBlock.Height + 2 Then PrtFont = New Font(PrtFont.Name, PrtFont.Size + 1, nStyle)
            End If

            ' PrtRepFont is created only while it is Nothing, so it keeps its first size across
            ' pages. It is used only to measure how rubric text wraps.
            If IsNothing(PrtRepFont) Then PrtRepFont = New Font(PrtFont.Name, PrtFont.Size)

            If bLog Then LogData("Step 2: " & PrtFont.Size)

            ' Centring both ways places each grade character in the middle of its block.
            saf = New StringFormat()
            saf.Alignment = StringAlignment.Center
            saf.LineAlignment = StringAlignment.Center

            If bLog Then LogData("Print Rect=" & nPrtRectHt)
            If bLog Then LogData("Print Height=" & nMHeight)
            If bLog Then LogData("Print Height=" & nMWidth)

            ReDim cRab(0)
            ' pc, the height of fPol, is the height of the extra strip drawn under each block.
            pc = fPol.Height
            ' rfd is the comparer passed to Remedy.BinarySearch below. Remedy must be sorted
            ' consistently with it for the search to find entries.
            Dim rfd As New ClsCompare.RLFinder
            nCod = 0
            ' i indexes rubrics and skips entries outside ClipSymp or with empty text. nCod counts
            ' the extra lines taken by wrapped rubric labels, so a row's slot is i - nStart +
            ' nCod.
            For i = nStart To nEnd
                If i >= 0 And i <= ClipSymp.GetUpperBound(1) Then
                    If bLog Then LogData(ClipSymp(clipindex, i).strRubric)
                    If Len(ClipSymp(clipindex, i).strRubric) > 0 Then
                        ' Row overflow. Example: nDataTop 182, nPrtRectHt 20 and 40 slots give
                        ' 182+800 = 982 > 950, so this rubric becomes nNewStart and heads the next
                        ' page.
                        If nDataTop + nPrtRectHt * (i - nStart + nCod) > nMHeight Then
                            ev.HasMorePages = True
                            nNewStart = i
                            Exit For
                        End If

                        ' Print Remedies
                        nSr = -1
                        ' nSr counts only the columns actually shown, those whose tmpasSort(0,
                        ' nPtr) is positive, so hidden remedies leave no gap.
                        For nPtr = nRemStart To nRemEnd
                            If nRemEnd <= tmpasSort.GetUpperBound(1) Then
                                ' reverse, remedy name and remedy data are swapped
                                If tmpasSort(0, nPtr) > 0 Then
                                    nSr += 1
                                    ' Columns fill the right half of the page. Example: nMWidth
                                    ' 700 and nPreWid 32: nSr 10 needs 350+323.2+8 = 681.2, which
                                    ' fits; nSr 11 needs 713.2, so it overflows. That gives 11
                                    ' columns.
                                    If 0.5 * nMWidth + nPreWid * (nSr + 0.1) + 8 > nMWidth Then
                                        ev.HasMorePages = True
                                        nPtr = nEnd
                                        Exit For
                                    Else
                                        ' Cells are drawn only when the previous slot's top is not
                                        ' negative.
                                        If nDataTop + nPrtRectHt * (i - nStart + nCod - 1) >= 0 Then
                                            ' Row i+1 of tmpRepSort holds the grades for rubric i;
                                            ' row 0 holds the remedy names measured earlier.
                                            sTemp = tmpRepSort(i + 1, tmpasSort(1, nPtr))
                                            If bLog Then LogData("Step 3: " & i & " " & nPtr & " " & sTemp)
                                            ' X starts at mid-page plus the column offset, and the
                                            ' block takes 0.85 of the column width. Y comes from
                                            ' arRct(i), the row rectangle of rubric i, not from
                                            ' the nDataTop formula.
                                            PrtRect.X = CSng(nMLeft + 0.5 * nMWidth + nPreWid * (nSr - 0.05) + 4)
                                            PrtRect.Y = arRct(i).Top
                                            PrtRect.Height = CSng(nPrtRectHt * 0.9)
                                            PrtRect.Width = CSng(nPreWid * 0.85)
                                            If nPtr = nStart Then
                                                ReDim Preserve cRab(cRab.GetUpperBound(0) + 1)
                                                cRab(cRab.GetUpperBound(0)) = CInt(PrtRect.Top - 4)
                                            End If

                                            sTemp = tmpRepSort(i + 1, tmpasSort(1, nPtr))
                                            ' Colour mode maps grade g up to 7 to fntCol(5+g);
                                            ' anything higher uses fntCol(5). Example: "3" gives
                                            ' fntCol(8). Monochrome uses a 10% hatch that is
                                            ' created per block and disposed right after drawing.
                                            If bColour Then
                                                If Val(sTemp) <= 7 Then
                                                    bBr.Color = fntCol(CInt(5 + Val(sTemp)))
                                                Else
                                                    bBr.Color = fntCol(5)
                                                End If
                                                PrtBrush = bBr
                                            Else
                                                PrtBrush = New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.Percent10, Color.Black, Color.White)
                                            End If
                                            If bShowRubricGridLines Then ev.Graphics.DrawRectangle(New Pen(System.Drawing.Color.Black), CInt(nMLeft + 0.5 * nMWidth), CInt(arRct(i).Top), CInt(0.5 * nMWidth), 0)
                                            DrawBlocks(ev.Graphics, PrtBrush, PrtRect, 0)
                                            If Not bColour Then PrtBrush.Dispose()

                                            ' A non-zero grade is drawn one character at a time,
                                            ' each centred in the same rectangle. A zero or
                                            ' non-numeric grade shows a single dash.
                                            If Val(tmpRepSort(i + 1, tmpasSort(1, nPtr))) <> 0 Then
                                                For nChr = 1 To Len(sTemp)
                                                    ev.Graphics.DrawString(Mid(sTemp, nChr, 1), PrtFont, BrtxtBr, PrtRect, saf)
                                                Next nChr
                                            Else
                                                'avoids problem of printing more than one dash
                                                ev.Graphics.DrawString("-", PrtFont, BrtxtBr, PrtRect, saf)
                                            End If
                                        End If
                                    End If
                                    ' A failure in the strip below only shows a message box, and
                                    ' the column loop carries on.
                                    Try
                                        ' When bBgHShow is set and the rubric has oPol data, a
                                        ' light blue band nRemWid wide is drawn under the block.
                                        ' The rubric's remedies are then searched for the one
                                        ' matching this column.
                                        If bBgHShow AndAlso _
                                                Not IsNothing(ClipSymp(clipindex, i).oPol) Then
                                            fh += pc
                                            ev.Graphics.FillRectangle(New SolidBrush(Color.LightBlue), PrtRect.X, PrtRect.Y + PrtRect.Height + 2, nRemWid, pc + 1)
                                            With ClipSymp(clipindex, i)
                                                For ctr As Integer = 0 To ClipSymp(clipindex, i).oRem.GetUpperBound(0)
                                                    ' iCodeRem packs two numbers: the value mod 10000 is
                                                    ' the key searched in Remedy, and the value \ 10000
                                                    ' is the grade. Example: 30412 gives key 412 and
                                                    ' grade 3.
                                                    If repsort(0, assort(nPtr).Val1) = CType(Remedy(Remedy.BinarySearch(.oRem(ctr).iCodeRem Mod 10000, rfd)), RemedyList).sRem Then
                                                        sTemp = CStr(.oRem(ctr).iCodeRem \ 10000)
                                                        PrtRect.Y += PrtRect.Height + 2
                                                        PrtRect.Height = pc + 2
                                                        If Not IsNothing(repsort(i + 1, assort(nPtr).Val1)) Then
                                                            ' Suffix rules: a column grade below 3 with a code
                                                            ' grade above 2 adds "K". Matching grades of 3 or 4
                                                            ' add "C". A column grade of 3 with code grade 4
                                                            ' adds "E". Example: column "2" with code 40412
                                                            ' gives "4K"; column "4" with code 30412 gives "3".
                                                            If Val(repsort(i + 1, assort(nPtr).Val1)) < 3 And .oRem(ctr).iCodeRem \ 10000 > 2 Then
                                                                sTemp = sTemp & "K"
                                                            ElseIf (Val(repsort(i + 1, assort(nPtr).Val1)) = 3) And (.oRem(ctr).iCodeRem \ 10000 = 3) Or _
                                                                (Val(repsort(i + 1, assort(nPtr).Val1)) = 4) And (.oRem(ctr).iCodeRem \ 10000 = 4) Then
                                                                sTemp = sTemp & "C"
                                                            ElseIf Val(repsort(i + 1, assort(nPtr).Val1)) = 3 And .oRem(ctr).iCodeRem \ 10000 > 2 Then
                                                                sTemp = sTemp & "E"
                                                            End If
                                                        End If
                                                        ' The rounded box has a corner radius of half the
                                                        ' fPol height, and the text is lifted one pixel
                                                        ' inside it.
                                                        DrawRoundRect(ev.Graphics, New Pen(Color.Black), CInt(PrtRect.X), CInt(PrtRect.Y + 1), CInt(PrtRect.Width), CInt(PrtRect.Height - 4), CInt(fPol.Height / 2))
                                                        PrtRect.Y -= 1

                                                        ' When the label is wider than the block, X moves
                                                        ' left by half the overflow to keep it centred. The
                                                        ' size then drops a point at a time until it fits
                                                        ' the block width. Example: width 27 and text 33
                                                        ' give X -= 3. If the size reaches 0, the Font
                                                        ' constructor throws, and the inner Catch reports
                                                        ' it.
                                                        If PrtRect.Width < ev.Graphics.MeasureString(sTemp, fPol).Width Then
                                                            PrtRect.X += (PrtRect.Width - ev.Graphics.MeasureString(sTemp, fPol).Width) / 2
                                                            Dim nc As Integer = 1
                                                            Do While MeasureWithSize(ev.Graphics, sTemp, fPol, fPol.Size - nc) > PrtRect.Width
                                                                nc += 1
                                                            Loop
                                                            PrtRect.Width = ev.Graphics.MeasureString(sTemp, fPol).Width
                                                            ev.Graphics.DrawString(sTemp, New Font(fPol.Name, fPol.Size - nc), New SolidBrush(Color.Black), PrtRect, saf)
                                                        Else
                                                            ev.Graphics.DrawString(sTemp, fPol, New SolidBrush(Color.Black), PrtRect, saf)
                                                        End If
                                                        ' Only the first matching remedy entry is labelled.
                                                        Exit For
                                                    End If
                                                Next
                                                If bShowRubricGridLines Then
                                                    negpos += fPol.Height
                                                    ev.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), PrtRect.Left, PrtRect.Top, CSng(PicData.Width), PrtRect.Top)
                                                End If
                                            End With
                                        Else
                                            'draw grid line
                                            If bShowRubricGridLines Then ev.Graphics.DrawLine(New Pen(System.Drawing.Color.Black), PrtRect.Left, PrtRect.Top, CSng(PicData.Width), PrtRect.Top)
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message, "DrawData module")
                                    End Try
                                End If
                            End If
                        Next nPtr

                        ' The rubric label is built from an optional book, chapter and "(count);
                        ' ", the rubric text, and an optional 1-based rubric number. It is only
                        ' measured here, to find how many lines it wraps to.
                        If bShowBkRep Then
                            sTemp = ClipData(clipindex, i).Book & " "
                        Else
                            sTemp = ""
                        End If
                        If bShowChapRep Then
                            sTemp = sTemp & ClipData(clipindex, i).Chapter & " "
                        End If
                        If bShowRemCountRep Then sTemp = sTemp & "(" & RemCount(ClipSymp(clipindex, i)) & "); "
                        sTemp = sTemp & ClipSymp(clipindex, i).strRubric
                        If bnRubNum Then sTemp = (i + 1).ToString & " " & sTemp
                        ' The label is measured at half the page width. Example: a height of 57
                        ' with PrtFont.Height 19 is 3 lines, so nCod grows by 2 and later rows
                        ' move down.
                        If ev.Graphics.MeasureString(sTemp, PrtRepFont, CInt(0.5 * nMWidth)).Height > PrtFont.Height Then
                            nCod = CInt(nCod + (ev.Graphics.MeasureString(sTemp, PrtRepFont, CInt(0.5 * nMWidth)).Height / PrtFont.Height) - 1)
                        End If
                    End If ' of sRubric length
                End If
            Next i

            ' Closing grid line under the last row rectangle.
            If bShowRubricGridLines Then ev.Graphics.DrawRectangle(New Pen(System.Drawing.Color.Black), CInt(nMLeft + 0.5 * nMWidth), CInt(arRct(arRct.GetUpperBound(0)).Bottom), CInt(0.5 * nMWidth), 0)
            If bLog Then LogData("Step 4: Done")
            Erase cRab
        Catch ex As Exception
            ' Any other error ends the print job, because HasMorePages is cleared.
            MsgBox(ex.Message & " in fPre.DrawRepData", MsgBoxStyle.OkOnly, "Vision")
            ev.HasMorePages = False
        Finally
            ' nPreHt is reset so the next page measures the remedy names again.
            nPreHt = 0
            If Not IsNothing(BrtxtBr) Then BrtxtBr.Dispose()
            'selects next page of repertorisations
            If ev.HasMorePages And nStart <> nNewStart Then
                nStart = nNewStart
            ElseIf ev.HasMorePages And nRemStart <> nNewRemStart Then
                nRemStart = nNewRemStart
                nStart = 0
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Draws the page header and sets nDataTop: the bottom of the patient block plus 10, with a
    ''' floor of 182. It leaves PrtFont at 12 pt, then runs the analysis, remedy and rubric sections
    ''' in that order, so they see the final nDataTop.
    ''' </summary>
    Private Sub DrawHeader(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim sTemp As String
        Dim PrtRect As RectangleF
        Dim dt As DataTable
        Dim dView As DataView
        Dim FontHt As Integer
        Dim fromout As Boolean
        Dim oConn As OleDbConnection
        Dim nC As String
        Dim frmSt As New StringFormat
        If bLog Then LogData("Step Header 1")
        frmSt.Alignment = StringAlignment.Far

        ' Draw Header
        PrtFont = New Font(PrtFont.Name, CSng(PrtFont.Size * 1.2 + 2))
        FontHt = PrtFont.Height
        sTemp = LocGetStr(ELocGuruStringID.HardCode41_str)
        PrtRect.X = nMLeft
        PrtRect.Y = nMTop
        PrtRect.Height = FontHt
        PrtRect.Width = nMWidth
        If bColour Then lBr.Color = Color.Blue
        ev.Graphics.DrawString(sTemp, PrtFont, lBr, PrtRect)
        PrtFont = New Font(PrtFont.Name, PrtFont.Size - 1)

        If bLog Then LogData("Step Header 2: " & PrtFont.Name & " " & PrtFont.Size)
        'Date of visit
        sTemp = LocGetStr(ELocGuruStringID.HardCode53_str) & " " & Format(Now, "Short date")
        PrtRect.X = nMLeft
        PrtRect.Y = nMTop
        PrtRect.Height = FontHt
        PrtRect.Width = nMWidth
        If bColour Then lBr.Color = Color.Red
        ev.Graphics.DrawString(sTemp, PrtFont, lBr, PrtRect, frmSt)

        If bLog Then LogData("Step Header 3: " & sTemp)
        ' Patient details always use 12 pt, whatever the font slots say.
        PrtFont = New Font(PrtFont.Name, 12)
        'patient data
        If bColour Then lBr.Color = Color.Black
        fromout = False
        ' The case database is queried only when the file exists. Otherwise fromout stays False
        ' and the file-name fallback below runs.
        If File.Exists(sDataBaseFolder & "\cases.mdb") Then
            If bLog Then LogData("Step Header 4 Connecting")
            ' Jet 4.0 OLE DB connection. The path is wrapped in double quotes, Chr(34), in case it
            ' contains spaces. Fill opens and closes the connection itself.
            oConn = New OleDbConnection("Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;" & _
                "Jet OLEDB:Database Locking Mode=0;Jet OLEDB:Database Password=;Data Source=" & _
                Chr(34) & sDataBaseFolder & "cases.mdb" & Chr(34) & ";Password=;Jet OLEDB:Engine Type=4;" & _
                "Jet OLEDB:Global Bulk Transactions=1;Provider=" & Chr(34) & "Microsoft.Jet.OLEDB.4.0" & _
                Chr(34) & ";Jet OLEDB:System database=;Jet OLEDB:SFP=False;Extended Properties=;Mode=Share Deny None;" & _
                "Jet OLEDB:New Database Password=;Jet OLEDB:Create System Database=False;" & _
                "Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Compact Without Replica Repair=False;User ID=Admin;Jet OLEDB:Encrypt Database=False")

            ' Patient is an inner join and Consultation a left join, so a current patient without
            ' a visit still returns a row with null visit fields. Only the first row is used.
            OledbCommand1 = New OleDbCommand("SELECT * FROM ([Current Patient] INNER JOIN " & _
                        "Patient ON Patient.[unique id]=[Current Patient].[Patient unique id]) " & _
                        "LEFT JOIN Consultation ON Consultation.[unique id]=[Current Patient].[Visit unique id];", oConn)

            dt = New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dt)
            dView = New DataView(dt)
            If dView.Count > 0 Then
                ' Each field passes through NulltoBlank. The lines are: name with date and time,
                ' setting, an optional height and weight line, prescription, then other treatments
                ' and well-being.
                sTemp = NulltoBlank(dView(0).Item("last name")) & ", " & NulltoBlank(dView(0).Item("first name")) & ". " & _
                    NulltoBlank(dView(0).Item("Date")) & " " & NulltoBlank(dView(0).Item("Time")) & vbCrLf & _
                    GetLocalString("Setting") & ": " & GetLocalString(NulltoBlank(dView(0).Item("Setting")))
                Dim sHtEtc As String = ""
                If Not IsDBNull(dView(0).Item("Height")) _
                        AndAlso CStr(dView(0).Item("Height")).Length > 0 Then
                    sHtEtc = GetLocalString("Height") & ": " & dView(0).Item("Height") & "  "
                End If
                If Not IsDBNull(dView(0).Item("Weight")) AndAlso _
                        CStr(dView(0).Item("Weight")).Length > 0 Then
                    sHtEtc &= GetLocalString("Weight") & ": " & dView(0).Item("Weight")
                End If
                If sHtEtc.Length > 0 Then
                    sTemp &= vbCrLf & sHtEtc
                End If

                sTemp &= vbCrLf & "Rx: " & NulltoBlank(dView(0).Item("Rx prescribed")) & _
                          "  " & GetLocalString("Potency") & " " & NulltoBlank(dView(0).Item("Potency")) & _
                          "  " & LocGetStr(ELocGuruStringID.Feature22_str) & " " & NulltoBlank(dView(0).Item("Frequency"))
                sTemp &= vbCrLf & GetLocalString("Other treatments") & _
                            ": " & NulltoBlank(dView(0).Item("other rx")) & "  " & _
                            GetLocalString("Well-being assessment") & ": " & GetLocalString(NulltoBlank(dView(0).Item("wellbeing")))

                ' The height is measured at the wrapping width, so PrtRect.Bottom, and with it
                ' nDataTop, follows the actual number of lines.
                PrtRect.X = CInt(nMLeft + 5)
                PrtRect.Y = CInt(nMTop + 30)
                PrtRect.Width = CInt(nMWidth - 5)
                FontHt = CInt(ev.Graphics.MeasureString(sTemp, PrtFont, CInt(PrtRect.Width)).Height)
                PrtRect.Height = FontHt
                ev.Graphics.DrawString(sTemp, PrtFont, lBr, PrtRect)
                fromout = True
            End If
            'Cleanup

            If Not IsNothing(dView) Then dView.Dispose()
            If Not IsNothing(dt) Then dt.Dispose()
            OledbDataAdapter1.Dispose()
            OledbCommand1.Dispose()
            oConn.Dispose()
            If bLog Then LogData("Step Header 5 Connection ended " & dView.Count)
        End If
        ' Fallback when no patient row was drawn: the save file name without its extension.
        If fromout = False AndAlso Not IsNothing(SaveFileName) AndAlso SaveFileName.Length > 0 Then
            'old version, read from saved file name
            sTemp = Path.GetFileNameWithoutExtension(SaveFileName)
            PrtRect.X = CInt(nMLeft)
            PrtRect.Y = CInt(nMTop + 30)
            PrtRect.Width = CInt(nMWidth - 5)
            FontHt = CInt(ev.Graphics.MeasureString(sTemp, PrtFont, CInt(PrtRect.Width)).Height)
            PrtRect.Height = FontHt
            ev.Graphics.DrawString(sTemp, PrtFont, lBr, PrtRect)
        End If

        ' If neither patient branch ran, PrtRect still holds the title band, so the caption line
        ' sits just below the title. Example: a bottom of 120 gives 130, which is raised to 182.
        nDataTop = CInt(PrtRect.Bottom)
        If bColour Then lBr.Color = Color.FromArgb(16, 16, 163)

        nC = LocGetStr(ELocGuruStringID.HardCode41_str) & ": " & Me.Text
        ev.Graphics.DrawString(nC, PrtFont, lBr, nMLeft, PrtRect.Bottom)
        nDataTop = CInt(PrtRect.Bottom + 10)
        If nDataTop < 182 Then nDataTop = 182

        If bColour Then lBr.Color = Color.Black
        'page numbers
        nC = GetLocalString("Page") & " " & nPMajor.ToString & "-" & nPMinor.ToString()
        ' Page label "major-minor", right-aligned at the bottom-right corner: x =
        ' nMWidth+nMLeft-width, y = nMTop+nMHeight-height.
        Dim pSi As SizeF
        pSi = ev.Graphics.MeasureString(nC, PrtFont)
        ev.Graphics.DrawString(nC, PrtFont, lBr, nMWidth + nMLeft - pSi.Width, nMTop + nMHeight - pSi.Height)
        If bLog Then LogData("Step Header 6 Header complete")


        DrawRepAna(ev)
        If bLog Then LogData("Analysis complete")


        DrawRepRem(ev)
        If bLog Then LogData("Remedies complete")
        DrawRepSymp(ev)
        If bLog Then LogData("Rubrics complete")
        frmSt.Dispose()
    End Sub
    ''' <summary>The same header drawn onto a page image (DrawRepData with a Graphics).</summary>
    Private Sub DrawHeader(ByVal g As Graphics, ByVal bShowPage As Boolean, ByVal nScale As Integer)
        ' Wraps the Graphics in PrintPageEventArgs with empty bounds so the same header code can
        ' draw on any surface. Margins come from the nM fields, so they keep their values from the
        ' last DrawRepData.
        DrawHeader(New System.Drawing.Printing.PrintPageEventArgs(g, Rectangle.Empty, Rectangle.Empty, Nothing))
    End Sub

    ''' <summary>
    ''' Draws the Repert Data Analysis section
    ''' </summary>
    Sub DrawRepAna(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        ' Draws the legend labels down the left margin. The heading sits at nDataTop +
        ' 1.04×nPreHt, and each later line is 0.36×nPreHt lower. Example: nDataTop 182 and nPreHt
        ' 90 give 275.6, then 308. nPreHt must already be computed, which DrawRepData does before
        ' calling the header.
        PrtFont = New Font(fntstd(12).Name, fntstd(12).Size)
        Dim nPtr As Integer
        Dim sTemp As String
        Dim nCod As Integer
        Dim nSaf As String
        Dim FontHt As Single = PrtFont.Height
        sTemp = LocGetStr(ELocGuruStringID.HardCode40_str)
        Dim YTop As Single = CSng(nDataTop + nPreHt * 1.04)
        ev.Graphics.DrawString(sTemp, PrtFont, lBr, nMLeft, YTop)
        ' Values 0 and 5 share a text. A value outside 0 to 5 redraws the heading text on the
        ' second line.
        Select Case nRepCombo1
            Case 0, 5
                sTemp = LocGetStr(ELocGuruStringID.HardCode55_str)
            Case 1
                sTemp = LocGetStr(ELocGuruStringID.HardCode56_str)
            Case 2
                sTemp = LocGetStr(ELocGuruStringID.HardCode57_str)
            Case 3
                sTemp = LocGetStr(ELocGuruStringID.HardCode58_str)
            Case 4
                sTemp = LocGetStr(ELocGuruStringID.HardCode59_str)
        End Select
        YTop = CSng(YTop + nPreHt * 0.36)
        ev.Graphics.DrawString(sTemp, PrtFont, lBr, nMLeft, YTop)
        If bBgHShow Then
            sTemp = GetLocalString("Difference")
            YTop = CSng(YTop + nPreHt * 0.36)
            ev.Graphics.DrawString(sTemp, PrtFont, lBr, nMLeft, YTop)
        End If
        If bShowKingCol Then
            sTemp = GetLocalString("Kingdoms")
            YTop = CSng(YTop + nPreHt * 0.36)
            ev.Graphics.DrawString(sTemp, PrtFont, lBr, nMLeft, YTop)

        End If
        ' The four selector texts are joined and cut at the longest prefix whose measured width
        ' fits nCod. The result goes into a box half the page wide and two lines tall, 25 units
        ' below nDataTop.
        nSaf = Combo1.Text & ", " & Combo2.Text & ", " & Combo3.Text & ", " & Combo4.Text

        For nPtr = Len(nSaf) To 1 Step -1
            If ev.Graphics.MeasureString(Mid(nSaf, 1, CInt(nPtr)), PrtFont).Width <= nCod Then
                nSaf = nSaf.Substring(0, CInt(nPtr))
                Exit For
            End If
        Next nPtr
        ev.Graphics.DrawString(nSaf, PrtFont, lBr, New RectangleF(nMLeft, nDataTop + 25, CSng(0.5 * nMWidth), 2 * FontHt))
    End Sub

    ''' <summary>
    ''' Measures width at size sz with a temporary font of the same family but regular style,
    ''' disposed by Using. The shrink loop above relies on it to test each smaller size.
    ''' </summary>
    Private Function MeasureWithSize(ByVal g As Graphics, ByVal s As String, ByVal f As Font, ByVal sz As Single) As Single
        Using fTmp As New Font(f.Name, sz)
            Return g.MeasureString(s, fTmp).Width
        End Using
    End Function
End Class
