' Draws a clickable summary of the chosen remedy onto PicRemedy and turns clicks on that drawing
' into navigation. Paint finds the remedy in the Remedies table joined to its classification
' tables. It draws the names, flags, size, state and one text row per classification level, family
' or general it finds. It records each row's Y, code and kind in the shared lngPos array, and the
' tops of the two Materia Medica links in lngPosMM and lngPosMMSrch. MouseMove and MouseDown read
' those positions back to hit-test the pointer, so they only match what the most recent Paint
' drew. A click on a grouping row fills LstFamily with the other remedies in that group, and
' LstFamily_Click jumps to the chosen one in fDRAVIRIO.TreeView3.
Option Compare Text
Imports System.Data.OleDb
Imports System.IO
Public Class UCRemedy

    ''' <summary>
    ''' Shows the hand cursor while the pointer is over a row recorded in lngPos or over either
    ''' Materia Medica link, and the default cursor otherwise. The cursor is reset first, so moving
    ''' off a link restores the arrow.
    ''' </summary>
    Private Sub PicRemedy_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicRemedy.MouseMove
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Try
            Dim l, h As Integer
            ' Row heights are not stored, so each row's band is rebuilt from the Y values. Row 0
            ' uses the text height nTxtHt, a middle row spans to the next row's Y, and the last
            ' row borrows the spacing of rows 1 and 2. For example, rows at Y 40 and 58 give a
            ' band 18 high, and the last row then also gets 18.
            For l = 0 To lngPos.GetUpperBound(0)
                If l = 0 Then
                    h = nTxtHt
                Else
                    If l < lngPos.GetUpperBound(0) Then
                        ' A row that Paint did not fill keeps Y 0, so the difference to it is zero
                        ' or negative and the band falls back to 12 pixels.
                        h = lngPos(l + 1).Y - lngPos(l).Y
                        If h <= 0 Then h = 12
                    Else
                        ' The last row has no next row to measure against, so the gap between rows
                        ' 1 and 2 is used. lngPos must therefore have at least three elements.
                        h = lngPos(2).Y - lngPos(1).Y
                        If h <= 0 Then h = 12
                    End If
                End If
                ' The test uses the row height computed above.
                If e.Y >= lngPos(l).Y And e.Y <= lngPos(l).Y + h Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Hand

                    ' Only the first band that contains the pointer counts. Both ends of a band
                    ' are inclusive, so the boundary pixel between two rows matches the upper row.
                    Exit For
                End If
            Next
            Try
                ' The link bands run from the tops Paint stored down by the heights of the
                ' PicBrowse and PicSearch controls. The empty Catch keeps any failure here out of
                ' the mouse event.
                If e.Y >= lngPosMM And e.Y <= lngPosMM + PicBrowse.Height Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Hand
                Else
                    If e.Y >= lngPosMMSrch And e.Y <= lngPosMMSrch + PicSearch.Height Then
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Hand
                    End If
                End If
            Catch ex As Exception

            End Try
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Handles a click on the summary in two stages. First it hit-tests the rows in lngPos, the
    ''' same way MouseMove does, and acts on the row's kind: it selects the remedy in TreeView3, or
    ''' it lists related remedies and shows an info file. Then it checks the two Materia Medica link
    ''' bands. The Finally block always disposes the data objects and repaints the sender.
    ''' </summary>
    Private Sub PicRemedy_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicRemedy.MouseDown

        Dim i, j, h As Integer
        Dim Node1 As System.Windows.Forms.TreeNode
        Dim dtp As DataTable = Nothing
        Dim dvp As DataView = Nothing
        Dim sSQL As String = ""
        Dim sField As String = ""
        Dim nValue As String = ""
        Dim strHeadg As String = ""
        Dim sDir As String = ""
        Try

            h = lngPos(2).Y - lngPos(1).Y
            If h = 0 Then h = 12
            ' Row links exist only in these two modes. The list and its caption are hidden and
            ' cleared on every click in these modes, so a click anywhere else dismisses the
            ' previous list.
            If nTabCtlIndex = 1 Or (nTabCtlIndex = 5 And srchIndex = 1) Then 'Hyperlink according to mouse/cursor position
                LstFamily.Visible = False
                LstFamily.Items.Clear()
                LblFamily.Text = ""
                ' Bands are built the same way as in MouseMove, so a click registers on exactly
                ' the rows that show the hand cursor.
                For i = 0 To lngPos.GetUpperBound(0)
                    If i = 0 Then
                        h = nTxtHt
                    Else
                        If i < UBound(lngPos) Then
                            h = lngPos(i + 1).Y - lngPos(i).Y
                            If h <= 0 Then h = 12
                        Else
                            h = lngPos(2).Y - lngPos(1).Y
                            If h <= 0 Then h = 12
                        End If
                    End If
                    If e.Y >= lngPos(i).Y And e.Y <= lngPos(i).Y + h Then
                        ' nClassType picks the lookup: 0 is the remedy heading, 1 to 3 are the
                        ' classification levels, 99 is a general, and 4 or more is a family. Case
                        ' 99 comes before Case Is >= 4, so general rows never reach the family
                        ' branch.
                        Select Case lngPos(i).nClassType
                            Case 0 'Remedy
                                strHeadg = lngPos(i).sLongname
                                If IsNothing(strHeadg) Then strHeadg = ""
                                With fDRAVIRIO.TreeView3
                                    ' The remedy is looked up by its long name with a parameter.
                                    ' Sorting by Abbreviation makes row 0 the alphabetically first
                                    ' remedy when several share a long name.
                                    OledbCommand1 = New OleDb.OleDbCommand("SELECT Abbreviation, [Sub-Class 1], [Sub-Class 2], Family_1, Family_2, Long_Name From Remedies WHERE Long_Name= ?;", OledbConnection1)
                                    OledbCommand1.Parameters.AddWithValue("@LongName", strHeadg)
                                    dtp = New DataTable
                                    OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                                    OledbDataAdapter1.Fill(dtp)
                                    dvp = New DataView(dtp)
                                    dvp.Sort = "Abbreviation"

                                    If dvp.Count > 0 Then
                                        ' An empty tree is loaded first, so TVFindvalue has nodes
                                        ' to search by abbreviation.
                                        If fDRAVIRIO.TreeView3.Nodes.Count = 0 Then
                                            fDRAVIRIO.LoadBooks(3, False)
                                        End If
                                        Node1 = TVFindvalue(fDRAVIRIO.TreeView3, CType(dvp.Item(0)("Abbreviation"), String), "Abbrev")
                                        If Not (IsNothing(Node1)) Then
                                            ' Assigning the node that is already selected changes
                                            ' nothing, so Treeview3_ItemClick is called directly
                                            ' to redisplay it. Any other node is simply made the
                                            ' selection.
                                            If .SelectedNode Is Node1 Then
                                                fDRAVIRIO.Treeview3_ItemClick(fDRAVIRIO.TreeView3, New System.Windows.Forms.TreeViewEventArgs(fDRAVIRIO.TreeView3.SelectedNode))
                                            Else
                                                .SelectedNode = Node1
                                            End If
                                        ElseIf Not (IsNothing(.SelectedNode)) Then
                                            fDRAVIRIO.Treeview3_ItemClick(fDRAVIRIO.TreeView3, New System.Windows.Forms.TreeViewEventArgs(fDRAVIRIO.TreeView3.SelectedNode))
                                        End If
                                    End If
                                End With
                                ' Tab page index 2 is paired with nTabCtlIndex 3 here, keeping the
                                ' two in step. The Return below skips the list code, but Finally
                                ' still disposes and repaints.
                                If nTabCtlIndex <> 3 Then
                                    fDRAVIRIO.TabControl2.SelectTab(2)
                                    nTabCtlIndex = 3
                                End If
                                If Me.Visible = True Then Me.Select()
                                Return

                            Case 1
                                ' Reads the classification name column named by sClassText
                                ' together with the code, then filters to this row's code. Column
                                ' 0 of the match becomes the list caption. With no match the
                                ' handler returns and the list stays hidden.
                                OledbCommand1 = New OleDb.OleDbCommand("SELECT [" & sClassText & "], [Class Code] FROM Classifications", OledbConnection1)
                                dtp = New DataTable
                                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                                OledbDataAdapter1.Fill(dtp)
                                dvp = New DataView(dtp)
                                dvp.RowFilter = "[Class Code]=" & lngPos(i).nCodeNo
                                If dvp.Count = 0 Then Return
                                sField = dvp.Item(0)(0)
                                ' The whole Remedies table is loaded. nValue is later applied as
                                ' an in-memory RowFilter to keep only the remedies in this
                                ' classification.
                                sSQL = "SELECT * From Remedies;"
                                nValue = "Classification = " & lngPos(i).nCodeNo
                                ' The info file is looked for under Kingdoms by the localized
                                ' name. If it is missing, the path is rebuilt from the English
                                ' name that GetEnglishString returns for the "Kingdoms" section.
                                sDir = sAppPath & "Kingdoms\" & lngPos(i).sLongname & ".rtf"
                                If System.IO.File.Exists(sDir) = False Then
                                    sDir = sAppPath & "Kingdoms\" & ModLocal.GetEnglishString(lngPos(i).sLongname, "Kingdoms") & ".rtf"
                                End If
                            Case 2
                                ' Same pattern as the classification case, one level down: the Sub
                                ' Class 1 table gives the caption, remedies are filtered on
                                ' [Sub-Class 1], and the file fallback uses the "Sub Class 1"
                                ' section.
                                OledbCommand1 = New OleDb.OleDbCommand("SELECT [" & sSubClass1Name & "], [Sub Class 1 Ref] FROM [Sub Class 1]", OledbConnection1)
                                dtp = New DataTable
                                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                                OledbDataAdapter1.Fill(dtp)
                                dvp = New DataView(dtp)
                                dvp.RowFilter = "[Sub Class 1 Ref]=" & lngPos(i).nCodeNo
                                If dvp.Count = 0 Then Return
                                sField = dvp.Item(0)(0)
                                sSQL = "SELECT * From Remedies;"
                                nValue = "[Sub-Class 1] = " & lngPos(i).nCodeNo
                                sDir = sAppPath & "Kingdoms\" & lngPos(i).sLongname & ".rtf"
                                If System.IO.File.Exists(sDir) = False Then
                                    sDir = sAppPath & "Kingdoms\" & ModLocal.GetEnglishString(lngPos(i).sLongname, "Sub Class 1") & ".rtf"
                                End If
                            Case 3
                                ' Same pattern for the second sub-class level, filtering remedies
                                ' on [Sub-Class 2] and using the "Sub Class 2" section for the
                                ' file fallback.
                                OledbCommand1 = New OleDb.OleDbCommand("SELECT [" & sSubClass2Name & "], [Sub-Class 2 Ref] FROM [Sub Class 2]", OledbConnection1)
                                dtp = New DataTable
                                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                                OledbDataAdapter1.Fill(dtp)
                                dvp = New DataView(dtp)
                                dvp.RowFilter = "[Sub-Class 2 Ref]=" & lngPos(i).nCodeNo
                                If dvp.Count = 0 Then Return
                                sField = dvp.Item(0)(0)
                                sSQL = "SELECT * From Remedies;"
                                nValue = "[Sub-Class 2] = " & lngPos(i).nCodeNo
                                sDir = sAppPath & "Kingdoms\" & lngPos(i).sLongname & ".rtf"
                                If System.IO.File.Exists(sDir) = False Then
                                    sDir = sAppPath & "Kingdoms\" & ModLocal.GetEnglishString(lngPos(i).sLongname, "Sub Class 2") & ".rtf"
                                End If
                            Case 99
                                ' For a general, the caption is set only if the code is found, but
                                ' the remedy filter is built either way. No info path is set, so
                                ' no file is shown.
                                OledbCommand1 = New OleDb.OleDbCommand("SELECT [" & sGeneralsText & "], [Generals Code] FROM Generals", OledbConnection1)
                                dtp = New DataTable
                                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                                OledbDataAdapter1.Fill(dtp)
                                dvp = New DataView(dtp)
                                dvp.RowFilter = "[Generals Code]=" & lngPos(i).nCodeNo
                                If dvp.Count > 0 Then sField = dvp.Item(0)(0)
                                sSQL = "SELECT * From Remedies;"
                                ' A remedy matches if the code sits in any of its five general
                                ' slots. For code 7 the filter reads "General_1 = 7 OR General_2 =
                                ' 7 OR … General_5 = 7".
                                nValue = "General_1 = " & lngPos(i).nCodeNo & " OR General_2 = " & lngPos(i).nCodeNo & " OR General_3 = " & lngPos(i).nCodeNo & " OR General_4 = " & lngPos(i).nCodeNo & " OR General_5 = " & lngPos(i).nCodeNo
                            Case Is >= 4
                                ' Family rows are looked up in Families by code, and their info
                                ' files live in the Families folder rather than Kingdoms.
                                OledbCommand1 = New OleDb.OleDbCommand("SELECT [" & sFamilyText & "], [Family Code] FROM Families", OledbConnection1)
                                dtp = New DataTable
                                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                                OledbDataAdapter1.Fill(dtp)
                                dvp = New DataView(dtp)
                                dvp.RowFilter = "[Family Code]=" & lngPos(i).nCodeNo
                                If dvp.Count > 0 Then
                                    sField = dvp.Item(0)(0)
                                    sSQL = "SELECT * From Remedies;"
                                    ' Families use six slots. For code 7 the filter reads
                                    ' "Family_1 = 7 OR … OR Family_6 = 7".
                                    nValue = "Family_1 = " & lngPos(i).nCodeNo & " OR Family_2 = " & lngPos(i).nCodeNo & " OR Family_3 = " & lngPos(i).nCodeNo & " OR Family_4 = " & lngPos(i).nCodeNo & " OR Family_5 = " & lngPos(i).nCodeNo & " OR Family_6 = " & lngPos(i).nCodeNo
                                    sDir = sAppPath & "Families\" & lngPos(i).sLongname & ".rtf"
                                    If System.IO.File.Exists(sDir) = False Then
                                        sDir = sAppPath & "Families\" & ModLocal.GetEnglishString(lngPos(i).sLongname, "Families") & ".rtf"
                                    End If
                                Else
                                    ' A code that is not in Families is treated exactly like a
                                    ' general: the caption comes from Generals and the filter
                                    ' covers General_1 to General_5.
                                    OledbCommand1 = New OleDb.OleDbCommand("SELECT [" & sGeneralsText & "], [Generals Code] FROM Generals", OledbConnection1)
                                    dtp = New DataTable
                                    OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                                    OledbDataAdapter1.Fill(dtp)
                                    dvp = New DataView(dtp)
                                    dvp.RowFilter = "[Generals Code]=" & lngPos(i).nCodeNo
                                    If dvp.Count > 0 Then sField = dvp.Item(0)(0)
                                    sSQL = "SELECT * From Remedies;"
                                    nValue = "General_1 = " & lngPos(i).nCodeNo & " OR General_2 = " & lngPos(i).nCodeNo & " OR General_3 = " & lngPos(i).nCodeNo & " OR General_4 = " & lngPos(i).nCodeNo & " OR General_5 = " & lngPos(i).nCodeNo
                                End If
                        End Select
                        ' Only the branches that built a path show an info file, that is the three
                        ' classification levels and the families.
                        If sDir.Length > 0 Then ShowFamKingInfo(sDir)
                        ' Codes of 1 or less produce no list; the list is hidden and its caption
                        ' cleared instead.
                        If lngPos(i).nCodeNo > 1 Then
                            OledbCommand1 = New OleDb.OleDbCommand(sSQL, OledbConnection1)
                            dtp = New DataTable
                            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(dtp)
                            dvp = New DataView(dtp)
                            dvp.RowFilter = nValue
                            dvp.Sort = "Abbreviation"
                            If dvp.Count > 0 Then
                                With dvp
                                    For j = 0 To .Count - 1
                                        ' The remedy equal to fDRAVIRIO.searchHyper is left out of
                                        ' the list, compared in lower case so the case does not
                                        ' matter.
                                        If CType(.Item(j)("Abbreviation"), String).ToLower <> fDRAVIRIO.searchHyper.ToLower Then
                                            LstFamily.Items.Add(.Item(j)("Abbreviation"))
                                        End If
                                    Next
                                End With
                            End If
                            With LstFamily
                                ' The list is sized to fit every item, but in a portrait control
                                ' it is capped at a quarter of the height. For example, 10 items
                                ' at nTxtHt 15 want 150. If the control is 400 high and narrower
                                ' than that, 400 < 600, so the height becomes 100.
                                h = .Items.Count * nTxtHt
                                If (sender.Height < 4 * h) And (sender.height > sender.width) Then h = sender.Height \ 4
                                .Height = h
                                .Visible = True
                                LblFamily.Text = sField
                            End With
                        Else
                            LstFamily.Visible = False
                            LblFamily.Text = ""
                        End If
                        ' Only the first row that matches the click is handled.
                        Exit For
                    End If
                Next
            End If
            ' The link bands are checked after the row handling, whether or not a row matched. The
            ' browse link opens MatMedLink in tabs 1, 3 and 5.
            Dim arrTitle(0) As String 'Used only as a parameter in the call to MMRepRemedySearch()
            h = 50
            If (nTabCtlIndex = 1 And e.Y >= lngPosMM) And e.Y <= lngPosMM + PicBrowse.Height Then '	 Materia medica = browse page
                MatMedLink()
            ElseIf (nTabCtlIndex = 3 Or nTabCtlIndex = 5) And (e.Y >= lngPosMM) And e.Y <= lngPosMM + PicBrowse.Height Then
                MatMedLink()
            ElseIf (e.Y >= lngPosMMSrch) And e.Y <= lngPosMMSrch + PicSearch.Height Then '	 Materia medica = search page
                If nTabCtlIndex = 1 Then
                    For i = 0 To recSymptom.GetUpperBound(0)
                        If recSymptom(i).bHighlight = True Then
                            strHeadg = recSymptom(i).strRubric
                            ' Everything from "(" followed by sSee onward is cut off. InStr is
                            ' 1-based, so if that text starts at position 10, Substring(0, 9)
                            ' keeps the first nine characters, including any space before the
                            ' bracket.
                            If InStr(1, strHeadg, "(" & sSee, CompareMethod.Text) > 0 Then strHeadg = strHeadg.Substring(0, InStr(1, strHeadg, "(" & sSee, CompareMethod.Text) - 1)
                            arrTitle(0) = lngPos(0).sAbb
                            ' The heading remedy's abbreviation goes in as the only title. The
                            ' horizontal position is the desktop width minus 420 minus this
                            ' control's width, and the vertical position is the click's Y.
                            fDRAVIRIO.MMRepRemedySearch(strHeadg, arrTitle, DeskTopRct.Width - 420 - Me.Width, e.Y)
                            Exit For
                        End If
                    Next
                    ' A loop that ran to the end without Exit For leaves i one past the upper
                    ' bound, which means no rubric was highlighted. Only the tab 1 path shows this
                    ' message.
                    If i > recSymptom.GetUpperBound(0) Then
                        MessageBox.Show(ModLocal.GetLocalString("You must highlight a rubric and a remedy to perform a Materia Medica search."), Application.ProductName, MessageBoxButtons.OK)
                    End If
                ElseIf nTabCtlIndex = 5 And srchIndex = 1 Then
                    For i = 0 To SrchSymp.GetUpperBound(0)
                        If SrchSymp(i).bHighlight = True Then
                            strHeadg = SrchSymp(i).strRubric
                            If InStr(1, strHeadg, "(" & sSee, CompareMethod.Text) > 0 Then strHeadg = strHeadg.Substring(0, InStr(1, strHeadg, "(" & sSee, CompareMethod.Text) - 1)
                            arrTitle(0) = lngPos(0).sAbb
                            fDRAVIRIO.MMRepRemedySearch(strHeadg, arrTitle, fDRAVIRIO.Panel1.Left, e.Y)
                            Exit For
                        End If
                    Next
                End If
            End If
        Finally
            ' Only the view, table, adapter and command assigned last are disposed here.
            ' OledbCommand1 and OledbDataAdapter1 are shared fields that every lookup reassigns.
            If Not (IsNothing(dvp)) Then
                dvp.Dispose()
            End If
            If Not (IsNothing(dtp)) Then
                dtp.Dispose()
            End If
            If Not (IsNothing(OledbDataAdapter1)) Then
                OledbDataAdapter1.Dispose()
            End If
            If Not (IsNothing(OledbCommand1)) Then
                OledbCommand1.Dispose()
            End If
            ' The repaint reruns Paint, which in the summary modes rebuilds lngPos and the link
            ' positions from the current remedy.
            sender.refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Draws one of three layouts. Tab 1, and tab 5 with srchIndex 1, get the full summary with
    ''' hyperlink rows. Tab 3, and tab 5 with srchIndex 3, get only a single heading line. Every
    ''' other mode draws nothing. Each layout also rewrites the positions that the mouse handlers
    ''' read.
    ''' </summary>
    Private Sub PicRemedy_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicRemedy.Paint
        Dim i, j, h As Integer
        Dim strBody As String = ""
        Dim sSQL As String = ""
        Dim strGenus As String = ""
        Dim strSpecies As String = ""
        Dim drsGen, drsFam As DataTable
        Dim dvsFam As DataView = Nothing
        Dim dvsGen As DataView = Nothing
        Dim dvrGen As DataView = Nothing
        Dim drfr As DataView = Nothing
        Dim drs As DataTable = Nothing
        Dim drfp As DataTable = Nothing
        Dim r As System.Drawing.RectangleF
        If nTabCtlIndex = 1 Or (nTabCtlIndex = 5 And srchIndex = 1) Then
            Try
                ' One brush is kept in bBr and recoloured on each paint rather than created anew.
                If IsNothing(bBr) Then
                    bBr = New SolidBrush(Color.Black)
                Else
                    bBr.Color = Color.Black
                End If
                ' Generals and Families are loaded whole and sorted by code, so DataView.Find can
                ' turn each slot's code into a name in the row loop below.
                OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Generals;", OledbConnection1)
                drsGen = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(drsGen)
                dvsGen = New DataView(drsGen)
                dvsGen.Sort = "[Generals Code]"
                OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Families;", OledbConnection1)
                drsFam = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(drsFam)
                dvsFam = New DataView(drsFam)
                dvsFam.Sort = "[Family Code]"
                If IsNothing(arrRLink) = False Then
                    Dim [Rem] As Drug
                    With fDRAVIRIO
                        ' An index outside arrRLink ends the paint before anything is drawn;
                        ' Finally still disposes what was loaded.
                        If .narrRSelIndex > arrRLink.Count - 1 Or fDRAVIRIO.narrRSelIndex < 0 Then Return
                        ' The abbreviation of the remedy to show comes from the selected arrRLink
                        ' entry's hypertext, read into strBody.
                        With CType(arrRLink(.narrRSelIndex), Hyper)
                            i = .AuthorCode
                        End With
                        With CType(arrRLink(.narrRSelIndex), Hyper)
                            strBody = .hypertext
                        End With
                        Try
                            With CType(arrRLink(.narrRSelIndex), Hyper)
                                [Rem] = .dRem
                            End With
                        Catch
                            [Rem] = Nothing
                        End Try
                    End With
                End If

                ' ReDim without Preserve clears every row. Index 0 is the heading; indexes 1 to 3
                ' + nCntFamilies + nCntGenerals are filled by the loop below, which stops one
                ' short of the upper bound.
                ReDim lngPos(4 + nCntFamilies + nCntGenerals)
                sSQL = "SELECT Remedies.*, Classifications.*, [Sub Class 1].*, [Sub Class 2].*"
                ' The RIGHT JOINs keep every remedy even when a classification or sub-class code
                ' has no match. The joined columns are then DBNull, which is why each one is
                ' tested before use.
                sSQL = sSQL & " FROM ([Sub Class 2] RIGHT JOIN ([Sub Class 1] RIGHT JOIN (Classifications RIGHT JOIN Remedies ON Classifications.[Class Code] = Remedies.Classification) ON [Sub Class 1].[Sub Class 1 Ref] = Remedies.[Sub-Class 1]) ON [Sub Class 2].[Sub-Class 2 Ref] = Remedies.[Sub-Class 2])"
                OledbCommand1 = New OleDb.OleDbCommand(sSQL, OledbConnection1)
                drs = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(drs)
                dvrGen = New DataView(drs)
                ' Apostrophes are doubled for DataView expression syntax, so an abbreviation O'x
                ' becomes the filter Abbreviation='O''x'.
                dvrGen.RowFilter = "Abbreviation='" & Replace(strBody, "'", "''") & "'"
                If dvrGen.Count > 0 Then
                    SetColorFont(18, fntStd(18).Bold, fntStd(18).Italic, True)
                    bBr.Color = Color.Blue
                    ' Row 0 is the remedy heading at Y 0 with kind 0, which MouseDown treats as a
                    ' link that selects the remedy in the tree.
                    lngPos(0).Y = 0
                    lngPos(0).sLongname = NulltoBlank(dvrGen.Item(0)("Long_Name"))
                    lngPos(0).sCommonname = NulltoBlank(dvrGen.Item(0)("Common Name"))
                    lngPos(0).sAbb = UpperLower(CType(dvrGen.Item(0)("Abbreviation"), String))
                    lngPos(0).nClassType = 0
                    r.X = 0
                    r.Y = 0
                    r.Width = PicRemedy.Width - 5
                    r.Height = 50

                    If IsDBNull(dvrGen.Item(0)("Long_Name")) Then
                        strBody = ""
                    Else
                        strBody = dvrGen.Item(0)("Long_Name")
                    End If
                    ' After the long name is drawn, r.Y moves down by GetPrintLimit's Y, so the
                    ' next line starts below it.
                    r.Height = GetPrintLimit(strBody, fFont, r, e.Graphics).Y + fFont.Height
                    e.Graphics.DrawString(strBody, fFont, bBr, r)
                    If strBody.Length > 0 Then
                        r.Y = r.Y + GetPrintLimit(strBody, fFont, r, e.Graphics).Y
                    End If
                    If r.Height = 0 Then r.Height = 10
                    SetColorFont(19, False, False, False)

                    ' The common name is drawn only when it is present, one font height below the
                    ' current top.
                    If Not IsDBNull(dvrGen.Item(0)("Common Name")) Then
                        r.X = 0
                        r.Y = r.Top + fFont.Height
                        r.Width = PicRemedy.Width - 5
                        strBody = dvrGen.Item(0)("Common Name")
                        r.Height = e.Graphics.MeasureString(strBody, fFont, r.Width).Height
                        e.Graphics.DrawString(strBody, fFont, bBr, r)
                        If r.Height = 0 Then r.Height = 10
                    End If
                    SetColorFont(19, True, False, False)
                    r.X = 0
                    r.Y = r.Bottom + 2
                    r.Width = PicRemedy.Width - 5
                    strBody = ModLocal.LocGetStr(ModLocal.ELocGuruStringID.HardCode33_str) & ": "
                    r.Height = e.Graphics.MeasureString(strBody, fFont, r.Width).Height
                    e.Graphics.DrawString(strBody, fFont, bBr, r)
                    If r.Height = 0 Then r.Height = 10
                    SetColorFont(19, False, False, False)
                    ' Columns 5 to 10 of the joined table are read by position as flags. Each true
                    ' one is printed under its translated column name, so the column order of the
                    ' query result matters here.
                    For i = 5 To 10
                        If dvrGen.Item(0)(i) = True Then
                            strBody = FieldNameTranslate(drs.Columns(i).ColumnName)
                            r.X = 2
                            r.Y = r.Bottom
                            r.Width = PicRemedy.Width - 5

                            r.Height = e.Graphics.MeasureString(strBody, fFont, r.Width).Height
                            e.Graphics.DrawString(strBody, fFont, bBr, r)
                            If strBody.Length > 0 Then
                                r.Y = r.Y + GetPrintLimit(strBody, fFont, r, e.Graphics).Y
                            End If
                            r.Width = PicRemedy.Width - 5 - r.Left

                            ' Drawing the single space and moving r.Y by its printed extent pushes
                            ' the layout down one more line.
                            strBody = " "
                            r.Height = e.Graphics.MeasureString(strBody, fFont, r.Width).Height
                            e.Graphics.DrawString(strBody, fFont, bBr, r)
                            If strBody.Length > 0 Then
                                r.Y = r.Y + GetPrintLimit(strBody, fFont, r, e.Graphics).Y
                            End If

                            If r.Height = 0 Then r.Height = 10
                        End If
                    Next
                    SetColorFont(19, True, False, False)
                    r.X = 0
                    r.Y = r.Top + fFont.Height + 2
                    r.Width = PicRemedy.Width - 5
                    strBody = ModLocal.LocGetStr(ModLocal.ELocGuruStringID.HardCode34_str) & ": "
                    r.Height = e.Graphics.MeasureString(strBody, fFont, r.Width).Height
                    e.Graphics.DrawString(strBody, fFont, bBr, r)
                    If strBody.Length > 0 Then
                        r.Y = r.Y + GetPrintLimit(strBody, fFont, r, e.Graphics).Y
                    End If
                    If r.Height = 0 Then r.Height = 10
                    ' The size label comes from the Sizes table through GetFieldString and is
                    ' drawn only when it is not empty.
                    strBody = GetFieldString("Type Code", dvrGen.Item(0)("Size"), "Sizes", sSizeTypeText)
                    If Len(strBody) > 0 Then
                        SetColorFont(19, fntStd(18).Bold, False, False)
                        r.X = 0
                        r.Y = r.Top + fFont.Height + 2
                        r.Width = PicRemedy.Width - 5
                        r.Height = e.Graphics.MeasureString(strBody, fFont, r.Width).Height
                        e.Graphics.DrawString(strBody, fFont, bBr, r)
                        If r.Height = 0 Then r.Height = 10
                    End If
                    SetColorFont(19, True, False, False)
                    r.X = 0
                    r.Y = r.Bottom + 2
                    r.Width = PicRemedy.Width - 5
                    strBody = ModLocal.LocGetStr(ModLocal.ELocGuruStringID.Feature24_str) & ": "
                    r.Height = e.Graphics.MeasureString(strBody, fFont, r.Width).Height
                    e.Graphics.DrawString(strBody, fFont, bBr, r)
                    If r.Height = 0 Then r.Height = 10
                    ' The state line is skipped entirely when StateType is null.
                    If Not IsDBNull(dvrGen.Item(0)("StateType")) Then
                        strBody = GetFieldString("StateType", dvrGen.Item(0)("StateType"), "States", sStateTypeText)
                        If Len(strBody) > 0 Then
                            SetColorFont(19, fntStd(18).Bold, False, False)
                            r.X = 0
                            r.Y = r.Bottom + 4
                            r.Width = PicRemedy.Width - 5
                            r.Height = 50
                            e.Graphics.DrawString(strBody, fFont, bBr, r)
                            If strBody.Length > 0 Then
                                r.Y = r.Y + GetPrintLimit(strBody, fFont, r, e.Graphics).Y
                            End If
                            If r.Height = 0 Then r.Height = 10
                        End If
                    End If
                    ' Grouping rows are drawn in the blue link colour. Each row's text starts one
                    ' font height plus 2 below the previous top.
                    r.Y = r.Top + 5
                    SetColorFont(19, False, False, True)
                    bBr.Color = Color.Blue
                    For i = 1 To UBound(lngPos) - 1
                        ' Assigning 0 makes strGenus "0", which forces at least one pass of the Do
                        ' loop.
                        strGenus = 0
                        ' The loop keeps stepping j until it reaches a slot holding a code above
                        ' 1, and j carries on from row to row. Slots 1 to 3 are the classification
                        ' levels, 4 to 3 + nCntFamilies are Family_1 onward, and the generals
                        ' follow. With 6 families and 5 generals, j 4 to 9 read Family_1 to
                        ' Family_6 and j 10 to 14 read General_1 to General_5.
                        Do While Val(strGenus) <= 1
                            Select Case j
                                Case 1
                                    If Not IsDBNull(dvrGen.Item(0)(sClassText)) Then
                                        strSpecies = dvrGen.Item(0)(sClassText)
                                    Else
                                        strSpecies = ""
                                    End If
                                    If Not IsDBNull(dvrGen.Item(0)("Classification")) Then
                                        strGenus = dvrGen.Item(0)("Classification")
                                    Else
                                        strGenus = ""
                                    End If
                                Case 2
                                    If Not IsDBNull(dvrGen.Item(0)(sSubClass1Name)) Then
                                        strSpecies = dvrGen.Item(0)(sSubClass1Name)
                                    Else
                                        strSpecies = ""
                                    End If
                                    If Not IsDBNull(dvrGen.Item(0)("Sub-Class 1")) Then
                                        strGenus = dvrGen.Item(0)("Sub-Class 1")
                                    Else
                                        strGenus = ""
                                    End If
                                Case 3
                                    If Not IsDBNull(dvrGen.Item(0)(sSubClass2Name)) Then
                                        strSpecies = dvrGen.Item(0)(sSubClass2Name)
                                    Else
                                        strSpecies = ""
                                    End If
                                    If Not IsDBNull(dvrGen.Item(0)("Sub-Class 2")) Then
                                        strGenus = dvrGen.Item(0)("Sub-Class 2")
                                    Else
                                        strGenus = ""
                                    End If
                                Case 4 To 3 + nCntFamilies
                                    If Not IsDBNull(dvrGen.Item(0)("Family_" & j - 3)) Then
                                        h = dvsFam.Find(dvrGen.Item(0)("Family_" & j - 3))
                                        If h > -1 Then
                                            If Not IsDBNull(dvsFam.Item(h)(sFamilyText)) Then
                                                strSpecies = dvsFam.Item(h)(sFamilyText)
                                            Else
                                                strSpecies = ""
                                            End If
                                        End If
                                        strGenus = dvrGen.Item(0)("Family_" & j - 3)
                                    End If
                                Case 4 + nCntFamilies To 3 + nCntFamilies + nCntGenerals
                                    If Not IsDBNull(dvrGen.Item(0)("General_" & j - (3 + nCntFamilies))) Then
                                        h = dvsGen.Find(dvrGen.Item(0)("General_" & j - (3 + nCntFamilies)))
                                        If h > -1 Then
                                            If Not IsDBNull(dvsGen.Item(h)(sGeneralsText)) Then
                                                strSpecies = dvsGen.Item(h)(sGeneralsText)
                                            Else
                                                strSpecies = ""
                                            End If
                                        End If
                                        strGenus = dvrGen.Item(0)("General_" & j - (3 + nCntFamilies))
                                        ' Rows from the general slots are marked 99, so the kind
                                        ' assignment below keeps them apart from families.
                                        lngPos(i).nClassType = 99
                                    End If
                            End Select
                            j = j + 1
                            ' Once j passes 20, Exit For ends the whole row loop, not just the Do
                            ' loop, so no further rows are recorded.
                            If j > 20 Then Exit For
                        Loop
                        ' A row is recorded only when a name was found. Its stored Y is computed
                        ' the same way as the Y it is drawn at, and that match is what the hit
                        ' tests rely on.
                        If Len(strSpecies) > 0 Then
                            lngPos(i).Y = r.Top + fFont.Height + 2
                            lngPos(i).sLongname = strSpecies
                            lngPos(i).nCodeNo = CInt(strGenus)
                            ' j has already been incremented, so j - 1 is the slot that matched.
                            ' Slots 1 to 3 give kinds 1 to 3, slot 4 gives 4, and later slots
                            ' become 4 unless they were already marked 99.
                            Select Case j - 1
                                Case 0 To 4
                                    lngPos(i).nClassType = j - 1
                                Case Else
                                    If lngPos(i).nClassType <> 99 Then
                                        lngPos(i).nClassType = 4
                                    End If
                            End Select
                            r.X = 0
                            r.Y = r.Top + fFont.Height + 2
                            r.Width = PicRemedy.Width - 5
                            r.Height = 50
                            strBody = strSpecies
                            e.Graphics.DrawString(strBody, fFont, bBr, r)
                            If strBody.Length > 0 Then
                                r.Y = r.Y + GetPrintLimit(strBody, fFont, r, e.Graphics).Y
                            End If
                            If r.Height = 0 Then r.Height = 10
                        End If
                    Next
                    Dim img As Image
                    img = PicBrowse.Image
                    ' Without an image in PicBrowse, the browse link is drawn as localized text.
                    ' Either way its top is stored in lngPosMM for the mouse handlers.
                    If IsNothing(img) Then
                        r.X = 0
                        r.Y = r.Top + fFont.Height + 2
                        r.Width = PicRemedy.Width - 5
                        r.Height = 50
                        lngPosMM = r.Top
                        strBody = "MM - " & LocGetStr(ELocGuruStringID.Hardcode167_str)
                        e.Graphics.DrawString(strBody, fFont, bBr, r)
                        If strBody.Length > 0 Then
                            r.Y = r.Y + GetPrintLimit(strBody, fFont, r, e.Graphics).Y
                        End If
                        If r.Height = 0 Then r.Height = 10

                    Else
                        r.X = 0
                        ' The browse image is placed two font heights below the current top, drawn
                        ' at its own size.
                        r.Y = r.Top + fFont.Height * 2
                        r.Width = img.Width
                        r.Height = img.Height
                        lngPosMM = r.Top
                        e.Graphics.DrawImage(img, r)
                    End If
                    img = PicSearch.Image
                    ' The search link follows the same pattern: text when PicSearch has no image,
                    ' otherwise the image 60 pixels lower. Its top goes to lngPosMMSrch.
                    If IsNothing(img) Then
                        r.X = 0
                        r.Y = r.Top + fFont.Height + 2
                        r.Width = PicRemedy.Width - 5
                        r.Height = 50
                        lngPosMMSrch = r.Top
                        strBody = "MM - " & LocGetStr(ELocGuruStringID.Hardcode166_str)
                        e.Graphics.DrawString(strBody, fFont, bBr, r)
                    Else
                        r.X = 0
                        r.Y = r.Top + 60
                        r.Width = img.Width
                        r.Height = img.Height
                        lngPosMMSrch = r.Top
                        e.Graphics.DrawImage(img, r)
                    End If
                    ' The heading height is measured from whatever strBody holds at this point.
                    lngPos(0).H = e.Graphics.MeasureString(strBody, fFont, r.Width).Height
                End If
            Catch ex As Exception
            Finally
                If Not (IsNothing(dvsFam)) Then
                    dvsFam.Dispose()
                End If
                If Not (IsNothing(drsFam)) Then
                    drsFam.Dispose()
                End If
                If Not (IsNothing(dvsGen)) Then
                    dvsGen.Dispose()
                End If
                If Not (IsNothing(drsGen)) Then
                    drsGen.Dispose()
                End If
                If Not (IsNothing(dvrGen)) Then
                    dvrGen.Dispose()
                End If
                If Not (IsNothing(drs)) Then
                    drs.Dispose()
                End If
                If Not (IsNothing(drfr)) Then
                    drfr.Dispose()
                End If
                If Not (IsNothing(drfp)) Then
                    drfp.Dispose()
                End If
                If Not (IsNothing(OledbDataAdapter1)) Then
                    OledbDataAdapter1.Dispose()
                End If
                If Not (IsNothing(OledbCommand1)) Then
                    OledbCommand1.Dispose()
                End If
            End Try
            ' Once painting is done, SetKeyPreview is called if fDRAVIRIO.PnlExplorer holds the
            ' focus.
            If fDRAVIRIO.ActiveControl Is fDRAVIRIO.PnlExplorer Then fDRAVIRIO.SetKeyPreview()
        ElseIf nTabCtlIndex = 3 Then
            Try
                ' In tab 3 only lngPos(0) is rewritten, from the remedy selected in TreeView3; the
                ' other rows keep their earlier contents. MouseDown reads those rows only in the
                ' summary modes.
                If IsNothing(fDRAVIRIO.TreeView3.SelectedNode) = False Then
                    sRemed = fDRAVIRIO.TreeView3.SelectedNode.Text
                    sSQL = "SELECT Remedies.* FROM Remedies WHERE Abbreviation=?;"
                    OledbCommand1 = New OleDb.OleDbCommand(sSQL, OledbConnection1)
                    OledbCommand1.Parameters.AddWithValue("@Abbreviation", sRemed)
                    drs = New DataTable
                    OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(drs)
                    dvrGen = New DataView(drs)
                    ' With lngPosMM at 0, the browse-link band starts at the top, so a click on
                    ' this heading in tab 3 calls MatMedLink.
                    lngPosMM = 0
                    lngPos(0).nCodeNo = 0
                    lngPos(0).sAbb = sRemed
                    lngPos(0).Y = lngPosMM
                    If dvrGen.Count > 0 Then
                        lngPos(0).sLongname = NulltoBlank(dvrGen.Item(0)("Long_Name"))
                        lngPos(0).sCommonname = NulltoBlank(dvrGen.Item(0)("Common Name"))
                    Else
                        lngPos(0).sLongname = ""
                        lngPos(0).sCommonname = ""
                    End If
                    SetColorFont(19, False, False, True)
                    bBr.Color = Color.Blue
                    r.X = 0
                    r.Y = 0
                    r.Width = PicRemedy.Width - 5
                    strBody = ModLocal.LocGetStr(ModLocal.ELocGuruStringID.HardCode32_str)
                    r.Height = e.Graphics.MeasureString(strBody, fFont, r.Width).Height
                    e.Graphics.DrawString(strBody, fFont, bBr, r)
                    lngPos(0).H = e.Graphics.MeasureString(strBody, fFont, r.Width).Height
                End If
            Catch ex As Exception
            Finally
                If Not (IsNothing(dvrGen)) Then
                    dvrGen.Dispose()
                End If
                If Not (IsNothing(drs)) Then
                    drs.Dispose()
                End If
                If Not (IsNothing(OledbDataAdapter1)) Then
                    OledbDataAdapter1.Dispose()
                End If
                If Not (IsNothing(OledbCommand1)) Then
                    OledbCommand1.Dispose()
                End If
            End Try
        ElseIf nTabCtlIndex = 5 And srchIndex = 3 Then
            Try
                ' Same heading-only layout for tab 5 with srchIndex 3, taken from TreeView5. It
                ' exits when that tree has no top-level nodes.
                If fDRAVIRIO.TreeView5.GetNodeCount(False) < 1 Then Exit Sub
                sRemed = fDRAVIRIO.TreeView5.SelectedNode.Text
                sSQL = "SELECT Remedies.* FROM Remedies WHERE Abbreviation=?;"
                OledbCommand1 = New OleDb.OleDbCommand(sSQL, OledbConnection1)
                OledbCommand1.Parameters.AddWithValue("@Abbreviation", sRemed)
                drs = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(drs)
                dvrGen = New DataView(drs)
                lngPosMM = 0
                lngPos(0).nCodeNo = 0
                lngPos(0).sAbb = sRemed
                lngPos(0).Y = lngPosMM
                If dvrGen.Count > 0 Then
                    lngPos(0).sLongname = NulltoBlank(dvrGen.Item(0)("Long_Name"))
                    lngPos(0).sCommonname = NulltoBlank(dvrGen.Item(0)("Common Name"))
                Else
                    lngPos(0).sLongname = ""
                    lngPos(0).sCommonname = ""
                End If
                SetColorFont(19, False, False, True)
                bBr.Color = Color.Blue
                r.X = 0
                r.Y = 0
                r.Width = PicRemedy.Width - 5
                r.Height = 50
                strBody = ModLocal.LocGetStr(ModLocal.ELocGuruStringID.HardCode32_str)
                e.Graphics.DrawString(strBody, fFont, bBr, r)
                lngPos(0).H = e.Graphics.MeasureString(strBody, fFont, r.Width).Height
            Catch ex As Exception
            Finally
                If Not (IsNothing(dvrGen)) Then
                    dvrGen.Dispose()
                End If
                If Not (IsNothing(drs)) Then
                    drs.Dispose()
                End If
                If Not (IsNothing(OledbDataAdapter1)) Then
                    OledbDataAdapter1.Dispose()
                End If
                If Not (IsNothing(OledbCommand1)) Then
                    OledbCommand1.Dispose()
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' A landscape control places the caption at the top right with the list below it, filling the
    ''' rest of the height. A portrait control docks both to the bottom. Dock is cleared first so
    ''' the manual Top and Left values take effect.
    ''' </summary>
    Friend Sub UCRemedy_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If sender.height < sender.width Then
            With Me.LblFamily
                .Dock = DockStyle.None
                .Top = 0
                .Left = sender.width - .Width
            End With
            With Me.LstFamily
                .Dock = DockStyle.None
                .Left = sender.width - .Width
                ' For example, a control 300 high with a caption 20 high gives the list 280.
                .Height = sender.height - Me.LblFamily.Height
                .Top = Me.LblFamily.Height
            End With
        Else
            Me.LstFamily.Dock = DockStyle.Bottom
            Me.LblFamily.Dock = DockStyle.Bottom

        End If
    End Sub

    ''' <summary>
    ''' Opens the remedy chosen in LstFamily in TreeView3 and switches to that tab, mirroring the
    ''' remedy-row branch of MouseDown.
    ''' </summary>
    Private Sub LstFamily_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstFamily.Click
        ' SelectedIndex is -1 when the click selects no item.
        If LstFamily.SelectedIndex = -1 Then Return
        Dim nCurrentlySelectedIndex As String
        ' List items are the abbreviations that MouseDown added, so the chosen one can be searched
        ' for directly under "Abbrev".
        nCurrentlySelectedIndex = LstFamily.Items(LstFamily.SelectedIndex)
        ' FilterTree and SetDisplay run before the lookup, so the node search sees the tree as
        ' those calls leave it.
        fDRAVIRIO.FilterTree(3, 0)
        fDRAVIRIO.SetDisplay(3)
        With fDRAVIRIO.TreeView3
            Dim Node1 As System.Windows.Forms.TreeNode = TVFindvalue(fDRAVIRIO.TreeView3, nCurrentlySelectedIndex, "Abbrev")
            If Not (IsNothing(Node1)) Then
                ' Reassigning the selected node changes nothing, so Treeview3_ItemClick is called
                ' directly instead.
                If .SelectedNode Is Node1 Then
                    fDRAVIRIO.Treeview3_ItemClick(fDRAVIRIO.TreeView3, New System.Windows.Forms.TreeViewEventArgs(fDRAVIRIO.TreeView3.SelectedNode))
                Else
                    .SelectedNode = Node1
                End If
            ElseIf Not (IsNothing(.SelectedNode)) Then
                fDRAVIRIO.Treeview3_ItemClick(fDRAVIRIO.TreeView3, New System.Windows.Forms.TreeViewEventArgs(fDRAVIRIO.TreeView3.SelectedNode))
            End If
        End With
        ' Keeps nTabCtlIndex at 3 in step with tab page index 2, as MouseDown does.
        If nTabCtlIndex <> 3 Then
            fDRAVIRIO.TabControl2.SelectTab(2)
            nTabCtlIndex = 3
        End If
    End Sub
End Class
