''' <summary>
''' Tells a trial user that the chosen function (printing, copying) is not part of the trial.
''' Buy opens the shop's page (sBuyLink), as in FrmTrial.
''' </summary>
Public Class frmTrialLimit
    Inherits System.Windows.Forms.Form

    Private Label1 As New Label With {.Location = New Point(12, 12), .Size = New Size(336, 64)}
    Private WithEvents Button1 As New Button With {.Location = New Point(186, 84), .Size = New Size(75, 23)}
    Private Button2 As New Button With {.Location = New Point(273, 84), .Size = New Size(75, 23), .DialogResult = DialogResult.OK}

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(360, 120)
        Me.Controls.AddRange(New Control() {Label1, Button1, Button2})
        Me.AcceptButton = Button2
        Me.CancelButton = Button2
    End Sub

    Private Sub frmTrialLimit_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = GetLocalString("Trial version")
        Label1.Text = GetLocalString("This function is not available in the trial version of Vision.") & vbCrLf & vbCrLf &
            GetLocalString("To continue your use of Vision, click the Buy button below.")
        Button1.Text = GetLocalString("Buy")
        Button2.Text = GetLocalString("OK")
        Button1.Visible = Not String.IsNullOrEmpty(sBuyLink)
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Try
            Process.Start(sBuyLink)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text)
        End Try
    End Sub
End Class
