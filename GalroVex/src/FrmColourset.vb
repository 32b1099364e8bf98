''' <summary>
''' Edits one colour theme, made of a title and twelve colours. Each colour is shown on a button,
''' some as its background and some as its text colour, and clicking a button opens a colour picker.
''' Saving writes the title and the colours, joined by colons, to the Themes section of Themes.ini.
''' It then replaces or appends the matching entry in MyColourThemes. Index must be set before Save,
''' because it picks both the ini key and the list position.
''' </summary>
Public Class FrmColourset
    ''' <summary>
    ''' This is the zero-based position of the theme. The ini key adds one, so Index 0 writes "Theme
    ''' 1".
    ''' </summary>
    Friend Index As Integer

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BSave.Click
        Dim iColour As String
        Dim SID As String
        Dim sKeyName As String
        Dim sFileName As String

        ' Fields are stored as the title, then colours 0 to 11, in the same order as the list
        ' update below. ToArgb packs alpha, red, green and blue into a signed integer, so opaque
        ' colours give negative numbers; for example, opaque white is -1.
        iColour = TextBox1.Text + ":"
        iColour = iColour + Button2.BackColor.ToArgb.ToString + ":"
        iColour = iColour + Button3.ForeColor.ToArgb.ToString + ":"
        iColour = iColour + Button4.BackColor.ToArgb.ToString + ":"
        iColour = iColour + Button5.BackColor.ToArgb.ToString + ":"
        iColour = iColour + Button6.BackColor.ToArgb.ToString + ":"
        iColour = iColour + Button7.BackColor.ToArgb.ToString + ":"
        iColour = iColour + Button8.BackColor.ToArgb.ToString + ":"
        iColour = iColour + Button9.BackColor.ToArgb.ToString + ":"
        iColour = iColour + Button10.ForeColor.ToArgb.ToString + ":"
        iColour = iColour + Button11.ForeColor.ToArgb.ToString + ":"
        iColour = iColour + Button12.ForeColor.ToArgb.ToString + ":"
        ' The last field has no trailing colon, so splitting on ":" gives thirteen fields.
        iColour = iColour + Button13.ForeColor.ToArgb.ToString + ""

        SID = "Themes"
        sKeyName = "Theme " + (Index + 1).ToString
        sFileName = sAppPath + "Themes.ini"
        ' WritePrivateProfileString replaces any existing value under the same key, so saving
        ' again overwrites that theme in the file. The result is stored in valid and is not
        ' checked here.
        valid = WritePrivateProfileString(SID, sKeyName, iColour, sFileName)

        ' The theme is replaced in place only when Index falls inside the list. Otherwise it is
        ' added to the end.
        If Index < MyColourThemes.Count Then
            MyColourThemes(Index).Title = TextBox1.Text
            ' Each Colors position matches its field position after the title in the saved string.
            MyColourThemes(Index).Colors(0) = Button2.BackColor
            MyColourThemes(Index).Colors(1) = Button3.ForeColor
            MyColourThemes(Index).Colors(2) = Button4.BackColor
            MyColourThemes(Index).Colors(3) = Button5.BackColor
            MyColourThemes(Index).Colors(4) = Button6.BackColor
            MyColourThemes(Index).Colors(5) = Button7.BackColor
            MyColourThemes(Index).Colors(6) = Button8.BackColor
            MyColourThemes(Index).Colors(7) = Button9.BackColor
            MyColourThemes(Index).Colors(8) = Button10.ForeColor
            MyColourThemes(Index).Colors(9) = Button11.ForeColor
            MyColourThemes(Index).Colors(10) = Button12.ForeColor
            MyColourThemes(Index).Colors(11) = Button13.ForeColor
        Else
            Dim lc As List(Of Color)
            lc = New List(Of Color)
            lc.Add(Button2.BackColor)
            lc.Add(Button3.ForeColor)
            lc.Add(Button4.BackColor)
            lc.Add(Button5.BackColor)
            lc.Add(Button6.BackColor)
            lc.Add(Button7.BackColor)
            lc.Add(Button8.BackColor)
            lc.Add(Button9.BackColor)
            lc.Add(Button10.ForeColor)
            lc.Add(Button11.ForeColor)
            lc.Add(Button12.ForeColor)
            lc.Add(Button13.ForeColor)
            MyColourThemes.Add(New ColourTheme(TextBox1.Text, lc))
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' These buttons show their colour as their background. The dialog opens at the current colour,
    ''' and cancelling leaves that colour unchanged.
    ''' </summary>
    Private Sub Button_Click(sender As System.Windows.Forms.Button, e As EventArgs) Handles Button2.Click, Button8.Click, Button9.Click, Button7.Click, Button6.Click, Button5.Click, Button4.Click
        Dim x As Windows.Forms.ColorDialog = New Windows.Forms.ColorDialog()
        x.AnyColor = True
        x.SolidColorOnly = False
        x.Color = sender.BackColor
        If (x.ShowDialog() = DialogResult.OK) Then
            sender.BackColor = x.Color
        End If
    End Sub
    ''' <summary>
    ''' These buttons show their colour as text. After a pick, the background becomes dark gray when
    ''' the text equals Color.White and silver otherwise, so the text stays readable.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Windows.Forms.Button, e As EventArgs) Handles Button3.Click, Button10.Click, Button11.Click, Button12.Click, Button13.Click
        Dim x As Windows.Forms.ColorDialog = New Windows.Forms.ColorDialog()
        x.AnyColor = True
        x.SolidColorOnly = False
        x.Color = sender.ForeColor
        If (x.ShowDialog() = DialogResult.OK) Then
            sender.ForeColor = x.Color
            If sender.ForeColor = Color.White Then
                sender.BackColor = Color.DarkGray
            Else
                sender.BackColor = Color.Silver
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the captions are set here, naming the screen areas each colour affects. The button
    ''' colours are not loaded by this handler.
    ''' </summary>
    Private Sub FrmColourset_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Button2.Text = "Toolbar background / Status Bar background / Right pane outline (if possible) / Clipboard toolbar / Rx Compare title bar? / Patients & Consultations title bar? / Preferences window"
        Button3.Text = "Toolbar text fore / Tab Tree text fore / Status Bar text before buttons fore / Clipboard bar text"
        Button4.Text = "Highlighter / selector colour  (active tab, active toolbar, clipboard toolbar, rubrics And rx on selected chart, rubrics selected in rep browse full"
        Button5.Text = "Tree background"
        Button6.Text = "Rep Browse Full And Hier"
        Button7.Text = "MM Browse"
        Button8.Text = "Remedies TopRight Q & BottomLeft Q  (just so I know I assume the background behind each image in Bottom Right Q Is Not changeable also?)"
        Button9.Text = "Dictionary background"
        Button10.Text = "Rep text"
        Button11.Text = "MM text"
        Button12.Text = "Tab text"
        Button13.Text = "Statusbar text"

    End Sub

End Class
