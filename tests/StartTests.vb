Imports System.Diagnostics
Imports System.Windows.Forms

''' <summary>The program's start: the settings database, the licence screen and the forms' resources.</summary>
Public Class StartTests

    <Fact>
    Public Sub Start_CreatesSettingsDatabaseAndStopsAtLicenceScreen()
        Dim dir As String = TestApp.CopyProgram()
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(dir, "GalroVex.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = dir}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            Dim settings As String = Path.Combine(dir, "VisionSettings.mdb")
            Dim waited As Integer = 0
            Do Until File.Exists(settings) AndAlso waited >= 8000 OrElse p.HasExited OrElse waited > 60000
                Threading.Thread.Sleep(250)
                waited += 250
            Loop
            Dim exited As Boolean = p.HasExited
            If Not exited Then p.Kill()
            Assert.False(exited, "the program ended instead of waiting at the licence screen")
            Assert.True(File.Exists(settings))
        End Using
        sAppPath = dir & "\"
        OpenSettingsFile()
        WriteSettingsFile("Settings", "Language", "2")
        Dim v As Object = Nothing
        Assert.True(ReadSettingsFile("Settings", "Language", v, "1"))
        Assert.Equal("2", CStr(v))
        oledbSettings.Close()
    End Sub

    <Fact>
    Public Sub LicenceScreen_SaysNotActivated_AndContinueIsDisabled()
        ta = New wyDay.TurboActivate.TurboActivate("test", Nothing)
        IsLimeActivated = False
        Dim f As New FrmTrial
        Assert.False(f.BtnContinue.Enabled)
        Dim msg As String = CStr(GetType(FrmTrial).GetField("smsg1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
        Assert.Contains("not activated", msg)
    End Sub

    ' J36: the deactivation window (the licence screen's Ctrl+R) shown from a modal loop that has
    ' the keyboard, as the licence screen's (ShowDialog before any Application.Run, focused as a
    ' window manager focuses it): Cancel closes it there, and the keys go back to that window.
    <Fact>
    Public Sub LicenceScreen_DeactivationWindow_ClosesOnCancel()
        ta = New wyDay.TurboActivate.TurboActivate("test", Nothing)
        IsLimeActivated = False
        Dim d As New frmDeactivate
        Dim bFocused As Boolean
        Using t As New Form
            AddHandler t.Shown, Sub() t.BeginInvoke(New MethodInvoker(
                                    Sub()
                                        Dim x As IntPtr = XOpenDisplay(IntPtr.Zero)
                                        XSetInputFocus(x, t.Handle, 2, IntPtr.Zero)
                                        XCloseDisplay(x)
                                        Dim until As Integer = Environment.TickCount + 5000
                                        Do Until Form.ActiveForm Is t OrElse Environment.TickCount > until
                                            Application.DoEvents()
                                        Loop
                                        d.Show()
                                        d.CancelButton.PerformClick()
                                        bFocused = t.ContainsFocus
                                        t.Close()
                                    End Sub))
            t.ShowDialog()
        End Using
        Assert.True(d.IsDisposed)
        Assert.True(bFocused)
    End Sub

    Private Declare Function XOpenDisplay Lib "libX11" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XSetInputFocus Lib "libX11" (ByVal display As IntPtr, ByVal w As IntPtr, ByVal revert As Integer, ByVal time As IntPtr) As Integer
    Private Declare Function XCloseDisplay Lib "libX11" (ByVal display As IntPtr) As Integer

    <Fact>
    Public Sub EveryForm_OpensWithItsResources()
        Dim mdi As MDIForm = Nothing
        DialogAnswers.During(Sub() mdi = TestApp.LoadProgram())
        Dim failed As New List(Of String)
        Try
            For Each t As Type In GetType(MDIForm).Assembly.GetTypes()
                ' MDIForm's constructor is the program's start, which stops at the licence screen;
                ' closing the licence screen ends the program.
                If Not GetType(Form).IsAssignableFrom(t) OrElse t.IsAbstract OrElse t Is GetType(MDIForm) OrElse t Is GetType(FrmTrial) OrElse t.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
                DialogAnswers.During(
                    Sub()
                        Try
                            Using f As Form = DirectCast(Activator.CreateInstance(t), Form)
                                f.Show()
                                Application.DoEvents()
                                f.Close()
                            End Using
                        Catch ex As Exception When TypeOf If(ex.InnerException, ex) Is Resources.MissingManifestResourceException
                            failed.Add(t.Name & ": " & If(ex.InnerException, ex).Message)
                        Catch ex As Exception
                            ' A form that needs more than the loaded program is opened by its job's tests.
                        End Try
                    End Sub)
            Next
        Finally
            mdi.Dispose()
        End Try
        Assert.Empty(failed)
    End Sub
End Class
