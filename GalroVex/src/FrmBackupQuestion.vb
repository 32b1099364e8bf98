''' <summary>
''' Asks where the case files to back up are. nValue gives the answer: 0 the Cases folder under
''' sPath, 1 a search of every drive for case files, 2 the folder typed in TextBox1, and -1 when
''' the backup is cancelled (also when the window is closed).
''' </summary>
Public Class FrmBackupQuestion
    Inherits System.Windows.Forms.Form

    Friend nValue As Integer = -1
    Friend sPath As String = ""
    Private RadioButton1 As New RadioButton With {.Location = New Point(16, 40), .Size = New Size(400, 20), .Checked = True}
    Private RadioButton2 As New RadioButton With {.Location = New Point(16, 64), .Size = New Size(400, 20)}
    Private WithEvents RadioButton3 As New RadioButton With {.Location = New Point(16, 88), .Size = New Size(400, 20)}
    Friend TextBox1 As New TextBox With {.Location = New Point(36, 112), .Size = New Size(300, 20), .Enabled = False}
    Private WithEvents Button3 As New Button With {.Location = New Point(342, 110), .Size = New Size(75, 23), .Text = "...", .Enabled = False}
    Private WithEvents Button1 As New Button With {.Location = New Point(256, 150), .Size = New Size(75, 23)}
    Private Button2 As New Button With {.Location = New Point(342, 150), .Size = New Size(75, 23), .DialogResult = DialogResult.Cancel}
    Private Label1 As New Label With {.Location = New Point(12, 12), .Size = New Size(404, 20)}

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(432, 188)
        Me.Text = GetLocalString("Backup")
        Label1.Text = GetLocalString("Where are the case files to back up?")
        RadioButton2.Text = GetLocalString("Search all drives for case files")
        RadioButton3.Text = GetLocalString("In this folder") & ":"
        Button1.Text = GetLocalString("OK")
        Button2.Text = GetLocalString("Cancel")
        Me.Controls.AddRange(New Control() {Label1, RadioButton1, RadioButton2, RadioButton3, TextBox1, Button3, Button1, Button2})
        Me.AcceptButton = Button1
        Me.CancelButton = Button2
    End Sub

    Private Sub FrmBackupQuestion_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim sCases As String = If(sPath, "") & "Cases\"
        RadioButton1.Text = GetLocalString("The Cases folder") & " (" & sCases & ")"
        If TextBox1.Text.Length = 0 Then TextBox1.Text = sCases
        nValue = -1
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton3.CheckedChanged
        TextBox1.Enabled = RadioButton3.Checked
        Button3.Enabled = RadioButton3.Checked
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        Using fb As New FolderBrowserDialog
            If IO.Directory.Exists(TextBox1.Text) Then fb.SelectedPath = TextBox1.Text
            If fb.ShowDialog(Me) = DialogResult.OK Then TextBox1.Text = fb.SelectedPath
        End Using
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        If RadioButton3.Checked AndAlso Not IO.Directory.Exists(TextBox1.Text) Then
            MessageBox.Show(GetLocalString("Folder not found") & ": " & TextBox1.Text, Me.Text)
            Exit Sub
        End If
        nValue = If(RadioButton2.Checked, 1, If(RadioButton3.Checked, 2, 0))
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
