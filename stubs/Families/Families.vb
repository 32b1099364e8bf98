' Stand-in for the external Families program, which the program starts with the current case
' (FrmClip TsbFam_Click, FrmCVConsultation BtnFamilies_Click: "Families.exe /f:<file>") from the
' folder that DRAVIRIOLink.ini's "Families location" names. It records what it was handed: it adds
' to Families.log, beside itself, its command line and the text of the file named after "/f:".
Imports System.IO

Module Families
    Function Main(ByVal args As String()) As Integer
        Dim log As New List(Of String) From {"Families " & String.Join(" ", args)}
        For Each a As String In args
            If a.StartsWith("/f:", StringComparison.OrdinalIgnoreCase) AndAlso File.Exists(a.Substring(3)) Then
                log.Add(File.ReadAllText(a.Substring(3), Text.Encoding.GetEncoding(1252)))
            End If
        Next
        File.AppendAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Families.log"), log)
        Return 0
    End Function
End Module
