Imports GalroVex.wyDay.TurboActivate

''' <summary>
''' Shown when the activation has not been verified with the licence server within the allowed
''' days and grace days. "Re-verify now" asks the server through ta.IsGenuine(): only a genuine
''' answer closes the dialog with OK. When the server says the copy is no longer activated,
''' noLongerActivated is set and the dialog closes with Cancel; an internet error leaves it open
''' for another try.
''' </summary>
Public Class ReVerifyNow
    Inherits System.Windows.Forms.Form

    Friend noLongerActivated As Boolean = False
    Private ReadOnly taObj As TurboActivate
    Private Label1 As New Label With {.Location = New Point(12, 12), .Size = New Size(376, 84)}
    Private WithEvents Button1 As New Button With {.Location = New Point(176, 104), .Size = New Size(120, 23)}
    Private Button2 As New Button With {.Location = New Point(302, 104), .Size = New Size(86, 23), .DialogResult = DialogResult.Cancel}

    Public Sub New(ByVal ta As TurboActivate, ByVal daysBetweenChecks As UInteger, ByVal graceDays As UInteger)
        taObj = ta
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(400, 140)
        Me.Text = GetLocalString("Verify activation")
        Label1.Text = GetLocalString("Vision must verify its activation with the activation server every") & " " & daysBetweenChecks & " " & GetLocalString("days") & ". " &
            GetLocalString("It could not do so, and the grace period of") & " " & graceDays & " " & GetLocalString("days") & " " & GetLocalString("has ended") & "." & vbCrLf & vbCrLf &
            GetLocalString("Connect this computer to the internet and click Re-verify now.")
        Button1.Text = GetLocalString("Re-verify now")
        Button2.Text = GetLocalString("Cancel")
        Me.Controls.AddRange(New Control() {Label1, Button1, Button2})
        Me.AcceptButton = Button1
        Me.CancelButton = Button2
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim result As IsGenuineResult
        Me.Cursor = Cursors.WaitCursor
        Try
            result = taObj.IsGenuine()
        Catch ex As TurboActivateException
            MessageBox.Show(GetLocalString("Failed to check if activated") & ": " & ex.Message, Me.Text)
            Exit Sub
        Finally
            Me.Cursor = Cursors.Default
        End Try

        Select Case result
            Case IsGenuineResult.Genuine, IsGenuineResult.GenuineFeaturesChanged
                Me.DialogResult = DialogResult.OK
                Me.Close()
            Case IsGenuineResult.InternetError
                MessageBox.Show(GetLocalString("The activation server could not be reached. Check the internet connection and try again."), Me.Text)
            Case Else
                ' Not genuine (or in a virtual machine): the server is asked whether an
                ' activation is left at all.
                Try
                    noLongerActivated = Not taObj.IsActivated()
                Catch ex As TurboActivateException
                    noLongerActivated = True
                End Try
                If noLongerActivated Then
                    MessageBox.Show(GetLocalString("Vision is no longer activated on this computer."), Me.Text)
                Else
                    MessageBox.Show(GetLocalString("The activation could not be verified."), Me.Text)
                End If
                Me.DialogResult = DialogResult.Cancel
                Me.Close()
        End Select
    End Sub
End Class
