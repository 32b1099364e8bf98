Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms

''' <summary>Lays the built program out in a folder of its own, as an installed copy.</summary>
Public Module TestApp
    Public ReadOnly BuildDir As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(TestApp).Assembly.Location), ".."))

    Public Function CopyProgram() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "galrovex-" & Guid.NewGuid().ToString("N"))
        For Each f As String In Directory.GetFileSystemEntries(BuildDir, "*", SearchOption.AllDirectories)
            Dim rel As String = f.Substring(BuildDir.Length).TrimStart(Path.DirectorySeparatorChar)
            If rel.StartsWith("tests" & Path.DirectorySeparatorChar) OrElse rel.StartsWith("setup" & Path.DirectorySeparatorChar) OrElse rel = "VisionSettings.mdb" Then Continue For
            ' A folder is copied even when empty (Data/Notes of a new installation).
            If Directory.Exists(f) Then Directory.CreateDirectory(Path.Combine(dir, rel)) : Continue For
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(dir, rel)))
            ' The native libraries (SkiaSharp's, most of the program's size) are hard-linked where
            ' the file system allows: the program never writes them.
            Dim native As Boolean = Path.GetFileName(f).StartsWith("lib") AndAlso {".so", ".dylib", ".dll"}.Contains(Path.GetExtension(f))
            If Not (native AndAlso link(f, Path.Combine(dir, rel)) = 0) Then File.Copy(f, Path.Combine(dir, rel))
        Next
        Return dir
    End Function

    <Runtime.InteropServices.DllImport("libc")>
    Private Function link(ByVal oldpath As String, ByVal newpath As String) As Integer
    End Function

    <Runtime.InteropServices.DllImport("__Internal")>
    Private Function mono_runtime_set_main_args(ByVal argc As Integer, ByVal argv As String()) As Integer
    End Function

    ''' <summary>
    ''' Brings the program up behind the licence check on a fresh copy of the built program and its
    ''' sample data, as MDIForm.New (less the licence check) and MDIForm_Load do: the start path, the
    ''' app path, the language from the region, the settings database (made as MDIForm.New makes it
    ''' when absent), the colour themes and LoadConfiguration, which shows the main window and makes
    ''' fDRAVIRIO. The MDIForm is made without running MDIForm.New, whose licence check stops at the
    ''' licence screen: Form's own constructor and MDIForm's InitializeComponent run on an
    ''' uninitialised MDIForm. Its autosave timer stays off. A message box shown meanwhile would
    ''' block: call it inside DialogAnswers.During. Given the folder of a copy already used, it starts the
    ''' program there again.
    ''' </summary>
    Public Function LoadProgram(Optional ByVal dir As String = Nothing) As MDIForm
        If dir Is Nothing Then dir = CopyProgram()
        ' The program finds its folder through its start path (Application.StartupPath), the first
        ' of Mono's command-line arguments: the copy's program, as if it had been started there.
        mono_runtime_set_main_args(1, {Path.Combine(dir, "GalroVex.exe")})
        sAppPath = dir & "\"
        Select Case Globalization.RegionInfo.CurrentRegion.Name
            Case "AT", "DE", "LI", "LU" : nLangNum = 2
            Case "IT", "ITA" : nLangNum = 3
            Case Else : nLangNum = 1
        End Select
        Dim settings As String = sAppPath & "VisionSettings.mdb"
        If Not File.Exists(settings) Then
            Dim cat As New ADOX.Catalog
            cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=""" & settings & """;Jet OLEDB:Engine Type=4")
            ' The program's own OleDb classes (the stand-in's), late bound: System.Data has classes of
            ' the same names.
            Dim asm As Assembly = GetType(MDIForm).Assembly
            Dim cn As Object = Activator.CreateInstance(asm.GetType("System.Data.OleDb.OleDbConnection"), "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=""" & settings & """;")
            cn.Open()
            Dim cmd As Object = Activator.CreateInstance(asm.GetType("System.Data.OleDb.OleDbCommand"), "CREATE TABLE [Vision] ([Section Name] varchar(30) NULL, [Key Name] varchar(50) NULL, [Key Value] varchar(255) NULL)", cn)
            cmd.ExecuteNonQuery()
            cn.Close()
        End If
        OpenSettingsFile()

        Dim mdi As MDIForm = DirectCast(FormatterServices.GetUninitializedObject(GetType(MDIForm)), MDIForm)
        GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(mdi, Nothing)
        GetType(MDIForm).GetMethod("InitializeComponent", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mdi, Nothing)
        mdi.TmrSave.Stop()
        LoadThemes()
        ' The MDI window shows before LoadConfiguration, as Application.Run(MDIForm) shows it before
        ' MDIForm_Load: Mono scales a form to its font as it first shows, so the bounds that
        ' LoadConfiguration gives the window stand (scaled after them, it was wider than the screen).
        mdi.Show()
        LoadConfiguration(mdi)
        fDRAVIRIO.Refresh()
        thr.Join(60000)
        Return mdi
    End Function

    ''' <summary>
    ''' Ends the program from the main window's File, Exit, as the user does, and starts it again on
    ''' the same folder: MDIForm_Closing asks (answer it with DialogAnswers), the windows close and
    ''' MDIForm_Closed saves the user's lists and settings. Those two handlers are joined here, as
    ''' MDIForm.New (which LoadProgram skips) joins them.
    ''' </summary>
    Public Function RestartProgram(ByVal mdi As MDIForm) As MDIForm
        Dim dir As String = sAppPath.TrimEnd("\"c)
        For Each sEvent As String In {"Closing", "Closed"}
            Dim ev As EventInfo = GetType(Form).GetEvent(sEvent)
            ev.AddEventHandler(mdi, [Delegate].CreateDelegate(ev.EventHandlerType, mdi, "MDIForm_" & sEvent))
        Next
        fDRAVIRIO.MnuExit.PerformClick()
        ' MDIForm_Closed ends with Application.ExitThread, which ends the message loops of the thread.
        ' Here the process goes on and the next modal loops would end at once (leaving the windows
        ' they disabled so): empty dialogs take those ends, until one runs.
        Dim bRan As Boolean = False
        For i As Integer = 1 To 10
            Using f As New Form With {.ShowInTaskbar = False}
                AddHandler f.Shown, Sub() f.BeginInvoke(New MethodInvoker(
                                        Sub()
                                            bRan = True
                                            If Not f.IsDisposed Then f.Close()
                                        End Sub))
                f.ShowDialog()
            End Using
            If bRan Then Exit For
        Next
        Return LoadProgram(dir)
    End Function
End Module
