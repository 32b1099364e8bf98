''' <summary>
''' Shows a popup that closes on Escape, when it loses focus, or from its button. On closing it
''' stores its bounds in the settings file as Left|Top|Width|Height, for example 100|50|800|600.
''' </summary>
Public Class frmWebBrowser

    Private Sub FrmWebBrowser_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Position und Größe des Fensters speichern
        WriteSettingsFile("Settings", "HtmlPopUp", Me.Left.ToString & "|" & Me.Top.ToString & "|" & Me.Width.ToString & "|" & Me.Height.ToString)
    End Sub

    Private Sub FrmWebBrowser_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        'Taste gedrückt
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub FrmWebBrowser_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        'Formular wurde bishin zu einem anderen geändert
        Me.Close()
    End Sub

    ''' <summary>
    ''' Escape is checked in the key-down, key-press and key-up handlers, so whichever of these
    ''' events reaches the form closes it.
    ''' </summary>
    Private Sub FrmWebBrowser_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        'Taste gedrückt
        If e.KeyChar = ChrW(Keys.Escape) Then Me.Close()
    End Sub

    Private Sub FrmWebBrowser_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        'Taste gedrückt
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'Formular schließen
        Try
            ' BeginInvoke defers the close until the click handler has returned; if that call
            ' fails, the form is only hidden.
            Me.BeginInvoke(Sub() Me.Close())
        Catch
            Me.Hide()
        End Try
    End Sub
End Class
