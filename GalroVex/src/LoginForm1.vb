''' <summary>
''' Asks for the start-up password. pd is the password it is compared with (decrypted from the
''' settings by the caller). A match closes with OK; Cancel, or a third wrong password, closes
''' with Cancel, after which the caller ends the program. A pd of Nothing matches nothing.
''' </summary>
Public Class LoginForm1
    Inherits System.Windows.Forms.Form

    Friend pd As String
    Private nTries As Integer
    Private Label1 As New Label With {.Location = New Point(12, 16), .Size = New Size(84, 20)}
    Private PasswordTextBox As New TextBox With {.Location = New Point(100, 14), .Size = New Size(188, 20), .UseSystemPasswordChar = True}
    Private WithEvents OK As New Button With {.Location = New Point(132, 48), .Size = New Size(75, 23)}
    Private Cancel As New Button With {.Location = New Point(213, 48), .Size = New Size(75, 23), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(300, 84)
        Me.Text = "Vision"
        Label1.Text = GetLocalString("Password")
        OK.Text = GetLocalString("OK")
        Cancel.Text = GetLocalString("Cancel")
        Me.Controls.AddRange(New Control() {Label1, PasswordTextBox, OK, Cancel})
        Me.AcceptButton = OK
        Me.CancelButton = Cancel
    End Sub

    Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK.Click
        If pd IsNot Nothing AndAlso String.Equals(PasswordTextBox.Text, pd, StringComparison.Ordinal) Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
            Exit Sub
        End If
        nTries += 1
        MessageBox.Show(GetLocalString("The password is not correct."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        If nTries >= 3 Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Else
            PasswordTextBox.SelectAll()
            PasswordTextBox.Focus()
        End If
    End Sub
End Class
