' Builds and draws a six-column ranking of remedy abbreviations for one clip row, chosen by
' clipindex, and lets a click on a column open the repertory form set to match. Repertorise does
' the work: it tallies six scores per abbreviation from the ClipSymp, ClipData and ClipRem arrays,
' looking each code up in the Remedies table. It then adjusts them through Expert, the elimination
' check and three StripFilter passes, and copies the result into six arrays, each sorted by its
' own score. Panel1_Paint draws names and bars from those arrays and the nMax scales, and
' Panel2_Paint draws matching column captions. Repertorise must run before bars can appear; until
' then Panel1 paints only its background and empty columns, because the failed array access is
' absorbed by its Try. Closing only hides the form, so clipindex and the computed arrays stay in
' place for the next display.
Option Compare Text
Option Explicit On

Imports System.IO
Imports System.Data.OleDb
''' <summary>
''' Option Compare Text at the top makes StrComp without a compare argument, and the = tests between
''' strings and Objects, compare without regard to case. The binary searches rely on this to agree
''' with the case-insensitive String.Compare used elsewhere.
''' </summary>
Public Class FrmRepAnalyse

    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Selects the row in the first dimension of the clip arrays (ClipSymp, ClipData, asMiasm,
    ''' asClass, asPer and the rest) that this form analyses. It is also the key used to find or
    ''' create the matching FrmRepert, stored as "R" followed by the number.
    ''' </summary>
    Friend clipindex As Integer
    ''' <summary>
    ''' Set by Repertorise to the number of entries whose nCount is still nonzero after filtering,
    ''' and raised to 1 when none remain, so it is never zero once Repertorise has finished.
    ''' </summary>
    Private nRemCount As Integer

    ''' <summary>
    ''' One record per abbreviation with six running scores. nCount counts hits and also serves as
    ''' the keep flag: StripFilter sets it to 0 to drop an entry from later filter passes and from
    ''' nRemCount, but it leaves the score fields as they are.
    ''' </summary>
    Friend Structure SortData
        Friend sname As String
        ''' <summary>
        ''' Number of rubric hits found for this abbreviation in the first pass. It is also the
        ''' multiplier applied to nIncidence, and it is cleared to 0 by StripFilter when the entry
        ''' fails a filter.
        ''' </summary>
        Friend nCount As Integer
        ''' <summary>
        ''' Sum of grade values over all hits, drawn in the first column.
        ''' </summary>
        Friend nTot As Single
        ''' <summary>
        ''' Plain hit count, which is 1 per rubric entry whatever the grade, drawn in the second
        ''' column.
        ''' </summary>
        Friend nTotR As Single
        ''' <summary>
        ''' Sum of grade multiplied by the rubric's Weight. For example, a grade 3 hit in a rubric
        ''' of Weight 2 adds 6.
        ''' </summary>
        Friend nWeight As Single
        ''' <summary>
        ''' Starts as the grade sum and is then multiplied by nCount. Grades 1, 2 and 3 from three
        ''' hits give (1+2+3)*3 = 18.
        ''' </summary>
        Friend nIncidence As Single
        ''' <summary>
        ''' Starts as the grade sum, or as the weighted and scaled grade when g_sngExpWt is not 1.
        ''' Expert then multiplies it by up to five pass factors.
        ''' </summary>
        Friend nExpert As Single
        ''' <summary>
        ''' Grade sum that is set to 0 when the remedy is missing from at least one rubric flagged
        ''' Elim.
        ''' </summary>
        Friend nElim As Single
    End Structure
#End Region
#Region " Variables "
    ''' <summary>
    ''' Six copies of the filtered records, one per chart column. Each copy is sorted by its own
    ''' measure. Panel1_Paint scales its bars by element 0, so each copy must hold its largest value
    ''' first for bars to fit their column.
    ''' </summary>
    Private aTot() As SortData
    Private aCount() As SortData
    Private aTotRub() As SortData
    Private aWeight() As SortData
    Private aIncidence() As SortData
    Private aExpert() As SortData
    Private aElim() As SortData
    ''' <summary>
    ''' Repertorise calls Panel1.Refresh only while this is False. Load sets it to True.
    ''' </summary>
    Private loading As Boolean
    ''' <summary>
    ''' Largest value of each column, where index 0 to 5 matches the column order Tot, TotR, Weight,
    ''' Incidence, Expert, Elim. Each bar length is value * nPanelWidth / nMax(column).
    ''' </summary>
    Private nMax(5) As Single
    ''' <summary>
    ''' Usable width of one column: a sixth of Panel1 less a 10 pixel gap. A Panel1 600 wide gives
    ''' 90, and column k then starts at k*(90+10)+5, so column 2 starts at 205.
    ''' </summary>
    Private nPanelWidth As Single
#End Region

    ''' <summary>
    ''' Cancels the close and hides the form instead, so this instance, its clipindex and its
    ''' computed arrays survive and can be shown again without a new Repertorise.
    ''' </summary>
    Private Sub FrmRepAnalyse_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = True
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Escape calls Close, which the Closing handler turns into a hide.
    ''' </summary>
    Private Sub FrmRepAnalyse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Localizes the captions, sizes the columns and loads the saved chart font from the "Repertory
    ''' Analysis" settings entry, which Button1_Click later writes back.
    ''' </summary>
    Private Sub FrmRepAnalyse_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetLocalText(Me)
        ToolStripButton1.Text = GetLocalString(ToolStripButton1.Text)
        ToolStripButton2.Text = GetLocalString(ToolStripButton2.Text)
        ' Uses the same formula as Resize, so Panel1_Paint, Panel2_Paint and the MouseUp column
        ' test all work from one column width.
        nPanelWidth = (Me.Panel1.Width / 6) - 10
        LoadFontSettings("Repertory Analysis", fRepAnFont)
        With fRepAnFont
            ' The style starts at Regular, which is 0. Bold, Italic and Underline are separate bit
            ' flags, so adding each one once gives the same result as combining them with Or.
            nStyle = FontStyle.Regular
            If .Bold = True Then
                nStyle += FontStyle.Bold
            End If
            If .Italic = True Then
                nStyle += FontStyle.Italic
            End If
            If .Underline = True Then
                nStyle += FontStyle.Underline
            End If
            ' Button1 shows the chart font as a sample. Button1_Click reads its font and colour to
            ' seed the font dialog.
            Me.Button1.Font = New Font(.Name, .Size, nStyle)
            Me.Button1.ForeColor = .Colour
        End With
        loading = True

    End Sub

    ''' <summary>
    ''' Recomputes the column width, then moves PnlPref to Panel1's right edge.
    ''' BoundsSpecified.Location keeps its size, so the zero width and height given here are
    ''' ignored. Both panels are redrawn so bars and captions line up with the new columns.
    ''' </summary>
    Private Sub FrmRepAnalyse_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        nPanelWidth = (Me.Panel1.Width / 6) - 10
        PnlPref.SetBounds(Me.Panel1.Width - PnlPref.Width, 0, 0, 0, BoundsSpecified.Location)
        Me.Panel1.Refresh()
        Me.Panel2.Refresh()

    End Sub

    ''' <summary>
    ''' Handles a click on either the bar panel or the caption panel. It finds the FrmRepert already
    ''' registered for this clipindex, or creates and registers one. It maps the click's x position
    ''' to one of the six columns, sets that form's two combo boxes to the pair for that column, and
    ''' asks it to repertorise.
    ''' </summary>
    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseUp, Panel2.MouseUp
        Dim i As Integer
        Dim myRep As FrmRepert = Nothing

        nRemHt = 0

        ' An empty collection cannot hold a match, so a new form is made and registered at once
        ' under the key "R" & clipindex.
        If cRepertForm.Count = 0 Then
            myRep = New FrmRepert
            myRep.clipindex = clipindex
            cRepertForm.Add(myRep, "R" & myRep.clipindex)
        Else
            ' When no item matches, the loop ends without Exit For and myRep keeps the last item
            ' it visited. The following test therefore checks the clipindex again before trusting
            ' myRep.
            For Each myRep In cRepertForm
                If myRep.clipindex = clipindex Then
                    Exit For
                End If
            Next
            If myRep.clipindex <> clipindex Then
                myRep = New FrmRepert
                myRep.clipindex = clipindex
                cRepertForm.Add(myRep, "R" & myRep.clipindex)
            End If
        End If
        ' The form is shown and sized before the combo indexes are set and Repertorise runs on it.
        myRep.Show()
        ResizeRepForm(myRep)
        ' e.X is relative to whichever panel raised the event. Both panels are measured against
        ' their own width in sixths, which roughly matches the painted columns of nPanelWidth+10
        ' each.
        i = e.X
        ' The boundaries are 1/6, 1/3, 1/2, 2/3 and 5/6 of the width. For a width of 600, a click
        ' at x = 250 fails the tests at 100 and 200 and passes the test at 300, so it selects the
        ' third column, Weighted, and sets the combos to 1 and 1.
        If i < CInt(CType(sender, Panel).Width / 6) Then
            myRep.Combo1.SelectedIndex = 0
            myRep.Combo2.SelectedIndex = 1
        ElseIf i < CInt(CType(sender, Panel).Width / 3) Then
            myRep.Combo1.SelectedIndex = 0
            myRep.Combo2.SelectedIndex = 0
        ElseIf i < CInt(CType(sender, Panel).Width / 2) Then
            myRep.Combo1.SelectedIndex = 1
            myRep.Combo2.SelectedIndex = 1
        ElseIf i < CInt(CType(sender, Panel).Width * 2 / 3) Then
            myRep.Combo1.SelectedIndex = 2
            myRep.Combo2.SelectedIndex = 1
        ElseIf i < CInt(CType(sender, Panel).Width * 5 / 6) Then
            myRep.Combo1.SelectedIndex = 3
            myRep.Combo2.SelectedIndex = 1
        Else
            myRep.Combo1.SelectedIndex = 4
            myRep.Combo2.SelectedIndex = 1
        End If
        ' Repertorise is called with False on the repertory form, after both combo indexes are
        ' set, so it runs with the new selection.
        myRep.Repertorise(False)
        myRep.Refresh()

    End Sub

    ''' <summary>
    ''' Draws the six ranked columns. Each entry takes two lines: its name, then a gradient bar one
    ''' line lower. Every column starts at the entry given by VScrollBar1.Value and stops at the
    ''' first zero score, or once its stop test passes the panel's height.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Dim x, y As Integer
        Dim b As New SolidBrush(fRepAnFont.Colour)
        Dim cc1 As Drawing2D.LinearGradientBrush = Nothing
        Dim rect1 As RectangleF
        Dim sngRubr, fh As Single
        Dim fStyle As FontStyle
        Dim fMenu As Font
        ' A new FontStyle is Regular (0). The flags are then added one by one, as in Load.
        fStyle = New FontStyle
        If fRepAnFont.Bold = True Then
            fStyle += FontStyle.Bold
        End If
        If fRepAnFont.Italic = True Then
            fStyle += FontStyle.Italic
        End If
        If fRepAnFont.Underline = True Then
            fStyle += FontStyle.Underline
        End If
        fMenu = New Font(fRepAnFont.Name, fRepAnFont.Size, fStyle)
        ' Any exception, such as the arrays being Nothing before the first Repertorise, ends
        ' drawing early. The Finally block still releases the brush and font.
        Try
            ' Clears the whole panel to silver. sender is read late-bound, so its width and height
            ' are those of the panel being painted.
            e.Graphics.FillRectangle(New SolidBrush(Color.Silver), New RectangleF(0, 0, sender.width, sender.height))
            'Column separators
            For x = 0 To 5
                ' Each column is a white strip nPanelWidth wide. A black border is drawn one pixel
                ' outside it on the left and on its full width. With nPanelWidth 90, column 2's
                ' strip starts at 2*100+5 = 205 and its border at 204.
                e.Graphics.FillRectangle(New SolidBrush(Color.White), New RectangleF(x * (nPanelWidth + 10) + 5, 0, nPanelWidth, sender.height))
                e.Graphics.DrawRectangle(New Pen(Color.Black), New Rectangle(x * (nPanelWidth + 10) + 4, 0, nPanelWidth + 1, sender.height))
            Next
            'Draw max rubric first
            sngRubr = fMenu.Height
            If sngRubr <= 0 Then
                sngRubr = 1
            End If
            ' Starting one line above the top means the first increment places the first name at y
            ' = 0 and its bar one line lower.
            y = -sngRubr
            For x = VScrollBar1.Value To aTot.GetUpperBound(0)
                ' The first zero value ends the column. Since the largest value comes first, a
                ' zero maximum means every entry is zero, so the loop exits before any division by
                ' nMax.
                If aTot(x).nTot = 0 Then
                    Exit For
                End If

                y += sngRubr
                e.Graphics.DrawString(aTot(x).sname, fMenu, b, 5, y)
                y += sngRubr
                ' The bar starts 3 pixels below its line and is 5 pixels shorter than a line. Its
                ' length is proportional to the maximum: nTot 12 with nMax(0) 24 and nPanelWidth
                ' 90 gives 45 pixels.
                rect1 = New RectangleF(5, y + 3, aTot(x).nTot * nPanelWidth / nMax(0), sngRubr - 5)
                ' The gradient brush is tied to its rectangle, so a new brush is made for each
                ' bar. Only the last one assigned to cc1 is released in Finally.
                cc1 = New Drawing2D.LinearGradientBrush(rect1, Color.CornflowerBlue, Color.LightBlue, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(cc1, rect1)
                ' This first column stops as soon as the running y position passes the panel's
                ' bottom.
                If y > sender.height Then
                    Exit For
                End If
            Next
            y = -sngRubr
            ' Second column, hit counts. Its left edge is nPanelWidth+15, which is one column plus
            ' the 10 pixel gap plus the 5 pixel margin.
            For x = VScrollBar1.Value To aTotRub.GetUpperBound(0)
                If aTotRub(x).nTotR = 0 Then
                    Exit For
                End If

                y += sngRubr
                e.Graphics.DrawString(aTotRub(x).sname, fMenu, b, nPanelWidth + 15, y)
                y += sngRubr
                rect1 = New RectangleF(nPanelWidth + 15, y + 3, aTotRub(x).nTotR * nPanelWidth / nMax(1), sngRubr - 5)
                cc1 = New Drawing2D.LinearGradientBrush(rect1, Color.CornflowerBlue, Color.LightBlue, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(cc1, rect1)
                ' In the five columns after the first, the stop test multiplies one line height by
                ' the number of entries drawn since the scroll position, instead of using y.
                If sngRubr * (x - VScrollBar1.Value) > sender.height Then
                    Exit For
                End If
            Next
            y = -sngRubr
            ' Third column, weighted scores, with its left edge at 2*nPanelWidth+25.
            For x = VScrollBar1.Value To aWeight.GetUpperBound(0)
                If aWeight(x).nWeight = 0 Then
                    Exit For
                End If

                y += sngRubr
                e.Graphics.DrawString(aWeight(x).sname, fMenu, b, nPanelWidth * 2 + 25, y)
                y += sngRubr
                rect1 = New RectangleF(nPanelWidth * 2 + 25, y + 3, aWeight(x).nWeight * nPanelWidth / nMax(2), sngRubr - 5)
                cc1 = New Drawing2D.LinearGradientBrush(rect1, Color.CornflowerBlue, Color.LightBlue, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(cc1, rect1)
                If sngRubr * (x - VScrollBar1.Value) > sender.height Then
                    Exit For
                End If
            Next
            y = -sngRubr
            ' Fourth column, incidence, with its left edge at 3*nPanelWidth+35.
            For x = VScrollBar1.Value To aIncidence.GetUpperBound(0)
                If aIncidence(x).nIncidence = 0 Then
                    Exit For
                End If

                y += sngRubr
                e.Graphics.DrawString(aIncidence(x).sname, fMenu, b, nPanelWidth * 3 + 35, y)
                y += sngRubr
                rect1 = New RectangleF(nPanelWidth * 3 + 35, y + 3, aIncidence(x).nIncidence * nPanelWidth / nMax(3), sngRubr - 5)
                cc1 = New Drawing2D.LinearGradientBrush(rect1, Color.CornflowerBlue, Color.LightBlue, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(cc1, rect1)
                If sngRubr * (x - VScrollBar1.Value) > sender.height Then
                    Exit For
                End If
            Next
            y = -sngRubr
            ' Fifth column, the expert score after all of Expert's multipliers, with its left edge
            ' at 4*nPanelWidth+45.
            For x = VScrollBar1.Value To aExpert.GetUpperBound(0)
                If aExpert(x).nExpert = 0 Then
                    Exit For
                End If

                y += sngRubr
                e.Graphics.DrawString(aExpert(x).sname, fMenu, b, nPanelWidth * 4 + 45, y)
                y += sngRubr
                rect1 = New RectangleF(nPanelWidth * 4 + 45, y + 3, aExpert(x).nExpert * nPanelWidth / nMax(4), sngRubr - 5)
                cc1 = New Drawing2D.LinearGradientBrush(rect1, Color.CornflowerBlue, Color.LightBlue, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(cc1, rect1)
                If sngRubr * (x - VScrollBar1.Value) > sender.height Then
                    Exit For
                End If
            Next
            y = -sngRubr
            ' Sixth column, elimination scores, with its left edge at 5*nPanelWidth+55. Entries
            ' zeroed by the elimination check stop this column, so only remedies found in every
            ' Elim rubric are listed.
            For x = VScrollBar1.Value To aElim.GetUpperBound(0)
                If aElim(x).nElim = 0 Then
                    Exit For
                End If

                y += sngRubr
                e.Graphics.DrawString(aElim(x).sname, fMenu, b, nPanelWidth * 5 + 55, y)
                y += sngRubr
                rect1 = New RectangleF(nPanelWidth * 5 + 55, y + 3, aElim(x).nElim * nPanelWidth / nMax(5), sngRubr - 5)
                cc1 = New Drawing2D.LinearGradientBrush(rect1, Color.CornflowerBlue, Color.LightBlue, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(cc1, rect1)
                If sngRubr * (x - VScrollBar1.Value) > sender.height Then
                    Exit For
                End If
            Next
        Catch ex As Exception
        Finally
            ' These run whether or not drawing finished, so the brush, the font and the last
            ' gradient brush are released on every paint.
            b.Dispose()
            fMenu.Dispose()
            If IsNothing(cc1) = False Then
                cc1.Dispose()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Draws the six localized column captions in yellow, centred in rectangles that use the same x
    ''' steps as Panel1's columns, each edged with white lines one pixel outside on the left and at
    ''' the right.
    ''' </summary>
    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        Dim sf As New StringFormat
        Dim b As New SolidBrush(Color.Yellow)
        Dim rect1 As RectangleF
        sf.Alignment = StringAlignment.Center
        rect1.X = 5
        rect1.Y = 0
        rect1.Height = sender.Height
        rect1.Width = nPanelWidth
        e.Graphics.DrawString(GetLocalString("Totality by grade"), Me.Font, b, rect1, sf)
        e.Graphics.DrawLine(New Pen(Color.White), rect1.Left - 1, rect1.Top, rect1.Left - 1, rect1.Bottom)
        e.Graphics.DrawLine(New Pen(Color.White), rect1.Right, rect1.Top, rect1.Right, rect1.Bottom)
        ' Each step of nPanelWidth+10 moves to the next column, which keeps the captions above the
        ' strips drawn in Panel1.
        rect1.X = rect1.X + nPanelWidth + 10
        e.Graphics.DrawString(GetLocalString("Totality by rubrics"), Me.Font, b, rect1, sf)
        e.Graphics.DrawLine(New Pen(Color.White), rect1.Left - 1, rect1.Top, rect1.Left - 1, rect1.Bottom)
        e.Graphics.DrawLine(New Pen(Color.White), rect1.Right, rect1.Top, rect1.Right, rect1.Bottom)
        rect1.X = rect1.X + nPanelWidth + 10
        e.Graphics.DrawString(GetLocalString("Weighted"), Me.Font, b, rect1, sf)
        e.Graphics.DrawLine(New Pen(Color.White), rect1.Left - 1, rect1.Top, rect1.Left - 1, rect1.Bottom)
        e.Graphics.DrawLine(New Pen(Color.White), rect1.Right, rect1.Top, rect1.Right, rect1.Bottom)
        rect1.X = rect1.X + nPanelWidth + 10
        e.Graphics.DrawString(GetLocalString("Incidence"), Me.Font, b, rect1, sf)
        e.Graphics.DrawLine(New Pen(Color.White), rect1.Left - 1, rect1.Top, rect1.Left - 1, rect1.Bottom)
        e.Graphics.DrawLine(New Pen(Color.White), rect1.Right, rect1.Top, rect1.Right, rect1.Bottom)
        rect1.X = rect1.X + nPanelWidth + 10
        e.Graphics.DrawString(GetLocalString("Expert"), Me.Font, b, rect1, sf)
        e.Graphics.DrawLine(New Pen(Color.White), rect1.Left - 1, rect1.Top, rect1.Left - 1, rect1.Bottom)
        e.Graphics.DrawLine(New Pen(Color.White), rect1.Right, rect1.Top, rect1.Right, rect1.Bottom)
        rect1.X = rect1.X + nPanelWidth + 10
        e.Graphics.DrawString(GetLocalString("Eliminating"), Me.Font, b, rect1, sf)
        e.Graphics.DrawLine(New Pen(Color.White), rect1.Left - 1, rect1.Top, rect1.Left - 1, rect1.Bottom)
        e.Graphics.DrawLine(New Pen(Color.White), rect1.Right, rect1.Top, rect1.Right, rect1.Bottom)

        b.Dispose()
        sf.Dispose()

    End Sub

    ''' <summary>
    ''' Recomputes every score for the current clipindex, applies the expert weighting, the
    ''' elimination check and the three filters, then builds the six sorted arrays, their maxima and
    ''' the scroll range, and shows the form. Any exception is swallowed by the outer Catch, and
    ''' Finally releases the database objects, hides the progress form and restores the cursor.
    ''' </summary>
    Friend Sub Repertorise()
        'Load all remedies into data table and index file
        'Needs to read the clipsymp file & determine whether it  needs
        'to look for remedy text
        'Add total to a table thingie
        Dim [rem] As Drug
        Dim rem1 As Drug
        Dim n, nMid As Integer
        Dim loop1 As Integer
        Dim remloop As Integer
        Dim loop3, loop4 As Integer
        Dim oRemTxt As DataTable = Nothing
        Dim vRemTxt As DataView = Nothing
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim loop2, vLow, vHigh, vTemp As Integer
            Dim indexnum As Integer = -1
            Dim bRem As Boolean = False
            Dim aSort() As SortData
            With RefSort
                ' One record per name in RefSort, kept in RefSort's order. The binary searches
                ' below only find names if this order is ascending under case-insensitive
                ' comparison. An empty RefSort leaves empty arrays, and reading element 0 for nMax
                ' then throws into the outer Catch before the form is shown.
                ReDim aSort(.Count - 1)
                For loop2 = 0 To .Count - 1
                    aSort(loop2).sname = .Item(loop2)
                Next
            End With
            OledbCommand1 = New OleDbCommand("SELECT * FROM Remedies", OledbConnection1)
            oRemTxt = New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(oRemTxt)
            ' The view is sorted on Remedy_Number so that Find can map a numeric remedy code to
            ' its row. Find returns -1 when no row has that number.
            vRemTxt = New DataView(oRemTxt) With {.Sort = "Remedy_Number"}

            Dim blnShow As Boolean
            Dim sngStep As Single
            ' The progress window is used only when there are more than 11 rubrics, meaning an
            ' upper bound above 10.
            blnShow = (ClipSymp.GetUpperBound(1) > 10)
            ' Aims at about 100 progress updates. With 250 rubrics the step is 2.5, and loop1 Mod
            ' 2.5 is 0 at 0, 5, 10 and so on, giving 50 updates. With 40 rubrics the step of 0.4
            ' is raised to 1, so every rubric updates the bar.
            sngStep = (ClipSymp.GetUpperBound(1) + 1) / 100
            If sngStep < 1 Then sngStep = 1
            If blnShow Then
                If IsNothing(fPr) Then fPr = New FrmProgress
                fPr.ProgressBar1.Value = 0
                fPr.Refresh()
                fPr.ProgressBar1.Maximum = ClipSymp.GetUpperBound(1)
                fPr.Show()
                fPr.Text = LocGetStr(ELocGuruStringID.Hardcode65_str)
            End If
            ' First pass. Only rubrics with lCrossRef above 0 contribute, and each one's entries
            ' are the slice ClipRem(Firstrem) to ClipRem(Lastrem) given by ClipData.
            For loop1 = 0 To ClipSymp.GetUpperBound(1)
                If ClipSymp(clipindex, loop1).lCrossRef > 0 Then
                    For loop2 = ClipData(clipindex, loop1).Firstrem To ClipData(clipindex, loop1).Lastrem
                        rem1 = ClipRem(loop2)
                        ' Entries with a code of 0 or below, or from an author that
                        ' NotExcludedAuthor rejects, add nothing.
                        If rem1.iCodeRem > 0 Then
                            If NotExcludedAuthor(rem1) Then
                                ' Only iCodeRem Mod 10000 is used as the Remedy_Number key, so
                                ' 20417 and 417 both look up row 417.
                                remloop = vRemTxt.Find(rem1.iCodeRem Mod 10000)
                                If remloop > -1 Then
                                    vLow = 0
                                    vHigh = aSort.GetUpperBound(0)
                                    indexnum = -1
                                    ' Binary search of aSort by abbreviation, halving the range on
                                    ' each comparison. indexnum stays -1 when the name is absent,
                                    ' and the hit is then ignored.
                                    Do While vLow <= vHigh
                                        vTemp = (vLow + vHigh) \ 2
                                        Select Case String.Compare(aSort(vTemp).sname, vRemTxt(remloop).Item("Abbreviation"), True)
                                            Case -1
                                                vLow = vTemp + 1
                                            Case 0
                                                indexnum = vTemp
                                                Exit Do
                                            Case 1
                                                vHigh = vTemp - 1
                                        End Select
                                    Loop
                                    If indexnum > -1 Then
                                        With aSort(indexnum)
                                            ' Each accepted hit adds to all six scores at once. A
                                            ' grade 3 hit in a rubric of Weight 2 adds 1 to nCount
                                            ' and nTotR, 3 to nTot, nIncidence and nElim, and 6 to
                                            ' nWeight.
                                            .nCount += 1
                                            .nTot += GetGradeValue(rem1.iCodeRem)
                                            .nTotR += 1
                                            .nWeight += (GetGradeValue(rem1.iCodeRem) * ClipData(clipindex, loop1).Weight)
                                            .nIncidence += GetGradeValue(rem1.iCodeRem)
                                            ' When g_sngExpWt is not 1, the expert score takes
                                            ' grade * Weight * g_sngFactorWt * g_sngExpWt. Grade
                                            ' 3, Weight 2, factor 1.5 and exponent setting 2 add
                                            ' 18; otherwise it adds the plain grade.
                                            If g_sngExpWt <> 1 Then
                                                .nExpert += (GetGradeValue(rem1.iCodeRem) * ClipData(clipindex, loop1).Weight) * g_sngFactorWt * g_sngExpWt
                                            Else
                                                .nExpert += GetGradeValue(rem1.iCodeRem)
                                            End If
                                            .nElim += GetGradeValue(rem1.iCodeRem)
                                        End With
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                If blnShow Then
                    ' loop1 is compared with the Single step, so fractional steps still hit exact
                    ' multiples, as in the 2.5 example above.
                    If loop1 Mod sngStep = 0 Then
                        fPr.UpdateProgress()
                        fPr.Refresh()
                    End If
                End If
            Next
            If blnShow Then
                fPr.Hide()
            End If
            ' Incidence becomes the grade sum times the number of hits, so a remedy seen often
            ' ranks above one with the same total from fewer rubrics.
            For loop1 = 0 To aSort.GetUpperBound(0)
                aSort(loop1).nIncidence *= aSort(loop1).nCount
            Next


            '=========Expert repertory score
            Expert(clipindex, aSort)
            '=========End of expert repertory score

            'Get the elim values
            Dim nElim As Integer
            ' Counts every rubric flagged Elim, whether or not it has a cross-reference.
            For loop1 = 0 To ClipSymp.GetUpperBound(1)
                If ClipData(clipindex, loop1).Elim Then
                    nElim += 1
                End If
            Next
            ' Elimination pass. For each hit, it counts how many Elim rubrics also contain the
            ' same remedy number, one per rubric because of the Exit For. If that count is below
            ' nElim, the remedy's nElim score is cleared. With 3 Elim rubrics and a remedy found
            ' in 2, the count of 2 is below 3 and the score goes to 0. With no Elim rubrics both
            ' counts are 0 and nothing is cleared.
            For loop1 = 0 To ClipSymp.GetUpperBound(1)
                If ClipSymp(clipindex, loop1).lCrossRef > 0 Then
                    For loop2 = ClipData(clipindex, loop1).Firstrem To ClipData(clipindex, loop1).Lastrem
                        rem1 = ClipRem(loop2)
                        ' The outer hit is skipped when its source code is listed in asAuthEx. The
                        ' inner Elim rubric entries are screened with NotExcludedAuthor instead.
                        bRem = (asAuthEx.IndexOf(CType(rem1.iCodeSrc, Object)) > -1)
                        If bRem = False Then
                            Dim nGrade As Integer = 0
                            rem1.iCodeRem = rem1.iCodeRem Mod 10000
                            'need to see weighted criteria re caus/elim on rem1
                            For loop3 = 0 To ClipSymp.GetUpperBound(1)
                                ' An Elim rubric whose lCrossRef is 0 is still counted in nElim
                                ' but supplies no entries, so no remedy can reach the full count
                                ' while such a rubric exists.
                                If ClipData(clipindex, loop3).Elim Then
                                    'need to make this the same weighting for cause as
                                    'does in reporting etc
                                    If ClipSymp(clipindex, loop3).lCrossRef > 0 Then
                                        For loop4 = ClipData(clipindex, loop3).Firstrem To ClipData(clipindex, loop3).Lastrem
                                            [rem] = ClipRem(loop4)
                                            If NotExcludedAuthor([rem]) Then
                                                If (rem1.iCodeRem Mod 10000) = ([rem].iCodeRem Mod 10000) Then
                                                    nGrade += 1
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                            If nGrade < nElim Then
                                remloop = vRemTxt.Find(rem1.iCodeRem Mod 10000)
                                If remloop > -1 Then
                                    vLow = 0
                                    vHigh = aSort.GetUpperBound(0)
                                    indexnum = -1
                                    Do While vLow <= vHigh
                                        vTemp = (vLow + vHigh) \ 2
                                        ' StrComp follows Option Compare Text here, so this search
                                        ' orders names the same way as the case-insensitive
                                        ' String.Compare in the first pass.
                                        Select Case StrComp(aSort(vTemp).sname, vRemTxt(remloop).Item("Abbreviation"))
                                            Case -1
                                                vLow = vTemp + 1
                                            Case 0
                                                indexnum = vTemp
                                                Exit Do
                                            Case 1
                                                vHigh = vTemp - 1
                                        End Select
                                    Loop
                                    ' If the binary search misses, for example because aSort is
                                    ' not in the search's order, a linear scan checks every name
                                    ' before the hit is given up.
                                    If indexnum = -1 Then
                                        For vTemp = 0 To aSort.GetUpperBound(0)
                                            If StrComp(aSort(vTemp).sname, vRemTxt(remloop).Item("Abbreviation")) = 0 Then
                                                indexnum = vTemp
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    If indexnum <> -1 Then
                                        aSort(indexnum).nElim = 0
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' Filter passes in this order: 0 applies the miasm, state, frequency, family and
            ' general criteria, 1 applies the class keys, and 2 applies the asPer text. Each pass
            ' only clears nCount on failing entries and skips entries already at 0. The score
            ' fields are left as they are.
            StripFilter(0, clipindex, aSort)
            StripFilter(1, clipindex, aSort)
            StripFilter(2, clipindex, aSort)

            ' SortData is a Structure, so each assignment below copies the record. Sorting one
            ' array therefore leaves the other five in their own order.
            ReDim aTot(aSort.GetUpperBound(0))
            ReDim aTotRub(aSort.GetUpperBound(0))
            ReDim aWeight(aSort.GetUpperBound(0))
            ReDim aIncidence(aSort.GetUpperBound(0))
            ReDim aExpert(aSort.GetUpperBound(0))
            ReDim aElim(aSort.GetUpperBound(0))

            For loop1 = 0 To aSort.GetUpperBound(0)
                aTot(loop1) = aSort(loop1)
                aTotRub(loop1) = aSort(loop1)
                aWeight(loop1) = aSort(loop1)
                aIncidence(loop1) = aSort(loop1)
                aExpert(loop1) = aSort(loop1)
                aElim(loop1) = aSort(loop1)
            Next
            Dim oTotal As TotalComparer = New TotalComparer
            ' Each array is sorted by its own comparer. Element 0 must hold the largest value of
            ' that measure, because nMax and the paint scaling read it.
            Array.Sort(aTot, oTotal)
            Dim orTotal As TotalRComparer = New TotalRComparer
            Array.Sort(aTotRub, orTotal)
            Dim orWeight As WeightComparer = New WeightComparer
            Array.Sort(aWeight, orWeight)
            Dim orIncidence As IncidenceComparer = New IncidenceComparer
            Array.Sort(aIncidence, orIncidence)
            Dim orExpert As ExpertComparer = New ExpertComparer
            Array.Sort(aExpert, orExpert)
            Dim orElim As ElimComparer = New ElimComparer
            Array.Sort(aElim, orElim)

            ' The scale for each column is the value at index 0 of its sorted array, read after
            ' sorting.
            nMax(0) = aTot(0).nTot
            nMax(1) = aTotRub(0).nTotR
            nMax(2) = aWeight(0).nWeight
            nMax(3) = aIncidence(0).nIncidence
            nMax(4) = aExpert(0).nExpert
            nMax(5) = aElim(0).nElim

            ' Finds the first position where the values summed across the sorted copies are all
            ' zero and makes that the scroll limit. If no such position exists, the limit stays as
            ' it was.
            For loop1 = 0 To aSort.GetUpperBound(0)
                If (aTot(loop1).nTotR + aTotRub(loop1).nTotR + aWeight(loop1).nWeight + aIncidence(loop1).nIncidence + aExpert(loop1).nExpert + aElim(loop1).nElim) = 0 Then
                    VScrollBar1.Maximum = loop1
                    Exit For
                End If
            Next

            'The following line seems to initialise something
            'so that the remedy list box on the repertory form
            'works properly
            'It just had to be someplace where we knew value of clipindex
            'was good - haven't given it much though it works so leave it now
            clipindex = clipindex 'giving remlist .Find problems (v733) if not showing form before!!!!!!
            ' Show is attempted in its own Try so that a failure to show does not skip the
            ' counting and cleanup that follow.
            Try
                MyBase.Show()
            Catch ex As Exception

            End Try
            'Ensure all numbers are picked up.
            nRemCount = 0
            For loop1 = 0 To aSort.GetUpperBound(0)
                ' The Integer nCount is tested as a Boolean, so any nonzero count counts as a
                ' surviving entry.
                If aSort(loop1).nCount Then
                    nRemCount += 1
                End If
            Next
            If nRemCount = 0 Then
                nRemCount = 1
            End If

            'Clear sort arrays
            aSort = Nothing
            If loading = False Then
                Panel1.Refresh()
            End If

        Catch ex As Exception

        Finally
            ' The adapter and command are form-level fields that Expert and StripFilter also
            ' replace, so only the last ones assigned are released here. The progress form is
            ' hidden and the cursor reset even when an exception ended the work early.
            If IsNothing(vRemTxt) = False Then
                vRemTxt.Dispose()
            End If
            If IsNothing(oRemTxt) = False Then
                oRemTxt.Dispose()
            End If
            If IsNothing(OledbDataAdapter1) = False Then
                OledbDataAdapter1.Dispose()
            End If
            If IsNothing(OledbCommand1) = False Then
                OledbCommand1.Dispose()
            End If
            If IsNothing(fPr) = False Then fPr.Hide()
            System.Windows.Forms.Cursor.Current = Cursors.Arrow
        End Try

    End Sub

    ''' <summary>
    ''' Hides the form. The data stays in place, as with closing.
    ''' </summary>
    Private Sub ButtonItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Toggles the settings panel that Resize keeps pinned to the right edge.
    ''' </summary>
    Private Sub ButtonItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Me.PnlPref.Visible = Not Me.PnlPref.Visible
    End Sub

    ''' <summary>
    ''' Clears nCount on every entry that fails the filter chosen by Index, and skips entries whose
    ''' nCount is already 0. The Generals, Families and Sizes lookups are loaded first, sorted on
    ''' their code columns, so that a code stored in a Remedies row can be turned into its text with
    ''' Find. An early Exit Sub leaves the class or asPer filter unapplied.
    ''' </summary>
    Private Sub StripFilter(ByRef Index As Short, ByRef clipindex As Short, ByRef assort() As SortData)
        'The following code sets the filter for the firm remedy list.
        'So filtering rubrics by state works here but not for individual
        'The remedy list in the repertory form needs to be set in the
        'same way
        'Categories:
        '   Grade
        '   Cause
        '   Elimination
        '   Class one items:
        '       Sub classes (hierarchical) to form search
        '       States (if neither sex nor season is search criterion use state)
        '       Working out whether different castes & genders can be consolidated
        '       Look at possibility of system for recording if different sets of symptoms
        '       have different castes or genders.  Largely doesn't make sense from
        '       a practice point of view but for use in research potentially quite useful.
        'If one rubric remedy meet criteria remove others
        'This leads to a final sub-routine being set up to remove
        'remedies from the remedy array which doesn't meet the criteria
        'for that rubric

        Dim loop1, temp1, loop4, loop5, loop6 As Short
        Dim i, j, k As Integer
        Dim temp As String = ""
        Dim strCrit As String
        Dim aryClass() As Short
        Dim oRem As DataTable = Nothing
        Dim vRemFilter As DataView = Nothing
        Dim oGeneral As DataTable = Nothing
        Dim vGeneral As DataView = Nothing
        Dim oFamily As DataTable = Nothing
        Dim vFamily As DataView = Nothing
        Dim oSize As DataTable = Nothing
        Dim vSize As DataView = Nothing
        Dim CritCount, cCount As Short
        Dim bMatch As Boolean

        OledbCommand1 = New OleDbCommand("SELECT * FROM Generals;", OledbConnection1)
        oGeneral = New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(oGeneral)
        vGeneral = New DataView(oGeneral) With {.Sort = "[Generals Code]"}
        OledbCommand1 = New OleDbCommand("SELECT * FROM Families;", OledbConnection1)
        oFamily = New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(oFamily)
        vFamily = New DataView(oFamily) With {.Sort = "[Family Code]"}
        OledbCommand1 = New OleDbCommand("SELECT * FROM Sizes;", OledbConnection1)
        oSize = New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(oSize)
        vSize = New DataView(oSize) With {.Sort = "[Type Code]"}

        ' Index 0 runs five criteria groups in turn: asMiasm, asState, asFreq, asFamily and
        ' asGeneral. Each group reads the criteria stored for this clip row from index 1 upward.
        If Index = 0 Then
            For loop1 = 0 To 4
                CritCount = 0
                Select Case loop1
                    Case 0
                        ' CritCount is the number of leading non-empty criteria, up to the first
                        ' empty one. If entries 1 to 3 are "A", "B" and "", CritCount is 2. If
                        ' none is empty it stays at the upper bound.
                        CritCount = UBound(asMiasm, 2)
                        For temp1 = 1 To UBound(asMiasm, 2)
                            If Len(asMiasm(clipindex, temp1)) = 0 Then
                                CritCount = temp1 - 1
                                Exit For
                            End If
                        Next
                        ' Builds a RowFilter such as "A=True OR B=True " over the full Remedies
                        ' table. Only remedies with at least one of these columns True remain
                        ' visible to Find.
                        If CritCount > 0 Then
                            With New System.Text.StringBuilder
                                strCrit = "SELECT * FROM Remedies"
                                For temp1 = 1 To UBound(asMiasm, 2)
                                    If Len(asMiasm(clipindex, temp1)) > 0 Then
                                        If .Length > 0 Then
                                            .Append("OR ")
                                        End If
                                        .Append(asMiasm(clipindex, temp1) & "=True ")
                                    End If
                                Next
                                OledbCommand1 = New OleDbCommand(strCrit, OledbConnection1)
                                oRem = New DataTable
                                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                                OledbDataAdapter1.Fill(oRem)

                                vRemFilter = New DataView(oRem)
                                vRemFilter.RowFilter = .ToString
                            End With
                        End If
                    ' State criteria are matched by text. The joined query returns each remedy's
                    ' abbreviation with its state text from the column named by sStateTypeText,
                    ' and each entry is later compared with the criteria.
                    Case 1
                        CritCount = UBound(asState, 2)
                        For temp1 = 1 To UBound(asState, 2)
                            If Len(asState(clipindex, temp1)) = 0 Then
                                CritCount = temp1 - 1
                                Exit For
                            End If
                        Next
                        If CritCount > 0 Then
                            With New System.Text.StringBuilder
                                strCrit = "SELECT * FROM Remedies"
                                For temp1 = 1 To UBound(asState, 2)
                                    If Len(asState(clipindex, temp1)) > 0 Then
                                        If .Length > 0 Then
                                            .Append("OR ")
                                        End If
                                        .Append(asState(clipindex, temp1) & "=True ")
                                    End If
                                Next
                                If .Length > 0 Then
                                    strCrit = strCrit & " WHERE " & .ToString & ";"
                                End If
                                ' The INNER JOIN drops remedies that have no matching States row,
                                ' so those entries are not found later and are cleared.
                                If .Length > 0 Then
                                    OledbCommand1 = New OleDbCommand("SELECT Abbreviation, States.[" & sStateTypeText & "] FROM Remedies INNER JOIN States ON Remedies.[StateType]=[States].[StateType];", OledbConnection1)
                                Else
                                    OledbCommand1 = New OleDbCommand("SELECT Abbreviation, States.[" & sStateTypeText & "] FROM Remedies LEFT JOIN States ON Remedies.[StateType]=[States].[StateType];", OledbConnection1)
                                End If
                                oRem = New DataTable
                                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                                OledbDataAdapter1.Fill(oRem)

                                vRemFilter = New DataView(oRem)
                            End With
                        End If
                    Case 2
                        CritCount = asFreq.GetUpperBound(1)
                        For temp1 = 1 To asFreq.GetUpperBound(1)
                            If Len(asFreq(clipindex, temp1)) = 0 Then
                                CritCount = temp1 - 1
                                Exit For
                            End If
                        Next
                        ' Frequency matching needs each remedy's Size code, so the whole Remedies
                        ' table is loaded whenever asFreq has any criteria slots.
                        If asFreq.GetUpperBound(1) > 0 Then
                            OledbCommand1 = New OleDbCommand("SELECT * FROM Remedies;", OledbConnection1)
                            oRem = New DataTable
                            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                            OledbDataAdapter1.Fill(oRem)

                            vRemFilter = New DataView(oRem)
                        End If
                    ' Family and general matching read the numbered Family_ and General_ columns,
                    ' so the whole Remedies table is loaded.
                    Case 3
                        CritCount = UBound(asFamily, 2)
                        For temp1 = 1 To UBound(asFamily, 2)
                            If Len(asFamily(clipindex, temp1)) = 0 Then
                                CritCount = temp1 - 1
                                Exit For
                            End If
                        Next
                        strCrit = "SELECT * FROM Remedies;"
                        OledbCommand1 = New OleDbCommand(strCrit, OledbConnection1)
                        oRem = New DataTable
                        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(oRem)

                        vRemFilter = New DataView(oRem)
                    Case 4
                        CritCount = UBound(asGeneral, 2)
                        For temp1 = 1 To UBound(asGeneral, 2)
                            If Len(asGeneral(clipindex, temp1)) = 0 Then
                                CritCount = temp1 - 1
                                Exit For
                            End If
                        Next
                        strCrit = "SELECT * FROM Remedies;"
                        OledbCommand1 = New OleDbCommand(strCrit, OledbConnection1)
                        oRem = New DataTable
                        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(oRem)
                        vRemFilter = New DataView(oRem)
                End Select
                ' Sorting on Abbreviation lets Find locate an entry by its sname.
                If IsNothing(vRemFilter) = False Then
                    vRemFilter.Sort = "Abbreviation"
                End If

                ' Each group is applied only when it has at least one criterion, because for loop1
                ' from 0 to 4 this test reduces to CritCount > 0.
                If loop1 = 0 And CritCount > 0 Or loop1 = 1 And CritCount > 0 Or loop1 = 2 And CritCount > 0 Or loop1 = 3 And CritCount > 0 Or loop1 = 4 And CritCount > 0 Then
                    For loop4 = 0 To assort.GetUpperBound(0)
                        If assort(loop4).nCount > 0 Then
                            ' An entry whose abbreviation is absent from the current view, whether
                            ' filtered out or missing from the join, is cleared in the Else
                            ' branch.
                            i = vRemFilter.Find(assort(loop4).sname)
                            If i > -1 Then
                                Select Case loop1
                                    ' For the miasm group, being present in the row-filtered view
                                    ' is the whole test, so no further check is made here.
                                    Case 0
                                        'State of mind
                                        'If there is more than one criteria
                                        'for any grouping must check each in turn
                                        'not just the last one
                                    Case 1
                                        ' Keeps the entry if its state text equals any one
                                        ' criterion, so the criteria combine with OR.
                                        If CritCount > 0 Then
                                            bMatch = False
                                            For loop5 = 1 To CritCount
                                                If Len(asState(clipindex, loop5)) > 0 Then
                                                    If vRemFilter(i).Item(sStateTypeText) = asState(clipindex, loop5) Then
                                                        bMatch = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                            If bMatch = False Then
                                                assort(loop4).nCount = 0
                                            End If
                                        End If
                                    Case 2
                                        'Frequency
                                        If CritCount > 0 Then
                                            bMatch = False
                                            For loop5 = 1 To CritCount
                                                ' The remedy's Size code is turned into its text in
                                                ' the Sizes view and compared with each criterion,
                                                ' and any match keeps the entry. A null Size or
                                                ' unknown code can never match.
                                                If IsDBNull(vRemFilter(i).Item("Size")) = False Then
                                                    k = vSize.Find(vRemFilter(i).Item("Size"))
                                                    If k > -1 Then
                                                        If asFreq(clipindex, loop5) = vSize(k).Item(sSizeTypeText) Then
                                                            bMatch = True
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            Next
                                            If bMatch = False Then
                                                assort(loop4).nCount = 0
                                            End If
                                        End If
                                    Case 3
                                        'Family
                                        If CritCount > 0 Then
                                            bMatch = False
                                            'This loop cycles through the criteria
                                            'That the user has entered
                                            'So looping through these we determine
                                            'the number of successful matches
                                            For loop5 = 1 To CritCount
                                                'Loop through the number of families set up in the program
                                                For loop6 = 1 To nCntFamilies
                                                    'if contains an entry, not dbnull
                                                    If IsDBNull(vRemFilter(i).Item("Family_" & loop6)) = False Then
                                                        'What is i?  it is the dataview for the specific remedy
                                                        'From the list of remedies.
                                                        j = vFamily.Find(vRemFilter(i).Item("Family_" & loop6))
                                                        If j > -1 Then
                                                            'So basically if the users search criteria is the
                                                            'same value as the value in any of the families for
                                                            'the value currently being examined it is assumed d'accord
                                                            If asFamily(clipindex, loop5) = vFamily(j).Item(sFamilyText) Then
                                                                bMatch = True
                                                                Exit For
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                                If bMatch Then
                                                    Exit For
                                                End If
                                            Next
                                            If bMatch = False Then
                                                assort(loop4).nCount = 0
                                            End If
                                        End If
                                    Case 4
                                        'General
                                        If CritCount > 0 Then
                                            bMatch = False
                                            temp1 = 0
                                            For loop5 = 1 To CritCount
                                                For loop6 = 1 To nCntGenerals
                                                    If IsDBNull(vRemFilter(i).Item("General_" & loop6)) = False Then
                                                        j = vGeneral.Find(vRemFilter(i).Item("General_" & loop6))
                                                        If j > -1 Then
                                                            If asGeneral(clipindex, loop5) = vGeneral(j).Item(sGeneralsText) Then
                                                                temp1 += 1
                                                                Exit For
                                                            End If
                                                        End If
                                                    Else
                                                        ' When bShowUnclassed is set, a remedy whose
                                                        ' General_1 is null counts as matching every
                                                        ' criterion, so unclassified remedies pass.
                                                        If loop6 = 1 And bShowUnclassed = True Then
                                                            temp1 += 1
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            Next
                                            '
                                            'Unless the generals specified for the
                                            'current remedy include as many matches
                                            'as the number of criteria entered the
                                            'remedy is removed
                                            '
                                            If temp1 >= CritCount Then
                                                bMatch = True
                                            End If
                                            If bMatch = False Then
                                                assort(loop4).nCount = 0
                                            End If
                                        End If
                                End Select
                            Else
                                assort(loop4).nCount = 0
                            End If
                        End If
                    Next
                End If
            Next
        ElseIf Index = 1 Then
            ' A first class key of "Root", or an empty one, means no class filter for this clip
            ' row.
            If asClass(clipindex, 0).key = "Root" Or Len(asClass(clipindex, 0).key) = 0 Then
                Exit Sub
            End If
            ' Sized for all slots, then cut back to the number of keys read. Keys in slots 0 and 1
            ' followed by an empty slot leave loop1 at 2 and aryClass as 0 to 1.
            ReDim aryClass(asClass.GetUpperBound(1))
            With New System.Text.StringBuilder
                For loop1 = 0 To asClass.GetUpperBound(1)
                    If Len(asClass(clipindex, loop1).key) = 0 Then Exit For
                    If .Length > 0 Then
                        .Append(" OR ")
                    End If
                    ' Keys containing "SC2" or "SC1" give their number from character 7 on, and
                    ' other keys from character 4 on. The rest must convert to Short, or the
                    ' exception leaves this method and is absorbed by Repertorise.
                    If asClass(clipindex, loop1).key.IndexOf("SC2") > -1 Then
                        temp = "Sub-Class 2"
                        aryClass(loop1) = CType(Mid(asClass(clipindex, loop1).key, 7), Short)
                        ' Builds an OR filter such as "[Sub-Class 2] = 15 OR [Classification] =
                        ' 3", so a remedy passes if any listed column value is selected.
                        .Append("[" & temp & "] = " & aryClass(loop1))
                    ElseIf asClass(clipindex, loop1).key.IndexOf("SC1") > -1 Then
                        temp = "Sub-Class 1"
                        aryClass(loop1) = CType(Mid(asClass(clipindex, loop1).key, 7), Short)
                        .Append("[" & temp & "] = " & aryClass(loop1))
                    Else
                        temp = "Classification"
                        aryClass(loop1) = CType(Mid(asClass(clipindex, loop1).key, 4), Short)
                        .Append("[" & temp & "] = " & aryClass(loop1))
                    End If
                Next
                ReDim Preserve aryClass(loop1 - 1)
                ' All three class columns are fetched, as the filter may name any of them.
                OledbCommand1 = New OleDbCommand("SELECT Remedies.Classification, Remedies.[Sub-Class 1], Remedies.[Sub-Class 2], Abbreviation FROM Remedies", OledbConnection1)
                oRem = New DataTable
                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(oRem)

                vRemFilter = New DataView(oRem)
                vRemFilter.RowFilter = .ToString
                vRemFilter.Sort = "Abbreviation"
            End With
            ' Entries missing from the filtered view are cleared. Those present are checked again
            ' against every selected number in all three class columns, skipping nulls.
            For loop1 = 0 To assort.GetUpperBound(0)
                If assort(loop1).nCount > 0 Then
                    i = vRemFilter.Find(assort(loop1).sname)
                    If i > -1 Then
                        bMatch = False
                        For loop4 = 0 To UBound(aryClass, 1)
                            ' A remedy is kept if one of its class values equals any of the
                            ' selected classes.
                            For Each temp In {"Classification", "Sub-Class 1", "Sub-Class 2"}
                                If Not IsDBNull(vRemFilter(i).Item(temp)) AndAlso aryClass(loop4) = vRemFilter(i).Item(temp) Then
                                    bMatch = True
                                    Exit For
                                End If
                            Next
                            If bMatch Then Exit For
                        Next
                        If bMatch = False Then
                            assort(loop1).nCount = 0
                        End If
                    Else
                        assort(loop1).nCount = 0
                    End If
                End If
            Next
        ElseIf Index = 2 Then
            ' Index 2 turns the asPer text into a class filter. Text with ":" names a Sub Class 2
            ' row on the left and part of a Sub Class 1 name on the right, both required. Text
            ' containing the localized word "Stage" names a Sub Class 2 row, and text containing
            ' "Series" names part of a Sub Class 1 name.
            If Len(asPer(clipindex).Str) = 0 Then
                Exit Sub
            End If
            ReDim aryClass(0)
            If asPer(clipindex).Str.IndexOf(":") > -1 Then
                OledbCommand1 = New OleDbCommand("SELECT * FROM [Sub Class 2] WHERE [" & sSubClass2Name & "]=?", OledbConnection1)
                ' The left part is trimmed and matched exactly. For "Alpha : Beta", "Alpha" goes
                ' to the Sub Class 2 query and "Beta" to the Sub Class 1 query. OleDb binds the ?
                ' placeholders by position.
                OledbCommand1.Parameters.AddWithValue("?", Mid(asPer(clipindex).Str, 1, InStr(asPer(clipindex).Str, ":") - 1).Trim())
                oRem = New DataTable
                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(oRem)

                vRemFilter = New DataView(oRem)
                If vRemFilter.Count > 0 Then
                    temp = "[Sub-Class 2]=" & vRemFilter(0).Item("Sub-Class 2 Ref")
                End If
                '
                'Sub-Class 1
                OledbCommand1 = New OleDbCommand("SELECT * FROM [Sub Class 1] WHERE Instr([" & sSubClass1Name & "],?)>0;", OledbConnection1)
                OledbCommand1.Parameters.AddWithValue("?", Mid(asPer(clipindex).Str, InStr(asPer(clipindex).Str, ":") + 1).Trim())
                oRem = New DataTable
                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(oRem)

                vRemFilter = New DataView(oRem)
                If vRemFilter.Count > 0 Then
                    ' The two references are joined with AND only when both were found. If just
                    ' one was found, that one alone is the filter.
                    temp = temp & If(Len(temp) > 0, " AND ", "") & "[Sub-Class 1]=" & vRemFilter(0).Item("Sub Class 1 Ref")
                End If
            ElseIf asPer(clipindex).Str.IndexOf(GetLocalString("Stage")) > -1 Then
                OledbCommand1 = New OleDbCommand("SELECT * FROM [Sub Class 2] WHERE [" & sSubClass2Name & "]=?;", OledbConnection1)
                OledbCommand1.Parameters.AddWithValue("?", asPer(clipindex).Str)
                oRem = New DataTable
                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(oRem)

                vRemFilter = New DataView(oRem)
                If vRemFilter.Count > 0 Then
                    temp = "[Sub-Class 2]=" & vRemFilter(0).Item("Sub-Class 2 Ref")
                End If
            ElseIf asPer(clipindex).Str.IndexOf(GetLocalString("Series")) > -1 Then
                OledbCommand1 = New OleDbCommand("SELECT * FROM [Sub Class 1] WHERE Instr([" & sSubClass1Name & "],?)>0", OledbConnection1)
                OledbCommand1.Parameters.AddWithValue("?", asPer(clipindex).Str)
                oRem = New DataTable
                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(oRem)

                vRemFilter = New DataView(oRem)
                If vRemFilter.Count > 0 Then
                    temp = "[Sub-Class 1]=" & vRemFilter(0).Item("Sub Class 1 Ref")
                End If
            End If
            ' When no class reference could be resolved, temp is still empty and no remedy is
            ' filtered.
            If Len(temp) = 0 Then
                Exit Sub
            End If
            OledbCommand1 = New OleDbCommand("SELECT Remedies.Abbreviation, [Sub-Class 1], [Sub-Class 2] FROM Remedies", OledbConnection1)
            oRem = New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(oRem)

            vRemFilter = New DataView(oRem)
            vRemFilter.RowFilter = temp
            vRemFilter.Sort = "Abbreviation"
            ' Only presence in the view filtered by temp matters. Entries not found are cleared
            ' and the others are left unchanged.
            For loop1 = 0 To assort.GetUpperBound(0)
                If assort(loop1).nCount > 0 Then
                    i = vRemFilter.Find(assort(loop1).sname)
                    If i > -1 Then
                    Else
                        assort(loop1).nCount = 0
                    End If
                End If
            Next

        End If
        ' Releases the lookup tables, the last filter view and table, and the shared adapter and
        ' command.
        If IsNothing(vFamily) = False Then
            vFamily.Dispose()
        End If
        If IsNothing(oFamily) = False Then
            oFamily.Dispose()
        End If
        If IsNothing(vGeneral) = False Then
            vGeneral.Dispose()
        End If
        If IsNothing(oGeneral) = False Then
            oGeneral.Dispose()
        End If
        If IsNothing(vRemFilter) = False Then
            vRemFilter.Dispose()
        End If
        If IsNothing(oRem) = False Then
            oRem.Dispose()
        End If
        If IsNothing(vSize) = False Then
            vSize.Dispose()
        End If
        If IsNothing(oSize) = False Then
            oSize.Dispose()
        End If
        If IsNothing(OledbDataAdapter1) = False Then
            OledbDataAdapter1.Dispose()
        End If
        If IsNothing(OledbCommand1) = False Then
            OledbCommand1.Dispose()
        End If
        aryClass = Nothing
    End Sub

    ''' <summary>
    ''' Multiplies each entry's nExpert by up to five factors, one pass per factor: rubric size,
    ''' remedy size class, grade significance, causation rubrics and elimination rubrics. In each
    ''' pass, nCount collects one factor per aSort index, and a later rubric overwrites an earlier
    ''' one, so a remedy gets one factor per pass however many rubrics name it. The factor is then
    ''' applied once to every index with a nonzero value.
    ''' </summary>
    Private Sub Expert(ByVal iClip As Short, ByRef assort() As SortData)
        'This is the expert repertory score
        'Values for sizes can be stored
        Dim sTemp As String
        Dim loop1 As Short
        Dim loop2 As Integer
        Dim remix As Integer
        Dim rem1 As Drug
        Dim uprint, lprint As Short
        Dim szVal As Single
        ' Maps each Sizes Type Code, used as a string key, to a weight taken from global settings
        ' by its Type Text. Unrecognized texts get 0.
        Dim pbArrowCollection As New Collection
        OledbCommand1 = New OleDbCommand("SELECT * FROM Sizes;", OledbConnection1)
        Dim oDt As New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(oDt)
        Dim vDv As DataView = New DataView(oDt)
        Dim nSizeCount As Short
        If vDv.Count > 0 Then
            For nSizeCount = 0 To vDv.Count - 1
                ' A duplicate Type Code makes Add throw, and the Try skips that row, so the first
                ' weight stored for a code is kept.
                Try
                    sTemp = vDv(nSizeCount).Item("Type Text")
                    'Have discounted notion of large being bigger than tiny
                    'Uses these numbers as weighting
                    If String.Compare(sTemp, "FREQUENT", True) = 0 Then
                        pbArrowCollection.Add(g_sngSizeFrequent, vDv(nSizeCount).Item("Type Code"))
                    ElseIf String.Compare(sTemp, "INFREQUENT", True) = 0 Then
                        pbArrowCollection.Add(g_sngSizeInfrequent, vDv(nSizeCount).Item("Type Code"))
                    ElseIf String.Compare(sTemp, "POLYCHREST", True) = 0 Then
                        pbArrowCollection.Add(g_sngSizePolychrest, vDv(nSizeCount).Item("Type Code"))
                    ElseIf String.Compare(sTemp, "SMALL", True) = 0 Then
                        pbArrowCollection.Add(g_sngSizeSmall, vDv(nSizeCount).Item("Type Code"))
                    ElseIf String.Compare(sTemp, "TINY", True) = 0 Then
                        pbArrowCollection.Add(g_sngSizeTiny, vDv(nSizeCount).Item("Type Code"))
                    Else
                        pbArrowCollection.Add(0, vDv(nSizeCount).Item("Type Code"))
                    End If
                Catch ex As Exception

                End Try
            Next
        End If

        OledbCommand1 = New OleDbCommand("SELECT * FROM Remedies;", OledbConnection1)
        oDt = New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(oDt)
        vDv = New DataView(oDt)
        vDv.Sort = "Remedy_Number"
        ' Starts with one slot and grows with ReDim Preserve up to the highest index assigned. A
        ' slot left at 0 means the entry is unaffected in that pass.
        Dim nCount() As Single = New Single(0) {}
        Dim x, y, z As Short
        Dim sngFct As Single
        For loop1 = 0 To ClipSymp.GetUpperBound(1)
            'Assigns the size weighting to each remedy and then
            'Applies it to class2 in the assort array
            '
            '=====For each remedy mulitply by the number of symptoms in class2
            '=====In reality at the moment there are very few remedies with more
            '       than 10 symptoms thus is already taken into account
            '       another option is needed for where a remedy has a large number
            '=====So we must allow for change
            'Because there is not necessarily a remedy for each symptom
            If (ClipData(iClip, loop1).Lastrem - ClipData(iClip, loop1).Firstrem) + 1 <= 10 Then
                sngFct = g_sngFactorSRP * g_sngExpSRP
            ElseIf (ClipData(iClip, loop1).Lastrem - ClipData(iClip, loop1).Firstrem) + 1 <= 20 Then
                sngFct = g_sngFactorSRP2 * g_sngExpSRP
            Else
                sngFct = 1
            End If
            If ClipSymp(iClip, loop1).lCrossRef > 0 Then
                For loop2 = ClipData(iClip, loop1).Firstrem To ClipData(iClip, loop1).Lastrem
                    rem1 = ClipRem(loop2)
                    ' A failed lookup or conversion for one entry skips only that entry.
                    Try 'to handle remedy number error
                        If NotExcludedAuthor(rem1) Then
                            remix = vDv.Find((rem1.iCodeRem Mod 10000))
                            If remix > -1 Then
                                uprint = 0
                                y = assort.GetUpperBound(0)
                                z = -1
                                ' The same binary search and linear fallback as in Repertorise,
                                ' comparing names without regard to case, to find the aSort index
                                ' z of the looked-up abbreviation.
                                Do While uprint <= y
                                    lprint = (uprint + y) \ 2
                                    Select Case String.Compare(assort(lprint).sname, vDv(remix).Item("Abbreviation"), True)
                                        Case 0
                                            z = lprint
                                            Exit Do
                                        Case -1
                                            uprint = lprint + 1
                                        Case 1
                                            y = lprint - 1
                                    End Select
                                Loop
                                If z = -1 Then
                                    For lprint = 0 To assort.GetUpperBound(0)
                                        If String.Compare(assort(lprint).sname, vDv(remix).Item("Abbreviation"), True) = 0 Then
                                            z = lprint
                                            Exit For
                                        End If
                                    Next
                                End If
                                If z <> -1 Then
                                    If z > UBound(nCount, 1) Then
                                        ReDim Preserve nCount(z)
                                    End If
                                    nCount(z) = sngFct
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If
        Next
        ' A Single used as a Boolean is True when nonzero, so only entries that received a factor
        ' in this pass are multiplied.
        For loop1 = 0 To UBound(nCount, 1)
            If nCount(loop1) Then
                assort(loop1).nExpert *= nCount(loop1)
            End If
        Next
        ' Resets the factors so the size pass starts with no carried-over values.
        ReDim nCount(0)
        'Weighting for size
        For loop1 = 0 To ClipSymp.GetUpperBound(1)
            If ClipSymp(iClip, loop1).lCrossRef > 0 Then
                For loop2 = ClipData(iClip, loop1).Firstrem To ClipData(iClip, loop1).Lastrem
                    rem1 = ClipRem(loop2)
                    If NotExcludedAuthor(rem1) Then
                        remix = vDv.Find((rem1.iCodeRem Mod 10000))
                        If remix > -1 Then
                            uprint = 0
                            y = assort.GetUpperBound(0)
                            z = -1
                            Do While uprint <= y
                                lprint = (uprint + y) \ 2
                                Select Case String.Compare(assort(lprint).sname, vDv(remix).Item("Abbreviation"), True)
                                    Case 0
                                        z = lprint
                                        Exit Do
                                    Case -1
                                        uprint = lprint + 1
                                    Case 1
                                        y = lprint - 1
                                End Select
                            Loop
                            If z = -1 Then
                                For lprint = 0 To assort.GetUpperBound(0)
                                    If String.Compare(assort(lprint).sname, vDv(remix).Item("Abbreviation"), True) = 0 Then
                                        z = lprint
                                        Exit For
                                    End If
                                Next
                            End If
                            ' A Size with no matching Type Code in the collection, or a null
                            ' Size, gets no size weighting (1), as when the pass is off.
                            If g_sngExpSmall <> 1 AndAlso pbArrowCollection.Contains(vDv(remix).Item("Size").ToString()) Then
                                szVal = (pbArrowCollection(CStr(vDv(remix).Item("Size"))) * g_sngFactorSmall) * g_sngExpSmall
                            Else
                                szVal = 1
                            End If
                            If z <> -1 Then
                                If z > UBound(nCount, 1) Then
                                    ReDim Preserve nCount(z)
                                End If
                                nCount(z) = szVal
                            End If
                        End If
                    End If
                Next
            End If
        Next
        For loop1 = 0 To UBound(nCount, 1)
            If nCount(loop1) Then
                assort(loop1).nExpert *= nCount(loop1)
            End If
        Next
        ReDim nCount(0)
        Dim nGrade1, nGrade2 As Short
        'Weighted decision - remedy more than once if repeated more than once
        For loop1 = 0 To ClipSymp.GetUpperBound(1)
            'Check whether have more than one remedy that has symptom as off
            If ClipSymp(iClip, loop1).lCrossRef > 0 Then
                ' Counts the grade 3 and grade 2 entries in this rubric, excluding rejected
                ' authors, to decide which entries count as significant.
                nGrade1 = 0
                nGrade2 = 0
                For loop2 = ClipData(iClip, loop1).Firstrem To ClipData(iClip, loop1).Lastrem
                    rem1 = ClipRem(loop2)
                    If NotExcludedAuthor(rem1) Then
                        If GetGradeValue(rem1.iCodeRem) = 3 Then
                            nGrade1 += 1
                        ElseIf GetGradeValue(rem1.iCodeRem) = 2 Then
                            nGrade2 += 1
                        End If
                    End If
                Next
                ' If the rubric has one to three grade 3 entries, those entries get g_sngFactorSig
                ' * g_sngExpSig. If it has no grade 3 entries and at most three grade 2 entries,
                ' the grade 2 entries get it. A rubric with 2 grade 3 and 5 grade 2 entries boosts
                ' only the two grade 3 entries, and one with 4 grade 2 entries and no grade 3
                ' boosts none.
                If nGrade1 > 0 And nGrade1 <= 3 Then
                    For loop2 = ClipData(iClip, loop1).Firstrem To ClipData(iClip, loop1).Lastrem
                        rem1 = ClipRem(loop2)
                        If NotExcludedAuthor(rem1) And GetGradeValue(rem1.iCodeRem) = 3 Then
                            remix = vDv.Find((rem1.iCodeRem Mod 10000))
                            If remix > -1 Then
                                uprint = 0
                                y = assort.GetUpperBound(0)
                                z = -1
                                Do While uprint <= y
                                    lprint = (uprint + y) \ 2
                                    Select Case String.Compare(assort(lprint).sname, vDv(remix).Item("Abbreviation"), True)
                                        Case 0
                                            z = lprint
                                            Exit Do
                                        Case -1
                                            uprint = lprint + 1
                                        Case 1
                                            y = lprint - 1
                                    End Select
                                Loop
                                If z = -1 Then
                                    For lprint = 0 To assort.GetUpperBound(0)
                                        If String.Compare(assort(lprint).sname, vDv(remix).Item("Abbreviation"), True) = 0 Then
                                            z = lprint
                                            Exit For
                                        End If
                                    Next
                                End If
                                If z <> -1 Then
                                    If z > UBound(nCount, 1) Then
                                        ReDim Preserve nCount(z)
                                    End If
                                    nCount(z) = g_sngFactorSig * g_sngExpSig
                                End If
                            End If
                        End If
                    Next
                ElseIf nGrade1 = 0 And nGrade2 <= 3 Then
                    For loop2 = ClipData(iClip, loop1).Firstrem To ClipData(iClip, loop1).Lastrem
                        rem1 = ClipRem(loop2)
                        If NotExcludedAuthor(rem1) And GetGradeValue(rem1.iCodeRem) = 2 Then
                            remix = vDv.Find((rem1.iCodeRem Mod 10000))
                            If remix > -1 Then
                                uprint = 0
                                y = assort.GetUpperBound(0)
                                z = -1
                                Do While uprint <= y
                                    lprint = (uprint + y) \ 2
                                    Select Case String.Compare(assort(lprint).sname, vDv(remix).Item("Abbreviation"), True)
                                        Case 0
                                            z = lprint
                                            Exit Do
                                        Case -1
                                            uprint = lprint + 1
                                        Case 1
                                            y = lprint - 1
                                    End Select
                                Loop
                                If z = -1 Then
                                    For lprint = 0 To assort.GetUpperBound(0)
                                        If String.Compare(assort(lprint).sname, vDv(remix).Item("Abbreviation"), True) = 0 Then
                                            z = lprint
                                            Exit For
                                        End If
                                    Next
                                End If
                                If z <> -1 Then
                                    If z > UBound(nCount, 1) Then
                                        ReDim Preserve nCount(z)
                                    End If
                                    nCount(z) = g_sngFactorSig * g_sngExpSig
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next
        For loop1 = 0 To UBound(nCount, 1)
            If nCount(loop1) Then
                assort(loop1).nExpert *= nCount(loop1)
            End If
        Next
        'Repeated for weighted factor
        ReDim nCount(0)
        ' Causation pass. Every entry of a rubric flagged Caus gets g_sngExpCaus *
        ' g_sngFactorCaus.
        For loop1 = 0 To ClipSymp.GetUpperBound(1)
            If ClipSymp(iClip, loop1).lCrossRef > 0 Then
                For loop2 = ClipData(iClip, loop1).Firstrem To ClipData(iClip, loop1).Lastrem
                    rem1 = ClipRem(loop2)
                    If NotExcludedAuthor(rem1) Then
                        If ClipData(iClip, loop1).Caus Then
                            ' The code is reduced to its Remedy_Number key before Find, the same
                            ' reduction the other passes make inside the call.
                            rem1.iCodeRem = rem1.iCodeRem Mod 10000
                            remix = vDv.Find((rem1.iCodeRem))
                            If remix > -1 Then
                                uprint = 0
                                y = assort.GetUpperBound(0)
                                z = -1
                                Do While uprint <= y
                                    lprint = (uprint + y) \ 2
                                    Select Case String.Compare(assort(lprint).sname, vDv(remix).Item("Abbreviation"), True)
                                        Case 0
                                            z = lprint
                                            Exit Do
                                        Case -1
                                            uprint = lprint + 1
                                        Case 1
                                            y = lprint - 1
                                    End Select
                                Loop
                                If z = -1 Then
                                    For lprint = 0 To assort.GetUpperBound(0)
                                        If String.Compare(assort(lprint).sname, vDv(remix).Item("Abbreviation"), True) = 0 Then
                                            z = lprint
                                            Exit For
                                        End If
                                    Next
                                End If
                                If z <> -1 Then
                                    If z > UBound(nCount, 1) Then
                                        ReDim Preserve nCount(z)
                                    End If
                                    nCount(z) = g_sngExpCaus * g_sngFactorCaus
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next
        For loop1 = 0 To UBound(nCount, 1)
            If nCount(loop1) Then
                assort(loop1).nExpert *= nCount(loop1)
            End If
        Next
        ReDim nCount(0)
        ' Elimination pass. Every entry of a rubric flagged Elim gets g_sngExpElim *
        ' g_sngFactorElim.
        For loop1 = 0 To ClipSymp.GetUpperBound(1)
            If ClipSymp(iClip, loop1).lCrossRef > 0 Then
                For loop2 = ClipData(iClip, loop1).Firstrem To ClipData(iClip, loop1).Lastrem
                    rem1 = ClipRem(loop2)
                    If NotExcludedAuthor(rem1) Then
                        If ClipData(iClip, loop1).Elim Then
                            rem1.iCodeRem = rem1.iCodeRem Mod 10000
                            remix = vDv.Find((rem1.iCodeRem))
                            If remix > -1 Then
                                uprint = 0
                                y = assort.GetUpperBound(0)
                                z = -1
                                Do While uprint <= y
                                    lprint = (uprint + y) \ 2
                                    Select Case String.Compare(assort(lprint).sname, vDv(remix).Item("Abbreviation"), True)
                                        Case 0
                                            z = lprint
                                            Exit Do
                                        Case -1
                                            uprint = lprint + 1
                                        Case 1
                                            y = lprint - 1
                                    End Select
                                Loop
                                If z = -1 Then
                                    For lprint = 0 To assort.GetUpperBound(0)
                                        If String.Compare(assort(lprint).sname, vDv(remix).Item("Abbreviation"), True) = 0 Then
                                            z = lprint
                                            Exit For
                                        End If
                                    Next
                                End If
                                If z <> -1 Then
                                    If z > UBound(nCount, 1) Then
                                        ReDim Preserve nCount(z)
                                    End If
                                    nCount(z) = g_sngExpElim * g_sngFactorElim
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next
        For loop1 = 0 To UBound(nCount, 1)
            If nCount(loop1) Then
                assort(loop1).nExpert *= nCount(loop1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Redraws the bars so every column starts from the new first entry.
    ''' </summary>
    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        Panel1.Refresh()
    End Sub

    ''' <summary>
    ''' Lets the user choose the chart font and colour, seeded from Button1's current font and
    ''' limited to 8 to 18 points. It applies the choice to the button, copies the button's font
    ''' into fRepAnFont, redraws the bars and saves the settings under the same name Load reads.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim fdRep As New FontDialog

        nStyle = FontStyle.Regular
        If sender.Font.Bold = True Then
            nStyle += FontStyle.Bold
        End If
        If sender.Font.Italic = True Then
            nStyle += FontStyle.Italic
        End If
        If sender.Font.Underline = True Then
            nStyle += FontStyle.Underline
        End If

        ' sender is read late-bound, so its font name and size are converted to the types the Font
        ' constructor needs.
        fdRep.Font = New Font(CStr(sender.Font.Name), CSng(sender.font.size), nStyle)
        fdRep.Color = sender.forecolor
        fdRep.ShowColor = True
        fdRep.MinSize = 8
        fdRep.MaxSize = 18

        If fdRep.ShowDialog = DialogResult.OK Then
            nStyle = FontStyle.Regular
            If fdRep.Font.Bold = True Then
                nStyle += FontStyle.Bold
            End If
            If fdRep.Font.Italic = True Then
                nStyle += FontStyle.Italic
            End If
            If fdRep.Font.Underline = True Then
                nStyle += FontStyle.Underline
            End If
            sender.font = New Font(fdRep.Font.Name, fdRep.Font.Size, nStyle)
            sender.ForeColor = fdRep.Color
        End If

        ' Runs whether or not the dialog was confirmed, so on cancel the button's unchanged font
        ' is stored again and saved.
        With sender
            fRepAnFont.Bold = .font.Bold
            fRepAnFont.Italic = .Font.Italic
            fRepAnFont.Underline = .Font.Underline
            fRepAnFont.Name = .font.name
            fRepAnFont.Size = .font.size
        End With
        fRepAnFont.Colour = sender.forecolor
        Panel1.Refresh()
        If IsNothing(fdRep) = False Then
            fdRep.Dispose()
        End If
        SaveFontSettings("Repertory Analysis", fRepAnFont)
    End Sub

    ''' <summary>
    ''' Paints the settings panel's background through ColourBackground, and ignores any error it
    ''' raises.
    ''' </summary>
    Private Sub PnlPref_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlPref.Paint
        Try
            Call ColourBackground(sender, e)
        Catch
        End Try
    End Sub
End Class
