' Fills the options form from stored settings when it loads, and releases drawing resources and
' repaints the main window's wizard picture when it closes. The load handler localizes captions
' and sorts the sample-label controls into four arrays keyed by their name suffix. It then reads
' the Books table three times to fill the repertory and two materia medica book lists. Each list
' shows either table display order or a saved order, with saved exclusions in a second list. Last
' it copies the global weights, fonts, colours, noise words and flags into the controls and clears
' every dirty flag. Any exception stops the load silently, and the Finally block disposes the last
' data objects.
#Region "Imports"

Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.DataColumn
Imports System.Data.DataTable
Imports System.Data.DataRow
Imports System.Data.DataView
Imports System.Data.DataRowState
Imports System.Data.OleDb
Imports System.Data.OleDb.OleDbType

#End Region

Partial Friend Class FrmOptions
	Inherits System.Windows.Forms.Form

    Private Sub FrmOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i, j, k, h, n, nOptPage, nIdx, nNoise As Integer
        Dim c As Control
        Dim dt As DataTable = Nothing
        Dim dv As DataView = Nothing
        Dim dr As DataRowView
        Dim drs() As DataRowView
        Dim asNoise As System.Collections.ArrayList
        
        Try
            SetLocalText(Me)

            ChkUseOriginalOrder.Text = GetLocalString(ChkUseOriginalOrder.Text)
            ChkMMSrchOrder.Text = GetLocalString(ChkMMSrchOrder.Text)
            ChkMMBrOrder.Text = GetLocalString(ChkMMBrOrder.Text)
            ChkNoApplyNoise.Text = GetLocalString(ChkNoApplyNoise.Text)
            ChkShowRxPopUp.Text = GetLocalString(ChkShowRxPopUp.Text)

            ' The four counters start at -1 so the first matching control raises its counter to
            ' index 0.
            i = -1
            j = -1
            k = -1
            h = -1

            ' Each array is reset to one empty slot. If no control matches a prefix, element 0
            ' stays Nothing, and the loops further down stop on that Nothing.
            ReDim aSSFont(0), aSSCol(0), aSSBck(0), aSSWiz(0)
            ' The ElseIf chain puts a control into at most one array. The Tag keeps the text after
            ' the prefix, so a control named SsFont15 gets Tag "15", which later selects
            ' fntStd(15). The Substring offsets assume the prefix starts the name.
            For Each c In FraSample1.Controls
                c.Text = GetLocalString(c.Text)
                If c.Name.IndexOf("SsFont") > -1 Then
                    i = i + 1
                    ReDim Preserve aSSFont(i)
                    aSSFont(i) = c
                    aSSFont(i).Tag = c.Name.Substring(6)
                ElseIf c.Name.IndexOf("ssCol") > -1 Then
                    j = j + 1
                    ReDim Preserve aSSCol(j)
                    aSSCol(j) = c
                    aSSCol(j).Tag = c.Name.Substring(5)
                ElseIf c.Name.IndexOf("SsBCK") > -1 Then
                    k = k + 1
                    ReDim Preserve aSSBck(k)
                    aSSBck(k) = c
                    aSSBck(k).Tag = c.Name.Substring(5)
                ElseIf c.Name.IndexOf("SsWiz") > -1 Then
                    h = h + 1
                    ReDim Preserve aSSWiz(h)
                    aSSWiz(h) = c
                    aSSWiz(h).Tag = c.Name.Substring(5)
                End If
            Next
            'set display centre to primary screen
            Me.SetBounds(CInt((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2),
                         CInt((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2), 0, 0,
                         System.Windows.Forms.BoundsSpecified.Location)

            ' All dirty flags are cleared in both dimensions before any control is filled.
            For i = LBound(arrDirty, 1) To UBound(arrDirty, 1)
                For j = LBound(arrDirty, 2) To UBound(arrDirty, 2)
                    arrDirty(i, j) = False
                Next
            Next
            CmdApply.Enabled = False

            LblExpD.AutoSize = True
            ' AutoSize lets the label grow to fit seven entries. The first entry is localized, and
            ' the six fixed captions follow, each separated by a blank line.
            LblExpD.Text = LocGetStr(ELocGuruStringID.Hardcode67_str) & vbCrLf & vbCrLf & _
                                                      "Strange 10" & vbCrLf & vbCrLf & _
                                                      "Strange 20" & vbCrLf & vbCrLf & _
                                                      "Small" & vbCrLf & vbCrLf & _
                                    "Significance" & vbCrLf & vbCrLf & _
                                    "Caus" & vbCrLf & vbCrLf & _
                                    "Elim"

            nOptPage = fDRAVIRIO.TabControl2.SelectedIndex

            'rep books
            OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Books;", OledbConnection1)
            ' Fill opens OledbConnection1 when it is closed and closes it again afterwards, so the
            ' connection does not need to be opened here.
            dt = New DataTable
            OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dt)
            dv = New DataView(dt)
            dv.RowFilter = "[Book Type] = 'Repertory'"

            ' Table display order is used when bRepOrder is set or when no saved order exists.
            ' Otherwise the saved names in asRepBook set the order. In both cases a book is shown
            ' only if SearchRepDV returns True.
            If dv.Count > 0 Then
                If (bRepOrder Or asRepBook.Count = 0) Then
                    dv.Sort = "[Book Screen Display Order]"
                    For i = 0 To dv.Count - 1
                        If SearchRepDV(dv.Item(i)("RepDongleType"), dv.Item(i)("Book Name")) Then
                            If Not asRepExcl.IndexOf(dv.Item(i)("Book Name")) >= 0 Then
                                Try
                                    ' The empty Catch means a failure while adding one name skips
                                    ' only that book.
                                    LstBook.Items.Add(dv.Item(i)("Book Name"))
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next
                    ' Find works only on the current Sort column, so the view is re-sorted by name
                    ' before the excluded names are looked up.
                    dv.Sort = "[Book Name]"
                    For i = 0 To asRepExcl.Count - 1
                        ' Find returns the index of one row with that name, or -1 when the name is
                        ' not in the filtered view. Excluded names that are not repertory books
                        ' are therefore dropped.
                        j = dv.Find(asRepExcl(i))
                        If j > -1 Then
                            If SearchRepDV(dv.Item(j)("RepDongleType"), dv.Item(j)("Book Name")) Then
                                Try
                                    LstExclude.Items.Add(dv.Item(j)("Book Name"))
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next
                Else
                    dv.Sort = "[Book Name]"
                    ' This loop follows the saved order. For example, with asRepBook = {"B", "A"}
                    ' and asRepExcl = {"A"}, LstBook gets only B and LstExclude gets A, provided
                    ' both pass SearchRepDV.
                    For i = 0 To asRepBook.Count - 1
                        j = dv.Find(asRepBook(i))
                        If j > -1 Then
                            If Not asRepExcl.IndexOf(asRepBook(i)) >= 0 Then
                                If SearchRepDV(dv.Item(j)("RepDongleType"), dv.Item(j)("Book Name")) Then
                                    Try
                                        LstBook.Items.Add(dv.Item(j)("Book Name"))
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                        End If
                    Next
                    For i = 0 To asRepExcl.Count - 1
                        j = dv.Find(asRepExcl(i))
                        If j > -1 Then
                            If SearchRepDV(dv.Item(j)("RepDongleType"), dv.Item(j)("Book Name")) Then
                                Try
                                    LstExclude.Items.Add(dv.Item(j)("Book Name"))
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next
                End If
            End If

            ChkUseOriginalOrder.Checked = bRepOrder

            'mm books
            ListBox1.Items.Clear()
            ListBox2.Items.Clear()

            ' The objects from the previous pass are disposed before the same fields are replaced
            ' with a fresh query and table.
            dv.Dispose()
            dt.Dispose()
            OledbDataAdapter1.Dispose()
            OledbCommand1.Dispose()
            OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Books;", OledbConnection1)
            dt = New DataTable
            OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dt)
            dv = New DataView(dt)
            dv.RowFilter = "[Book Type] = 'Materia Medica'"

            If dv.Count > 0 Then
                ' This section follows the same rules as the repertory lists but uses bMMOrder,
                ' asMMBook, asMMExcl and SearchRtbMM, which receives the whole row.
                If bMMOrder Or asMMBook.Count = 0 Then
                    dv.Sort = "[Book Screen Display Order]"
                    For i = 0 To dv.Count - 1
                        If SearchRtbMM(dv.Item(i)) Then
                            If Not asMMExcl.IndexOf(dv.Item(i)("Book Name")) >= 0 Then
                                Try
                                    ListBox1.Items.Add(dv.Item(i)("Book Name"))
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next
                    dv.Sort = "[Book Name]"
                    For i = 0 To asMMExcl.Count - 1
                        j = dv.Find(asMMExcl(i))
                        If j > -1 Then
                            If SearchRtbMM(dv.Item(j)) Then
                                Try
                                    ListBox2.Items.Add(dv.Item(j)("Book Name"))
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next
                Else
                    dv.Sort = "[Book Name]"
                    For i = 0 To asMMBook.Count - 1
                        ' FindRows returns every row with that name. If a name appears on several
                        ' rows, each row that passes SearchRtbMM adds its own entry.
                        drs = dv.FindRows(asMMBook(i))
                        If drs.GetLength(0) > 0 Then
                            If Not asMMExcl.IndexOf(asMMBook(i)) >= 0 Then
                                For Each dr In drs
                                    If SearchRtbMM(dr) Then
                                        Try
                                            ListBox1.Items.Add(dr("Book Name"))
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Next
                            End If
                        End If
                    Next
                    For i = 0 To asMMExcl.Count - 1
                        drs = dv.FindRows(asMMExcl(i))
                        If drs.GetLength(0) > 0 Then
                            For Each dr In drs
                                If SearchRtbMM(dr) Then
                                    Try
                                        ListBox2.Items.Add(dr("Book Name"))
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                        End If
                    Next
                End If
            End If

            ChkMMBrOrder.Checked = bMMOrder

            'mm search
            ListBox3.Items.Clear()
            ListBox4.Items.Clear()

            dv.Dispose()
            dt.Dispose()
            OledbDataAdapter1.Dispose()
            OledbCommand1.Dispose()
            OledbCommand1 = New OleDbCommand("SELECT * FROM Books;", OledbConnection1)
            dt = New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dt)
            dv = New DataView(dt)
            dv.RowFilter = "[Book Type] = 'Materia Medica'"

            If dv.Count > 0 Then
                ' This section is the same as the browse lists but uses the search settings
                ' (bMMSrchOrder, asMMSrchBook, asMMSrchExcl) and fills ListBox3 and ListBox4.
                If bMMSrchOrder Or asMMSrchBook.Count = 0 Then
                    dv.Sort = "[Book Screen Display Order]"
                    For i = 0 To dv.Count - 1
                        If SearchRtbMM(dv.Item(i)) Then
                            If Not asMMSrchExcl.IndexOf(dv.Item(i)("Book Name")) >= 0 Then
                                Try
                                    ListBox3.Items.Add(dv.Item(i)("Book Name"))
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next
                    dv.Sort = "[Book Name]"
                    For i = 0 To asMMSrchExcl.Count - 1
                        ' In this branch the exclusion lookup uses FindRows, so every row with an
                        ' excluded name is checked.
                        drs = dv.FindRows(asMMSrchExcl(i))
                        If drs.GetLength(0) > 0 Then
                            For Each dr In drs
                                If SearchRtbMM(dr) Then
                                    Try
                                        ListBox4.Items.Add(dr("Book Name"))
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                        End If
                    Next
                Else
                    dv.Sort = "[Book Name]"
                    For i = 0 To asMMSrchBook.Count - 1
                        drs = dv.FindRows(asMMSrchBook(i))
                        If drs.GetLength(0) > 0 Then
                            If Not asMMSrchExcl.IndexOf(asMMSrchBook(i)) >= 0 Then
                                For Each dr In drs
                                    If SearchRtbMM(dr) Then
                                        Try
                                            ListBox3.Items.Add(dr("Book Name"))
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Next
                            End If
                        End If
                    Next
                    For i = 0 To asMMSrchExcl.Count - 1
                        drs = dv.FindRows(asMMSrchExcl(i))
                        If drs.GetLength(0) > 0 Then
                            For Each dr In drs
                                If SearchRtbMM(dr) Then
                                    Try
                                        ListBox4.Items.Add(dr("Book Name"))
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                        End If
                    Next
                End If
            End If

            ChkMMSrchOrder.Checked = bMMSrchOrder

            ' The manual move buttons for each list are enabled only while its original-order box
            ' is unchecked.
            CmdUp.Enabled = ChkUseOriginalOrder.CheckState = System.Windows.Forms.CheckState.Unchecked
            CmdDn.Enabled = ChkUseOriginalOrder.CheckState = System.Windows.Forms.CheckState.Unchecked

            Button6.Enabled = ChkMMBrOrder.CheckState = System.Windows.Forms.CheckState.Unchecked
            Button5.Enabled = ChkMMBrOrder.CheckState = System.Windows.Forms.CheckState.Unchecked

            Button12.Enabled = ChkMMSrchOrder.CheckState = System.Windows.Forms.CheckState.Unchecked
            Button11.Enabled = ChkMMSrchOrder.CheckState = System.Windows.Forms.CheckState.Unchecked

            SsFont15.Text = LocGetStr(ELocGuruStringID.Feature6_str)
            SsFont17.Text = LocGetStr(ELocGuruStringID.Hardcode153_str)
            PicLabel.Refresh()
            SsFont18.Text = LocGetStr(ELocGuruStringID.Hardcode185_str) & 1
            SsFont19.Text = LocGetStr(ELocGuruStringID.Hardcode185_str) & 2

            ' Stored values up to 5 are shown as they are, and larger ones display as 1; for
            ' example, 7 shows as 1. A value outside a control's Minimum or Maximum makes
            ' NumericUpDown throw, and that ends the load at the outer Catch.
            If g_sngExpWt <= 5 Then NumUD1.Value = g_sngExpWt Else NumUD1.Value = 1
            If g_sngExpSRP <= 5 Then NumUD2.Value = g_sngExpSRP Else NumUD2.Value = 1
            If g_sngExpSmall <= 5 Then NumUD3.Value = g_sngExpSmall Else NumUD3.Value = 1
            If g_sngExpSig <= 5 Then NumUD4.Value = g_sngExpSig Else NumUD4.Value = 1
            If g_sngExpCaus <= 5 Then NumUD5.Value = g_sngExpCaus Else NumUD5.Value = 1
            If g_sngExpElim <= 5 Then NumUD6.Value = g_sngExpElim Else NumUD6.Value = 1
            If g_sngFactorWt <= 5 Then NumEUD1.Value = g_sngFactorWt Else NumEUD1.Value = 1
            If g_sngFactorSRP <= 5 Then NumEUD2.Value = g_sngFactorSRP Else NumEUD2.Value = 1
            If g_sngFactorSRP2 <= 5 Then NumEUD3.Value = g_sngFactorSRP2 Else NumEUD3.Value = 1
            If g_sngFactorSmall <= 5 Then NumEUD31.Value = g_sngFactorSmall Else NumEUD31.Value = 1
            If g_sngFactorSig <= 5 Then NumEUD4.Value = g_sngFactorSig Else NumEUD4.Value = 1
            If g_sngFactorCaus <= 5 Then NumEUD5.Value = g_sngFactorCaus Else NumEUD5.Value = 1
            If g_sngFactorElim <= 5 Then NumEUD6.Value = g_sngFactorElim Else NumEUD6.Value = 1

            ' Apply is disabled again after the numeric controls have been given their values.
            CmdApply.Enabled = False

            For n = 0 To aSSFont.GetUpperBound(0)
                If IsNothing(aSSFont(n)) Then Exit For
                ' The Tag string converts implicitly to an Integer index into fntStd.
                nIdx = aSSFont(n).Tag()
                Try
                    With aSSFont(n)
                        ' Each style flag is added once, so adding equals combining the flags. For
                        ' example, bold plus underline gives 1 + 4 = 5.
                        nStyle = FontStyle.Regular
                        If fntStd(nIdx).Bold Then nStyle += FontStyle.Bold
                        If fntStd(nIdx).Italic Then nStyle += FontStyle.Italic
                        If fntStd(nIdx).Underline Then nStyle += FontStyle.Underline
                        .Font = New Font(fntStd(nIdx).Name, fntStd(nIdx).Size, nStyle)
                    End With
                    aSSFont(n).ForeColor = fntStd(nIdx).Colour
                Catch
                    aSSFont(n).Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular)
                    aSSFont(n).ForeColor = fntStd(nIdx).Colour
                End Try
                ' IsKnownColor is True only for named colours. A colour built from ARGB values
                ' shows as black, even when it equals a named colour.
                If Not aSSFont(n).ForeColor.IsKnownColor Then aSSFont(n).ForeColor = Color.Black
            Next

            ' At most four wizard labels take colours from colWiz. The loop stops at the first
            ' empty slot.
            For n = 0 To 3
                If IsNothing(aSSWiz(n)) Then Exit For
                aSSWiz(n).ForeColor = colWiz(n)
            Next

            LstSelect.Items.Add(LocGetStr(ELocGuruStringID.Feature6_str))
            LstSelect.Items.Add(LocGetStr(ELocGuruStringID.Hardcode185_str))
            LstSelect.Items.Add(GetLocalString("Wizard"))
            ' Selecting index 0 puts the list on its first entry after the three items are added.
            LstSelect.SelectedIndex = 0

            SsBCK0.BackColor = fntPane(0)
            SsBCK5.BackColor = fntPane(5)

            ' sOrder is assigned first, so it already holds "Author Name" when FillListBox runs.
            sOrder = "Author Name"
            FillListBox()

            ' This one flag is cleared again after FillListBox has run.
            arrDirty(4, 10) = False

            ChkRemember.Checked = bRememberRep

            ChkShowGrades.Checked = bShowGrades

            ChkColour.Checked = bColourPrinter

            ' The returned value converts to the check state: zero unchecks the box and any other
            ' number checks it.
            ChkSrchProgress.Checked = GetDefaultLng("Settings", "Search Progress", 0)


            asNoise = New System.Collections.ArrayList
            ' The noise words are read into a temporary list, copied into LstNoise, and the
            ' temporary list is then emptied.
            LoadNoise(asNoise)
            LstNoise.Items.Clear()
            For nNoise = 0 To asNoise.Count - 1
                LstNoise.Items.Add(asNoise(nNoise))
            Next
            asNoise.Clear()

            ' Values of nKeyNotes other than 1 or 2 leave both radio buttons in their designer
            ' state.
            If nKeyNotes = 1 Then
                RadioButton4.Checked = True
            ElseIf nKeyNotes = 2 Then
                RadioButton5.Checked = True
            End If

            ' The four buttons show the stored left and right background and text colours as their
            ' own BackColor.
            Button13.BackColor = cBackColorLeft
            Button14.BackColor = cBackColorRight
            Button15.BackColor = cForeColorLeft
            Button16.BackColor = cForeColorRight

            BtnHighLight.BackColor = cCBHighLight

            ChkShowUnclassed.Checked = bShowUnclassed

            ' The last step resets the image and list dirty flags and disables Apply, so the form
            ' opens with no pending changes.
            bImageDirty = False
            CmdApply.Enabled = False
            ChkNoApplyNoise.Checked = bNoNoiseSearch
            ChkShowRxPopUp.Checked = bShowRxPopUp
            RepDirty = False
            MMdirty = False
            MMSDirty = False

        Catch ex As System.Exception

        Finally
            ' Only the objects from the last query pass are still undisposed here. Calling Dispose
            ' again on the DataView or DataTable has no further effect.
            If Not IsNothing(dv) Then dv.Dispose()
            If Not IsNothing(dt) Then dt.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Runs after the form has closed. It repaints the wizard picture on fDRAVIRIO only when that
    ''' picture is visible, and it disposes fFont and bBr only when they are set.
    ''' </summary>
    Private Sub FrmOptions_Closed(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Closed

        If fDRAVIRIO.PicWizard.Visible Then fDRAVIRIO.PicWizard.Refresh()
        If Not IsNothing(fFont) Then fFont.Dispose()
        If Not IsNothing(bBr) Then bBr.Dispose()

    End Sub

End Class
