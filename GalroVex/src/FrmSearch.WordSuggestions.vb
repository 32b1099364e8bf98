' Completes the word being typed in Text1 from the LstWords suggestion list, on a click or on
' Enter. It then hides Panel1 and returns focus to Text1 with the caret at the end. Enter with no
' selection runs Command1_Click with Command12 as the sender.
Partial Class FrmSearch
    Inherits System.Windows.Forms.Form

    Private Sub LstWords_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LstWords.MouseClick
        If Not IsNothing(LstWords.SelectedItem) Then
            Dim words As String() = Text1.Text.Split(" "c)
            ' The last occurrence of the final space-separated word marks where the replacement
            ' starts: for "red ap" it is 4, so choosing "apple" gives "red apple ".
            Dim starting As Integer = Text1.Text.LastIndexOf(words(words.GetUpperBound(0)))
            Text1.Text = Text1.Text.Substring(0, starting) & LstWords.SelectedItem & " "
            Text1.SelectionStart = Text1.TextLength
            Text1.SelectionLength = 0
            Panel1.Visible = False
            Text1.Select()
        End If
    End Sub

    Private Sub LstWords_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles LstWords.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                If Not IsNothing(LstWords.SelectedItem) Then
                    Dim words As String() = Text1.Text.Split(" "c)
                    Dim starting As Integer = Text1.Text.LastIndexOf(words(words.GetUpperBound(0)))
                    Text1.Text = Text1.Text.Substring(0, starting) & LstWords.SelectedItem & " "
                    Text1.SelectionStart = Text1.TextLength
                    Panel1.Visible = False
                    Text1.Select()
                Else
                    Command1_Click(Command12, New System.EventArgs)
                End If
            ' Up and Down are left unhandled so the list can still move its selection.
            Case Keys.Down, Keys.Up
            Case Else
                e.Handled = True
        End Select
    End Sub

End Class
