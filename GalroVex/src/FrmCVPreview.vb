Option Compare Text


Public Class FrmCVPreview
    Inherits System.Windows.Forms.Form
    Private Const SRCCOPY As Integer = &HCC0020
    Private formImage As System.Drawing.Bitmap
    Private initialColumnsSet As Boolean
    Friend Fpar As FrmCVConsultation

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        ' Load replaces each button's text with GetLocalString of it, so each case matches the
        ' translated text and also the English text. Option Compare Text makes these matches
        ' ignore case.
        Select Case e.Button.Text
            Case GetLocalString("Zoom in"), "Zoom in"
                PrintPreviewControl1.AutoZoom = True
            Case GetLocalString("Close"), "Close"
                Close()
            Case GetLocalString("Print"), "Print"
                PrintOutput()
            Case GetLocalString("1 page"), "1 page"
                PrintPreviewControl1.Columns = 1
            Case GetLocalString("2 page"), "2 page"
                PrintPreviewControl1.Columns = 2
        End Select

    End Sub

    ''' <summary>
    ''' sSubKey names the value that is read, not the key. A missing key returns an empty string,
    ''' not sDefault.
    ''' </summary>
    Function GetRegistryKeyValue(ByVal sSubKey As String, ByVal sDefault As String) As String
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim sSubKey_Renamed As String = "Software\\Microsoft\\Internet Account Manager\\Accounts\00000001"

        regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sSubKey_Renamed, False)

        If Not regKey Is Nothing Then
            GetRegistryKeyValue = CStr(regKey.GetValue(sSubKey, sDefault))
            regKey.Close()
        Else
            GetRegistryKeyValue = ""
        End If

    End Function

    Private Sub GetFormImage()
        ' formImage is a Bitmap object, declared elsewhere
        ' Get the device context for the preview control, then create a regular Graphics 
        ' object based on this.
        Dim g1 As Graphics = PrintPreviewControl1.CreateGraphics
        formImage = New Bitmap(Me.Size.Width, Me.Size.Height, g1)
        Dim g2 As Graphics = Graphics.FromImage(formImage)
        ' Get the device contexts and copy the form.
        Dim dc1 As IntPtr = g1.GetHdc
        Dim dc2 As IntPtr = g2.GetHdc
        ' The border size is form size minus control size. For example, 880 - 864 gives b_wd 16
        ' and edge_wd 8, and 605 - 515 gives b_ht 90 and up_ht 82.
        Dim b_wd As Integer = Me.Width - PrintPreviewControl1.Width
        Dim b_ht As Integer = Me.Height - PrintPreviewControl1.Height
        Dim edge_wd As Integer = b_wd \ 2
        Dim up_ht As Integer = b_ht - edge_wd
        BitBlt(dc2, -PrintPreviewControl1.Left, -PrintPreviewControl1.Top, PrintPreviewControl1.Width, PrintPreviewControl1.Height, dc1, -edge_wd, -up_ht, SRCCOPY)
        ' Each device context must be released before its Graphics object is used again.
        g1.ReleaseHdc(dc1)
        g2.ReleaseHdc(dc2)
    End Sub

    Private Sub FrmPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetLocalText(Me)

        With ToolBar1
            Dim i As Integer
            For i = 0 To .Buttons.Count - 1
                .Buttons(i).Text = GetLocalString(.Buttons(i).Text)
                .Buttons(i).ToolTipText = GetLocalString(.Buttons(i).ToolTipText)
            Next
        End With

        Icon = fDRAVIRIO.Icon
        ' This overrides the designer's fixed Zoom of 1.0 so that the first view fits the window.
        PrintPreviewControl1.AutoZoom = True

    End Sub

    Private Sub NumericUpDown1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown1.GotFocus
    End Sub

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        Try
            ' The spinner counts from 1 but StartPage counts from 0, so spinner value 3 shows the
            ' third page at StartPage 2.
            PrintPreviewControl1.StartPage = (sender.value - 1)
            PrintPreviewControl1.Refresh()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        PrintPreviewControl1.AutoZoom = True
        PrintPreviewControl1.Refresh()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        PrintPreviewControl1.Zoom = 2
        PrintPreviewControl1.Refresh()
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        PrintPreviewControl1.Zoom = 1.5
        PrintPreviewControl1.Refresh()
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        PrintPreviewControl1.Zoom = 1.25
        PrintPreviewControl1.Refresh()
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        PrintPreviewControl1.Zoom = 1
        PrintPreviewControl1.Refresh()
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        PrintPreviewControl1.Zoom = 0.75
        PrintPreviewControl1.Refresh()
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        PrintPreviewControl1.Zoom = 0.5
        PrintPreviewControl1.Refresh()
    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        PrintPreviewControl1.Zoom = 0.25
        PrintPreviewControl1.Refresh()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Close()
    End Sub

    Private Sub MenuItem9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        PrintOutput()
    End Sub

    Private Sub FrmCVPreview_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' KeyPreview is set on the form, so Ctrl+P reaches this handler even while a child control
        ' has focus.
        If e.Control AndAlso e.KeyCode = Keys.P Then PrintOutput()
    End Sub

    Private Sub PrintOutput()
        ' The dialog is given the preview's own document, so the printer chosen in the dialog is
        ' the one that Print() uses.
        Using PrintDialog1 As New PrintDialog With {.AllowPrintToFile = False, .PrintToFile = False,
                                                    .Document = PrintPreviewControl1.Document}
            If PrintDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                PrintPreviewControl1.Document.Print()
            End If
        End Using

    End Sub

    Private Sub FrmCVPreview_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        NumericUpDown1.Minimum = 1
        ' The spinner's upper bound follows the parent's page count, read when the form is
        ' activated.
        NumericUpDown1.Maximum = Fpar.nPage
        ' Activated fires every time the form regains focus, so with more than one page the
        ' two-column layout is set only the first time, keeping a later one-page choice.
        If Fpar.nPage > 1 AndAlso Not initialColumnsSet Then
            initialColumnsSet = True
            ToolBar1_ButtonClick(ToolBarButton3, New ToolBarButtonClickEventArgs(ToolBarButton3))
        End If
    End Sub
End Class
