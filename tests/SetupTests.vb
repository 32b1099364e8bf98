Imports System.Reflection
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Windows.Forms

' The setup program (GalroVexSetup/src/Program.cs): SetupForm's private Install, run on the form's own
' message loop. A timer answers each message box (Mono's MessageBox.MessageBoxForm, whose text is its
' private field msgbox_text) and records what it said.
Public Class SetupTests
    Implements IDisposable

    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "GalroVexSetupTests-" & Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(root) Then Directory.Delete(root, True)
    End Sub

    <Fact>
    Public Sub InstallsIntoAnEmptyFolderAndSaysSo()
        Dim folder = Directory.CreateDirectory(Path.Combine(root, "empty")).FullName
        Dim messages = Install(Function() New Global.SetupForm(Setting(folder, " v2.5 Upgrade ")), DialogResult.OK)
        Assert.Equal({"GalroVex v2.5 upgrade has been installed"}, messages)
        Assert.True(File.Exists(Path.Combine(folder, "GalroVex.exe")))
    End Sub

    <Fact>
    Public Sub AsksBeforeWritingIntoAFolderThatIsNotEmpty()
        Dim folder = Directory.CreateDirectory(Path.Combine(root, "used")).FullName
        File.WriteAllText(Path.Combine(folder, "notes.txt"), "mine")
        Dim messages = Install(Function() New Global.SetupForm(Setting(folder, "1.0.0")), DialogResult.No)
        Assert.Contains("install this upgrade into your existing folder", messages.Single())
        Assert.False(File.Exists(Path.Combine(folder, "GalroVex.exe")))
    End Sub

    <Fact>
    Public Sub AsksForAFolderWhenTheFieldIsEmpty()
        Dim messages = Install(Function() New Global.SetupForm(Setting("", "1.0.0")), DialogResult.OK)
        Assert.Equal({"Choose an installation folder first."}, messages)
    End Sub

    <Fact>
    Public Sub RefusesAnEntryThatPointsOutsideTheFolder()
        Dim folder = Path.Combine(root, "app")
        Dim setup = SetupWithPayload(ZipWithEntry("../outside.txt"))
        Dim settings As Object = Activator.CreateInstance(setup.GetType("Settings"))
        settings.AppName = "GalroVex" : settings.Version = "1.0.0" : settings.SuggestedInstallFolder = folder
        Dim messages = Install(Function() CType(Activator.CreateInstance(setup.GetType("SetupForm"), settings), Form), DialogResult.OK)
        Assert.Equal({"Invalid file in installer."}, messages)
        Assert.False(File.Exists(Path.Combine(root, "outside.txt")))
    End Sub

    Private Shared Function Setting(folder As String, version As String) As Global.Settings
        Return New Global.Settings With {.AppName = "GalroVex", .Version = version, .SuggestedInstallFolder = folder}
    End Function

    ' Makes the form on a thread of its own, starts Install when it shows, answers every message box
    ' with `answer`, closes the form once Install is over; returns the texts of the message boxes.
    Private Shared Function Install(makeForm As Func(Of Form), answer As DialogResult) As List(Of String)
        Dim messages As New List(Of String)
        Dim failure As Exception = Nothing
        Dim ui As New Thread(
            Sub()
                Try
                    Dim form = makeForm()
                    Dim running As Task = Nothing
                    Dim clock = Stopwatch.StartNew()
                    Dim timer As New Windows.Forms.Timer With {.Interval = 50}
                    AddHandler form.Shown,
                        Sub()
                            SynchronizationContext.SetSynchronizationContext(New FormContext(form))
                            running = CType(form.GetType().GetMethod("Install", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, Nothing), Task)
                        End Sub
                    AddHandler timer.Tick,
                        Sub()
                            For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                box.DialogResult = answer
                            Next
                            If Not form.IsDisposed AndAlso ((running IsNot Nothing AndAlso running.IsCompleted) OrElse clock.Elapsed.TotalSeconds > 60) Then form.Close()
                        End Sub
                    timer.Start()
                    Application.Run(form)
                    timer.Dispose()
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then Throw failure
        Return messages
    End Function

    ' Brings Install's await back to the form's thread. (Mono's WindowsFormsSynchronizationContext posts
    ' to the one thread that used it first in the process: here an earlier test's, ended, thread.)
    Private NotInheritable Class FormContext
        Inherits SynchronizationContext
        Private ReadOnly form As Form

        Public Sub New(form As Form)
            Me.form = form
        End Sub

        Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
            form.BeginInvoke(d, state)
        End Sub
    End Class

    ' A copy of the setup program, loaded beside the original, whose embedded Payload.zip is `zip`: written
    ' over the start of the real one, with the resource's length prefix set to its length.
    Private Shared Function SetupWithPayload(zip As Byte()) As Assembly
        Dim original = GetType(Global.SetupForm).Assembly
        Dim bytes = File.ReadAllBytes(original.Location)
        Dim head(63) As Byte, length As Long
        Using payload = original.GetManifestResourceStream("Payload.zip")
            payload.Read(head, 0, head.Length)
            length = payload.Length
        End Using
        Dim at = IndexOf(bytes, head)
        Assert.Equal(length, CLng(BitConverter.ToInt32(bytes, at - 4)))
        BitConverter.GetBytes(zip.Length).CopyTo(bytes, at - 4)
        zip.CopyTo(bytes, at)
        Return Assembly.Load(bytes)
    End Function

    Private Shared Function IndexOf(bytes As Byte(), part As Byte()) As Integer
        For i = 0 To bytes.Length - part.Length
            Dim j = 0
            While j < part.Length AndAlso bytes(i + j) = part(j)
                j += 1
            End While
            If j = part.Length Then Return i
        Next
        Return -1
    End Function

    ' A zip holding one empty entry of the given name (System.IO.Compression, late bound).
    Private Shared Function ZipWithEntry(name As String) As Byte()
        Dim compression = Assembly.Load("System.IO.Compression, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089")
        Using stream As New MemoryStream()
            Dim mode = [Enum].Parse(compression.GetType("System.IO.Compression.ZipArchiveMode"), "Create")
            Dim zip As Object = Activator.CreateInstance(compression.GetType("System.IO.Compression.ZipArchive"), stream, mode, True)
            zip.CreateEntry(name).Open().Dispose()
            zip.Dispose()
            Return stream.ToArray()
        End Using
    End Function
End Class
