' Shows an image in a picture box that keeps fixed margins to the window as the window is resized,
' and closes when the image is clicked or Escape is pressed.
Option Strict Off
Option Explicit On
Partial Public Class FrmCVImg
    Inherits System.Windows.Forms.Form
#Region "Global form variables"
    Dim WidthFactor As Integer 'width difference between window and picture box
    Dim HeightFactor As Integer 'height difference between window and picture box
    Dim FirstTime As Boolean = True
#End Region
#Region "Forms events"
    Private Sub FrmImage_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        FirstTime = True
        ' Records the margins at the design size, for example a 400-wide client area with a
        ' 380-wide box gives 20.
        WidthFactor = Me.ClientRectangle.Width - Image1.Width
        HeightFactor = Me.ClientRectangle.Height - Image1.Height
    End Sub

    Private Sub FrmImage_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Checks the window state on the first resize only.
        If FirstTime Then
            FirstTime = False
            If GetScreenResolution().X > 800 Then
                Me.WindowState = System.Windows.Forms.FormWindowState.Normal
            End If
            If Me.ClientRectangle.Width > 800 Then
                Me.WindowState = System.Windows.Forms.FormWindowState.Normal
            End If
        End If
        ' Resizes only while the client area is larger than the margins, so the box never gets a
        ' zero or negative size; with a margin of 20, a 300-wide client area gives a 280-wide
        ' image.
        If Me.ClientRectangle.Width > WidthFactor And Me.ClientRectangle.Height > HeightFactor Then
            Image1.Width = Me.ClientRectangle.Width - WidthFactor
            Image1.Height = Me.ClientRectangle.Height - HeightFactor
        End If
    End Sub

    Private Sub Image1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Image1.Click
        Me.Close()
    End Sub

    Private Sub FrmCVImg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
#End Region

End Class
