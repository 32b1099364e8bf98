Imports GalroVex.wyDay.TurboActivate

''' <summary>
''' Frees this computer's activation (through the program's TurboActivate object ta) so that the
''' product key can be used on another computer. The program closes after a deactivation.
''' </summary>
Public Class frmDeactivate
    Inherits System.Windows.Forms.Form

    Private Label1 As New Label With {.Location = New Point(12, 12), .Size = New Size(336, 60)}
    Private WithEvents Button1 As New Button With {.Location = New Point(156, 84), .Size = New Size(105, 23)}
    Private WithEvents Button2 As New Button With {.Location = New Point(267, 84), .Size = New Size(81, 23), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(360, 120)
        Me.Text = GetLocalString("Deactivate")
        Label1.Text = GetLocalString("Deactivate Vision on this computer so that its product key can be used on another computer?")
        Button1.Text = GetLocalString("Deactivate")
        Button2.Text = GetLocalString("Cancel")
        Me.Controls.AddRange(New Control() {Label1, Button1, Button2})
        Me.CancelButton = Button2
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        If IsNothing(ta) Then
            MessageBox.Show(GetLocalString("The licence library is not loaded."), Me.Text)
            Exit Sub
        End If
        Try
            ta.Deactivate(True)
        Catch ex As TurboActivateException
            MessageBox.Show(Me, GetLocalString("Deactivation failed") & ": " & ex.Message, Me.Text)
            Exit Sub
        End Try
        MessageBox.Show(GetLocalString("Vision has been deactivated on this computer and will now close."), Me.Text)
        Application.Exit()
        End
    End Sub

    ''' <summary>
    ''' FrmTrial shows this window modelessly, where the button's DialogResult closes nothing, from
    ''' its own modal loop, where Mono's Close refuses a form while the modal one is the active form.
    ''' The keys go back to the active form, else they went to the disposed window's button.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        ActiveForm?.Focus()
        Me.Dispose()
    End Sub
End Class
