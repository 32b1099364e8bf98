' Runs the startup licence screen: it queries the trial and activation state through ta and keeps
' a status message in smsg1, which Form_Paint draws under Label1. The constructor calls ShowTrial
' to pick the first message and button layout. The activate button re-reads the activation, trial
' and expiry state into shared globals (IsLimeActivated, bIstrial, bExpired) and rebuilds the
' message. German text is chosen when nLangNum is 2 or the UI culture is "de". Closing the form
' ends the whole process unless Continue set bValid first. Option Compare Text makes = and <>
' string comparisons in this file case-insensitive; String.Compare is not affected by it.
Option Compare Text
Imports System.IO
Imports GalroVex.wyDay.TurboActivate

Public Class FrmTrial
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' VB runs the field initializers after MyBase.New, so trialFlags and trialDaysRemaining (0)
    ''' are set before ShowTrial reads them. ShowTrial must come after InitializeComponent because
    ''' it sets properties on the designer-created controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ShowTrial(Not IsLimeActivated)
    End Sub

    ''' <summary>
    ''' Flag pair that both trial calls in this form pass, so the trial setup and the day count use
    ''' the same trial scope.
    ''' </summary>
    Private ReadOnly trialFlags As TA_Flags = TA_Flags.TA_SYSTEM Or TA_Flags.TA_VERIFIED_TRIAL
    Friend sDisplay As String = ""
    Friend sHash As String = ""
    ''' <summary>
    ''' Set only by the Continue button. FrmAccess_Closing reads it to choose between hiding the
    ''' form and ending the process.
    ''' </summary>
    Dim bValid As Boolean = False
    ''' <summary>
    ''' Process.Exited is normally raised on a worker thread, so the check is marshalled to the UI
    ''' thread with Invoke. Removing the handler first means one process exit triggers one check.
    ''' </summary>
    Private Sub P_Exited(ByVal sender As Object, ByVal e As System.EventArgs)
        RemoveHandler CType(sender, Process).Exited, AddressOf P_Exited
        Me.Invoke(New IsActivatedDelegate(AddressOf CheckIfActivated))
    End Sub

    Private Sub CheckIfActivated()

        ' On success it sets the shared IsLimeActivated flag, puts the welcome text in smsg1, then
        ' calls ShowTrial(False). That call only changes the layout when bExpired is set.
        If (ta.IsActivated()) Then
            ' we're now activated so do what you need to
            ' because the program is activated
            IsLimeActivated = True
            ReEnableAppFeatures()
            ShowTrial(False)
        Else
            ' the product is not activated (the user canceled the 
            ' activation, etc.)
        End If
    End Sub

    ''' <summary>
    ''' The status text drawn by Form_Paint. Assigning it changes nothing on screen until the form
    ''' repaints.
    ''' </summary>
    Private smsg1 As String = ""
    Private Sub ReEnableAppFeatures()

        smsg1 = "Welcome to Vision."
    End Sub


    ''' <summary>
    ''' Picks the message and button layout. When show is True, or the licence is an expired trial,
    ''' it first refreshes trialDaysRemaining. If the trial call throws, the count keeps its earlier
    ''' value, which starts at 0. A count of 0 is always treated as the trial being over.
    ''' </summary>
    Private Sub ShowTrial(ByVal show As Boolean)

        ' And binds tighter than OrElse, so this reads show OrElse (bExpired And bIstrial).
        If (show OrElse bExpired And bIstrial) Then
            Try
                ta.UseTrial(trialFlags, Environment.UserName)

                trialDaysRemaining = CType(ta.TrialDaysRemaining(TA_Flags.TA_SYSTEM Or TA_Flags.TA_VERIFIED_TRIAL), Int32)

            Catch
                ' something went wrong (either WMI failed, or there is no
                ' system-level trial support)

            End Try

            ' Expired trial: Continue is hidden whatever the count. With 0 days left the message
            ' becomes the not-activated text; with days left it becomes the trial-ended text.
            If (bExpired And bIstrial) Then
                BtnContinue.Enabled = trialDaysRemaining > 0
                BtnContinue.Visible = False
                LblGerman.Visible = False

                If trialDaysRemaining = 0 Then
                    'show that the trial is over here.
                    Label1.Visible = False
                    DisableAppFeatures(True)
                Else
                    Label1.Visible = True
                    smsg1 = GetLocalString("Your trial of Vision has now ended.") & vbCrLf & vbCrLf & GetLocalString("To continue your use of Vision, click the Buy button below.")
                End If
            ElseIf bExpired And Not bIstrial Then
                BtnContinue.Enabled = trialDaysRemaining > 0
                BtnContinue.Visible = False
                LblGerman.Visible = False
                If trialDaysRemaining = 0 Then
                    'show that the trial is over here.
                    Label1.Visible = False
                    DisableAppFeatures(True)
                Else
                    Label1.Visible = True
                    smsg1 = GetLocalString("Your Product key has expired.") & vbCrLf & vbCrLf & GetLocalString("Please contact Draleza or the distributor you purchased from to renew your Product key.")
                End If
            Else
                ' TwoLetterISOLanguageName is compared in lower case against "de", so both a
                ' German UI culture and nLangNum 2 choose this branch. nlocalLang 2 is then passed
                ' to every GetLocalString call below.
                If nLangNum = 2 OrElse String.Compare(Application.CurrentCulture.TwoLetterISOLanguageName.ToLower(), "de") = 0 Then
                    'display in German.
                    nlocalLang = 2
                    LblGerman.Visible = True
                    Label1.Visible = False
                    Label2.Visible = False
                    Button2.Visible = False
                    BtnContinue.Visible = False
                    ' The captions are passed back through GetLocalString with language 2, so each
                    ' caption's current text is the lookup key.
                    Button1.Text = GetLocalString(Button1.Text, nlocalLang)
                    Button2.Text = GetLocalString(Button2.Text, nlocalLang)
                    Button3.Text = GetLocalString(Button3.Text, nlocalLang)
                    BtnContinue.Text = GetLocalString(BtnContinue.Text, nlocalLang)
                    BtnContinue.Visible = False
                    If trialDaysRemaining = 0 Then
                        'show that the trial is over here.
                        LblGerman.Visible = True
                        ' With False, DisableAppFeatures clears smsg1 and sets no message text, so
                        ' with 0 days left only LblGerman is shown.
                        DisableAppFeatures(False)
                    Else
                        LblGerman.Visible = True
                        smsg1 = GetLocalString("Vision is not activated on this computer.", nlocalLang) & vbCrLf & vbCrLf
                        smsg1 &= GetLocalString("To activate your system online click the Activate button And enter your Product key when prompted.", nlocalLang) & vbCrLf & vbCrLf
                        smsg1 &= GetLocalString("If you are trialling Vision please click Continue to start.  You do not need a Product key to run the Vision trial. 14 days after installation the trial will end and the Continue button will no longer be available. Click Buy to purchase Vision and receive a Product key via email.", nlocalLang)
                    End If
                Else
                    ' English, not activated. For example, with 5 days left Continue is visible
                    ' and enabled and smsg1 holds three paragraphs. With 0 days left the button
                    ' stays visible but disabled.
                    BtnContinue.Enabled = trialDaysRemaining > 0
                    BtnContinue.Visible = True
                    LblGerman.Visible = False
                    If trialDaysRemaining = 0 Then
                        'show that the trial is over here.
                        Label1.Visible = False
                        DisableAppFeatures(True)
                    Else
                        Label1.Visible = False
                        smsg1 = GetLocalString("Vision is not activated on this computer.") & vbCrLf & vbCrLf
                        smsg1 &= GetLocalString("To activate your system online click the Activate button And enter your Product key when prompted.") & vbCrLf & vbCrLf
                        smsg1 &= GetLocalString("If you are trialling Vision please click Continue to start.  You do not need a Product key to run the Vision trial. 14 days after installation the trial will end and the Continue button will no longer be available. Click Buy to purchase Vision and receive a Product key via email.")

                    End If
                End If
            End If
            ' Repaints PictureBox2 after the branches above have changed smsg1 and the controls.
            PictureBox2.Refresh()
        Else
            If (bExpired And bIstrial) Then
                BtnContinue.Enabled = trialDaysRemaining > 0
                BtnContinue.Visible = False
                LblGerman.Visible = False
                If trialDaysRemaining = 0 Then
                    'show that the trial is over here.
                    Label1.Visible = False
                    DisableAppFeatures(True)
                Else
                    Label1.Visible = True
                    smsg1 = GetLocalString("Your trial of Vision has now ended.") & vbCrLf & vbCrLf & GetLocalString("To continue your use of Vision, click the Buy button below.")
                End If
            ElseIf bExpired And Not bIstrial Then
                ' Expired product key (not a trial): same layout as the expired-trial case, with
                ' the renew-key text when days remain.
                BtnContinue.Enabled = trialDaysRemaining > 0
                BtnContinue.Visible = False
                LblGerman.Visible = False
                If trialDaysRemaining = 0 Then
                    'show that the trial is over here.
                    Label1.Visible = False
                    DisableAppFeatures(True)
                Else
                    Label1.Visible = True
                    smsg1 = GetLocalString("Your Product key has expired.") & vbCrLf & vbCrLf & GetLocalString("Please contact Draleza or the distributor you purchased from to renew your Product key.")
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' With bUK True it builds the not-activated message in nlocalLang. With False it blanks smsg1,
    ''' which leaves only the visible labels to explain the state.
    ''' </summary>
    Private Sub DisableAppFeatures(ByVal bUK As Boolean)
        If bUK Then
            smsg1 = GetLocalString("Vision is not activated on this computer.", nlocalLang) & vbCrLf & vbCrLf
            If Not bUK Then
                smsg1 &= "oder" & vbCrLf & vbCrLf
            End If
            smsg1 &= GetLocalString("To activate your system online click the Activate button And enter your Product key when prompted.", nlocalLang) & vbCrLf & vbCrLf
            smsg1 &= GetLocalString("If you are trialling Vision please click Continue to start.  You do not need a Product key to run the Vision trial. 14 days after installation the trial will end and the Continue button will no longer be available. Click Buy to purchase Vision and receive a Product key via email.", nlocalLang)
        Else
            smsg1 = ""
        End If
        PictureBox2.Refresh()


    End Sub

    ''' <summary>
    ''' Control.ModifierKeys must equal exactly Keys.Control, so Ctrl+Shift+R does not match. The
    ''' deactivate form opens modelessly and this form stays open.
    ''' </summary>
    Private Sub FrmSplash_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        If Control.ModifierKeys = Keys.Control AndAlso e.KeyCode = Keys.R Then

            Dim frm As New frmDeactivate
            frm.Show()
        End If

    End Sub


    ''' <summary>
    ''' Errors from the font change and SetLocalText are swallowed so the form still loads. The link
    ''' and label texts then come from the Settings section, with built-in defaults when a key is
    ''' missing.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            If nLangNum = 2 Then
                LinkLabel1.Font = New Font(LinkLabel1.Font.Name, 10)
            End If
            SetLocalText(Me)
        Catch 'ignore error

        End Try
        Try

            ' A VB = comparison with Nothing is also True for an empty string, so an empty path
            ' falls back to DRAVIRIO.ini as well.
            If lpFileName = Nothing Then lpFileName = sAppPath & "DRAVIRIO.INI"
            Label3.Text = GetStringValue("Settings", "Link2", "")
            Label2.Text = GetStringValue("Settings", "Link1", "Draleza Ltd.")
            LinkLabel2.Text = GetStringValue("Settings", "Link3", "support@draleza.com")
            LinkLabel3.Text = GetStringValue("Settings", "Link4", "www.draleza.com")
            ' Leaves the same 9-pixel margin that Form_Paint uses for its text rectangle, so the
            ' measured and the drawn widths match.
            Label1.Width = Me.ClientSize.Width - 9
            LinkLabel1.Width = Me.ClientSize.Width
        Catch ex As Exception
            'ignore.
        End Try
    End Sub
    ''' <summary>
    ''' Signature for CheckIfActivated so P_Exited can hand it to Invoke.
    ''' </summary>
    Private Delegate Sub IsActivatedDelegate()

    ''' <summary>
    ''' ReadOnly and initialised to False, so the white panel in Form_Paint is drawn only if this
    ''' initializer is changed.
    ''' </summary>
    Private ReadOnly bWhite As Boolean = False

    ''' <summary>
    ''' Activate button. An expired licence is first passed to ta.Deactivate(True). Everything else
    ''' runs only when Turboactivate.exe exists; that relative path is resolved against the current
    ''' working directory, not sAppPath.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click


        If bExpired Then
            ta.Deactivate(True)
        End If
        If File.Exists("Turboactivate.exe") = True Then

            RunExternalActivate()

            ' After the external activation the state is re-checked with IsGenuine and
            ' CheckLimeTrial(False). IsLimeActivated below depends on that refreshed state.
            ta.IsGenuine(0, 0, True, False)
            CheckLimeTrial(False)


            If IsLimeActivated Then
                GetPKey = ta.GetPKey()

                Try
                    ' CBool accepts strings such as "True" or "False"; any value it cannot convert
                    ' throws, and bIstrial then falls back to False.
                    Dim bTrial As String = ta.GetFeatureValue(".Trial?")
                    bIstrial = CBool(bTrial)
                Catch
                    bIstrial = False
                End Try

                Try

                    Dim expDate As Date = CType(ta.GetFeatureValue(".Expiry Date"), Date)
                    ' bExpired is True only when the ".Expiry Date" value fails the not-expired
                    ' check. A missing or unreadable value throws, and the licence is then treated
                    ' as not expired.
                    If Not ta.IsDateValid(ta.GetFeatureValue(".Expiry Date"), TA_DateCheckFlags.TA_HAS_NOT_EXPIRED) Then
                        bExpired = True

                    Else
                        bExpired = False
                    End If
                Catch
                    bExpired = False
                End Try
                BtnContinue.Visible = True

                Try
                    ' An activated, unexpired licence gets the welcome text and an enabled
                    ' Continue button. Expired trials and expired keys get the same layouts as in
                    ' ShowTrial.
                    If bExpired = False Then
                        Label1.Visible = False
                        LblGerman.Visible = False
                        BtnContinue.Visible = True
                        BtnContinue.Enabled = True
                        smsg1 = GetLocalString("Welcome to Vision.") & vbCrLf & vbCrLf
                        smsg1 &= GetLocalString("You have activated Vision on this computer. Click the Continue button to start Vision.")
                    ElseIf ((bExpired) And (bIstrial = True)) Then
                        BtnContinue.Enabled = trialDaysRemaining > 0
                        BtnContinue.Visible = False
                        LblGerman.Visible = False
                        If trialDaysRemaining = 0 Then
                            'show that the trial is over here.
                            Label1.Visible = False
                            DisableAppFeatures(True)
                        Else
                            Label1.Visible = False
                        End If
                        smsg1 = GetLocalString("Your trial of Vision has now ended.") & vbCrLf & vbCrLf
                        smsg1 &= GetLocalString("To continue your use of Vision, click the Buy button below.")
                    ElseIf bExpired And bIstrial = False Then
                        BtnContinue.Enabled = trialDaysRemaining > 0
                        BtnContinue.Visible = False
                        LblGerman.Visible = False
                        If trialDaysRemaining = 0 Then
                            'show that the trial is over here.
                            Label1.Visible = False
                            DisableAppFeatures(True)
                        Else
                            Label1.Visible = False
                        End If
                        smsg1 = GetLocalString("Your Product key has expired.") & vbCrLf & vbCrLf
                        smsg1 &= GetLocalString("Please contact Draleza or the distributor you purchased from to renew your Product key.")
                    End If

                Catch
                    smsg1 = ""
                End Try

            Else
                ' Not activated: the trial is set up and counted again with the same flags as
                ' ShowTrial, and failures again leave the previous count.
                Try
                    ta.UseTrial(trialFlags, Environment.UserName)

                    trialDaysRemaining = CType(ta.TrialDaysRemaining(TA_Flags.TA_SYSTEM Or TA_Flags.TA_VERIFIED_TRIAL), Int32)

                Catch
                    ' something went wrong (either WMI failed, or there is no
                    ' system-level trial support)

                End Try

                If ((bExpired) And (bIstrial = True)) Then
                    BtnContinue.Enabled = trialDaysRemaining > 0
                    BtnContinue.Visible = False
                    LblGerman.Visible = False
                    If trialDaysRemaining = 0 Then
                        'show that the trial is over here.
                        Label1.Visible = False
                        DisableAppFeatures(True)
                    Else
                        Label1.Visible = True
                        smsg1 = GetLocalString("Your trial of Vision has now ended.") & vbCrLf & vbCrLf
                        smsg1 &= GetLocalString("To continue your use of Vision, click the Buy button below.")
                    End If

                ElseIf bExpired And bIstrial = False Then
                    BtnContinue.Enabled = trialDaysRemaining > 0
                    BtnContinue.Visible = False
                    LblGerman.Visible = False
                    If trialDaysRemaining = 0 Then
                        'show that the trial is over here.
                        Label1.Visible = False
                        DisableAppFeatures(True)
                    Else
                        Label1.Visible = True
                        smsg1 = GetLocalString("Your Product key has expired.") & vbCrLf & vbCrLf
                        smsg1 &= GetLocalString("Please contact Draleza or the distributor you purchased from to renew your Product key.")
                    End If
                ElseIf nLangNum = 2 OrElse String.Compare(Application.CurrentCulture.TwoLetterISOLanguageName.ToLower(), "de") = 0 Then
                    'display in German.

                    LblGerman.Visible = True
                    Button2.Visible = False

                    ' The German branch hides Buy and disables Continue. Its message puts "oder"
                    ' between the first two paragraphs and fetches the first and last paragraphs
                    ' with a literal 2 instead of nlocalLang.
                    BtnContinue.Enabled = False

                    If trialDaysRemaining = 0 Then
                        'show that the trial is over here.
                        LblGerman.Visible = True
                        DisableAppFeatures(False)
                    Else
                        LblGerman.Visible = True
                        smsg1 = GetLocalString("Vision is not activated on this computer.", 2) & vbCrLf & vbCrLf & _
                        "oder" & vbCrLf & vbCrLf
                        smsg1 &= GetLocalString("To activate your system online click the Activate button And enter your Product key when prompted.", nlocalLang) & vbCrLf & vbCrLf
                        smsg1 &= GetLocalString("If you are trialling Vision please click Continue to start.  You do not need a Product key to run the Vision trial. 14 days after installation the trial will end and the Continue button will no longer be available. Click Buy to purchase Vision and receive a Product key via email.", 2)
                    End If
                Else
                    BtnContinue.Visible = True

                    If trialDaysRemaining = 0 Then
                        'show that the trial is over here.
                        Label1.Visible = False
                        DisableAppFeatures(True)
                    Else
                        Label1.Visible = False
                        smsg1 = GetLocalString("Vision is not yet activated on this computer.  You can activate Vision by entering a Product key in the box below and clicking 'Activate'.")
                        ' The "xx" placeholder is replaced after GetLocalString, so the looked-up
                        ' text must still contain "xx". For example, 9 days gives "there are 9
                        ' days remaining".
                        smsg1 &= vbCrLf & vbCrLf & GetLocalString("If you are trialing Vision then there are xx days remaining of your trial.  Once the trial has finished you will need to purchase a Product key to continue using Vision.").Replace("xx", trialDaysRemaining.ToString)
                    End If
                End If
            End If
        End If
        ' Me.Refresh repaints the form, which runs Form_Paint with the new smsg1.
        Me.Refresh()
        PictureBox2.Refresh()
    End Sub

    ''' <summary>
    ''' Exit button.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' End stops the process at once, so no later form or code runs.
        End
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' An empty sBuyLink does nothing. Unlike the mail and web links, an exception from
        ' Process.Start here is not caught.
        If sBuyLink.Length > 0 Then
            Process.Start(sBuyLink)
        End If
    End Sub
    Private Sub Form_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' MeasureString wraps at Label1.Width and returns a Single, which is rounded to an Int32.
        ' The label only ever grows here, never shrinks.
        Dim ntextHeight As Int32 = e.Graphics.MeasureString(Label1.Text, Label1.Font, Label1.Width).Height
        If Label1.Height < ntextHeight Then
            Label1.Height = ntextHeight
        End If
        Dim sf As New StringFormat

        Dim serFont As Font
        ' Uses LinkLabel1's font family at size 10, falling back to Arial 12 if that font cannot
        ' be created.
        Try
            serFont = New Drawing.Font(LinkLabel1.Font.Name, 10)
        Catch
            serFont = New Drawing.Font("Arial", 12)
        End Try

        sf.Alignment = StringAlignment.Center
        Dim nAdj As Single

        If bWhite = True Then
            Try
                serFont = New Drawing.Font(LinkLabel1.Font.Name, 11)
            Catch
                serFont = New Drawing.Font("Arial", 11)
            End Try

            ' Offsets here are in 96-DPI units scaled by DpiY. For example, at 120 DPI, 94 becomes
            ' 117.5.
            nAdj = 94 * e.Graphics.DpiY / 96
            Dim ValidArea As New RectangleF(New Drawing.PointF(4, nAdj), New Drawing.SizeF(384, 96))
            e.Graphics.FillRectangle(New SolidBrush(Color.White), ValidArea)


        End If
        ' The message starts 12 units below Label1, scaled for DPI. For example, with
        ' Label1.Bottom at 100 and DpiY at 120: (100+12)*1.25 = 140, and the text is drawn from y
        ' = 136.
        nAdj = (Label1.Bottom + 12) * e.Graphics.DpiY / 96

        ' Centred text in a box as wide as the client area minus 9 and twelve font lines tall. Any
        ' text beyond twelve lines is clipped.
        e.Graphics.DrawString(smsg1, serFont, New SolidBrush(Color.Black), _
        New Drawing.RectangleF(New Drawing.PointF(0, nAdj - 4), New Drawing.SizeF(Me.ClientSize.Width - 9, serFont.Height * 12)), sf)

    End Sub


    ''' <summary>
    ''' Continue button. Setting bValid before Close makes the Closing handler hide the form instead
    ''' of ending the process.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnContinue.Click
        bValid = True
        Me.Close()
    End Sub
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        If sBuyLink.Length > 0 Then
            Process.Start(sBuyLink)
        End If

    End Sub
    ''' <summary>
    ''' Hide does not set e.Cancel, so the close still goes ahead. Any close without bValid set,
    ''' including the title-bar close box, ends the whole process.
    ''' </summary>
    Private Sub FrmAccess_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If bValid Then
            Me.Hide()
        Else
            End
        End If
    End Sub
    ''' <summary>
    ''' Opens sVidsTutsLink when it is not empty. No Handles clause is attached here.
    ''' </summary>
    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

        If sVidsTutsLink.Length > 0 Then
            Process.Start(sVidsTutsLink)
        End If

    End Sub


    Private Sub LinkLabel2_LinkClicked_1(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        If LinkLabel2.Text.Length > 0 Then
            Try
                ' The label text is used as the address after "Mailto:". Any failure to start the
                ' mail handler is reported with the same no-mail-client message.
                Process.Start("Mailto:" & LinkLabel2.Text)

            Catch
                MessageBox.Show(GetLocalString("You have no default mail client installed."))
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Days left in the trial. It stays 0 until a trial query succeeds, and 0 puts every branch
    ''' into its trial-over layout.
    ''' </summary>
    Private trialDaysRemaining As Int32 = 0
    ''' <summary>
    ''' Language code passed to GetLocalString. It is 1 until ShowTrial's German branch sets it to
    ''' 2.
    ''' </summary>
    Private nlocalLang As Int32 = 1
    Private Sub LinkLabel3_LinkClicked_1(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        If LinkLabel3.Text.Length > 0 Then
            Try
                ' The label text is passed straight to Process.Start. Any failure to open it shows
                ' the no-internet-client message.
                Process.Start(LinkLabel3.Text)

            Catch
                MessageBox.Show(GetLocalString("You have no default internet client installed."))
            End Try
        End If
    End Sub

End Class
