''' <summary>Lays the built program out in a folder of its own, as an installed copy.</summary>
Public Module TestApp
    Public ReadOnly BuildDir As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(TestApp).Assembly.Location), ".."))

    Public Function CopyProgram() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "galrovex-" & Guid.NewGuid().ToString("N"))
        For Each f As String In Directory.GetFiles(BuildDir, "*", SearchOption.AllDirectories)
            Dim rel As String = f.Substring(BuildDir.Length).TrimStart(Path.DirectorySeparatorChar)
            If rel.StartsWith("tests" & Path.DirectorySeparatorChar) OrElse rel.StartsWith("setup" & Path.DirectorySeparatorChar) OrElse rel = "VisionSettings.mdb" Then Continue For
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(dir, rel)))
            File.Copy(f, Path.Combine(dir, rel))
        Next
        Return dir
    End Function
End Module
