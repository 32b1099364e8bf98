' Shows a fixed grid of keyed cells and lets the user pick a cell, a row band or a column band,
' storing the pick as a PerData in the shared asPer array at clipindex. Load reads the Period
' table into a view sorted on Period Code, then ElementPosn lays out the Element grid and the Rows
' and Cols band lists that Paint and the mouse handlers read. Mouse moves track the hovered cell
' in row and col for a white outline, clicks write the pick, and Paint draws the pick in blue. The
' buttons close the form, clear every pick, or build an .rtf path for the pick and pass it to
' ShowFamKingInfo.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.IO


Friend Class FrmPT
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Each SizeF here is a band, not a size: Width holds the band's start coordinate (top for a
	''' row, left for a column) and Height its thickness; ElementPosn fills 9 rows and 18 columns,
	''' all 44.5 thick.
	''' </summary>
	Dim Rows As New List(Of SizeF) 'Row and column
	Dim Cols As New List(Of SizeF)
	''' <summary>
	''' Scratch rectangle reused by Paint; its Integer fields take the Single cell bounds by
	''' implicit conversion, which Option Strict Off permits.
	''' </summary>
	Dim rshape As Rectangle
	''' <summary>
	''' Hovered cell as row and column index into Element, -1 when the pointer is off every cell;
	''' both start at 0, so a paint before the first mouse move outlines Element(0, 0).
	''' </summary>
	Dim row As Short
	Dim col As Short
	''' <summary>
	''' Grid indexed (row, column); each entry holds a key nNum looked up in dv and its rectangle r,
	''' with nNum 0 and an empty rectangle marking a gap.
	''' </summary>
	Dim Element(,) As Elem
	Dim dt As DataTable
	''' <summary>
	''' Sorted on Period Code in Load, which dv.Find needs to look up an nNum; Find returns -1 when
	''' no row matches.
	''' </summary>
	Dim dv As DataView
	''' <summary>
	''' Index of the asPer entry this form reads, writes and shows.
	''' </summary>
	Public clipindex As Short
	
	'=========================================================
	'= Function Name: Command1_Click                         =
	'= ------------------------------------------------------=
	'= Inputs: eventSender, eventArgs                        =
	'= Returns: None                                         =
	'= Function: Command Button Click event.                 =
	'=========================================================
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click, Command1.Click, Command0.Click, Command2.Click
        ' Buttons are told apart by their Tag, converted to Short, not by which control raised the
        ' event.
        Dim Button As Short = eventSender.tag
        If Button = 0 Then
            Me.Close()
        ElseIf Button = 1 Then : Me.Close()
        ElseIf Button = 2 Then
            ' ReDim without Preserve to the same upper bound replaces every asPer entry with a
            ' default, so all picks are cleared, not only the one at clipindex.
            ReDim asPer(asPer.GetUpperBound(0))
            Me.PicPT.Refresh()
        ElseIf Button = 3 Then
            Dim ndx As Integer
            Dim fn As String = "" ' any attachment
            ' A cell pick needs both indices non-negative and a non-empty Str; any other pick,
            ' including one with an empty Str, falls to the Else branch.
            If asPer(clipindex).X >= 0 And asPer(clipindex).Y >= 0 And Len(asPer(clipindex).Str) > 0 Then
                ' Keeps the indices inside Element's bounds before they are used to read the
                ' cell's key.
                If asPer(clipindex).X <= Element.GetUpperBound(0) And asPer(clipindex).Y <= Element.GetUpperBound(1) Then
                    ndx = dv.Find(Element(asPer(clipindex).X, asPer(clipindex).Y).nNum)
                    If ndx > -1 Then
                        If Not IsDBNull(dv(ndx)("Family Code")) Then
                            ' Looks up the Families row for the cell's family code, which is
                            ' concatenated into the SQL text.
                            Dim tempDV As DataView = FillDataView("SELECT * FROM Families where [Family Code]=" & dv(ndx)("Family Code") & ";", modDeclare.OledbConnection1)
                            If tempDV.Count > 0 Then
                                ' The name comes from the column named by sFamilyText, falling
                                ' back to the Family Text column when that file does not exist;
                                ' the fallback path is not checked for existence.
                                fn = sAppPath & "Families\" & tempDV.Item(0)(sFamilyText).ToString & ".rtf"
                                If Not File.Exists(fn) Then fn = sAppPath & "Families\" & tempDV.Item(0)("Family Text").ToString & ".rtf"
                            End If
                        End If
                    End If
                End If
            Else
                ' Column picks (X = -1) carry the text before the colon of a description and try
                ' the Kingdoms file under that text, then under GetEnglishString with Sub Class 2;
                ' row picks (Y = -1) use Sub Class 1 instead.
                If asPer(clipindex).X = -1 And Len(asPer(clipindex).Str) > 0 Then
                    fn = sAppPath & "Kingdoms\" & asPer(clipindex).Str & ".rtf"
                    If Not File.Exists(fn) Then fn = sAppPath & "Kingdoms\" & GetEnglishString(asPer(clipindex).Str, "Sub Class 2") & ".rtf"
                ElseIf asPer(clipindex).Y = -1 And Len(asPer(clipindex).Str) > 0 Then
                    fn = sAppPath & "Kingdoms\" & asPer(clipindex).Str & ".rtf"
                    If Not File.Exists(fn) Then fn = sAppPath & "Kingdoms\" & GetEnglishString(asPer(clipindex).Str, "Sub Class 1") & ".rtf"
                End If
            End If

            ' fn stays empty when no branch matched or a lookup found nothing, and is passed on as
            ' it is.
            ShowFamKingInfo(fn)
            Me.PicPT.Refresh()
        End If

    End Sub
	
	Private Sub FrmPT_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		If KeyCode = System.Windows.Forms.Keys.F1 Then
			Dim X As Double
			' The help file path is wrapped in quotes so a path with spaces reaches hh.exe as one
			' argument; the window opens maximized with focus.
			X = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
			KeyCode = 0
		End If
	End Sub
	
    Private Sub FrmPT_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        SetLocalText(Me)
        ' The whole Period table is read once here; every later lookup uses the in-memory view.
        OledbCommand1 = New OleDbCommand("SELECT * FROM Period", modDeclare.OledbConnection1)
        dt = New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        dv = New DataView(dt)
        ' The sort key must be set before any dv.Find; the nNum keys laid out by ElementPosn are
        ' matched against Period Code.
        dv.Sort = "Period Code"
        ' Runs after the view is ready and before the form is first shown, so Paint and the mouse
        ' handlers find Rows, Cols and Element filled.
        ElementPosn()
    End Sub
	
    Private Sub PicPT_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PicPT.Paint
        ' Any exception, such as a pick index outside Rows, Cols or Element, ends this paint
        ' silently with whatever was already drawn.
        Try
            ' Hover outline, drawn only while the pointer is over a cell.
            If row > -1 AndAlso col > -1 Then
                ' The outline sits 1 pixel up and left of the cell; Single to Integer rounds half
                ' to even, so cell (0, 0) at 65.7, 57.5, 44.5 square gives X 65 (from 64.7), Y 56
                ' (from 56.5), width and height 44.
                rshape.Y = Element(row, col).r.Top - 1
                rshape.Height = Element(row, col).r.Height
                rshape.X = Element(row, col).r.Left - 1
                rshape.Width = Element(row, col).r.Width
                Using p As New Pen(Color.White)
                    eventArgs.Graphics.DrawRectangle(p, rshape)
                End Using
            End If

            ' The pick is drawn only when it has text; a cleared entry draws nothing.
            If Len(asPer(clipindex).Str) > 0 Then
                ' Sets the picture box's ForeColor; the outlines below use their own 4-wide blue
                ' pens.
                Me.PicPT.ForeColor = Color.Blue
                ' Row band: from x 0 across the form width less 5, at the row's start and
                ' thickness; row 1 gives Y 108 (from 108.1) and height 44 (from 44.5).
                If asPer(clipindex).Y = -1 Then
                    rshape.X = 0
                    rshape.Width = Me.Width - 5
                    rshape.Y = Rows(asPer(clipindex).X).Width
                    rshape.Height = Rows(asPer(clipindex).X).Height
                    Using p As New Pen(Color.Blue, 4)
                        eventArgs.Graphics.DrawRectangle(p, rshape)
                    End Using
                ElseIf asPer(clipindex).X = -1 Then
                    rshape.Y = 0
                    rshape.Height = PicPT.Height
                    rshape.X = Cols(asPer(clipindex).Y).Width
                    rshape.Width = Cols(asPer(clipindex).Y).Height
                    Using p As New Pen(Color.Blue, 4)
                        eventArgs.Graphics.DrawRectangle(p, rshape)
                    End Using
                Else
                    ' A cell pick uses the cell's own rectangle, without the 1-pixel offset of the
                    ' hover outline.
                    rshape.Y = Element(asPer(clipindex).X, asPer(clipindex).Y).r.Top
                    rshape.Height = Element(asPer(clipindex).X, asPer(clipindex).Y).r.Height
                    rshape.X = Element(asPer(clipindex).X, asPer(clipindex).Y).r.Left
                    rshape.Width = Element(asPer(clipindex).X, asPer(clipindex).Y).r.Width
                    Using p As New Pen(Color.Blue, 4)
                        eventArgs.Graphics.DrawRectangle(p, rshape)
                    End Using
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
	
    ''' <summary>
    ''' A click picks the filter as Paint draws it: an element (X row, Y column) with its Period
    ''' description ("stage : series") and family; above or below the elements, a column (X = -1,
    ''' Y the column) named by the part before the colon of its elements' descriptions; beside them,
    ''' a row (Y = -1, X the row) named by the part after the colon. A click on nothing, or on
    ''' something without a description, keeps the selection.
    ''' </summary>
    Private Sub PicPT_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicPT.MouseDown
        Dim i, j, ndx As Integer
        For i = 0 To Rows.Count - 1
            For j = 0 To Cols.Count - 1
                ' Cells with nNum 0 have empty rectangles, which IsIn never contains, so only
                ' keyed cells can be hit.
                If IsIn(Element(i, j).r, e.X, e.Y) Then
                    ndx = dv.Find(Element(i, j).nNum)
                    ' Also exits on a cell whose key has no Period row or a null description,
                    ' leaving the current pick as it was.
                    If ndx < 0 OrElse IsDBNull(dv(ndx)(sPeriodDesc)) Then Exit Sub
                    ' X holds the row i and Y the column j; a null family code is stored as -1.
                    asPer(clipindex) = New PerData(CStr(dv(ndx)(sPeriodDesc)), i, j, If(IsDBNull(dv(ndx)("Family Code")), -1, CInt(dv(ndx)("Family Code"))))
                    Me.PicPT.Refresh()
                    Exit Sub
                End If
            Next j
        Next i
        ' A band matches when the pointer lies strictly between its start and start plus
        ' thickness; FindIndex gives -1 outside every band.
        Dim nRow As Integer = Rows.FindIndex(Function(r) e.Y > r.Width AndAlso e.Y < r.Width + r.Height)
        Dim nCol As Integer = Cols.FindIndex(Function(c) e.X > c.Width AndAlso e.X < c.Width + c.Height)
        ' Exactly one band must match. A click at x 20, y 80 gives nRow 0 (57.5 < 80 < 102) and
        ' nCol -1, so row 0; a click at x 113 on row 3, in the gap between columns 0 and 1, also
        ' picks row 3. Both matching (an empty cell position) or neither does nothing.
        If nRow = -1 Xor nCol = -1 Then
            ' The band's name: the same part of the first description along it.
            For i = 0 To Rows.Count - 1
                For j = 0 To Cols.Count - 1
                    ' j = nCol never holds when nCol is -1, so only the chosen band is scanned,
                    ' skipping cells without a key.
                    If (i = nRow Or j = nCol) AndAlso Element(i, j).nNum > 0 Then
                        ndx = dv.Find(Element(i, j).nNum)
                        ' The first description along the band that contains a colon names it; a
                        ' null description becomes empty through ToString and is skipped.
                        If ndx > -1 AndAlso InStr(dv(ndx)(sPeriodDesc).ToString, ":") > 0 Then
                            Dim s() As String = dv(ndx)(sPeriodDesc).ToString.Split(":"c)
                            ' A row band (nCol = -1) keeps the piece after the first colon, a
                            ' column band the piece before; from "A : B" a row pick stores "B"
                            ' with Y -1 and family -1.
                            asPer(clipindex) = New PerData(If(nRow = -1, s(0), s(1)).Trim, nRow, nCol, -1)
                            Me.PicPT.Refresh()
                            Exit Sub
                        End If
                    End If
                Next j
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Outlines the element under the pointer (row, col); off the elements row and col are -1.
    ''' </summary>
    Private Sub PicPT_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicPT.MouseMove
        ' Starting at -1 means leaving every cell clears the hover.
        Dim r As Short = -1, c As Short = -1
        For i As Short = 0 To CShort(Rows.Count - 1)
            For j As Short = 0 To CShort(Cols.Count - 1)
                ' Cell rectangles never overlap (steps of about 50 against a size of 44.5), so at
                ' most one cell matches.
                If IsIn(Element(i, j).r, e.X, e.Y) Then r = i : c = j
            Next j
        Next i
        ' Repaints only when the hovered cell changes, rather than on every move; Invalidate
        ' queues the paint.
        If r <> row OrElse c <> col Then
            row = r
            col = c
            Me.PicPT.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Strict comparisons leave a point on a border outside, and an empty rectangle contains
    ''' nothing; the result stays False unless both tests pass.
    ''' </summary>
    Private Function IsIn(ByVal r As RectangleF, ByVal x As Single, ByVal y As Single) As Boolean
        If (x > r.Left) AndAlso (x < r.Right) Then
            If (y > r.Top) AndAlso (y < r.Bottom) Then
                IsIn = True
            End If
        End If
    End Function

	Public Sub ElementPosn()
		Dim j As Integer
		
		' Bounds are 0 to 9 and 0 to 18, one more row and column than are filled; the extra
		' entries keep their defaults and are never visited, since every loop runs over Rows.Count
		' and Cols.Count.
		ReDim Element(9, 18)

		j = 0
		' Columns step by about 50.5 and each cell is 44.5 square, leaving about 6 between
		' neighbours.
		Element(0, j).nNum = 1 : Element(0, j).r = New RectangleF(65.7, 57.5, 44.5, 44.5)
		Element(1, j).nNum = 3 : Element(1, j).r = New RectangleF(65.7, 108.1, 44.5, 44.5)
		Element(2, j).nNum = 11 : Element(2, j).r = New RectangleF(65.7, 158.7, 44.5, 44.5)
		Element(3, j).nNum = 19 : Element(3, j).r = New RectangleF(65.7, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 37 : Element(4, j).r = New RectangleF(65.7, 259.9, 44.5, 44.5)
		Element(5, j).nNum = 55 : Element(5, j).r = New RectangleF(65.7, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 87 : Element(6, j).r = New RectangleF(65.7, 362, 44.5, 44.5)
		' Rows 7 and 8 of this column are gaps: key 0 and an empty rectangle.
		Element(7, j).nNum = 0 : Element(7, j).r = New RectangleF(0, 0, 0, 0)
		Element(8, j).nNum = 0 : Element(8, j).r = New RectangleF(0, 0, 0, 0)

		j = 1
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 4 : Element(1, j).r = New RectangleF(116.2, 108.1, 44.5, 44.5)
		Element(2, j).nNum = 12 : Element(2, j).r = New RectangleF(116.2, 158.7, 44.5, 44.5)
		Element(3, j).nNum = 20 : Element(3, j).r = New RectangleF(116.2, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 38 : Element(4, j).r = New RectangleF(116.2, 259.9, 44.5, 44.5)
		Element(5, j).nNum = 56 : Element(5, j).r = New RectangleF(116.2, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 88 : Element(6, j).r = New RectangleF(116.2, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 0 : Element(7, j).r = New RectangleF(0, 0, 0, 0)
		Element(8, j).nNum = 0 : Element(8, j).r = New RectangleF(0, 0, 0, 0)

		j = 2
		' Column 2 starts at 188.2, 72 after column 1, and is the first to fill rows 7 and 8,
		' placed at 433.6 and 484.2, below the end of row 6 at 406.6.
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 0 : Element(1, j).r = New RectangleF(0, 0, 0, 0)
		Element(2, j).nNum = 0 : Element(2, j).r = New RectangleF(0, 0, 0, 0)
		Element(3, j).nNum = 21 : Element(3, j).r = New RectangleF(188.2, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 39 : Element(4, j).r = New RectangleF(188.2, 259.9, 44.5, 44.5)
		Element(5, j).nNum = 71 : Element(5, j).r = New RectangleF(188.2, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 103 : Element(6, j).r = New RectangleF(188.2, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 57 : Element(7, j).r = New RectangleF(188.2, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 89 : Element(8, j).r = New RectangleF(188.2, 484.2, 44.5, 44.5)

		j = 3
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 0 : Element(1, j).r = New RectangleF(0, 0, 0, 0)
		Element(2, j).nNum = 0 : Element(2, j).r = New RectangleF(0, 0, 0, 0)
		Element(3, j).nNum = 22 : Element(3, j).r = New RectangleF(238.7, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 40 : Element(4, j).r = New RectangleF(238.7, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 72 : Element(5, j).r = New RectangleF(238.7, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 104 : Element(6, j).r = New RectangleF(238.7, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 58 : Element(7, j).r = New RectangleF(238.7, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 90 : Element(8, j).r = New RectangleF(238.7, 484.2, 44.5, 44.5)

		j = 4
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 0 : Element(1, j).r = New RectangleF(0, 0, 0, 0)
		Element(2, j).nNum = 0 : Element(2, j).r = New RectangleF(0, 0, 0, 0)
		Element(3, j).nNum = 23 : Element(3, j).r = New RectangleF(289.2, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 41 : Element(4, j).r = New RectangleF(289.2, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 73 : Element(5, j).r = New RectangleF(289.2, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 105 : Element(6, j).r = New RectangleF(289.2, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 59 : Element(7, j).r = New RectangleF(289.2, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 91 : Element(8, j).r = New RectangleF(289.2, 484.2, 44.5, 44.5)

		j = 5
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 0 : Element(1, j).r = New RectangleF(0, 0, 0, 0)
		Element(2, j).nNum = 0 : Element(2, j).r = New RectangleF(0, 0, 0, 0)
		Element(3, j).nNum = 24 : Element(3, j).r = New RectangleF(339.6, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 42 : Element(4, j).r = New RectangleF(339.6, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 74 : Element(5, j).r = New RectangleF(339.6, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 106 : Element(6, j).r = New RectangleF(339.6, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 60 : Element(7, j).r = New RectangleF(339.6, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 92 : Element(8, j).r = New RectangleF(339.6, 484.2, 44.5, 44.5)

		j = 6
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 0 : Element(1, j).r = New RectangleF(0, 0, 0, 0)
		Element(2, j).nNum = 0 : Element(2, j).r = New RectangleF(0, 0, 0, 0)
		Element(3, j).nNum = 25 : Element(3, j).r = New RectangleF(390, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 43 : Element(4, j).r = New RectangleF(390, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 75 : Element(5, j).r = New RectangleF(390, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 107 : Element(6, j).r = New RectangleF(390, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 61 : Element(7, j).r = New RectangleF(390, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 93 : Element(8, j).r = New RectangleF(390, 484.2, 44.5, 44.5)

		j = 7
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 0 : Element(1, j).r = New RectangleF(0, 0, 0, 0)
		Element(2, j).nNum = 0 : Element(2, j).r = New RectangleF(0, 0, 0, 0)
		Element(3, j).nNum = 26 : Element(3, j).r = New RectangleF(440.6, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 44 : Element(4, j).r = New RectangleF(440.6, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 76 : Element(5, j).r = New RectangleF(440.6, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 108 : Element(6, j).r = New RectangleF(440.6, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 62 : Element(7, j).r = New RectangleF(440.6, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 94 : Element(8, j).r = New RectangleF(440.6, 484.2, 44.5, 44.5)

		j = 8
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 0 : Element(1, j).r = New RectangleF(0, 0, 0, 0)
		Element(2, j).nNum = 0 : Element(2, j).r = New RectangleF(0, 0, 0, 0)
		Element(3, j).nNum = 27 : Element(3, j).r = New RectangleF(491.2, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 45 : Element(4, j).r = New RectangleF(491.2, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 77 : Element(5, j).r = New RectangleF(491.2, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 109 : Element(6, j).r = New RectangleF(491.2, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 63 : Element(7, j).r = New RectangleF(491.2, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 95 : Element(8, j).r = New RectangleF(491.2, 484.2, 44.5, 44.5)

		j = 9
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 0 : Element(1, j).r = New RectangleF(0, 0, 0, 0)
		Element(2, j).nNum = 0 : Element(2, j).r = New RectangleF(0, 0, 0, 0)
		Element(3, j).nNum = 28 : Element(3, j).r = New RectangleF(541.8, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 46 : Element(4, j).r = New RectangleF(541.8, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 78 : Element(5, j).r = New RectangleF(541.8, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 110 : Element(6, j).r = New RectangleF(541.8, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 64 : Element(7, j).r = New RectangleF(541.8, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 96 : Element(8, j).r = New RectangleF(541.8, 484.2, 44.5, 44.5)

		j = 10
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 0 : Element(1, j).r = New RectangleF(0, 0, 0, 0)
		Element(2, j).nNum = 0 : Element(2, j).r = New RectangleF(0, 0, 0, 0)
		Element(3, j).nNum = 29 : Element(3, j).r = New RectangleF(592.4, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 47 : Element(4, j).r = New RectangleF(592.4, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 79 : Element(5, j).r = New RectangleF(592.4, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 111 : Element(6, j).r = New RectangleF(592.4, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 65 : Element(7, j).r = New RectangleF(592.4, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 97 : Element(8, j).r = New RectangleF(592.4, 484.2, 44.5, 44.5)

		j = 11
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 0 : Element(1, j).r = New RectangleF(0, 0, 0, 0)
		Element(2, j).nNum = 0 : Element(2, j).r = New RectangleF(0, 0, 0, 0)
		Element(3, j).nNum = 30 : Element(3, j).r = New RectangleF(643, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 48 : Element(4, j).r = New RectangleF(643, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 80 : Element(5, j).r = New RectangleF(643, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 112 : Element(6, j).r = New RectangleF(643, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 66 : Element(7, j).r = New RectangleF(643, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 98 : Element(8, j).r = New RectangleF(643, 484.2, 44.5, 44.5)

		j = 12
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 5 : Element(1, j).r = New RectangleF(693.8, 108.1, 44.5, 44.5)
		Element(2, j).nNum = 13 : Element(2, j).r = New RectangleF(693.8, 158.7, 44.5, 44.5)
		Element(3, j).nNum = 31 : Element(3, j).r = New RectangleF(693.8, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 49 : Element(4, j).r = New RectangleF(693.8, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 81 : Element(5, j).r = New RectangleF(693.8, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 113 : Element(6, j).r = New RectangleF(693.8, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 67 : Element(7, j).r = New RectangleF(693.8, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 99 : Element(8, j).r = New RectangleF(693.8, 484.2, 44.5, 44.5)

		j = 13
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 6 : Element(1, j).r = New RectangleF(744.4, 108.1, 44.5, 44.5)
		Element(2, j).nNum = 14 : Element(2, j).r = New RectangleF(744.4, 158.7, 44.5, 44.5)
		Element(3, j).nNum = 32 : Element(3, j).r = New RectangleF(744.4, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 50 : Element(4, j).r = New RectangleF(744.4, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 82 : Element(5, j).r = New RectangleF(744.4, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 114 : Element(6, j).r = New RectangleF(744.4, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 68 : Element(7, j).r = New RectangleF(744.4, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 100 : Element(8, j).r = New RectangleF(744.4, 484.2, 44.5, 44.5)

		j = 14
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 7 : Element(1, j).r = New RectangleF(795, 108.1, 44.5, 44.5)
		Element(2, j).nNum = 15 : Element(2, j).r = New RectangleF(795, 158.7, 44.5, 44.5)
		Element(3, j).nNum = 33 : Element(3, j).r = New RectangleF(795, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 51 : Element(4, j).r = New RectangleF(795, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 83 : Element(5, j).r = New RectangleF(795, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 115 : Element(6, j).r = New RectangleF(795, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 69 : Element(7, j).r = New RectangleF(795, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 101 : Element(8, j).r = New RectangleF(795, 484.2, 44.5, 44.5)

		j = 15
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 8 : Element(1, j).r = New RectangleF(845.6, 108.1, 44.5, 44.5)
		Element(2, j).nNum = 16 : Element(2, j).r = New RectangleF(845.6, 158.7, 44.5, 44.5)
		Element(3, j).nNum = 34 : Element(3, j).r = New RectangleF(845.6, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 52 : Element(4, j).r = New RectangleF(845.6, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 84 : Element(5, j).r = New RectangleF(845.6, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 116 : Element(6, j).r = New RectangleF(845.6, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 70 : Element(7, j).r = New RectangleF(845.6, 433.6, 44.5, 44.5)
		Element(8, j).nNum = 102 : Element(8, j).r = New RectangleF(845.6, 484.2, 44.5, 44.5)

		j = 16
		Element(0, j).nNum = 0 : Element(0, j).r = New RectangleF(0, 0, 0, 0)
		Element(1, j).nNum = 9 : Element(1, j).r = New RectangleF(896.2, 108.1, 44.5, 44.5)
		Element(2, j).nNum = 17 : Element(2, j).r = New RectangleF(896.2, 158.7, 44.5, 44.5)
		Element(3, j).nNum = 35 : Element(3, j).r = New RectangleF(896.2, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 53 : Element(4, j).r = New RectangleF(896.2, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 85 : Element(5, j).r = New RectangleF(896.2, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 117 : Element(6, j).r = New RectangleF(896.2, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 0 : Element(7, j).r = New RectangleF(0, 0, 0, 0)
		Element(8, j).nNum = 0 : Element(8, j).r = New RectangleF(0, 0, 0, 0)

		j = 17
		Element(0, j).nNum = 2 : Element(0, j).r = New RectangleF(944.7, 57.5, 44.5, 44.5)
		Element(1, j).nNum = 10 : Element(1, j).r = New RectangleF(944.7, 108.1, 44.5, 44.5)
		Element(2, j).nNum = 18 : Element(2, j).r = New RectangleF(944.7, 158.7, 44.5, 44.5)
		Element(3, j).nNum = 36 : Element(3, j).r = New RectangleF(944.7, 209.3, 44.5, 44.5)
		Element(4, j).nNum = 54 : Element(4, j).r = New RectangleF(944.7, 259.6, 44.5, 44.5)
		Element(5, j).nNum = 86 : Element(5, j).r = New RectangleF(944.7, 311.1, 44.5, 44.5)
		Element(6, j).nNum = 118 : Element(6, j).r = New RectangleF(944.7, 362.1, 44.5, 44.5)
		Element(7, j).nNum = 0 : Element(7, j).r = New RectangleF(0, 0, 0, 0)
		Element(8, j).nNum = 0 : Element(8, j).r = New RectangleF(0, 0, 0, 0)

		' Start x and thickness of each column, matching the cell rectangles; Paint and MouseDown
		' use these for column bands.
		Cols.Add(New SizeF(65.7, 44.5)) : Cols.Add(New SizeF(116.2, 44.5)) : Cols.Add(New SizeF(188.2, 44.5)) : Cols.Add(New SizeF(238.7, 44.5)) : Cols.Add(New SizeF(289.2, 44.5)) : Cols.Add(New SizeF(339.6, 44.5))
		Cols.Add(New SizeF(390.0, 44.5)) : Cols.Add(New SizeF(440.6, 44.5)) : Cols.Add(New SizeF(491.2, 44.5)) : Cols.Add(New SizeF(541.8, 44.5)) : Cols.Add(New SizeF(592.4, 44.5))
		Cols.Add(New SizeF(643.0, 44.5)) : Cols.Add(New SizeF(693.8, 44.5)) : Cols.Add(New SizeF(744.4, 44.5)) : Cols.Add(New SizeF(795.0, 44.5)) : Cols.Add(New SizeF(845.6, 44.5))
		Cols.Add(New SizeF(896.2, 44.5)) : Cols.Add(New SizeF(944.7, 44.5))

		' Start y of each row. Rows and Cols are only appended to here, so after the call from
		' Load they hold 9 and 18 entries.
		Rows.Add(New SizeF(57.5, 44.5)) : Rows.Add(New SizeF(108.1, 44.5)) : Rows.Add(New SizeF(158.7, 44.5)) : Rows.Add(New SizeF(209.3, 44.5)) : Rows.Add(New SizeF(259.6, 44.5))
		Rows.Add(New SizeF(311.1, 44.5)) : Rows.Add(New SizeF(362.1, 44.5)) : Rows.Add(New SizeF(433.6, 44.5)) : Rows.Add(New SizeF(484.2, 44.5))

	End Sub
	
	''' <summary>
	''' Disposes the view, table, adapter and command set up in Load; the shared connection in
	''' modDeclare is left untouched.
	''' </summary>
	Private Sub FrmPT_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
		If Not (IsNothing(dt)) Then dt.Dispose()
		If Not (IsNothing(dv)) Then dv.Dispose()
		If Not (IsNothing(OledbDataAdapter1)) Then OledbDataAdapter1.Dispose()
		If Not (IsNothing(OledbCommand1)) Then OledbCommand1.Dispose()
	End Sub
End Class
