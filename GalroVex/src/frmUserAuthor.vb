' Adds a user-defined author or renames an existing one, after checking the name against the
' [Authors & Books] table. The save button loads that table into a DataView sorted by author name
' and rejects a name that is already present. Otherwise, bAdd decides the path: a new entry is
' appended to the shared aUAuth array, or the entry numbered nAuNo is renamed. WriteUserAuthors
' then saves the array, and the form closes on every path.
Imports System.Data.OleDb
Public Class FrmUserAuthor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the caller before showing the form: True appends a new user author, False edits the
    ''' author numbered nAuNo.
    ''' </summary>
    Friend bAdd As Boolean
    ''' <summary>
    ''' Number of the author to edit; it is read only when bAdd is False.
    ''' </summary>
    Friend nAuNo As Integer

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Close()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim DvAu As DataView
        Dim DtAuths As DataTable
        Dim aIdx As Integer
        Dim ni As Integer

        OledbCommand1 = New OleDbCommand("SELECT * From [Authors & Books];", OledbConnection1)
        DtAuths = New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(DtAuths)

        DvAu = New DataView(DtAuths)
        ' DataView.Find searches only the Sort column, so the view is sorted by name before the
        ' exact whole-name lookup.
        DvAu.Sort = "Author Name"

        aIdx = DvAu.Find(TextBox1.Text)
        If aIdx > -1 Then
            MsgBox(ModLocal.GetLocalString( _
                    "Author already exists." _
                    & DvAu.Item(aIdx).Item("Author Number") & "; " _
                    & DvAu.Item(aIdx).Item("Author Name")))


        ElseIf bAdd Then
            If IsNothing(aUAuth) Then
                ReDim aUAuth(0)
            Else
                ' After sorting by number, the last entry holds the highest user author number,
                ' and the new one is one past it. For example, a last entry of 9004 gives ni = 5
                ' and a new number of 9005.
                Array.Sort(aUAuth, New AuthorSorternum)
                ' An empty array has an upper bound of -1, so ni stays 0 and numbering starts
                ' again at 9000.
                If aUAuth.GetUpperBound(0) > -1 Then
                    ni = aUAuth(aUAuth.GetUpperBound(0)).nAuthNo - 9000 + 1
                    ReDim Preserve aUAuth(aUAuth.GetUpperBound(0) + 1)
                Else
                    ni = 0
                    ReDim Preserve aUAuth(aUAuth.GetUpperBound(0) + 1)
                End If
            End If

            aUAuth(aUAuth.GetUpperBound(0)).sName = TextBox1.Text
            aUAuth(aUAuth.GetUpperBound(0)).nAuthNo = 9000 + ni

            WriteUserAuthors()

        Else
            ' BinarySearch is only valid on an array sorted by the same number key that
            ' AuthorFindernum compares.
            Array.Sort(aUAuth, New AuthorSorternum)
            aIdx = Array.BinarySearch(aUAuth, nAuNo, New AuthorFindernum)
            If aIdx > -1 Then
                aUAuth(aIdx).sName = TextBox1.Text
                aUAuth(aIdx).nAuthNo = nAuNo
                WriteUserAuthors()
            Else
                MessageBox.Show( _
                    GetLocalString("Unable to find author") & ": " & TextBox1.Text)
            End If
        End If
        DvAu.Dispose()
        Me.Close()
    End Sub

    Private Sub FrmUserRemedy_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim sTmp As String

        ' The label is painted one font height plus 2 pixels above the text box, and the localized
        ' text is looked up on every repaint.
        sTmp = GetLocalString("Author Name")
        Dim SolidBrush As SolidBrush = New SolidBrush(Color.Black)
        e.Graphics.DrawString(sTmp, Me.Font, _
                            SolidBrush, 0, TextBox1.Top - Me.FontHeight - 2)

        SolidBrush.Dispose()

    End Sub

  Private Sub FrmUserAuthor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call SetLocalText(Me)
  End Sub

End Class
