' Loads the repertorisation chart window. It translates the toolbar and menu captions, reads
' display options from the INI file and fills the four option combos. When chart settings apply,
' it restores this chart's combo choices and filter lists into the shared per-chart arrays indexed
' by clipindex. It then loads the remedy table into a sorted view, calls Repertorise(True), works
' out line and header heights from fonts, and sizes the window and scrollbars. The loading flag
' stays True throughout this setup. Option Compare Text makes string = and Select Case tests below
' case-insensitive.
Option Compare Text
Imports PVS.MediaPlayer
Imports System.Data.OleDb
Imports System.IO
Imports C1.C1Zip

Partial Friend Class FrmRepert
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Order matters here: dvRem is built before Repertorise(True) is called, and the header-height
    ''' step reads assort and repsort only after Repertorise has run.
    ''' </summary>
    Private Sub FrmRepert_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim nHt As Integer
        Dim nLeft As Integer
        Dim ns As Short
        Dim HGlobal As Single
        Dim sX As Short
        Dim i As Short
        Dim j As Short
        Dim k As Integer
        Dim SympWd As Integer
        Dim g As Graphics

        Panel3.BringToFront()
        PnlPref.BringToFront()

        ToolBar1.Visible = True
        ' The preference panel is offset by the toolbar height so it sits below the visible
        ' toolbar.
        nPnlPrefOffset = ToolBar1.Height
        TsbRuleOut.Enabled = False
        ' The rule-out button is enabled as soon as any slot of this chart's ClipData row has
        ' RuleOut set. The bound is taken from ClipSymp's second dimension.
        For i = 0 To ClipSymp.GetUpperBound(1)
            If ClipData(clipindex, i).RuleOut Then
                TsbRuleOut.Enabled = True
                Exit For
            End If
        Next i
        ToolBarButton1.Text = GetLocalString(ToolBarButton1.Text)
        ' Both extra toolbar buttons are shown only when bBgH is set.
        ToolBarButton1.Visible = bBgH
        ToolBarButton2.Text = GetLocalString(ToolBarButton2.Text)
        ToolBarButton2.Visible = bBgH
        TSLabel.Text = ""
        bBgHShow = False

        ' Only the top-level main menu items and their direct children are translated. Deeper
        ' submenus keep their text.
        SetLocalText(Me)
        ToolStripSplitButton1.Text = GetLocalString(ToolStripSplitButton1.Text)
        'Language the Menus'
        With MainMenu1
            For Each m As MenuItem In .MenuItems
                m.Text = GetLocalString(m.Text)
                For Each m1 As MenuItem In m.MenuItems
                    m1.Text = GetLocalString(m1.Text)
                Next
            Next
        End With
        With CmRemedy
            For Each B As MenuItem In .MenuItems
                B.Text = GetLocalString(B.Text)
            Next
        End With
        With CMChart
            For Each B As MenuItem In .MenuItems
                B.Text = GetLocalString(B.Text)
            Next
        End With
        With CmMnuFamily
            For Each B As MenuItem In .MenuItems
                B.Text = GetLocalString(B.Text)
            Next
        End With
        With CmMnuMatMed
            For Each B As MenuItem In .MenuItems
                B.Text = GetLocalString(B.Text)
            Next
        End With
        With CmMnuRemedyInfo
            For Each B As MenuItem In .MenuItems
                B.Text = GetLocalString(B.Text)
            Next
        End With
        With CmRubric
            For Each b As MenuItem In .MenuItems
                b.Text = GetLocalString(b.Text)
            Next
        End With
        With ToolBar1
            ' Items are typed as Object, so Text is late-bound and each toolbar item must expose a
            ' Text property.
            For Each b As Object In .Items
                b.Text = GetLocalString(b.Text)
            Next
        End With

        ' ReDim without Preserve clears intFam and sizes it to 11 rows by nCntFamilies +
        ' nCntGenerals + 1 columns.
        ReDim intFam(10, nCntFamilies + nCntGenerals)

        loading = True

        ' These are reset to single-element arrays before Repertorise refills them.
        ReDim repsort(0, 0)
        ReDim assort(0)
        lpFileName = sAppPath + "\DRAVIRIO.INI"
        If bLog Then LogData("Loading settings file")
        ' The INI values come back as strings with a default of "200" and are converted implicitly
        ' to Integer.
        Dim repWidth As Integer = GetStringValue("Settings", "Rep window pane width", "200")
        Dim paneWidth As Integer = GetStringValue("Settings", "Rep pane width", "200")
        bNumbered = GetBoolValue("Repertorisation", "Numbered remedies", False)
        bShowKingCol = GetBoolValue("Repertorisation", "Show kingdom colours", True)
        bShowGradeTotal = GetBoolValue("Repertorisation", "Show Grade Totals", True)
        bApplyChartSettings = GetBoolValue("Repertorisation", "Apply chart settings", True)

        ReDim aBnRubSelect(0)
        ReDim aBnRemSelect(0)

        With Combo1
            .Items.Add(LocGetStr(ELocGuruStringID.Feature11_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature12_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature13_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature14_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature15_str))
            ' Polarity becomes a sixth analysis choice only when gnMMExtra contains "BGGP". A
            ' stored nRepCombo1 of 5 is valid only in that case.
            If gnMMExtra.IndexOf("BGGP") > -1 Then .Items.Add(GetLocalString("Polarity"))
        End With
        Combo1.SelectedIndex = nRepCombo1
        With Combo2
            .Focus()
            .Items.Add(LocGetStr(ELocGuruStringID.Feature8_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature9_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature10_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature17_str))
        End With
        Combo2.SelectedIndex = nRepCombo2
        With Combo3
            .Focus()
            .Items.Add(LocGetStr(ELocGuruStringID.Feature18_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature19_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature20_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature21_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature22_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature23_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature24_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature25_str))
            .Items.Add(GetLocalString("Selected remedies"))
        End With
        ' Combo3 holds nine entries, so all of them show without a scrollbar. It is usable only
        ' when bFull is set.
        Combo3.MaxDropDownItems = 9
        Combo3.Enabled = bFull
        Combo3.SelectedIndex = nRepCombo3

        With Combo4
            .Focus()
            .Items.Add(LocGetStr(ELocGuruStringID.Feature26_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature30_str))
            .Items.Add(LocGetStr(ELocGuruStringID.Feature31_str))
            .Items.Add(GetLocalString("Visionary"))
            .Items.Add(GetLocalString("Miasmatic"))
        End With
        Combo4.SelectedIndex = nRepCombo4

        ' Per-chart INI keys end with clipindex and override the global combo choices; for
        ' example, chart 3 reads "Rep Chart Analysis 3".
        If bApplyChartSettings Then

            Dim sString As String = ""

            sString = "Rep Chart Analysis " & clipindex.ToString
            nRepCombo1 = GetDefaultLng("Settings", sString, 0)
            Combo1.SelectedIndex = nRepCombo1

            sString = "Rep Chart Order " & clipindex.ToString
            nRepCombo2 = GetDefaultLng("Settings", sString, 0)
            Combo2.SelectedIndex = nRepCombo2

            sString = "Rep Chart Filters " & clipindex.ToString
            Dim sFil As String = Space(255)
            ' The filter value has the form "index#entry;entry…", where each entry is "Tag|value"
            ' or "Tag:value". For example, "4#Fa:A;Ge:B" gives nRepCombo3 = 4, asFamily(clip,1) =
            ' "A" and asGeneral(clip,1) = "B". A value without "#" is taken whole as the Combo3
            ' index.
            sFil = GetStringValue("Settings", sString, "0")
            If sFil.Contains("#") Then
                nRepCombo3 = sFil.Split("#")(0)
                Dim sfilter = sFil.Split("#")(1).Split(";")

                Dim arrClass As New List(Of ClassArray)
                Dim strFreq As New List(Of String)
                Dim strMM As New List(Of String)
                Dim strFam As New List(Of String)
                Dim strGen As New List(Of String)
                Dim strSt As New List(Of String)
                Dim PT As New List(Of PerData)
                For i = 0 To sfilter.GetUpperBound(0)
                    ' Empty pieces, such as one left after a trailing ";", are skipped.
                    If sfilter(i).Length > 0 Then
                        Dim fil() As String
                        If sfilter(i).Contains("|") Then
                            fil = sfilter(i).Split("|")
                        Else
                            fil = sfilter(i).Split(":")
                            ' A PT value may itself contain colons, so the pieces after the tag
                            ' are joined back together. For example, "PT:x:y/1/2/3" gives fil(1) =
                            ' "x:y/1/2/3".
                            If fil(0) = "PT" AndAlso fil.GetUpperBound(0) > 1 Then
                                For k = 2 To fil.GetUpperBound(0)
                                    fil(1) &= ":" & fil(k)
                                Next
                            End If
                        End If
                        ' Unknown tags are ignored. A Cl value needs two "/" parts. A PT value
                        ' needs four, and the last three must convert with CInt.
                        Select Case fil(0)
                            Case "Cl"
                                Dim cl() As String = fil(1).Split("/")
                                arrClass.Add(New ClassArray(cl(0), cl(1)))
                            Case "Fr"
                                strFreq.Add(fil(1))
                            Case "Mi"
                                strMM.Add(fil(1))
                            Case "Fa"
                                strFam.Add(fil(1))
                            Case "Ge"
                                strGen.Add(fil(1))
                            Case "St"
                                strSt.Add(fil(1))
                            Case "PT"
                                Dim per() As String = fil(1).Split("/")
                                PT.Add(New PerData(per(0), CInt(per(1)), CInt(per(2)), CInt(per(3))))
                        End Select
                    End If
                Next
                If arrClass.Count > 0 Then
                    ' ReDim Preserve can only grow the last dimension, which is the one enlarged
                    ' here. Class entries are stored from column 0.
                    If arrClass.Count - 1 > asClass.GetUpperBound(1) Then
                        ReDim Preserve asClass(asClass.GetUpperBound(0), arrClass.Count - 1)
                    End If
                    For i = 0 To arrClass.Count - 1
                        asClass(clipindex, i) = arrClass.Item(i)
                    Next
                End If
                ' The other lists are stored from column 1, so each array is grown until its upper
                ' bound reaches the count. For example, three frequencies fill asFreq(clip,1..3).
                ' Slots beyond the count keep their earlier contents.
                If asFreq.GetUpperBound(1) < strFreq.Count Then ReDim Preserve asFreq(asFreq.GetUpperBound(0), strFreq.Count)
                For i = 0 To strFreq.Count - 1
                    asFreq(clipindex, i + 1) = strFreq.Item(i)
                Next
                If asMiasm.GetUpperBound(1) < strMM.Count Then ReDim Preserve asMiasm(asMiasm.GetUpperBound(0), strMM.Count)
                For i = 0 To strMM.Count - 1
                    asMiasm(clipindex, i + 1) = strMM.Item(i)
                Next
                If asFamily.GetUpperBound(1) < strFam.Count Then ReDim Preserve asFamily(asFamily.GetUpperBound(0), strFam.Count)
                For i = 0 To strFam.Count - 1
                    asFamily(clipindex, i + 1) = strFam.Item(i)
                Next
                If asGeneral.GetUpperBound(1) < strGen.Count Then ReDim Preserve asGeneral(asGeneral.GetUpperBound(0), strGen.Count)
                For i = 0 To strGen.Count - 1
                    asGeneral(clipindex, i + 1) = strGen.Item(i)
                Next
                If asState.GetUpperBound(1) < strSt.Count Then ReDim Preserve asState(asState.GetUpperBound(0), strSt.Count)
                For i = 0 To strSt.Count - 1
                    asState(clipindex, i + 1) = strSt.Item(i)
                Next
                ' Only the first PT entry is kept for this chart.
                If PT.Count > 0 Then
                    If Not IsNothing(PT(0)) Then
                        asPer(clipindex) = PT(0)
                    End If
                End If
            Else
                ' Without "#", the whole string (default "0") is converted implicitly to the
                ' Combo3 index.
                nRepCombo3 = sFil
            End If

            Combo3.SelectedIndex = nRepCombo3
            sString = "Rep Chart Presentation " & clipindex.ToString
            nRepCombo4 = GetDefaultLng("Settings", sString, 0)
            Combo4.SelectedIndex = nRepCombo4

            sString = "Blend RCA " & clipindex.ToString
            Dim nTmp As Integer
            ' The restore button is enabled only when the lookup returns something other than the
            ' -1 default.
            nTmp = GetDefaultLng("Settings", sString, -1)
            TsbRestore.Enabled = (nTmp <> -1)

        End If

        OledbCommand1 = New OleDbCommand("SELECT Abbreviation, Classification FROM Remedies;", OledbConnection1)

        Dim tblRems As New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        ' The Fill call opens and closes the connection itself if it is closed. The view is then
        ' sorted by Abbreviation so remedies can be looked up by their abbreviation.
        OledbDataAdapter1.Fill(tblRems)

        dvRem = New DataView(tblRems)
        dvRem.Sort = "Abbreviation"


        Me.Focus()

        Repertorise(True)

        ' Chart slot 10 gets its own caption.
        If clipindex = 10 Then Me.Text = "Vision Repertorise: Remedy Compare"

        HGlobal = Me.Font.SizeInPoints
        SetColorFont(12, False, False, False)
        nLineHt = fFont.Height
        ' nFntCorrn is the height of font 12 minus the height of font 13, and it can be negative.
        ' nLineHt becomes the tallest of fonts 12, 13 and 14 times 1.25; for example, heights 16,
        ' 14 and 18 give a correction of 2 and a line height of 22.5.
        SetColorFont(13, False, False, False)
        nFntCorrn = nLineHt - fFont.Height
        If nLineHt < fFont.Height Then
            nLineHt = fFont.Height
        End If
        SetColorFont(14, False, False, False)
        If nLineHt < fFont.Height Then
            nLineHt = fFont.Height
        End If
        nLineHt = nLineHt * 1.25
        If HGlobal > 0 Then fFont = New Font(fFont.Name, HGlobal)

        ns = -1
        ' The loop stops at the first empty rubric, but ns is then reset from i. With rubrics 0 to
        ' 3 filled and 4 empty, ns is 5. If every slot is filled, i ends at the upper bound + 1,
        ' and ns is capped at 15.
        For i = 0 To ClipSymp.GetUpperBound(1)
            If Len(ClipSymp(clipindex, i).strRubric) = 0 Then
                ns = i
                Exit For
            End If
        Next i
        ns = i + 1
        If ns = -1 Then ns = 1
        If ns > 15 Then ns = 15

        If ns > aBnRubSelect.GetUpperBound(0) Then If ns >= 2 Then ReDim aBnRubSelect(ns - 2)
        ' The array finally holds one flag per rubric slot, and aBnRemSelect holds one flag per
        ' RefSort entry.
        ReDim Preserve aBnRubSelect(ClipSymp.GetUpperBound(1))
        ReDim aBnRemSelect(RefSort.Count - 1)

        ' The header height is computed only while it is still zero. It takes 170 minus the widest
        ' shown remedy name, capped at 70; a width of 120 gives 50, and a width of 200 gives −30.
        If nRemHt = 0 Then
            SetColorFont(13, False, False, False)
            Using gr As Graphics = Me.CreateGraphics()
                For i = 0 To assort.GetUpperBound(0)
                    If assort(i).Val0 > 0 Then
                        j = gr.MeasureString(repsort(0, assort(i).Val1), fFont).Width
                        If j > nRemHt Then nRemHt = j
                    End If
                Next i
            End Using
            nRemHt = 170 - nRemHt
            If nRemHt > 70 Then nRemHt = 70
            ' For block styles 0 and 1, a height above the block height + 2 is pulled toward the
            ' block height. With a block height of 30, 50 becomes 30 + 20 × 0.25 = 35. Anything
            ' below 32 is raised to 32.
            If nCaraBlock = 0 Or nCaraBlock = 1 Then
                If nRemHt > szCaraBlock.Height + 2 Then
                    nRemHt = szCaraBlock.Height + (nRemHt - szCaraBlock.Height) * 0.25
                ElseIf nRemHt < szCaraBlock.Height + 2 Then
                    nRemHt = szCaraBlock.Height + 2
                End If
            End If
        End If
        SetColorFont(12, False, False, False)

        'Form Layout.
        If IsNumeric(repWidth) Then
            ' The saved pane width is used only if it is narrower than the form. Otherwise the
            ' panel gets a quarter of the form width.
            If repWidth < Me.Width Then
                Panel1.Width = repWidth
            Else
                repWidth = Me.Width / 4
                Panel1.Width = repWidth
            End If
        End If

        If IsNumeric(paneWidth) Then
            Me.Width = paneWidth
        Else
            Me.Width = DeskTopRct.Width * 0.8
        End If

        If bRepChartMaximised Then
            Me.WindowState = FormWindowState.Maximized
        Else
            ' The height is 180 plus (ns + 1) lines plus the status strip, capped at the desktop
            ' height and centred vertically. For example, ns = 5, a line height of 22 and a strip
            ' of 22 give 334. A form wider than 90% of the desktop is centred horizontally, with
            ' left clamped at 0; otherwise it sits at 10% from the left.
            nHt = 180 + (ns + 1) * nLineHt + StatusStrip1.Height
            If Me.Width > DeskTopRct.Width * 0.9 Then
                nLeft = (DeskTopRct.Width - Me.Width) / 2
                If nLeft < 0 Then nLeft = 0
            Else
                nLeft = DeskTopRct.Width * 0.1
            End If
            If nHt > DeskTopRct.Height Then nHt = DeskTopRct.Height
            Me.SetBounds(nLeft, (DeskTopRct.Height - nHt) / 2, Me.Width, nHt)

        End If
        'target the hScrollbar for the symptoms
        loading = False
        g = PicSymp.CreateGraphics
        For i = 0 To ClipSymp.GetUpperBound(1)
            If SympWd < g.MeasureString(ClipSymp(clipindex, i).strRubric, fFont).Width Then SympWd = g.MeasureString(ClipSymp(clipindex, i).strRubric, fFont).Width
        Next
        g.Dispose()
        ' A scrollbar can only reach Maximum − LargeChange + 1. Adding LargeChange lets the view
        ' scroll to the end of the widest rubric.
        HsbSymp.Maximum = SympWd + HsbSymp.LargeChange
        PicSymp.Refresh()
        PicRem.Refresh()
        PicAna.Refresh()
        PicData.Refresh()
        LoadRemedyMenu()
        sX = 10
        ' The old LargeChange is read before it is set to 10, so the reachable top moves to old
        ' Maximum − old LargeChange + 3. With 100 and 20, this gives a Maximum of 92 and a
        ' reachable value of 83.
        HScroll2.Maximum = HScroll2.Maximum + sX - HScroll2.LargeChange + 2
        HScroll2.Minimum = 0
        HScroll2.LargeChange = sX

        ' Printing is offered only when gbPrinter is set.
        MnuFPrint.Enabled = gbPrinter
        loading = False

    End Sub

End Class
