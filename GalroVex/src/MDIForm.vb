Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Diagnostics
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO

Public Class MDIForm

#Region "Activation variables"
    Private isGenuine As Boolean
    Private ReadOnly trialFlags As wyDay.TurboActivate.TA_Flags = wyDay.TurboActivate.TA_Flags.TA_SYSTEM Or wyDay.TurboActivate.TA_Flags.TA_VERIFIED_TRIAL ' Ensures that the effort made on the activation dialogs is worth it.
    Private Const Daysbetweenchecks As UInt32 = 14 ' How often to revalidate with the remote servers, in days
    Private Const Graceperiodlength As UInt32 = 7  ' How long they have to get online before their software shuts down
#End Region
#Region "VB Code"
    <STAThread()> Public Shared Sub Main()
        ' Runs the default instance of the form as the main window.
        Application.Run(MDIForm)
    End Sub
    Public Sub New()
        MyBase.New()

        Dim sCase, LocalMDBFile As String
        ' Command() returns the whole argument string, so logging starts only when "/debug" is the
        ' sole argument. Option Compare Text makes the match case-insensitive.
        sCase = Command().ToString
        Try
            sAppPath = System.Windows.Forms.Application.StartupPath
            If Not sAppPath.EndsWith("\") Then sAppPath &= "\"

            ' Check whether Log code should be started
            If sCase = "/debug" Then
                bLog = True
                nLogNum = FreeFile()
                FileOpen(nLogNum, sAppPath & "VisionLog.log", OpenMode.Output)
            End If
            ' Check whether TA code should be checked for thoroughness
            If Control.ModifierKeys = (Keys.Shift Or Keys.Alt) Then
                bCheckTA = True
            End If
        Catch ex As Exception
            ' In case the app startup path is unavailable, we need to handle the error
            bLog = True
            nLogNum = FreeFile()
            FileOpen(nLogNum, System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & IO.Path.DirectorySeparatorChar & "VisionLog.log", OpenMode.Output)
        End Try
        If bLog Then LogData("InitializeComponent")
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Try
            ' On Vista this code fails with error 513
            Dim dft As DateTimeFormatInfo = DateTimeFormatInfo.CurrentInfo
            Dim ri As RegionInfo = RegionInfo.CurrentRegion
            Dim sf As String = ri.Name
            ' Region codes AT, DE, LI and LU select German (2), IT selects Italian (3), and every
            ' other region gets language 1.
            If (sf = "AT" OrElse sf = "DE" OrElse sf = "LI") OrElse sf = "LU" Then
                nLangNum = 2 ' German
            ElseIf sf = "IT" OrElse sf = "ITA" Then
                nLangNum = 3 ' Italian
            Else
                nLangNum = 1
            End If
        Catch ex As Exception
        End Try
        If bLog Then LogData("TA initialisation")
        ' TurboActivate code
        LocalMDBFile = sAppPath & "VisionSettings.mdb"
        ' If the settings file does not exist then it must be created.
        If (File.Exists(LocalMDBFile)) Then
            ' If they have an existing settings file in the install folder then use that
            OpenSettingsFile()
        Else
            ' The file does not exist so create it if possible.
            ' Because a database exists in Program folder in Windows 7 the use of CreateIIFDB is complicated.

            Dim cat As New ADOX.Catalog
            ' Engine Type=4 creates a Jet 4 database. The quotes around the path keep spaces or
            ' semicolons in the path from breaking the connection string.
            cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=""" & LocalMDBFile & _
               """;Jet OLEDB:Engine Type=4")
            Dim ASCN As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=""" & LocalMDBFile & _
                   """;")
            Dim sql As String
            sql = "CREATE TABLE [Vision] ([Section Name] varchar(30) NULL, [Key Name] varchar(50) NULL, [Key Value] varchar(255) NULL)"
            ASCN.Open()
            OledbCommand1 = New OleDb.OleDbCommand(sql, ASCN)
            OledbCommand1.ExecuteNonQuery()
            ASCN.Close()
            OpenSettingsFile()
        End If
        ' The designer creates TmrSave enabled with a 60000 ms interval. It is stopped here so no
        ' autosave fires before the settings and the licence check are done.
        Try
            TmrSave.Stop()
            ' Internet-secured product key example:
            ta = New wyDay.TurboActivate.TurboActivate("YOUR-TURBOACTIVATE-GUID", Nothing)
            Dim result As wyDay.TurboActivate.IsGenuineResult
            ' Just passing in 14 days (allowing them to use the program while offline for 14 days)
            ' This will connect to the internet after 14 days and will shutdown the program if it can't make a connection
            ' (after 7 days of trying and failing... a customizable grace period)
            result = ta.IsGenuine(Daysbetweenchecks, Graceperiodlength, True, False)

            ' If the product key changed features then activate again to get the updated features
            If result = wyDay.TurboActivate.IsGenuineResult.GenuineFeaturesChanged Then
                ' This will "activate" their current existing product key
                ' so it will use up another activation
                ta.Activate(Environment.UserName)

                ' Reload to get the updated features
                result = ta.IsGenuine(0, 0, True, False)
            End If

            ' Holding Shift+Alt at start-up forces an immediate recheck with zero days between
            ' checks and zero grace days. This overrides any earlier result.
            If bCheckTA Then result = ta.IsGenuine(0, 0, True, True)

            ' Should shutdown/restart application or can't validate change feature request if we're not genuine
            isGenuine = (result = wyDay.TurboActivate.IsGenuineResult.Genuine OrElse _
                         result = wyDay.TurboActivate.IsGenuineResult.GenuineFeaturesChanged OrElse _
                         result = wyDay.TurboActivate.IsGenuineResult.InternetError)
            CheckLimeTrial(True)
            ' Activated but not genuine: the reverify dialog decides. OK accepts the licence. A
            ' cancel while still activated ends the program. Once the activation is gone, start-up
            ' continues.
            If Not isGenuine AndAlso ta.IsActivated Then
                Dim frmre As New ReVerifyNow(ta, Daysbetweenchecks, Graceperiodlength)
                If frmre.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    isGenuine = True
                ElseIf Not frmre.noLongerActivated Then
                    ' Initial grace period ran out and we're still not genuine, so just close.
                    System.Windows.Forms.Application.Exit()
                    Exit Sub
                End If
            Else
                ' The product key is read only on this branch. If it can't be read, GetPKey stays
                ' an empty string.
                Try
                    GetPKey = ta.GetPKey
                Catch
                    GetPKey = ""
                End Try
            End If

        Catch ex As wyDay.TurboActivate.TurboActivateException ' Will only be thrown if there is a serious error

            ' User cancelled out of the trial form.
            ' NOTE: If Vista blocks it, it's just because they selected no when asking for permission
            Dim fTrial As New FrmTrial
            fTrial.ShowDialog()
        End Try
        If bLog Then LogData("End of TA check")
    End Sub

    Private Sub MDIForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Initialize variables and objects
        TmrSave.Stop()
        LoadThemes()
        ' Load the configuration file
        LoadConfiguration(Me)
        TmrSave.Start()

        fDRAVIRIO.Refresh()
        If bStartCR Then
            fDRAVIRIO.TsbMM_click(fDRAVIRIO.TsbMM, New System.EventArgs())
            fCase.WindowState = FormWindowState.Normal ' This is to ensure vision starting form has the correct windowstate
        End If
        ' The upgrade notice is shown only for language 1, since its text is not localised. The
        ' marker file is deleted whatever the answer, so the notice appears once.
        If nLangNum < 2 AndAlso File.Exists(sAppPath & "NewVision.log") Then
            Dim sMsg As String = "A new version of Vision2 has been detected.  Click Yes to view the new changes, or No to close this window and continue with Vision2."
            If MessageBox.Show(sMsg, "Vision 2", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                Process.Start("https://www.vendor.example/version2upgrades")
            End If
            File.Delete(sAppPath & "NewVision.log")
        End If
    End Sub
    Private Sub MDIForm_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        Dim answer As Integer
        ' Any error in this handler is swallowed. The form then closes unless e.Cancel was already
        ' set.
        Try
            Dim tempFileName As String
            ' Perform any cleanup of files which have been temporarily saved
            For Each tempFileName In aTempList
                Try
                    If File.Exists(tempFileName) Then
                        File.Delete(tempFileName)
                    End If
                Catch
                End Try
            Next tempFileName
            If booRestart Then
                If MsgBox(GetLocalString("Vision needs to be restarted to change the language. Click Yes to restart Vision"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, Nothing) = MsgBoxResult.No Then e.Cancel = True
            Else
                If MsgBox(LocGetStr(ModLocal.ELocGuruStringID.Hardcode127_str), MsgBoxStyle.YesNo + MsgBoxStyle.Question, Nothing) = MsgBoxResult.No Then
                    e.Cancel = True
                End If
            End If
            ' Disconnected clipboards should see all cases which have been saved into separate files closed
            ' Does not look for remedies, or other modules in cases because those will be saved in their modules when the data is stored
            If (bChangedClipboards AndAlso ClipRem.GetLength(0) > 0) And Not e.Cancel Then
                ' Saving applies when the first clipboard entry has a remedy code or there is more
                ' than one entry.
                If ClipRem(0).iCodeRem > 0 Or ClipRem.GetLength(0) > 1 Then
                    ' Saved clipboards require all disconnected clipboards closed when the database ones are, so that it preserves the data which may have been introduced
                    ' At this point symptoms would have been saved
                    If bCVLink Then
                        If Not IsNothing(SaveFileName) Then
                            fDRAVIRIO.SaveCase(False, SaveFileName, True, False)
                        Else
                            fDRAVIRIO.SaveCase(False, "", True, False)
                        End If
                        bCVLink = False ' Disconnect the link
                        ' Check if there are cases saved to the database.  If there are then save it there.
                        Dim dvCP As DataView = FillDataView("SELECT * FROM [Current Patient];", oleConn)
                        If dvCP.Count > 0 Then
                            If Not IsDBNull(dvCP(0).Item("Rep File Name")) Then
                                ' Embedded double quotes are doubled for the Jet string literal:
                                ' a"b becomes "a""b".
                                strSQL = "UPDATE Consultation SET [Repertorisation File Name]=""" & Replace(CStr(dvCP(0).Item("Rep File Name")), """", """""") & """ " & _
                                         "WHERE [Unique Id]=" & dvCP(0).Item("Visit Unique ID")
                                Try
                                    ExecuteNonQuery(strSQL)
                                Catch
                                    MsgBox(GetLocalString("The case name and location may be too long to save.  Try a shorter name or another, shorter location."))
                                End Try
                            End If
                            ' Always delete case from the list in the database
                            ExecuteNonQuery("Delete from [Current patient]")
                        End If
                    Else
                        ' Trial users are not asked to save all patients.
                        If Not bIstrial Then
                            ' Question should be asked to determine whether to save all patients in their case files
                            answer = MsgBox(LocGetStr(ModLocal.ELocGuruStringID.Hardcode86_str), MsgBoxStyle.YesNoCancel, Nothing)
                            If answer = MsgBoxResult.Yes Then
                                fDRAVIRIO.Save_Click(fDRAVIRIO, New System.EventArgs())
                            ElseIf answer = MsgBoxResult.Cancel Then
                                e.Cancel = True
                            End If
                        End If
                    End If
                End If
            End If
        Catch
        End Try
    End Sub
    Private Sub MDIForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim X, Y As Integer
        Dim cLinkConnection As OleDbConnection = Nothing
        Dim cLinkDat As DataTable = Nothing
        Dim cLinkData As DataView = Nothing
        Dim sLastPosition As String
        Dim answer As MsgBoxResult
        Dim sSection As String
        Try
            If bLog Then LogData("Vision closing down " & Now)
            ' Place any code to execute when stopping the program.
            ' Make sure any open forms are closed
            Try
                For Each frmClose As FrmClip In cClipForm
                    frmClose.Close()
                Next frmClose
            Catch
            End Try
            Try
                For Each frmRepClose As FrmRepert In cRepertForm
                    frmRepClose.Close()
                Next frmRepClose
            Catch
            End Try
            Try
                For Each frmRepAnClose As FrmRepAnalyse In cRepAnForm
                    frmRepAnClose.Close()
                Next frmRepAnClose
            Catch
            End Try
            Try
                For Each frmChartClose As FChart In cChartForm
                    frmChartClose.Close()
                Next frmChartClose
            Catch
            End Try
            Try
                If File.Exists(sAppPath & "Tempfile.txt") Then
                    File.Delete(sAppPath & "Tempfile.txt")
                End If
            Catch
            End Try

            ' Save the state of the main window.
            lpFileName = sAppPath & "DRAVIRIO.INI"
            ' Saved as "WindowState:Left:Top:Width:Height", with the state as its enum number,
            ' e.g. "0:100:50:800:600".
            lpString = WindowState & ":" & Left & ":" & Top & ":" & Width & ":" & Height

            WriteSettingsFile("Window", "Window Settings", lpString)

            If bLog Then LogData("Vision Main close down")
            ' Tidy up My Notes files if they are about to be saved
            If bRTBEdit Then
                If MsgBox(GetLocalString("You have made changes to your My Notes files") & vbCrLf &
                          GetLocalString("Do you want to reindex all your My Notes files?"),
                            MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, Nothing) = MsgBoxResult.Yes Then
                    CleanMyNotes()
                    ReIndexMyNotes()
                    bRTBEdit = False
                    WriteSettingsFile("Settings", "Index My Notes", bRTBEdit.ToString)
                End If
            End If

            If bLog Then LogData("Close MPEG drivers")
            ' Save scroll positions
            If nTabCtlIndex <= 5 Then VscrValue(nTabCtlIndex).ScrollPosn = fDRAVIRIO.VScrollBar1.Value
            If bLog Then LogData("Disconnected scroll hook")

            If File.Exists(TempSaveDir & sTempFile) Then
                File.Delete(TempSaveDir & sTempFile)
            End If
            If bLog Then LogData("Cleaned up temp files")
            ' On tab 2 the notes file is saved as rich text. If that throws, it is saved again as
            ' plain text.
            If nTabCtlIndex = 2 And Len(MyFile) > 0 Then
                If fDRAVIRIO.RTBRx1.Visible And fDRAVIRIO.RtbMM1.Modified Then
                    Try
                        fDRAVIRIO.RtbMM1.SaveFile(MyFile, RichTextBoxStreamType.RichText)
                    Catch exRV As Exception
                        fDRAVIRIO.RtbMM1.SaveFile(MyFile, RichTextBoxStreamType.PlainText)
                    End Try
                End If
            ElseIf nTabCtlIndex = 3 Then
                ' Tab 3 asks before saving each edited pane.
                If fDRAVIRIO.RTBRx1.TextLength > 0 And dirty1 Then
                    If fDRAVIRIO.sNode <> "" Then
                        answer = MsgBox(GetLocalString("Do you want to save your changes?"), MsgBoxStyle.YesNo, GetLocalString("Keynotes"))
                        If answer = MsgBoxResult.Yes Then
                            fDRAVIRIO.RTBRx1.SaveFile(sAppPath & "\My KeyNotes\" & fDRAVIRIO.sNode & ".user." & sKeyExt, RichTextBoxStreamType.RichText)
                        End If
                    End If
                End If
                If fDRAVIRIO.RTBRx2.TextLength > 0 And dirty2 Then
                    If fDRAVIRIO.sNode <> "" Then
                        answer = MsgBox(GetLocalString("Do you want to save your changes?"), MsgBoxStyle.YesNo, GetLocalString("Relationships"))
                        If answer = MsgBoxResult.Yes Then
                            fDRAVIRIO.RTBRx2.SaveFile(sAppPath & "\Relate\" & fDRAVIRIO.sNode & ".user." & sRelExt, RichTextBoxStreamType.RichText)
                        End If
                    End If
                End If
            ElseIf nTabCtlIndex = 5 And srchIndex = 3 Then
                ' Tab 5 with search index 3 saves edited panes without asking.
                If fDRAVIRIO.RTBRx1.TextLength > 0 And dirty1 Then
                    If fDRAVIRIO.sNode <> "" Then
                        fDRAVIRIO.RTBRx1.SaveFile(sAppPath & "\My KeyNotes\" & fDRAVIRIO.sNode & ".user." & sKeyExt, RichTextBoxStreamType.RichText)
                    End If
                End If
                If fDRAVIRIO.RTBRx2.TextLength > 0 And dirty2 Then
                    If fDRAVIRIO.sNode <> "" Then
                        fDRAVIRIO.RTBRx2.SaveFile(sAppPath & "\Relate\" & fDRAVIRIO.sNode & ".user." & sRelExt, RichTextBoxStreamType.RichText)
                    End If
                End If
            End If
            If bLog Then LogData("Save rtf content")
            lpReturnstring = Space(128)
            nSize = Len(lpReturnstring)

            WriteSettingsFile("Settings", "Show No Remedies", bShowNoRem.ToString)
            WriteSettingsFile("Settings", "Show Search Remedies", bSrchShowRem.ToString)
            WriteSettingsFile("Settings", "Show All MM Search Text", bMMShow.ToString)

            WriteSettingsFile("Clipboard Settings", "Background colour", cBackCol.ToArgb.ToString)
            sSection = ""
            ' The position in fntCol fixes the section each colour is written to: 0-4 are Grades
            ' 1-5, 5-10 are Rep Grades 0-5, then Total Count, Grade Total, Values and Difference.
            For X = 0 To fntCol.GetUpperBound(0)
                If X = 0 Then sSection = "Grade 1"
                If X = 1 Then sSection = "Grade 2"
                If X = 2 Then sSection = "Grade 3"
                If X = 3 Then sSection = "Grade 4"
                If X = 4 Then sSection = "Grade 5"
                If X = 5 Then sSection = "Rep Grade 0"
                If X = 6 Then sSection = "Rep Grade 1"
                If X = 7 Then sSection = "Rep Grade 2"
                If X = 8 Then sSection = "Rep Grade 3"
                If X = 9 Then sSection = "Rep Grade 4"
                If X = 10 Then sSection = "Rep Grade 5"
                If X = 11 Then sSection = "Total Count"
                If X = 12 Then sSection = "Grade Total"
                If X = 13 Then sSection = "Values"
                If X = 14 Then sSection = "Difference"
                lpReturnstring = Space(128)
                nSize = 128
                WriteSettingsFile(sSection, "Colour", fntCol(X).ToArgb.ToString)
            Next X
            WriteSettingsFile("Repertorised", "Number Rubrics", bnRubNum.ToString)
            ' Write Colour file for the screen
            WriteSettingsFile("Pane", "Colour", fntPane(0).ToArgb.ToString)
            WriteSettingsFile("Pane", "MM Colour", fntPane(1).ToArgb.ToString)
            WriteSettingsFile("Pane", "MM Heading Colour", fntPane(4).ToArgb.ToString)
            WriteSettingsFile("Pane", "Dictionary Heading Colour", fntPane(2).ToArgb.ToString)
            WriteSettingsFile("Pane", "Dictionary Colour", CStr(fntPane(3).ToArgb))
            WriteSettingsFile("Pane", "Rep Explorer Colour", fntPane(5).ToArgb.ToString)
            WriteSettingsFile("Expert", "Save folder", SaveDir)
            WriteSettingsFile("Expert", "Temp Save folder", TempSaveDir)
            SaveMyNotesFiles()
            ' Write out the list of chapters where there are my themes
            Dim sBuffer As New System.Text.StringBuilder
            ' Chapters are stored comma-separated, e.g. "3,17,42". An empty list writes an empty
            ' string.
            For X = 0 To anThemeChap.Count - 1
                If sBuffer.Length > 0 Then sBuffer.Append(",")
                sBuffer.Append(CInt(anThemeChap(X)).ToString)
            Next
            WriteSettingsFile("Search", "My Themes Chapters", sBuffer.ToString)
            WriteSettingsFile("Repertorisation", "Treeview Font Size", nTreeFont)
            WriteSettingsFile("Remember Last Position", "Remember", CStr(bRememberRep))
            Try
                If bRememberRep Then
                    If Not IsNothing(fDRAVIRIO.TreeView1.SelectedNode) Then
                        sLastPosition = fDRAVIRIO.TreeView1.SelectedNode.FullPath
                        ' If this is the saved chapter then save the selected rubric
                        If fDRAVIRIO.TreeView1.SelectedNode.Text = fDRAVIRIO.TreeView1.SelectedNode.FullPath Then
                            For X = 0 To fDRAVIRIO.TreeView1.GetNodeCount(False) - 1
                                If CType(fDRAVIRIO.TreeView1.SelectedNode.Tag, RepData).ChapterCode = nLoadedChapter Then
                                    sLastPosition = fDRAVIRIO.TreeView1.SelectedNode.FullPath
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        sLastPosition = ""
                    End If
                    If booCompressRubric Then
                        WriteSettingsFile("Remember last position", "Last position", sLastPosition & ":" & VscrValue(0).Listindex & ":" & VscrValue(0).ScrollPosn)
                    Else
                        WriteSettingsFile("Remember last position", "Last position", sLastPosition & ":" & VscrValue(1).Listindex & ":" & VscrValue(1).ScrollPosn)
                    End If
                Else
                    WriteSettingsFile("Remember last position", "Last position", "")
                End If
            Catch ex As Exception

            End Try
            ' Save the list of files which have been open
            Y = 1
            For X = 0 To sOpenFileList.Count - 1
                WriteSettingsFile("Filelist", "File" & Y, CStr(sOpenFileList(X)))
                If valid > 0 Then Y += 1
            Next X

            WriteSettingsFile("Remedy Compare", "GridLines", bShowRxCompGridLines.ToString)
            Y = 1
            For X = 0 To asRxCompare.Count - 1
                WriteSettingsFile("Remedy Compare", "RXComp" & Y, CStr(asRxCompare(X)))
                If valid > 0 Then Y += 1
            Next X
            Dim sCompBuffer As New System.Text.StringBuilder
            ' Custom colours are joined with colons, e.g. "16777215:255:0".
            For X = 0 To nCustomColour.GetUpperBound(0)
                If sCompBuffer.Length > 0 Then sCompBuffer.Append(":")
                sCompBuffer.Append(nCustomColour(X).ToString)
            Next
            WriteSettingsFile("Settings", "Custom colours", sCompBuffer.ToString)
            SaveDNBMColours()
            SaveChartColours()

            If bLog Then LogData("Completed updating configuration file")
            If bLog Then LogData("Completed Vision Main close down")

            ' Disconnect from the database and free the object variable
            OledbConnection1.Close()
            OledbConnection1.Dispose()
            If bLog Then LogData("Disconnected")
            If File.Exists(TempSaveDir & sTempFile) Then
                File.Delete(TempSaveDir & sTempFile)
            End If
            ' When linked to the case manager, the Current Patient rows in cases.mdb are removed
            ' on exit.
            If bCVLink Then
                If File.Exists(sDataBaseFolder & "cases.mdb") Then
                    cLinkConnection = New OleDbConnection
                    cLinkConnection.ConnectionString = "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:Database Locking Mode=0;Jet OLEDB:Database Password=;Data Source=""" & sDataBaseFolder & "cases.mdb" & """;Password=;Jet OLEDB:Engine Type=4;Jet OLEDB:Global Bulk Transactions=1;Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:System database=;Jet OLEDB:SFP=False;Extended Properties=;Mode=Share Deny None;Jet OLEDB:New Database Password=;Jet OLEDB:Create System Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Compact Without Replica Repair=False;User ID=Admin;Jet OLEDB:Encrypt Database=False"
                    OledbCommand1 = New OleDbCommand("SELECT * FROM ([Current Patient] INNER JOIN Patient ON Patient.[unique id]=[Current Patient].[Patient unique id]) LEFT JOIN Consultation ON Consultation.[unique id]=[Current Patient].[Visit unique id];", cLinkConnection)
                    cLinkDat = New DataTable
                    OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                    ' Fill opens and closes the connection by itself. The delete below needs it
                    ' opened explicitly.
                    OledbDataAdapter1.Fill(cLinkDat)
                    cLinkData = New DataView(cLinkDat)
                    If cLinkData.Count > 0 Then
                        cLinkData.Dispose()
                        cLinkDat.Dispose()
                        If cLinkConnection.State <> ConnectionState.Open Then cLinkConnection.Open()
                        OledbCommand1 = New OleDbCommand("DELETE * FROM [Current Patient];", cLinkConnection)
                        OledbCommand1.ExecuteNonQuery()
                        cLinkConnection.Close()
                    End If
                End If
            End If
            If bLog Then LogData("Checking restart")
            ' Restarts for a language change. The open case file, if any, is passed after
            ' "/restart/".
            If booRestart Then
                If SaveFileName <> "" Then
                    Shell(Application.ExecutablePath & " /restart/" & SaveFileName, AppWinStyle.MaximizedFocus)
                Else
                    Shell(Application.ExecutablePath & " /restart", AppWinStyle.MaximizedFocus)
                End If
            End If

            ' Check if there is a temp folder and clean it out
            Dim tempFolderPath As String = IO.Path.GetTempPath & "f1da19af-849c-40e2-b1c4-d52075ea99a0"
            If IO.Directory.Exists(tempFolderPath) Then
                ' Delete files in the folder
                Dim strFiles() As String = IO.Directory.GetFiles(tempFolderPath)
                For Each strfile As String In strFiles
                    IO.File.Delete(strfile)
                Next

                ' Delete files in subfolders, and the subfolder
                Dim strFolders() As String = IO.Directory.GetDirectories(tempFolderPath)
                For Each strFolder As String In strFolders
                    strFiles = IO.Directory.GetFiles(strFolder)
                    For Each strFile As String In strFiles
                        IO.File.Delete(strFile)
                    Next
                    IO.Directory.Delete(strFolder)
                Next
            End If

            If bLog Then LogData("Vision closed down")
            System.Windows.Forms.Application.ExitThread()
        Catch exCL As Exception
        Finally
            ' The log file stays open for the whole session and is closed only here.
            If bLog Then
                LogData("Vision closed down A")
                FileClose(nLogNum)
            End If
            If Not IsNothing(cLinkData) Then cLinkData.Dispose()
            If Not IsNothing(cLinkDat) Then cLinkDat.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()
            If Not IsNothing(cLinkConnection) Then cLinkConnection.Dispose()
            ' Exit is called on both the normal and the error path, so the application always ends
            ' after the main form closes.
            System.Windows.Forms.Application.ExitThread()
        End Try
    End Sub
    Private Sub MDIForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The search form's visibility is remembered on minimise and restored on any other state.
        If WindowState <> FormWindowState.Minimized Then
            fStrSrch.Visible = bStrSrchVisible
        Else
            bStrSrchVisible = fStrSrch.Visible
            fStrSrch.Visible = False
        End If
        ' rMainForm always mirrors the current bounds of the main window.
        With rMainForm
            .X = Me.Left
            .Width = Me.Width
            .Y = Me.Top
            .Height = Me.Height
        End With
    End Sub
    Private Sub TmrSave_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrSave.Tick
        On Error GoTo FileError
        ' Autosave runs only when the temp file name is exactly 14 characters long and the symptom
        ' clipboard has at least one column.
        If sTempFile.Length() = 14 And ClipSymp.GetUpperBound(1) >= 0 Then
            ' A single clipboard slot with an empty rubric counts as an empty case, so nothing is
            ' written.
            If ClipSymp.GetUpperBound(1) > 0 Or Len(ClipSymp(0, 0).strRubric) > 0 Then
                ' If the drive of TempSaveDir is not present, for example a removable or network
                ' drive, the autosave falls back to the Cases folder under the install path.
                If Not Directory.Exists(Path.GetPathRoot(TempSaveDir)) Then
                    ' If the path on another drive is not available, use the local folder
                    TempSaveDir = sAppPath & "Cases\"
                End If
                If Not Directory.Exists(TempSaveDir) Then Directory.CreateDirectory(TempSaveDir)
                fDRAVIRIO.SaveCase(True, TempSaveDir & sTempFile, False, True)
            End If
        End If
TickExit:
        Exit Sub
' Error handler for the autosave. Resume re-runs the statement that failed, so cases 76 and Else
' retry the save after changing the folder, while case 13 gives up for this tick only.
FileError:
        Select Case Err.Number
            Case 76 ' Path not found
                Dim IntPos, IntBackPos As Integer
                ' Create the directory if it is not there
                If TempSaveDir.EndsWith("\") Then TempSaveDir = TempSaveDir.Substring(0, TempSaveDir.Length - 1)
                ' Finds the last backslash so that the parent folder can be created. For
                ' "D:\Cases\Temp" the last "\" is at position 9, IntBackPos becomes 10 and
                ' "D:\Cases\" is created.
                IntPos = InStr(TempSaveDir, "\")
                While IntPos > 0
                    IntBackPos = IntPos + 1
                    IntPos = InStr(IntBackPos, TempSaveDir, "\")
                End While
                If Not Directory.Exists(TempSaveDir.Substring(0, IntBackPos - 1)) Then Directory.CreateDirectory(TempSaveDir.Substring(0, IntBackPos - 1))
                If Not TempSaveDir.EndsWith("\") Then TempSaveDir &= "\"
                Resume
            Case 13
                Resume TickExit
            Case Else
                Dim sDocDir As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\"
                If TempSaveDir = sDocDir Then Resume TickExit
                TempSaveDir = sDocDir
                Resume
        End Select
    End Sub
#End Region
End Class
