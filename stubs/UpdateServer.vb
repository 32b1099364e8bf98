' Stand-in for the maker's update server, which tells the program the latest version of it. The
' server can't be had: its answer is the first line of the file that `Version Link` in the
' [Settings] of DRAVIRIOWeb.ini names on this machine (a path, or a file name beside the program),
' for example "2.1.3". An empty link or a missing file gives no answer (Nothing).
Imports System.IO

Friend Module UpdateServer

    Friend Function LatestVersion() As String
        Dim sLink As String = GetStringValue("Settings", "Version Link", "", sAppPath & "DRAVIRIOWeb.ini")
        If sLink.Length = 0 Then Return Nothing
        If Not Path.IsPathRooted(sLink) Then sLink = sAppPath & sLink
        If Not File.Exists(sLink) Then Return Nothing
        Return File.ReadAllLines(sLink).DefaultIfEmpty("").First().Trim()
    End Function
End Module
