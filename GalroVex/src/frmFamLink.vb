' Dialog form that localizes its text on load, closes from Button1, opens a web page from the link
' label, and lets the user locate an executable whose folder is saved to an ini file in the
' application path.
Imports System.IO

Public Class FrmFamLink

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' Starting a URL relies on the shell's default browser; if that throws, the catch
            ' retries by launching IExplore.exe directly with the same address.
            Process.Start("http://www.families-software.example/families/indexv2.shtml")
        Catch ex As Exception
            Process.Start("IExplore.exe", "http://www.families-software.example/families/indexv2.shtml")
        End Try
    End Sub

    Private Sub FrmFamLink_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetLocalText(Me)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim openFile As New OpenFileDialog
        With openFile
            .InitialDirectory = "C:\Familiesv3\"
            .Filter = "Families (Families.exe)|Families.exe"
            ' The dialog result is ignored; on Cancel FileName stays empty, so the check below
            ' skips saving.
            .ShowDialog()

            ' Only the folder of the chosen file is written, under the Settings section.
            If .FileName.ToLower.Contains("families.exe") Then
                'save ini file
                WritePrivateProfileString("Settings", "Families location", Path.GetDirectoryName(.FileName), sAppPath & "DRAVIRIOLink.ini")
                'we have the file so all must be good.
            End If
        End With
    End Sub
End Class
