''' <summary>
''' The splash window shown on its own thread while LoadConfiguration loads the data. Its timer
''' steps the progress bar and closes the window when the bar is full. Not shown under Mono
''' (see ShowDialog).
''' </summary>
Public Class frmSplash
    Inherits System.Windows.Forms.Form

    Friend ProgressBar1 As New ProgressBar With {.Dock = DockStyle.Bottom, .Maximum = 20, .Step = 1}
    Friend WithEvents Timer1 As New Timer With {.Interval = 250}
    Private Label1 As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font("Arial", 20, FontStyle.Bold)}

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Size = New Size(400, 200)
        Me.BackColor = Color.White
        Me.ShowInTaskbar = False
        Label1.Text = "Vision"
        Me.Controls.Add(Label1)
        Me.Controls.Add(ProgressBar1)
    End Sub

    ''' <summary>
    ''' Under Mono, shows nothing: LoadConfiguration shows the splash on a thread of its own while it
    ''' goes on loading and drawing, and Mono's WinForms crashes natively now and then when two
    ''' threads draw windows at once.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        If Type.GetType("Mono.Runtime") Is Nothing Then Return MyBase.ShowDialog()
        Return DialogResult.None
    End Function

    Private Sub frmSplash_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        ProgressBar1.PerformStep()
        If ProgressBar1.Value >= ProgressBar1.Maximum Then
            Timer1.Stop()
            Me.Close()
        End If
    End Sub
End Class
