' Handles mouse and paint events for the form's remedy strip, its rubric list and the rubric
' cross-reference links. A click on a remedy column updates the remedy selection and, when the
' click leaves that remedy selected, loads its details and family and general codes from the
' database into shared form fields that the drawing routines and toolbar read. In the rubric list,
' hovering over a link sets the hand cursor and arms TmrXRef, whose tick replays a click. That
' click builds the list of linked rubrics and opens FrmXRef, whose result merges the rubric away,
' substitutes it, or moves fDRAVIRIO's display to the linked rubric. Other clicks select rubric
' rows, and dragging a selected row passes its index through TxtDrag.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Friend Class FrmRepert

    Inherits System.Windows.Forms.Form

    Private Sub PicRem_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PicRem.Paint
        ' Drawing is skipped while the loading flag is set, and PicSymp_DragDrop is one place that
        ' clears that flag.
        If Not loading Then DrawRem(clipindex, eventArgs, assort, repsort)
    End Sub

    Private Sub PicRem_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicRem.MouseDown
        ' Integer division turns the MouseButtons flag into a small code, so Left (&H100000) gives
        ' 1 and Right (&H200000) gives 2; likewise Shift below is 1 for the Shift key and 2 for
        ' Control held alone, since Keys.Control is &H20000.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim i, j, k, iCount As Integer

        Dim method2 As DataTable = Nothing
        Dim thisrowcopy As DataTable
        Dim thisrowcopy2 As DataTable = Nothing
        Dim thisview As DataView = Nothing
        Dim thisview2 As DataView = Nothing
        Dim remsql As String
        Dim x1 As DataView
        Dim iSelCount As Integer

        Try


            'look for kingdomkey' image/button press
            For Each r As System.Drawing.RectangleF In kRct
                ' A click inside any rectangle in kRct shows PnlKingdomKey instead of changing the
                ' selection; exceptions from this hit test are caught and ignored, so the remedy
                ' handling below still runs.
                If (r.Left < eventArgs.X) AndAlso (r.Right > eventArgs.X) AndAlso (r.Top < eventArgs.Y) AndAlso (r.Bottom > eventArgs.Y) Then

                    TmrKingdomKey.Start()
                    Dim p As Point = PicRem.Location
                    ' The panel is placed at the strip's location moved right by the click X, with
                    ' its top at 0, and TmrKingdomKey is started alongside it.
                    p.X += X
                    p.Y = 0
                    PnlKingdomKey.Location = p
                    PnlKingdomKey.Visible = True
                    Exit Sub
                End If
            Next
        Catch ex As Exception

        End Try
        ' Families and Generals are read on every click into views sorted by their code columns;
        ' that sort is what lets DataView.Find look up a name by code further down.
        OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Families", OledbConnection1)
        thisrowcopy2 = New DataTable
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(thisrowcopy2)
        Dim y1 As DataView = New DataView(thisrowcopy2)
        y1.Sort = "Family Code"
        OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Generals", OledbConnection1)
        thisrowcopy = New DataTable
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(thisrowcopy)
        x1 = New DataView(thisrowcopy)
        x1.Sort = "Generals Code"

        ' j counts only remedies with Val0 greater than zero, so it is the column number, while k
        ' is the index into assort and aBnRemSelect.
        j = -1 'to combat extra rem displayed by default?
        strRemedy = Nothing
        For k = 0 To assort.GetUpperBound(0)
            If assort(k).Val0 > 0 Then
                j = j + 1
                ' Column j spans nRemWid pixels, shifted left by the HScroll2 position; with
                ' nRemWid 20 and HScroll2.Value 3, X = 45 falls in (40, 60], which is column 5.
                If X <= nRemWid * (j + 1 - HScroll2.Value) And X > nRemWid * (j - HScroll2.Value) Then

                    ' Unless Control alone is held, every other remedy is deselected, so a plain
                    ' click leaves at most this one selected.
                    If Not (Shift = 2) Then
                        For i = 0 To aBnRemSelect.GetUpperBound(0)
                            If Not (k = i) Then
                                aBnRemSelect(i) = False
                            End If
                        Next
                    End If

                    ' A right click always selects the remedy so its context menu acts on it; a
                    ' left click toggles it.
                    If Button = 2 Then
                        aBnRemSelect(k) = True
                    Else
                        aBnRemSelect(k) = Not aBnRemSelect(k)
                    End If

                    PicRem.Refresh()
                    PicData.Refresh()
                    ' Details load only when the click leaves this remedy selected; deselecting
                    ' leaves strRemedy as Nothing and the fields set by an earlier selection
                    ' unchanged.
                    If aBnRemSelect(k) Then
                        ' The abbreviation comes from row 0 of repsort at the column held in Val1
                        ' of the sorted entry.
                        strRemedy = repsort(0, assort(k).Val1)
                        remsql = "SELECT Remedies.*, Remedies.[Sub-Class 2] AS SCN2, " &
                        "Classifications.[" & sClassText & "], [Sub Class 1].[" & sSubClass1Name & "] , " &
                        "Classifications.[" & sClassText & "], [Sub Class 1].[" & sSubClass1Name & "], [Sub Class 2].[" & sSubClass2Name & "] " &
                        "FROM ((Remedies LEFT JOIN Classifications ON Remedies.Classification = Classifications.[Class Code]) " &
                        "INNER JOIN [Sub Class 1] ON Remedies.[Sub-Class 1] = [Sub Class 1].[Sub Class 1 Ref]) " &
                        "INNER JOIN [Sub Class 2] ON Remedies.[Sub-Class 2] = [Sub Class 2].[Sub-Class 2 Ref]"
                        ' The joined query returns every remedy, and the clicked one is picked out
                        ' in memory by the row filter below.
                        OledbCommand1 = New OleDb.OleDbCommand(remsql, OledbConnection1)
                        ' Use Fill Method to fill datatable, by passing datatable into the fill funtion.
                        method2 = New DataTable
                        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(method2)
                        thisview = New DataView(method2)
                        ' Single quotes in the abbreviation are doubled so the filter expression
                        ' stays a valid string literal.
                        thisview.RowFilter = "Abbreviation='" & Replace(strRemedy, "'", "''") & "'"
                        ' Family slots 1 to nCntFamilies, and general slots after them offset by
                        ' nCntFamilies, are zeroed for this clip before the matching rows refill
                        ' them.
                        For i = 1 To nCntFamilies + nCntGenerals : intFam(clipindex, i) = 0 : Next i
                        If thisview.Count > 0 Then
                            With thisview
                                lngPos(0).sLongname = NulltoBlank(.Item(0)("Long_Name"))
                                lngPos(0).sCommonname = NulltoBlank(.Item(0)("Common Name"))
                                lngPos(0).sAbb = .Item(0)("Abbreviation")
                                intRemedy = .Item(0)("Remedy_Number")


                                ' The caption starts from the sub-class 2 name, or column 2 of the
                                ' row when that name is null, and then grows by one name per
                                ' matching code.
                                If Not IsDBNull(.Item(0)(sSubClass2Name)) Then
                                    strFamCaption = .Item(0)(sSubClass2Name)
                                Else
                                    strFamCaption = .Item(0)(2)
                                End If
                                intSCN2 = .Item(0)("SCN2")

                                ' Every matching row is scanned; each General_n or Family_n column
                                ' holding a code above 1 adds its name to the caption and stores
                                ' the code in intFam, so with Family_2 = 7 and Family_5 = 0 only
                                ' intFam(clipindex, 2) becomes 7.
                                For k2 As Integer = 0 To thisview.Count - 1
                                    For i = 1 To nCntGenerals
                                        If Not IsDBNull(thisview(k2)("General_" & i)) Then
                                            If thisview(k2)("General_" & i) > 1 Then
                                                ' Find returns the row index in the sorted view or
                                                ' -1; the code is stored in intFam even when no name
                                                ' is found.
                                                iCount = x1.Find(thisview(k2)("General_" & i))
                                                If iCount > -1 Then strFamCaption = strFamCaption & ", " & x1(iCount)(sGeneralsText)
                                                intFam(clipindex, i + nCntFamilies) = thisview(k2)("General_" & i)
                                            End If
                                        End If
                                    Next

                                    For i = 1 To nCntFamilies
                                        If Not IsDBNull(thisview(k2)("Family_" & i)) Then
                                            If thisview(k2)("Family_" & i) > 1 Then
                                                iCount = y1.Find(thisview(k2)("Family_" & i))
                                                If iCount > -1 Then strFamCaption = strFamCaption & ", " & y1(iCount)(sFamilyText)
                                                intFam(clipindex, i) = thisview(k2)("Family_" & i)
                                            End If
                                        End If
                                    Next

                                Next
                            End With
                        Else
                            ' A remedy missing from the table keeps its abbreviation, while the
                            ' name fields are blanked and intRemedy and intSCN2 are set to -1.
                            lngPos(0).sLongname = ""
                            lngPos(0).sCommonname = ""
                            lngPos(0).sAbb = strRemedy
                            intRemedy = -1
                            strFamCaption = ""
                            intSCN2 = -1
                        End If


                        TSLabel.Text = lngPos(0).sLongname & ";" & " " & lngPos(0).sCommonname

                        ' Once the selection is settled, a right click opens the remedy context
                        ' menu at the click point.
                        If Button = 2 Then
                            CmRemedy.Show(CType(eventSender, System.Windows.Forms.Control), New System.Drawing.Point(CType(X, Integer), CType(Y, Integer)))
                        End If

                    End If
                    ' Only the first column containing X is handled.
                    Exit For
                End If
            End If
        Next

        ' The three toolbar buttons act on one remedy, so they are enabled only when exactly one
        ' remedy is selected after the click, counting selections kept with Control.
        Dim j1 As Integer
        For j1 = 0 To aBnRemSelect.GetUpperBound(0)
            If aBnRemSelect(j1) Then
                iSelCount += 1
            End If
        Next
        TsbFamMembers.Enabled = (iSelCount = 1)
        TsbRxInfo.Enabled = (iSelCount = 1)
        TsbMMRx.Enabled = (iSelCount = 1)
        ' The views, tables, adapter and command created here are disposed whenever the method
        ' gets past the PnlKingdomKey check.
        If Not IsNothing(thisview) Then
            thisview.Dispose()
        End If
        If Not IsNothing(method2) Then
            method2.Dispose()
        End If
        If Not IsNothing(y1) Then
            y1.Dispose()
        End If
        If Not IsNothing(thisrowcopy2) Then
            thisrowcopy2.Dispose()
        End If
        If Not IsNothing(x1) Then
            x1.Dispose()
        End If
        If Not IsNothing(thisrowcopy) Then
            thisrowcopy.Dispose()
        End If
        If Not IsNothing(OledbDataAdapter1) Then
            OledbDataAdapter1.Dispose()
        End If
        If Not IsNothing(OledbCommand1) Then
            OledbCommand1.Dispose()
        End If
    End Sub

    Private Sub PicSymp_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicSymp.MouseDown
        ' A new FrmXRef is created on every click and disposed in Finally, whether or not it was
        ' shown.
        Dim XRefForm As New FrmXRef

        Dim sAry As Short
        Dim xtime As Single
        Dim i, j, k As Integer
        Dim listmax As Integer
        Dim tempab As Symptom
        Dim ab() As Symptom
        Dim z1 As String
        Dim j1 As Short
        Dim sCntPresent As Integer

        Try

            xtime = PicSymp.ClientRectangle.Height / nLineHt
            listmax = -1
            ' PicSymp_MouseMove sets the Hand cursor only while the pointer is over a link that
            ' has entries; any other cursor sends the click to row selection in the Else branch.
            If System.Windows.Forms.Cursor.Current.Equals(System.Windows.Forms.Cursors.Hand) Then
                ReDim ab(0)

                For i = 0 To asRepList.GetUpperBound(0)
                    If eventArgs.X > asRepList(i).rPosn.Left And eventArgs.X < asRepList(i).rPosn.Right And eventArgs.Y > asRepList(i).rPosn.Top And eventArgs.Y < asRepList(i).rPosn.Bottom Then

                        ' k receives the number of cross-reference entries for the rubric and is
                        ' passed to GetXRef with its lOrdRef; aXRefPtr is read from index 1
                        ' afterwards, so the dialog opens only when its upper bound is above 0.
                        k = asRepXRefData(asRepList(i).nIndex).nEntries

                        GetXRef(ClipSymp(clipindex, asRepList(i).nIndex).lOrdRef, k, asRepXRefData)

                        If UBound(aXRefPtr) > 0 Then

                            With XRefForm
                                .lOrdRef = ClipSymp(clipindex, asRepList(i).nIndex).lOrdRef
                                .sRubric = ClipSymp(clipindex, asRepList(i).nIndex).strRubric
                                .Text = ClipSymp(clipindex, asRepList(i).nIndex).strRubric

                                ' tXRefData is reloaded with LoadXRef only when the quotient of
                                ' lOrdRef by 100000000 differs from nLoadedBook; for lOrdRef
                                ' 312345678 the quotient is 3.
                                If ClipSymp(clipindex, asRepList(i).nIndex).lOrdRef \ 100000000 <> nLoadedBook Then
                                    LoadXRef(ClipSymp(clipindex, asRepList(i).nIndex).lOrdRef \ 100000000, tXRefData)
                                End If
                                ' Each pointer is matched against tXRefData from index 1 by
                                ' nRefNo; the first match adds one list entry and stops the inner
                                ' loop, so a pointer with no match adds nothing.
                                For k = 1 To aXRefPtr.GetUpperBound(0)
                                    For j = 1 To tXRefData.GetUpperBound(0)
                                        If tXRefData(j).nRefNo = aXRefPtr(k) Then
                                            ' GetRepertory receives nSymRef plus one; when the
                                            ' rubric text contains "-1" or "1-", the chapter is
                                            ' read with RepReader and its first rubric containing
                                            ' "overpowering", compared without case, is listed
                                            ' instead, or the original when none is found.
                                            tempab = GetRepertory(tXRefData(j).nSymRef + 1, tXRefData(j).nChapter, True)
                                            If tempab.strRubric.IndexOf("-1") > -1 Or tempab.strRubric.IndexOf("1-") > -1 Then

                                                'look for "overpowering"
                                                sAry = nLoadedChapter
                                                RepReader(tXRefData(j).nChapter, ab, True)
                                                For k1 As Short = 0 To ab.GetUpperBound(0)
                                                    If InStr(ab(k1).strRubric, "overpowering", CompareMethod.Text) > 0 Then
                                                        tempab = ab(k1)
                                                        Exit For
                                                    End If
                                                Next


                                            End If
                                            ' listmax starts at -1, so entries are written from
                                            ' index 0 and asList is resized to hold exactly the
                                            ' entries written so far.
                                            listmax += 1
                                            ReDim Preserve asList(listmax)
                                            z1 = tempab.strRubric
                                            ' The listed name is cut before the first opening
                                            ' parenthesis, so "Head, pain (left)" becomes "Head,
                                            ' pain " with its trailing space, and text without a
                                            ' parenthesis is kept whole.
                                            j1 = z1.IndexOf("(")
                                            If j1 > -1 Then

                                                z1 = z1.Substring(0, j1)


                                            End If
                                            asList(listmax).sName = z1
                                            asList(listmax).nCount = RemCount(tempab)
                                            asList(listmax).lOrdref = tempab.lOrdRef
                                            ' nIndex keeps the tXRefData index so that the
                                            ' dialog's choice, an index into asList, can be mapped
                                            ' back to a chapter and symptom reference below.
                                            asList(listmax).nIndex = j

                                            Exit For
                                        End If
                                    Next

                                Next

                                Cursor.Current = Cursors.Default
                                Me.Refresh()

                                ' The dialog's left edge is 30 pixels right of PicData, and its
                                ' top is the click row scaled from client to outer height of
                                ' PicSymp; if that would pass the bottom of DeskTopRct the j9
                                ' position is used, and a negative result falls back to the click
                                ' Y.
                                j = Me.Left + PicData.Left + 30
                                Dim j8 As Integer = Me.Top + PicData.Top + (((eventArgs.Y + 1) * PicSymp.Height) / PicSymp.ClientRectangle.Height)
                                Dim j9 As Integer = eventArgs.Y + (PicSymp.Height / PicSymp.ClientRectangle.Height + Splitter1.Top) - XRefForm.Height
                                If j8 + XRefForm.Height > DeskTopRct.Height Then j8 = j9
                                If j8 < 0 Then j8 = eventArgs.Y
                                XRefForm.SetBounds(j, j8, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
                                XRefForm.VScroll1.Value = 0
                                ' A scroll bar's highest reachable value is Maximum minus
                                ' LargeChange plus 1, so the list can scroll to listmax - 10; with
                                ' listmax 14 the value runs from 0 to 4, and a listmax of 10 or
                                ' less allows no scrolling.
                                If listmax - 10 > 0 Then
                                    XRefForm.VScroll1.Maximum = listmax - 10 + XRefForm.VScroll1.LargeChange - 1
                                Else
                                    XRefForm.VScroll1.Maximum = 0 + XRefForm.VScroll1.LargeChange - 1
                                End If
                                XRefForm.Command2.Visible = True

                                ' Button1 is placed one Command2 width to the left of Command2.
                                XRefForm.Button1.SetBounds(XRefForm.Command2.Left - XRefForm.Command2.Width, 0, 0, 0, BoundsSpecified.X)
                                ' If ShowDialog throws, the form is shown modeless instead, and
                                ' the checks below then run without waiting for it to close.
                                Try
                                    XRefForm.ShowDialog()
                                Catch
                                    XRefForm.Show()
                                End Try
                                ' The dialog reports one of three outcomes through bCombined,
                                ' bSubstitute and nSelected; a close with none of them
                                ' repertorises again.
                                If XRefForm.bCombined Then 'combine link has been selected

                                    ' Rows after the rubric's row move up one place, which overwrites
                                    ' that row in this clip. When the loop ends, j - 1 is the last row.
                                    For j = asRepList(i).nIndex + 1 To ClipData.GetUpperBound(1)
                                        ClipData(clipindex, j - 1) = ClipData(clipindex, j)
                                        ClipSymp(clipindex, j - 1) = ClipSymp(clipindex, j)
                                    Next
                                    'select remove last item in array if this line is the last line
                                    If j - 1 = ClipSymp.GetUpperBound(1) Then
                                        ' The flag is set when some other clip still has a rubric
                                        ' in the last row, so only this clip's slot is cleared;
                                        ' otherwise both arrays drop that row, which ReDim
                                        ' Preserve allows because it is the last dimension.
                                        Dim clip_empty_should_be_removed As Boolean = False

                                        For l1 As Short = 0 To ClipSymp.GetUpperBound(0)
                                            If Len(ClipSymp(l1, j - 1).strRubric) > 0 And Not l1 = clipindex Then
                                                clip_empty_should_be_removed = True
                                                Exit For
                                            End If
                                        Next
                                        If clip_empty_should_be_removed Then
                                            ClipData(clipindex, j - 1).Clear()
                                            ClipSymp(clipindex, j - 1).Clear()

                                        Else
                                            ReDim Preserve ClipData(ClipData.GetUpperBound(0), ClipData.GetUpperBound(1) - 1)
                                            ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), ClipSymp.GetUpperBound(1) - 1)

                                        End If
                                    Else
                                        ClipData(clipindex, j - 1).Clear()
                                        ClipSymp(clipindex, j - 1).Clear()
                                    End If
                                    ' Repertorise(False) rebuilds the results from the changed
                                    ' clip arrays before the panels are repainted below.
                                    Repertorise(False)

                                ElseIf XRefForm.bSubstitute And XRefForm.nSelected <> -1 Then

                                    ' The clicked row is replaced by the rubric chosen in the
                                    ' dialog, passed as its tXRefData index.
                                    ReplaceRubric(asRepList(i).nIndex, asList(XRefForm.nSelected).nIndex)
                                    Repertorise(False)

                                ElseIf XRefForm.nSelected <> -1 Then
                                    'SELECT RUBRIC JUST LINKED TO in main display
                                    fDRAVIRIO.TabControl2.SelectedIndex = 0
                                    ' fDRAVIRIO's first tab is shown and its tree is searched for
                                    ' the linked rubric's chapter; if TVFindvalue finds no node,
                                    ' the top-level nodes are checked by the ChapterCode in their
                                    ' RepData tags.
                                    Dim hhh As Windows.Forms.TreeNode = TVFindvalue(fDRAVIRIO.TreeView1, tXRefData(asList(XRefForm.nSelected).nIndex).nChapter, "ChapterCode")
                                    If IsNothing(hhh) Then
                                        For k1 As Integer = 0 To fDRAVIRIO.TreeView1.GetNodeCount(False) - 1
                                            If tXRefData(asList(XRefForm.nSelected).nIndex).nChapter = CType(fDRAVIRIO.TreeView1.Nodes(k1).Tag, RepData).ChapterCode Then
                                                fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(k1)
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        fDRAVIRIO.TreeView1.SelectedNode = hhh
                                    End If

                                    ' After the chapter loads, the rubric is fetched again with
                                    ' False as the last argument; with booCompressRubric set the
                                    ' hierarchy view locates it, otherwise the scroll bar is moved
                                    ' to its record.
                                    fDRAVIRIO.LoadData(tXRefData(asList(XRefForm.nSelected).nIndex).nChapter)
                                    fDRAVIRIO.PicDisplay.Refresh()
                                    tempab = GetRepertory(tXRefData(asList(XRefForm.nSelected).nIndex).nSymRef + 1, tXRefData(asList(XRefForm.nSelected).nIndex).nChapter, False)
                                    If booCompressRubric Then
                                        fDRAVIRIO.FindRubricinHierarchXRef(tempab)
                                    Else
                                        ' The search runs only when the stored nSymRef is within
                                        ' the scroll bar's Maximum.
                                        If tXRefData(asList(XRefForm.nSelected).nIndex).nSymRef <= fDRAVIRIO.VScrollBar1.Maximum Then
                                            sCntPresent = tXRefData(asList(XRefForm.nSelected).nIndex).nSymRef
                                            ' Walks back and then forward from the stored position
                                            ' to the first record whose lOrdRef is not below the
                                            ' target, or to an end of the array.
                                            While sCntPresent > 0 AndAlso recSymptom(sCntPresent).lOrdRef > tempab.lOrdRef
                                                sCntPresent -= 1
                                            End While
                                            While sCntPresent < recSymptom.GetUpperBound(0) AndAlso recSymptom(sCntPresent).lOrdRef < tempab.lOrdRef
                                                sCntPresent += 1
                                            End While
                                            ' The found position is applied only when it lies
                                            ' between the scroll bar's Minimum and Maximum
                                            ' inclusive.
                                            If sCntPresent > fDRAVIRIO.VScrollBar1.Minimum - 1 And sCntPresent < fDRAVIRIO.VScrollBar1.Maximum + 1 Then
                                                fDRAVIRIO.VScrollBar1.Value = sCntPresent
                                            End If
                                        End If
                                    End If

                                Else
                                    Repertorise(False)
                                End If

                                PicSymp.Refresh()
                                PicRem.Refresh()
                                PicAna.Refresh()
                                PicData.Refresh()
                                XRefForm.Hide()
                            End With
                        End If
                        Exit For
                    End If
                Next


            Else
                If Not bBgHShow Then
                    ' Rows selected before this click are remembered and every selection is
                    ' cleared, so clicking an unselected row leaves it as the only selection and
                    ' clicking a selected row leaves nothing selected.
                    Dim listcol As New List(Of Integer)
                    For i = 0 To aBnRubSelect.GetUpperBound(0)
                        If aBnRubSelect(i) Then
                            listcol.Add(i)
                        End If
                        aBnRubSelect(i) = False
                    Next
                    For i = 0 To aBnRubSelect.GetUpperBound(0)
                        ' Each row band starts 0.15 of a line below its boundary; with nLineHt 20,
                        ' Y = 25 lies in (23, 43] and picks i = 1, which VScroll1.Value then
                        ' offsets to a list row.
                        If eventArgs.Y <= nLineHt * (i + 1.15) And eventArgs.Y > nLineHt * (i + 0.15) Then
                            picrowindex = i + VScroll1.Value
                            ' The row is toggled only if it exists in aBnRubSelect and was not
                            ' selected before; picrowindex is set even when it is out of range.
                            If i + VScroll1.Value <= aBnRubSelect.GetUpperBound(0) AndAlso Not listcol.Contains(picrowindex) Then
                                aBnRubSelect(i + VScroll1.Value) = Not aBnRubSelect(i + VScroll1.Value)
                            End If
                            Exit For
                        End If
                    Next


                    ' A right click opens the rubric menu and then starts a drag of TxtDrag tagged
                    ' with the clip index; DoDragDrop does not return until that drag ends.
                    If eventArgs.Button = MouseButtons.Right Then

                        CmRubric.Show(CType(eventSender, System.Windows.Forms.Control), New System.Drawing.Point(eventArgs.X, eventArgs.Y))

                        'Use this method to drag and drop the text of the text box
                        TxtDrag.Tag = clipindex
                        ddObject = TxtDrag
                        TxtDrag.DoDragDrop(TxtDrag, DragDropEffects.All)
                    End If


                    ' moving and the down point let PicSymp_MouseMove start a drag once the
                    ' pointer leaves this point, until PicSymp_MouseUp clears moving.
                    moving = True
                    nDownX = eventArgs.X
                    nDownY = eventArgs.Y

                    PicSymp.Refresh()
                    PicData.Refresh()
                End If

            End If

        Catch exc As Exception
            ' Errors from either branch are reported in a message box.
            MsgBox(exc.Message & " in fR.Rubric Show link")

        Finally
            XRefForm.Dispose()
        End Try


    End Sub

    Public Sub PicSymp_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicSymp.MouseMove
        Dim Y As Single = eventArgs.Y

        Dim scalefactor As Single
        Dim k As Short

        Try
            ' Any pending remedy popup is hidden and its timer stopped on every move, so the popup
            ' appears only after the timer runs out with no further movement.
            PicRemPopup.Visible = False
            TmrPopup.Stop()
            ' The link list is built by LoadXRefData when asRepList is Nothing or holds one entry
            ' with no name, and PicSymp is repainted to show it.
            If IsNothing(asRepList) Then
                LoadXRefData()
                PicSymp.Refresh()
            Else
                If IsNothing(asRepList(0).sName) And asRepList.GetUpperBound(0) = 0 Then
                    LoadXRefData()
                    PicSymp.Refresh()
                End If
            End If
            Cursor.Current = Cursors.Arrow

            scalefactor = 1
            Y *= scalefactor
            nPopupValue = 0

            If bShowRxPopUp Then
                If nPopupValue = 0 Then
                    ' The row under the pointer is Int(Y / nLineHt) plus the scroll offset; with
                    ' nLineHt 20, Y = 47 and VScroll1.Value 5 it is row 7, and the popup timer
                    ' starts only when that row exists in ClipSymp.
                    If Int(Y / nLineHt) + VScroll1.Value > -1 And Int(Y / nLineHt) + VScroll1.Value <= ClipSymp.GetUpperBound(1) Then
                        nMseOver = Int(Y / nLineHt) + VScroll1.Value
                        nPopupValue = -1
                        TmrPopup.Start()
                        mseX = eventArgs.X
                        mseY = eventArgs.Y
                    End If

                End If
            End If

            ' TmrXRef is stopped on each move and restarted only inside the rectangle of a link
            ' with entries, so the replayed click comes only after the pointer rests over a link.
            TmrXRef.Enabled = False
            If Not IsNothing(asRepList) Then
                For k = 0 To asRepList.GetUpperBound(0)
                    ' Scanning stops at the first asRepList position beyond the upper bound of
                    ' asRepXRefData.
                    If k > asRepXRefData.GetUpperBound(0) Then Exit For
                    If asRepXRefData(asRepList(k).nIndex).nEntries > 0 And eventArgs.X > asRepList(k).rPosn.Left And eventArgs.X < asRepList(k).rPosn.Right And eventArgs.Y > asRepList(k).rPosn.Top And eventArgs.Y < asRepList(k).rPosn.Bottom Then


                        Cursor.Current = Cursors.Hand

                        TmrXRef.Enabled = True
                        mseX = eventArgs.X
                        mseY = eventArgs.Y

                        Exit For
                    End If
                Next

            End If
            ' The tooltip names the book and chapter of the row under the pointer and is cleared
            ' above or below the rows.
            If Not bBgHShow Then
                If Y < 0 Then
                    ToolTip1.SetToolTip(PicSymp, "")
                ElseIf Int(Y) + VScroll1.Value <= (ClipData.GetUpperBound(1) + 1) * nLineHt Then
                    If Int(Y / nLineHt) + VScroll1.Value >= 0 And Int(Y / nLineHt) + VScroll1.Value <= ClipData.GetUpperBound(1) Then ToolTip1.SetToolTip(PicSymp, ClipData(clipindex, Int(Y / nLineHt) + VScroll1.Value).Book & " " & ClipData(clipindex, Int(Y / nLineHt) + VScroll1.Value).Chapter)
                Else
                    ToolTip1.SetToolTip(PicSymp, "")
                End If
                ' A drag starts when the button went down in PicSymp_MouseDown and the pointer has
                ' since moved; only the first selected row that exists in ClipSymp is dragged.
                If moving = True And (Not (eventArgs.X = nDownX) Or Not (eventArgs.Y = nDownY)) Then
                    For k = 0 To aBnRubSelect.GetUpperBound(0)
                        If aBnRubSelect(k) And k <= ClipSymp.GetUpperBound(1) Then
                            With TxtDrag
                                Using g As System.Drawing.Graphics = Me.CreateGraphics
                                    ' TxtDrag is sized to one and a half times the measured width
                                    ' of the trimmed rubric, carries the row index as text and the
                                    ' clip index as tag, and drops are enabled on PicSymp and
                                    ' fDRAVIRIO.PicDisplay until PicSymp_MouseUp turns them off.
                                    .SetBounds(eventArgs.X, Y, 1.5 * g.MeasureString(ClipSymp(clipindex, k).strRubric.Trim, fFont).Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
                                End Using
                                .Text = CStr(k)
                                .Tag = CStr(clipindex)
                                fDRAVIRIO.PicDisplay.AllowDrop = True
                                PicSymp.AllowDrop = True
                                ddObject = TxtDrag
                                .DoDragDrop(TxtDrag, DragDropEffects.All)
                            End With

                            Exit For
                        End If
                    Next
                End If

            End If

        Catch exc As Exception
        End Try

    End Sub

    Private Sub PicSymp_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicSymp.MouseUp
        ' Releasing the button ends drag mode and turns off the drop targets enabled in
        ' PicSymp_MouseMove.
        moving = False
        PicSymp.AllowDrop = False
        fDRAVIRIO.PicDisplay.AllowDrop = False

    End Sub


    Private Sub PicSymp_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PicSymp.Paint
        ' DrawSymp draws the rubrics of the current clip.
        If Not loading Then DrawSymp(clipindex, eventArgs)

    End Sub

    Private Sub PicSymp_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PicSymp.DragDrop
        ' A completed drop hides the drag box and clears the loading and moving flags, so painting
        ' and new drags resume.
        TxtDrag.Visible = False
        loading = False
        moving = False
    End Sub

    Private Sub PicSymp_Dragenter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PicSymp.DragEnter
        With TxtDrag
            'Ensures that only Text is dragged through. If you were dragging in a listbox or treeview
            'you could use .GetDataPresent(GetType(System.Windows.Forms.ListViewItem))

            If e.Data.GetDataPresent(DataFormats.Text) Then

                ' Text data gets the Copy effect, and anything else is allowed every effect.
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.All
            End If
        End With

    End Sub

    Private Sub TmrXRef_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TmrXRef.Tick

        ' Replays a click at the last hover point. The dialog opens only if Cursor.Current is
        ' still Hand. The timer is switched off before the click is replayed, so it does not
        ' tick while any dialog it opens is shown.
        TmrXRef.Enabled = False
        ' mseX and mseY were stored by PicSymp_MouseMove when it armed the timer; the replayed
        ' event carries the left button and zero clicks.
        PicSymp_MouseDown(PicSymp, New System.Windows.Forms.MouseEventArgs(MouseButtons.Left, 0, mseX, mseY, 0))
    End Sub

End Class
