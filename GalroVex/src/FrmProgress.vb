Public Class FrmProgress

    Private Sub FrmProgress_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        lblCompleted.Text = ""

    End Sub

    Friend Sub UpdateProgress()

        Dim perc As Double
        'add one onto the progress bar
        If ProgressBar1.Value = ProgressBar1.Maximum Then
            ' At Maximum the bar wraps to Minimum, so calls beyond the range start a new cycle
            ' instead of stalling.
            ProgressBar1.Value = ProgressBar1.Minimum
        Else
            ProgressBar1.PerformStep()
        End If

        'do a work out to see what percentage the progress bar is at
        perc = ((ProgressBar1.Value - ProgressBar1.Minimum) / (ProgressBar1.Maximum - ProgressBar1.Minimum)) * 100

        'show the percentage of the progress bar on the screen
        lblCompleted.Text = Math.Round(perc).ToString & "%"

        'center the label along the form
        lblCompleted.SetBounds((ProgressBar1.Width - lblCompleted.Width) / 2, 0, 0, 0, BoundsSpecified.X)


        ' Refresh paints at once rather than waiting for the message loop.
        ProgressBar1.Refresh()
        lblCompleted.Refresh()

    End Sub

End Class
