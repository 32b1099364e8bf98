' This form reports the result of an update check. When bUpdate is True, it shows the running and
' latest versions and offers a download button; otherwise it says the program is current. nVerInfo
' holds the latest version's parts and is read on load and on close. On close, the check boxes are
' saved to the settings file: the dotted latest version as an excluded download, and the inverse
' of CheckBox2 as the update-check flag.
Option Strict Off
Option Explicit On
Public Class frmDRAVIRIOUpdate
    Inherits System.Windows.Forms.Form
    Friend nVerInfo() As String
    Friend bUpdate As Boolean = True

    Private Sub FrmDRAVIRIOUpdate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim sDownload As String

        If CheckBox1.Checked Then
            sDownload = ""
            ' Rejoins the parts with dots in the same way MakeString does, so {"1","2","3"} is
            ' stored as "1.2.3".
            For i As Integer = 0 To nVerInfo.GetUpperBound(0)
                If sDownload.Length > 0 Then sDownload = sDownload & "."
                sDownload = sDownload & nVerInfo(i)
            Next i
            ModLoadSave.WriteSettingsFile("Update", "Excluded download", sDownload)
        Else
            ModLoadSave.WriteSettingsFile("Update", "Excluded download", "")
        End If

        If CheckBox2.Checked Then
            bCheckForUpdates = False
        Else
            bCheckForUpdates = True
        End If
        ModLoadSave.WriteSettingsFile("Settings", "Check for updates", CStr(bCheckForUpdates))
    End Sub

    Private Sub FrmDRAVIRIOUpdate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call SetLocalText(Me)
        CheckBox1.Checked = False

        ' CheckBox2 is the inverse of the update-check flag, matching how FormClosing writes it
        ' back.
        CheckBox2.Checked = Not (bCheckForUpdates)

        Select Case bUpdate
            Case False
                Button2.Text = GetLocalString("OK")
                Label1.Text = vbCrLf & vbCrLf & GetLocalString("You are running the latest version of Vision")
                CheckBox1.Visible = False
                Label2.Visible = False
                ' BoundsSpecified.X means only the X value is applied and the zeros are ignored,
                ' so the lone button is centred; a 300-wide form with a 75-wide button puts it
                ' near X 112.
                Button2.SetBounds((Me.Width - Button2.Width) / 2, 0, 0, 0, BoundsSpecified.X)
            Case True
                Label1.Text = vbCrLf & GetLocalString("You are currently running version XXX of Vision and the latest version is YYY").Replace("XXX", sDravirioVersion).Replace("YYY", MakeString(nVerInfo))
        End Select

        Button1.Visible = bUpdate


    End Sub

    ''' <summary>
    ''' Returns True only when nVerInfo is higher at the first dotted part that differs from
    ''' sExcVersion. For example, "1.2.3" against {"1","2","5"} is True. Equal versions fall through
    ''' and give the default False.
    ''' </summary>
    Function NewVersion(ByVal nVerInfo() As String, ByVal sExcVersion As String) As Boolean

        ' If each part of sExcVersion passes its own test here (first at least 1, second at least
        ' 0, third at least 15), a 1.0.x nVerInfo with x below 15 is never treated as new. Any
        ' exception in this block is ignored.
        If nVerInfo.GetUpperBound(0) >= 2 And sExcVersion.Split(".").GetUpperBound(0) >= 2 Then
            Try
                If NumValue(sExcVersion.Split(".")(0)) >= 1 And NumValue(sExcVersion.Split(".")(1)) >= 0 And NumValue(sExcVersion.Split(".")(2)) >= 15 Then
                    If NumValue(nVerInfo(0)) = 1 And NumValue(nVerInfo(1)) = 0 And NumValue(nVerInfo(2)) < 15 Then
                        Return (False)
                    End If
                End If
            Catch
            End Try
        End If

        If nVerInfo.GetUpperBound(0) >= 0 Then
            If NumValue(sExcVersion.Split(".")(0)) < NumValue(nVerInfo(0)) Then
                Return (True)
            ElseIf NumValue(sExcVersion.Split(".")(0)) > NumValue(nVerInfo(0)) Then
                Return (False)
            ElseIf nVerInfo.GetUpperBound(0) >= 1 Then
                If NumValue(sExcVersion.Split(".")(1)) < NumValue(nVerInfo(1)) Then
                    Return (True)
                ElseIf NumValue(sExcVersion.Split(".")(1)) > NumValue(nVerInfo(1)) Then
                    Return (False)
                ElseIf nVerInfo.GetUpperBound(0) >= 2 Then
                    If NumValue(sExcVersion.Split(".")(2)) < NumValue(nVerInfo(2)) Then
                        Return (True)
                    ElseIf NumValue(sExcVersion.Split(".")(2)) > NumValue(nVerInfo(2)) Then
                        Return (False)
                    End If
                Else
                    Return (False)
                End If
            Else
                Return (False)
            End If
        Else
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Joins the parts with dots and returns "" for an empty array.
    ''' </summary>
    Private Function MakeString(ByVal sArray() As String) As String
        MakeString = ""
        For Each S As String In sArray
            If MakeString.Length > 0 Then MakeString = MakeString & "."
            MakeString = MakeString & S
        Next
    End Function

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim nAns As DialogResult
        Dim sWeb As String

        ' Asks about unsaved changes only when clipboards changed and ClipRem holds data. Yes
        ' saves and continues, No continues without saving, and Cancel leaves the form open.
        If bChangedClipboards And (ClipRem.GetUpperBound(0) > 0 Or ClipRem(0).iCodeRem > 0) Then
            nAns = MsgBox(LocGetStr(ELocGuruStringID.Hardcode86_str), MsgBoxStyle.YesNoCancel)
            If nAns = Windows.Forms.DialogResult.Yes Then
                If Not IsNothing(SaveFileName) Then
                    fDRAVIRIO.SaveCase(False, SaveFileName, True, True)
                Else
                    fDRAVIRIO.SaveCase(False, "", True, True)
                End If
            ElseIf nAns = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End If

        ' The download link comes from DRAVIRIOWeb.ini in the application folder, with a built-in
        ' default.
        sWeb = GetStringValue("Settings", "Downloads Link", "http://downloads.example/downloads.html", sAppPath & "DRAVIRIOWeb.ini")

        ' Opens the link through the shell's default handler and falls back to Internet Explorer.
        ' After that, End quits the whole application.
        Try
            Process.Start(sWeb)
        Catch
            Process.Start("IExplore.exe", sWeb)
        End Try
        End
    End Sub

    ''' <summary>
    ''' Closing raises FormClosing, which saves the check box choices.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
