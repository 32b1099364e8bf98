Imports System.Data.OleDb

''' <summary>
''' Sets the grade and the author of a remedy in a user rubric. Label1 shows the remedy,
''' NumericUpDown1 the grade, ComboBox1 the author (the database authors and the user's own
''' authors; TextBox1 holds the author as text). bNew marks an added remedy, nIndex is the rubric
''' (an index into recSymptom, or -1 for a new rubric). OK sets bSave. Button3, shown for the
''' user's own remedies, edits that remedy's names.
''' </summary>
Public Class FrmEditRemedy
    Inherits System.Windows.Forms.Form

    Friend bNew As Boolean
    Friend bSave As Boolean
    Friend nIndex As Integer = -1
    Private LblRubric As New Label With {.Location = New Point(12, 10), .Size = New Size(336, 32)}
    Friend Label1 As New Label With {.Location = New Point(96, 48), .Size = New Size(252, 20), .Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)}
    Friend NumericUpDown1 As New NumericUpDown With {.Location = New Point(96, 76), .Size = New Size(60, 20), .Minimum = 1, .Maximum = 5, .Value = 1}
    Friend ComboBox1 As New ComboBox With {.Location = New Point(96, 104), .Size = New Size(252, 21), .DropDownStyle = ComboBoxStyle.DropDownList, .Sorted = True}
    Friend TextBox1 As New TextBox With {.Location = New Point(96, 104), .Size = New Size(252, 20)}
    Friend WithEvents Button3 As New Button With {.Location = New Point(12, 140), .Size = New Size(120, 23)}
    Private WithEvents Button1 As New Button With {.Location = New Point(192, 140), .Size = New Size(75, 23)}
    Private Button2 As New Button With {.Location = New Point(273, 140), .Size = New Size(75, 23), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(360, 176)
        Button1.Text = GetLocalString("OK")
        Button2.Text = GetLocalString("Cancel")
        Button3.Text = GetLocalString("Edit remedy") & "..."
        Me.Controls.AddRange(New Control() {LblRubric, Label1, NumericUpDown1, ComboBox1, TextBox1, Button3, Button1, Button2,
            New Label With {.Text = GetLocalString("Remedy"), .Location = New Point(12, 50), .AutoSize = True},
            New Label With {.Text = GetLocalString("Grade"), .Location = New Point(12, 78), .AutoSize = True},
            New Label With {.Text = GetLocalString("Author"), .Location = New Point(12, 107), .AutoSize = True}})
        Me.AcceptButton = Button1
        Me.CancelButton = Button2
        ' The callers look the authors up in ComboBox1.Items before the form is shown.
        Try
            OledbCommand1 = New OleDbCommand("SELECT [Author Name] From [Authors & Books];", OledbConnection1)
            Dim dt As New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dt)
            For Each r As DataRow In dt.Rows
                If Not IsDBNull(r(0)) AndAlso CStr(r(0)).Length > 0 AndAlso Not ComboBox1.Items.Contains(r(0)) Then ComboBox1.Items.Add(CStr(r(0)))
            Next
        Catch
        End Try
        If Not IsNothing(aUAuth) Then
            For Each a As UserAuthor In aUAuth
                If Not String.IsNullOrEmpty(a.sName) AndAlso Not ComboBox1.Items.Contains(a.sName) Then ComboBox1.Items.Add(a.sName)
            Next
        End If
    End Sub

    Private Sub FrmEditRemedy_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = GetLocalString(If(bNew, "Add remedy", "Edit remedy"))
        Try
            If nIndex > -1 Then
                Dim s As String = recSymptom(nIndex).strRubric
                If Not IsNothing(s) AndAlso s.IndexOf(vbNullChar) > -1 Then s = s.Substring(0, s.IndexOf(vbNullChar))
                LblRubric.Text = s
            End If
        Catch
        End Try
        bSave = False
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' The author typed in whichever box is shown is kept in both.
        If TextBox1.Visible AndAlso Not ComboBox1.Visible Then ComboBox1.Text = TextBox1.Text Else TextBox1.Text = ComboBox1.Text
        bSave = True
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        If IsNothing(aURem) Then Exit Sub
        Dim i As Integer = Array.FindIndex(aURem, Function(u) u.sAbb = Label1.Text)
        If i < 0 Then
            MessageBox.Show(GetLocalString("Unable to find remedy") & ": " & Label1.Text, Me.Text)
            Exit Sub
        End If
        Dim nRemNo As Integer = aURem(i).nRemNo
        Using f As New FrmUserRemedy
            f.bAdd = False
            f.nRemNo = nRemNo
            f.TextBox1.Text = aURem(i).sAbb
            f.TextBox2.Text = aURem(i).sLongName
            f.TextBox3.Text = aURem(i).sName
            f.ShowDialog(Me)
        End Using
        ' FrmUserRemedy may have renamed the remedy (and re-sorted aURem).
        i = Array.FindIndex(aURem, Function(u) u.nRemNo = nRemNo)
        If i > -1 Then Label1.Text = aURem(i).sAbb
    End Sub
End Class
