''' <summary>
''' A short notice that stays for two seconds, then fades out and closes itself. A click closes it
''' at once.
''' </summary>
Public Class FrmFadeMsg
    Inherits System.Windows.Forms.Form

    Friend Label1 As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Padding = New Padding(8)}
    Private WithEvents Timer1 As New Timer With {.Interval = 2000}

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Size = New Size(320, 100)
        Me.BackColor = SystemColors.Info
        Me.ForeColor = SystemColors.InfoText
        Me.Controls.Add(Label1)
        AddHandler Label1.Click, Sub(s, e) Me.Close()
    End Sub

    Private Sub FrmFadeMsg_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        ' After the first wait, each tick lowers the opacity by a tenth.
        Timer1.Interval = 60
        If Me.Opacity > 0.1 Then
            Me.Opacity -= 0.1
        Else
            Timer1.Stop()
            Me.Close()
        End If
    End Sub

    Private Sub FrmFadeMsg_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Stop()
        Timer1.Dispose()
    End Sub
End Class
