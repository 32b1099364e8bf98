' Shows a localized registration reminder and lets the user either open the registration web page
' or postpone the reminder, recording the choice in the settings file. Load builds the message
' into sMessage and sizes the form to fit it, and Paint draws that same text above the buttons.
' Each button writes the "Registered" setting and then closes the form.
Option Strict Off
Option Explicit On

Public Class FrmRegister
    ''' <summary>
    ''' Split into words when registering; assigned in Load.
    ''' </summary>
    Private sa As String = ""
    ''' <summary>
    ''' Built once in Load and read on every Paint, so Load must run before the first paint.
    ''' </summary>
    Private sMessage As Text.StringBuilder

    Private Sub FrmRegister_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Localizes the form's own controls before the message text is built.
        modMain.SetLocalText(Me)

        sa = "Self"
        ' remove nulls
        If sa.IndexOf(Chr(0)) > -1 Then sa = sa.Substring(0, sa.IndexOf(Chr(0)))
        ' build the text
        sMessage = New Text.StringBuilder
        sMessage.Append(ModLocal.GetLocalString("Please register your Vision system with Draleza. If you purchased your system via one of Draleza's agents then we may not have your full details, especially email address, to keep you informed. So please do take the time to register with us."))     '$'
        sMessage.Append(vbCrLf & vbCrLf & ModLocal.GetLocalString("You will be asked to type in your name, address and email. Your details will be sent to the authors of Vision, Draleza, via the web. Draleza never shares your information with any third-party and only uses this information to better support you."))     '$'
        sMessage.Append(vbCrLf & vbCrLf & ModLocal.GetLocalString("Registering will allow us to support you more effectively and to keep you informed of new updates and bug fixes to Vision that have been released for your system."))     '$'
        sMessage.Append(vbCrLf & vbCrLf & ModLocal.GetLocalString("Registering also entitles you to receive free emailed copies of the Homeopathic Informer e-journal."))     '$'
        sMessage.Append(vbCrLf & vbCrLf & ModLocal.GetLocalString("Click Register Now to proceed with Registration via the internet. Click Register Later and this reminder will not be shown again. However should you choose Register Later and subsequently decide to register please start Vision and click the Help menu, item Register."))     '$'
        ' The form height is the wrapped height of the message, measured at the current form
        ' width, plus 100 pixels for the buttons and margins; text measuring 300 pixels tall gives
        ' a 400-pixel form.
        Dim l_grfx As Graphics = Me.CreateGraphics
        Me.Height = l_grfx.MeasureString(sMessage.ToString, Me.Font, Me.Width).Height + 100
    End Sub
    Private Sub FrmRegister_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' The text wraps inside a rectangle inset 5 pixels from the left, top and right, and its
        ' bottom stops one font height above Button1 so the message does not run into the buttons.
        e.Graphics.DrawString(sMessage.ToString, Me.Font, New SolidBrush(Color.Black), New RectangleF(5, 5, ClientSize.Width - 10, Button1.Top - Me.Font.Height - 5))
    End Sub

    Private Sub Button1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button1.Click
        Dim sUrl As String
        Dim asArray() As String
        Try
            asArray = sa.Split(" "c)
            ' Pads a one-word value to two elements so that index 1 always exists.
            If asArray.GetUpperBound(0) < 1 Then
                ReDim Preserve asArray(1)
                asArray(1) = ""
            End If
            ' open the registration web page
            sUrl = GetStringValue("Settings", "RegistrationURL", "http://www.draleza.com/register.html", sAppPath & "DRAVIRIOWeb.ini")
            System.Diagnostics.Process.Start(sUrl)
            ' Reached only when the browser launch did not throw; a failure skips this line and
            ' leaves the setting unchanged.
            WriteSettingsFile("Settings", "Registered", "True")
        Catch ex As Exception
            Dim s1 As String
            ' Add more text to this message.
            s1 = "The following exception occurred: " & ex.ToString()
            ' Loop through the entire Exception chain.
            Do While ex.InnerException IsNot Nothing
                s1 &= vbCrLf & "--------------------------------"
                s1 &= vbCrLf & "The following InnerException reported: " & ex.InnerException.ToString()
                ' Iterate to the next exception in the chain.
                ex = ex.InnerException
            Loop
            MsgBox(s1)
        Finally
            ' Closes the form whether the launch succeeded or the error message was shown.
            Me.Close()
        End Try

    End Sub

    Private Sub Button2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button2.Click
        ' Language number 2 turns the reminder off for good; any other language stores the OLE
        ' Automation date fourteen days ahead, so the setting holds either "True" or a date
        ' number.
        If nLangNum = 2 Then
            ' English GB disable nagging register
            WriteSettingsFile("Settings", "Registered", "True")
        Else
            ' delay nag only for two weeks
            WriteSettingsFile("Settings", "Registered", Today.AddDays(14).ToOADate)
        End If
        Me.Close()
    End Sub

End Class
