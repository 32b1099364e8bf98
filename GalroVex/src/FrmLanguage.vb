''' <summary>
''' Chooses the program's language: 1 English, 2 German, 3 Italian. OK stores the choice as the
''' "Language" key of the Settings section, which the callers read back with GetDefaultLng after
''' the dialog has closed; Cancel stores nothing.
''' </summary>
Public Class FrmLanguage
    Inherits System.Windows.Forms.Form

    Private aOpt() As RadioButton = {
        New RadioButton With {.Text = "English", .Location = New Point(24, 16), .AutoSize = True},
        New RadioButton With {.Text = "Deutsch", .Location = New Point(24, 42), .AutoSize = True},
        New RadioButton With {.Text = "Italiano", .Location = New Point(24, 68), .AutoSize = True}}
    Private WithEvents Button1 As New Button With {.Text = "OK", .Location = New Point(24, 104), .Size = New Size(75, 23)}
    Private Button2 As New Button With {.Text = "Cancel", .Location = New Point(112, 104), .Size = New Size(75, 23), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Me.Text = "Language / Sprache / Lingua"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(212, 142)
        Me.Controls.AddRange(aOpt)
        Me.Controls.AddRange(New Control() {Button1, Button2})
        Me.AcceptButton = Button1
        Me.CancelButton = Button2
        aOpt(If(nLangNum >= 1 AndAlso nLangNum <= aOpt.Length, nLangNum, 1) - 1).Checked = True
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim n As Integer = Array.FindIndex(aOpt, Function(o) o.Checked) + 1
        Try
            WriteSettingsFile("Settings", "Language", n.ToString)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text)
            Exit Sub
        End Try
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
