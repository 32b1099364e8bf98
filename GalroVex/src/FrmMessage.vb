''' <summary>
''' A Yes / No / Cancel question box. Button1 answers Yes, Button2 No and Button3 Cancel; the
''' callers place the buttons with SetBounds and hide Button3 for a two-way question. CheckBox1
''' ("do not show again") is recorded only with a Yes, the answer the callers take when the prompt
''' is switched off: under sKeyName in the Settings section when a key is given, otherwise in the
''' session flag bDoNotShowAgain and its "Do not show again" setting.
''' </summary>
Public Class FrmMessage
    Inherits System.Windows.Forms.Form

    Friend sKeyName As String = ""
    Friend Label1 As New Label With {.Location = New Point(12, 12), .Size = New Size(272, 92), .TextAlign = ContentAlignment.MiddleLeft}
    Friend Button1 As New Button With {.Location = New Point(72, 112), .Size = New Size(75, 23), .DialogResult = DialogResult.Yes, .TabIndex = 0}
    Friend Button2 As New Button With {.Location = New Point(168, 112), .Size = New Size(75, 23), .DialogResult = DialogResult.No, .TabIndex = 1}
    Friend Button3 As New Button With {.Location = New Point(200, 112), .Size = New Size(75, 23), .DialogResult = DialogResult.Cancel, .TabIndex = 2, .Visible = False}
    Friend CheckBox1 As New CheckBox With {.Location = New Point(12, 144), .Size = New Size(272, 20), .TabIndex = 3, .Visible = False}

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(296, 172)
        Button1.Text = GetLocalString("Yes")
        Button2.Text = GetLocalString("No")
        Button3.Text = GetLocalString("Cancel")
        CheckBox1.Text = GetLocalString("Do not show this message again")
        Me.Controls.AddRange(New Control() {Label1, Button1, Button2, Button3, CheckBox1})
        Me.AcceptButton = Button1
    End Sub

    Private Sub FrmMessage_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If Not (CheckBox1.Visible AndAlso CheckBox1.Checked AndAlso Me.DialogResult = DialogResult.Yes) Then Exit Sub
        Try
            If String.IsNullOrEmpty(sKeyName) Then
                bDoNotShowAgain = True
                WriteSettingsFile("Settings", "Do not show again", bDoNotShowAgain.ToString)
            Else
                WriteSettingsFile("Settings", sKeyName, True.ToString)
            End If
        Catch
            ' The choice then lasts only until the box is next shown.
        End Try
    End Sub
End Class
