Option Compare Text

Public Class FrmRepMultiAn
    Private nRemCount As Integer
    Private alData As ArrayList
    Private alCB As ArrayList
    Private loading As Boolean
    Private nMax() As Single 'Maximum rubric mark for a clip
    Private nCBCount As Integer 'number of patients (columns)
    Private nPanelWidth As Single 'width of the columns for calculating the width of each rubric rectangle

    Friend Structure SortDataA
        Friend sname As String
        Friend nCount As Integer
        Friend nTot As Single
        Friend nTotR As Single
    End Structure

    Private Sub Analyse()
        Dim i As Integer, X As Integer, setIndex As Integer
        Dim p As FrmClip
        Dim cT As Collection
        Dim a() As SortDataA, aR As SortDataA

        nCBCount = cClipForm.Count 'count of clips currently open

        If nCBCount > 0 Then 'if there are any, then...
            cT = New Collection 'new collection to store the clips by patient
            ' Clips are collected in gaCBSet order, which fixes the column order. A clip whose
            ' user is in no set is left out.
            For setIndex = 0 To gaCBSet.GetUpperBound(0)
                For Each p In cClipForm
                    If p.Username = gaCBSet(setIndex).Username Then cT.Add(p)
                Next
            Next setIndex

            ' nMax is indexed by clip index, not by column, so it only holds clip indexes 0 to 9.
            ReDim nMax(9) 'dimension array so it is same as number of rubrics returned (10 top marks - one for each rubric)
            alData = New ArrayList
            alCB = New ArrayList
            ' The count is rebuilt from clips that actually have symptoms, so it can end below
            ' cClipForm.Count.
            nCBCount = 0
            For Each p In cT 'for each open clip
                Try
                    If ClipSymp(p.clipindex, 0).strRubric.Length > 0 Then 'if the clip includes at least one symptom,
                        ReDim a(0)
                        Repertorise(p.clipindex, a) 'repertorise the clip and return the ranked data in a
                        ' alData and alCB are appended together, so index x in both refers to the
                        ' same column.
                        alData.Add(a) 'store retuned array against the clipindex
                        ' In alCB entries, nTot holds the clip index and sname the patient name.
                        ' Panel1_MouseUp and Panel1_Paint read them back this way.
                        aR.nTot = p.clipindex 'save the clipindex
                        aR.sname = p.Username 'save the patient name
                        alCB.Add(aR) 'store with aR against the clipindex in the arraylist collection
                        nCBCount += 1 'increment the patient count
                    End If
                Catch
                End Try
            Next
            ' For example, a 695-pixel panel with 3 columns gives 695 / 3 - 10 ≈ 221.7. Each
            ' column then starts at x * (nPanelWidth + 10) + 5.
            nPanelWidth = (Panel1.Width / nCBCount) - 10 'set the width of the rubric rectangle for each patient
        Else
            nPanelWidth = Panel1.Width - 10 'if no clips, then set the width of the rubric rectangle to be the full width
        End If

        Panel1.Refresh()
        Panel2.Refresh() 'redraw the names panel
    End Sub

    Private Sub FrmRepMultiAn_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Hiding instead of closing keeps the instance and its data. Escape and the Close button
        ' also only hide the form.
        e.Cancel = True 'cancel form close
        Me.Hide() 'hide the form
    End Sub

    Private Sub FrmRepAnalyse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.[Escape] Then Me.Close()
    End Sub

    Private Sub FrmRepMultiAn_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetLocalText(Me) 'sets text for localisation
        ToolStripButton1.Text = GetLocalString(ToolStripButton1.Text)
        ToolStripButton2.Text = GetLocalString(ToolStripButton2.Text)

        VScrollBar1.Maximum = 10 'set to maximum 10 rubrics
        LoadFontSettings("Repertory MultiAnalysis", fRepMAFont) 'load saved font settings

        With fRepMAFont 'set the font to the saved or default font settings
            ' Adding distinct FontStyle flags gives the same result as Or-ing them, because each
            ' flag is tested once.
            nStyle = FontStyle.Regular
            If .Bold Then nStyle += FontStyle.Bold
            If .Italic Then nStyle += FontStyle.Italic
            If .Underline Then nStyle += FontStyle.Underline
            ' Button1 carries the display font, and Button1_Click uses it to seed the dialog.
            Button1.Font = New Font(.Name, .Size, nStyle)
            Button1.ForeColor = .Colour
        End With

        Analyse() 'repertorise the selected clips
        ' From here on, Repertorise skips its own Panel1 refresh. During the first Analyse, each
        ' clip refreshes it.
        loading = True
    End Sub

    Private Sub FrmRepMultiAn_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Panel1.Refresh()
        Panel2.Refresh()

        If nCBCount > 0 Then 'if more than 0 patients,then set the rubric width to be the panel width divided by the number of patients
            nPanelWidth = (Panel1.Width / nCBCount) - 10
        Else
            nPanelWidth = Panel1.Width - 10 'if no patients, then set the width of the rubric rectangle to be the full width
        End If

        ' Only X and Y are applied, so the zero width and height are ignored.
        PnlPref.SetBounds(Panel1.Width - PnlPref.Width, 0, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y) 'set the pref drop down to be in the top right corner
    End Sub

    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseUp, Panel2.MouseUp
        If nCBCount = 0 Then Exit Sub 'error trapping

        Dim sdA As SortDataA, tabN As Integer, FR As FrmRepert = Nothing

        ' For example, with a 695-pixel panel and 3 columns the column pitch is about 231.7, so a click
        ' at X = 500 selects column 2.
        tabN = Int(e.X / (nPanelWidth + 10))  'define to which patient the user is pointing to
        If tabN = 10 Then tabN = 9 'error trap when pointing to the very right edge
        ' This clamps the index to the last real column so alCB(tabN) stays in range.
        If tabN > alCB.Count - 1 Then tabN = alCB.Count - 1

        nRemHt = 0

        If cRepertForm.Count = 0 Then 'if no repertory forms have yet been opened
            FR = New FrmRepert() 'decare the repertory form
            FR.clipindex = CType(alCB(tabN), SortDataA).nTot 'set the repertory clipindex to the clipindex of the clicked name
            FR = FR
            ' Keys must be unique in cRepertForm. The search above keeps each clip to one
            ' repertory form.
            cRepertForm.Add(FR, "R" & CStr(FR.clipindex)) 'store the opened repertory form and clipindex in the class collection
        Else 'if one or more repertory forms have already been opened
            For Each FR In cRepertForm
                ' If nothing matches, FR is left on the last form in the loop. The test below
                ' detects that miss.
                If FR.clipindex = CType(alCB(tabN), SortDataA).nTot Then Exit For
            Next
            If FR.clipindex <> CType(alCB(tabN), SortDataA).nTot Then 'if no clipindex found matching the required clipindex, then
                FR = New FrmRepert 'declare the repertory form
                FR.clipindex = CType(alCB(tabN), SortDataA).nTot 'set the repertory clipindex to the clipindex of the clicked name
                FR = FR
                cRepertForm.Add(FR, "R" & CStr(FR.clipindex)) 'store the opened repertory form and clipindex in the class collection
            End If
        End If

        FR.Show() 'show the repertory form

        Try
            ' The Try ignores combos that cannot take index 0.
            FR.Combo1.SelectedIndex = 0 'set the sort by combo to index 0 'default
            FR.Combo2.SelectedIndex = 0 'set the sort by combo to ascending
            FR.Combo3.SelectedIndex = 0 'set the sort by combo to none 'default
            FR.Combo4.SelectedIndex = 0 'set the sort by combo to ascending
        Catch
        End Try

        ' The form is sized before repertorising so the redraw uses the final size.
        ResizeRepForm(FR) 'resize the repert form based on current saved size
        FR.Repertorise(False) 'repertorise (with saved filters, etc.)
        FR.Refresh()
    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Dim aT() As SortDataA, x As Integer, y As Integer, i As Integer, bR As Drawing2D.LinearGradientBrush = Nothing, rBar As RectangleF
        Dim tH As Single
        Dim fS As FontStyle

        fS = Nothing 'get the saved font and style
        If fRepMAFont.Bold Then fS += FontStyle.Bold
        If fRepMAFont.Italic Then fS += FontStyle.Italic
        If fRepMAFont.Underline Then fS += FontStyle.Underline
        Dim fNT As Font = New Font(fRepMAFont.Name, fRepMAFont.Size, fS) 'set the font

        If nCBCount = 0 Then fNT.Dispose() : Exit Sub 'error trapping

        Dim aB As New SolidBrush(fRepMAFont.Colour) 'set the font brush to the saved font colour
        Try
            Using bS As New SolidBrush(Color.Silver)
                e.Graphics.FillRectangle(bS, New RectangleF(0, 0, sender.width, sender.height)) 'fill the panel with silver
            End Using
            Using bW As New SolidBrush(Color.White), pK As New Pen(Color.Black)
                For x = 0 To alData.Count - 1 'for each patient
                    e.Graphics.FillRectangle(bW, New RectangleF(x * (nPanelWidth + 10) + 5, 0, nPanelWidth, sender.height)) 'fill the rubric panel column with white for that patient
                    e.Graphics.DrawRectangle(pK, New Rectangle(x * (nPanelWidth + 10) + 4, 0, nPanelWidth + 1, sender.height)) 'draw a black line to seperate the patients
                Next
            End Using

            tH = fNT.Height
            If tH <= 0 Then tH = 1

            For x = 0 To alData.Count - 1 'for each patient
                aT = CType(alData(x), SortDataA())
                ' Starting at -tH puts the first name at the top edge.
                y = -tH
                ' The scroll bar value is the first rank shown. Each remedy takes two text lines,
                ' its name and then its bar.
                For i = VScrollBar1.Value To aT.GetUpperBound(0) 'for the number of rubrics to display on the scroll bar value
                    If aT(i).nTotR = 0 Then Exit For 'if the nroubric total for each total is zero - they are in ranked order, so the zero total will be at the end of the array
                    y += tH 'increment height
                    e.Graphics.DrawString(aT(i).sname, fNT, aB, ((nPanelWidth + 10) * x) + 5, y) 'draw the rubric text for the patient at the current location
                    y += tH
                    ' Bar width = nTotR * nPanelWidth / leading nTotR for that clip. For example,
                    ' 6 of 12 with a 200-pixel column gives 100 pixels, and the top remedy fills
                    ' the column.
                    rBar = New RectangleF(((nPanelWidth + 10) * x) + 5, y + 3, ((aT(i).nTotR) * nPanelWidth) / nMax(CType(alCB(x), SortDataA).nTot), tH - 5)
                    If Not IsNothing(bR) Then bR.Dispose()
                    bR = New Drawing2D.LinearGradientBrush(rBar, Color.CornflowerBlue, Color.LightBlue, Drawing2D.LinearGradientMode.Vertical)
                    e.Graphics.FillRectangle(bR, rBar)

                    ' Drawing stops once entries pass the panel bottom.
                    If y > sender.height Then Exit For
                Next i
            Next x
        Catch ex As Exception
        Finally
            aB.Dispose()
            fNT.Dispose()
            If Not IsNothing(bR) Then bR.Dispose()
        End Try
    End Sub

    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        If nCBCount = 0 Then Exit Sub 'error trapping

        Dim x As Integer, Sf As New StringFormat, bT As New SolidBrush(Color.Yellow), r As RectangleF, pW As New Pen(Color.White)

        Sf.Alignment = StringAlignment.Center 'centre text
        r.Y = 0
        r.Height = sender.Height
        r.Width = nPanelWidth

        For x = 0 To nCBCount - 1 'for each patient, write their name in the tabs
            ' This uses the same column formula as Panel1_Paint, so names line up over their
            ' columns. Both must change together.
            r.X = (nPanelWidth + 10) * x + 5
            e.Graphics.DrawString(CType(alCB(x), SortDataA).sname, Me.Font, bT, r, Sf)
            e.Graphics.DrawLine(pW, r.Left - 1, r.Top, r.Left - 1, r.Bottom) 'draw the white vertical seperators
            e.Graphics.DrawLine(pW, r.Right, r.Top, r.Right, r.Bottom) 'draw the white vertical seperators
        Next
        bT.Dispose()
        pW.Dispose()
        Sf.Dispose()
    End Sub

    Friend Sub Repertorise(ByVal NIndex As Integer, ByRef aTot() As SortDataA)
        Dim x As Integer, y As Integer, Count As Integer, drug As Drug, z As Integer, b As Integer, s As Short, ks As Short
        Dim pdt As DataTable = Nothing, pdv As DataView = Nothing

        Try
            Cursor.Current = Cursors.WaitCursor
            Dim sMin As Integer, sMax As Integer, sMid As Integer, nLast As Integer, bFound As Boolean, segS As Single, kinghtspref As Boolean
            Dim tsort(RefSort.Count - 1) As SortDataA, tsortR As TotalMultiRComparer

            ' The binary search below needs tsort in ascending order under a case-insensitive
            ' compare. RefSort must therefore already be sorted that way, or remedies are silently
            ' not counted.
            For x = 0 To RefSort.Count - 1
                tsort(x).sname = RefSort(x)
            Next

            pdt = New DataTable
            OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Remedies", OledbConnection1)
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(pdt)
            pdv = New DataView(pdt)
            pdv.Sort = "Remedy_Number"

            segS = ((ClipSymp.GetUpperBound(1) + 1) / 100)
            If segS < 1 Then segS = 1

            For x = 0 To ClipSymp.GetUpperBound(1)
                If ClipSymp(NIndex, x).lCrossRef > 0 Then 'if the symptom is still valid
                    For y = ClipData(NIndex, x).Firstrem To ClipData(NIndex, x).Lastrem 'for each remedy attached to the current symptom
                        drug = ClipRem(y)
                        If drug.iCodeRem > 0 Then
                            If NotExcludedAuthor(drug) Then
                                ' Remedies are looked up by the low four digits of iCodeRem. For
                                ' example, 23045 Mod 10000 gives 3045. Find returns -1 when no row
                                ' has that Remedy_Number.
                                z = pdv.Find(drug.iCodeRem Mod 10000)
                                If z > -1 Then
                                    bFound = False 'binary search
                                    sMin = 0
                                    sMax = tsort.GetUpperBound(0)
                                    Do Until sMin > sMax
                                        sMid = (sMin + sMax) \ 2
                                        s = String.Compare(tsort(sMid).sname, CStr(pdv.Item(z).Item("Abbreviation")), True)
                                        If s = 0 Then
                                            Count = sMid
                                            bFound = True
                                            Exit Do
                                        ElseIf s < 0 Then
                                            sMin = sMid + 1
                                        Else
                                            sMax = sMid - 1
                                        End If
                                    Loop
                                    If bFound Then
                                        ' nCount and nTotR both add 1 per symptom hit, while nTot
                                        ' adds the grade value. A remedy listed twice under one
                                        ' symptom is counted twice.
                                        tsort(Count).nCount += 1
                                        tsort(Count).nTot += GetGradeValue(drug.iCodeRem)
                                        tsort(Count).nTotR += 1
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next

            s = 0
            ks = NIndex
            ' StripFilter takes Short arguments, so the clip index goes through ks and must fit in
            ' a Short.
            StripFilter(s, ks, tsort)
            NIndex = ks

            ' The results are copied into aTot so sorting leaves tsort in RefSort order for the
            ' nCount tally below.
            ReDim aTot(tsort.GetUpperBound(0))
            For x = 0 To tsort.GetUpperBound(0)
                aTot(x) = tsort(x)
                If aTot(x).nCount = 0 Then aTot(x).nTot = 0 : aTot(x).nTotR = 0
            Next

            tsortR = New TotalMultiRComparer
            System.Array.Sort(aTot, tsortR)
            ' The bars in Panel1_Paint are scaled to this leading nTotR. The array is indexed by
            ' clip index, so NIndex must lie within nMax's bounds (0 to 9).
            nMax(NIndex) = aTot(0).nTotR

            For x = 0 To tsort.GetUpperBound(0)
                If aTot(x).nTot = 0 Then
                    ' This lets the scroll bar reach the last scored remedy. For example, if the
                    ' first zero total is at index 25, Maximum becomes 25. The bar never shrinks
                    ' below 10 here.
                    If x > VScrollBar1.Maximum Then VScrollBar1.Maximum = x
                    Exit For
                End If
            Next

            Try
                ' This makes the form visible whenever a clip is repertorised.
                MyBase.Show()
            Catch ex As Exception
                'Display nothing if no remedies
            End Try
            nRemCount = 0
            Count = 0
            For x = 0 To tsort.GetUpperBound(0)
                If tsort(x).nCount <> 0 Then Count += 1
            Next
            nRemCount = Count
            ' The count is clamped to 1 when no remedy survives the filters.
            If nRemCount = 0 Then nRemCount = 1
            tsort = Nothing
            If Not loading Then Panel1.Refresh()
        Catch ex As Exception
            Throw
        Finally
            If Not IsNothing(pdv) Then pdv.Dispose()
            If Not IsNothing(pdt) Then pdt.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
            If Not IsNothing(fPr) Then fPr.Hide()
            Cursor.Current = Cursors.Arrow
        End Try
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Me.Hide()
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        PnlPref.Visible = Not PnlPref.Visible 'show or hide the pref drop down as required
    End Sub

    Private Sub StripFilter(ByRef Index As Short, ByRef clipindex As Short, ByRef assort() As SortDataA)
        Dim x As Short, y As Short, z As Short, s As Short, z1 As Short, ks As Short
        Dim dT As DataTable = Nothing, gT As DataTable, fT As DataTable, stT As DataTable
        Dim dV As DataView = Nothing, gV As DataView, fV As DataView, stV As DataView
        Dim sPos As Integer, fPos As Integer, STPos As Integer, qry As String, bFound As Boolean
        Dim asGenPos() As Short

        OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Generals;", OledbConnection1)
        fT = New DataTable
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(fT)
        gV = New DataView(fT)
        gV.Sort = "[Generals Code]"

        OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Families;", OledbConnection1)
        gT = New DataTable
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(gT)
        fV = New DataView(gT)
        fV.Sort = "[Family Code]"

        OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Sizes;", OledbConnection1)
        stT = New DataTable
        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(stT)
        stV = New DataView(stT)
        stV.Sort = "[Type Code]"

        For z1 = 0 To 4
            ' The five passes are miasm, state, size, family and general. Each pass only removes
            ' remedies, so a remedy must pass every filter that has selections.
            Select Case z1
                Case 0
                    y = UBound(asMiasm, 2) 'get the number of miasm slots for the current patient
                    For x = 1 To UBound(asMiasm, 2)
                        ' Slot 0 is not used. Counting stops at the first empty slot, so with
                        ' slots 1 and 2 filled and slot 3 empty, y = 2. Entries after a gap are
                        ' ignored by the tests below.
                        If Len(asMiasm(clipindex, x)) = 0 Then 'count the actual number of miasms selected for the current patient
                            y = CShort(x - 1)
                            Exit For
                        End If
                    Next x

                    If y > 0 Then 'if there is any miasms selected for the current patient, then
                        Dim sB As New Text.StringBuilder 'define the stringbuilder
                        qry = "SELECT * FROM Remedies" 'set the main query to call the remedies from the Database
                        For x = 1 To UBound(asMiasm, 2) 'for the number of miasms selected for the current patient
                            If Len(asMiasm(clipindex, x)) > 0 Then
                                If sB.Length > 0 Then sB.Append("OR ") 'if there are already filters added to the string builder, then append OR to the strinbuilder text
                                sB.Append(asMiasm(clipindex, x) & "=True ") 'appending the current filter to the string builder
                            End If
                        Next x

                        OledbCommand1 = New OleDb.OleDbCommand(qry, OledbConnection1)
                        dT = New DataTable
                        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(dT)
                        dV = New DataView(dT)
                        dV.RowFilter = sB.ToString 'set the row filter to the string builder text
                    End If
                Case 1 'STATE
                    y = UBound(asState, 2) 'get the number of state slots for the current patient
                    For x = 1 To UBound(asState, 2)
                        If Len(asState(clipindex, x)) = 0 Then 'count the actual number of states selected for the current patient
                            y = CShort(x - 1)
                            Exit For
                        End If
                    Next x

                    If y > 0 Then 'if there are states selected
                        Dim sB As New Text.StringBuilder 'declare the string builder
                        qry = "SELECT * FROM Remedies" 'set the main query to call the remedies from the Database
                        For x = 1 To UBound(asState, 2) 'for the number of states selected for the current patient
                            If Len(asState(clipindex, x)) > 0 Then
                                If sB.Length > 0 Then sB.Append("OR ") 'if there are already filters applied to string builder, then add an OR
                                sB.Append(asState(clipindex, x) & "=True ") 'add next filter into string builder
                            End If
                        Next x
                        If sB.Length > 0 Then qry += " WHERE " & sB.ToString() & ";"

                        If sB.Length > 0 Then
                            OledbCommand1 = New OleDb.OleDbCommand("SELECT Abbreviation, States.[" & sStateTypeText & "] FROM Remedies " &
                                        "INNER JOIN States ON Remedies.[StateType]=[States].[StateType];", OledbConnection1)
                        Else
                            OledbCommand1 = New OleDb.OleDbCommand("SELECT Abbreviation, States.[" & sStateTypeText & "] FROM Remedies " &
                                        "LEFT JOIN States ON Remedies.[StateType]=[States].[StateType];", OledbConnection1)
                        End If
                        dT = New DataTable
                        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(dT)
                        dV = New DataView(dT)
                    End If
                Case 2 'SIZE
                    y = asFreq.GetUpperBound(1) 'get the number of frequency slots for the current patient
                    For x = 1 To asFreq.GetUpperBound(1)
                        If Len(asFreq(clipindex, x)) = 0 Then
                            y = CShort(x - 1)
                            Exit For
                        End If
                    Next x

                    If asFreq.GetUpperBound(1) > 0 Then
                        OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Remedies;", OledbConnection1)
                        dT = New DataTable
                        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(dT)
                        dV = New DataView(dT)
                    End If
                Case 3 'FAMILY
                    y = UBound(asFamily, 2) 'get the number of family slots for the current patient
                    For x = 1 To UBound(asFamily, 2)
                        If Len(asFamily(clipindex, x)) = 0 Then 'count the actual number of families selected for the current patient
                            y = CShort(x - 1)
                            Exit For
                        End If
                    Next x
                    qry = "SELECT * FROM Remedies;" 'set the main query to call the remedies from the Database
                    OledbCommand1 = New OleDb.OleDbCommand(qry, OledbConnection1)
                    dT = New DataTable
                    OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(dT)
                    dV = New DataView(dT)
                Case 4 'GENERAL
                    y = UBound(asGeneral, 2) 'get the noumber of generals slots for the current patient
                    For x = 1 To UBound(asGeneral, 2)
                        If Len(asGeneral(clipindex, x)) = 0 Then 'count the actual number of generals selected for the current patient
                            y = CShort(x - 1)
                            Exit For
                        End If
                    Next x
                    qry = "SELECT * FROM Remedies;" 'set the main query to call the remedies from the Database
                    OledbCommand1 = New OleDb.OleDbCommand(qry, OledbConnection1)
                    dT = New DataTable
                    OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(dT)
                    dV = New DataView(dT)
            End Select

            ' Find below matches on Abbreviation. If the current pass did not load a view, dV is
            ' the one left from the previous pass.
            If Not IsNothing(dV) Then dV.Sort = "Abbreviation"

            ' A filter with no selections is skipped.
            If (z1 = 0 And y > 0) Or (z1 = 1 And y > 0) Or (z1 = 2 And y > 0) Or (z1 = 3 And y > 0) Or (z1 = 4 And y > 0) Then
                For a As Short = 0 To assort.GetUpperBound(0) 'for each remedy
                    ' Remedies already zeroed by an earlier pass are not retested.
                    If assort(a).nCount > 0 Then
                        sPos = dV.Find(assort(a).sname) 'for the current remedy, find the associated remedy in the remedies table
                        If sPos > -1 Then
                            Select Case z1
                                ' The miasm pass needs no per-remedy test. Its row filter already
                                ' hides remedies with none of the selected miasms, so their Find
                                ' returns -1 and they drop out in the Else branch below.
                                Case 0 'MIASM - sort through the current remedies' miasms and set nCount to 0 if it is not in the miasm filter list) --> the remedy doesn't meet these filters --> so doesn't meet Repertorise Filters!
                                Case 1 'STATE
                                    If y > 0 Then 'is this remedy an allowed state?
                                        bFound = False
                                        For z = 1 To y
                                            If Len(asState(clipindex, z)) > 0 Then
                                                If dV(sPos).Item(sStateTypeText) = asState(clipindex, z) Then bFound = True : Exit For
                                            End If
                                        Next z
                                        If bFound = False Then assort(a).nCount = 0
                                    End If
                                Case 2 'FREQ
                                    If y > 0 Then
                                        bFound = False
                                        For z = 1 To y
                                            ' A remedy with no Size value never matches a selected
                                            ' size.
                                            If Not IsDBNull(dV(sPos).Item("Size")) Then
                                                fPos = stV.Find(dV(sPos).Item("Size"))
                                                If fPos > -1 Then
                                                    If asFreq(clipindex, z) = stV(fPos).Item(sSizeTypeText) Then bFound = True : Exit For
                                                End If
                                            End If
                                        Next z
                                        If bFound = False Then assort(a).nCount = 0
                                    End If
                                Case 3 'FAMILY
                                    If y > 0 Then
                                        bFound = False
                                        For z = 1 To y
                                            For s = 1 To CShort(nCntFamilies)
                                                If Not IsDBNull(dV(sPos).Item("Family_" & s)) Then
                                                    fPos = fV.Find(dV(sPos).Item("Family_" & s))
                                                    If fPos > -1 Then
                                                        ' Family is an OR filter. This Exit For leaves the s
                                                        ' loop, and the check after the loop leaves the z
                                                        ' loop on the first match.
                                                        If asFamily(clipindex, z) = fV(fPos).Item(sFamilyText) Then bFound = True : Exit For
                                                    End If
                                                End If
                                            Next s
                                            If bFound Then Exit For
                                        Next z
                                        If bFound = False Then assort(a).nCount = 0
                                    End If
                                Case 4 'GENERAL 
                                    If y > 0 Then
                                        bFound = False
                                        ks = 0
                                        For z = 1 To y
                                            For s = 1 To CShort(nCntGenerals)
                                                If Not IsDBNull(dV(sPos).Item("General_" & s)) Then
                                                    STPos = gV.Find(dV(sPos).Item("General_" & s))
                                                    If STPos > -1 Then
                                                        ' General is an AND filter. ks counts selected
                                                        ' generals the remedy has, and this Exit For leaves
                                                        ' only the s loop, so each selected general counts
                                                        ' at most once. The remedy passes only when ks
                                                        ' reaches y.
                                                        If asGeneral(clipindex, z) = gV(STPos).Item(sGeneralsText) Then ks += 1 : Exit For
                                                    End If
                                                ElseIf s = 1 And bShowUnclassed Then
                                                    ks += 1 : Exit For
                                                End If
                                            Next s
                                        Next z
                                        If ks >= y Then bFound = True
                                        If bFound = False Then assort(a).nCount = 0
                                    End If
                            End Select
                        Else
                            ' In every pass with selections, a remedy not in the (possibly
                            ' row-filtered) Remedies view is dropped. Only nCount is zeroed; nTot
                            ' and nTotR keep their values.
                            assort(a).nCount = 0 'the current remedy is to be hidden
                        End If
                    End If
                Next a
            End If
        Next z1

        If Not IsNothing(fV) Then fV.Dispose()
        If Not IsNothing(fT) Then fT.Dispose()
        If Not IsNothing(gV) Then gV.Dispose()
        If Not IsNothing(gT) Then gT.Dispose()
        If Not IsNothing(stV) Then stV.Dispose()
        If Not IsNothing(dV) Then dV.Dispose()
        If Not IsNothing(dT) Then dT.Dispose()
        If Not IsNothing(stT) Then stT.Dispose()
        If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
        If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
        asGenPos = Nothing
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ffD As New FontDialog 'set new font dialog

        nStyle = FontStyle.Regular 'set saved style to regular
        If sender.Font.Bold Then nStyle += FontStyle.Bold 'if saved font setting for bold, then apply bold
        If sender.Font.Italic Then nStyle += FontStyle.Italic 'if saved font setting for italic, then apply italic
        If sender.Font.Underline Then nStyle += FontStyle.Underline 'if saved font setting for underline, then apply underline

        ffD.Font = New Font(CStr(sender.Font.Name), CSng(sender.font.size), nStyle) 'set the font dialog font (and style) to the saved font settings
        ffD.Color = sender.forecolor 'set the font colour
        ffD.ShowColor = True
        ' The font size is limited to 8–18 points.
        ffD.MinSize = 8
        ffD.MaxSize = 18

        If ffD.ShowDialog = DialogResult.OK Then 'if user selects OK, then...
            nStyle = FontStyle.Regular
            If ffD.Font.Bold Then nStyle += FontStyle.Bold 'set style to bold if user selects bold
            If ffD.Font.Italic Then nStyle += FontStyle.Italic
            If ffD.Font.Underline Then nStyle += FontStyle.Underline
            sender.font = New Font(ffD.Font.Name, ffD.Font.Size, nStyle) 'set the sender font to the users selection
            sender.ForeColor = ffD.Color
        End If

        ' This also runs when the dialog is cancelled, rewriting the unchanged settings.
        With sender 'set the new font to the users selections
            fRepMAFont.Bold = .font.Bold
            fRepMAFont.Italic = .Font.Italic
            fRepMAFont.Underline = .Font.Underline
            fRepMAFont.Name = .font.name
            fRepMAFont.Size = .font.size
        End With
        fRepMAFont.Colour = sender.forecolor
        Panel1.Refresh() 'redraw the panel and save the new font settigs
        If Not IsNothing(ffD) Then ffD.Dispose()
        SaveFontSettings("Repertory MultiAnalysis", fRepMAFont)
    End Sub

    Private Sub PnlPref_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlPref.Paint
        Try
            ' Exceptions from ColourBackground are ignored, so the panel still paints.
            ColourBackground(sender, e) 'apply the background colour - if any - to the pref label
        Catch
        End Try
    End Sub

    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        Panel1.Refresh() 'redeaw the rubrics if the slider is moved
    End Sub
End Class
