Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Diagnostics
Imports System.Data.OleDb
Imports System.Threading
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Math
Imports System.Web
Imports System.Security.Permissions
Imports System.Net.Mail
Imports System.IO.Compression
Imports GalroVex.wyDay.TurboActivate
Imports GalroVex.Security
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices

Partial Module modMain

    Public Sub ScanRemedies(ByVal recSymp() As Symptom, ByRef aRem() As Drug)
        Dim i As Integer
        Dim aSymRem() As Drug
        Dim recSym As Symptom
        Try

            For Each recSym In recSymp
                ReDim aSymRem(recSym.lCrossRef - 1)
                For i = 0 To recSym.lCrossRef - 1
                    aSymRem(i) = aRem(recSym.iNumRem \ RemedyFileSize + i)
                Next
                'look for remedies appearing more than once
                For i = 0 To aSymRem.GetUpperBound(0) - 1
                    If aSymRem(i).iCodeRem Mod 10000 = aSymRem(i + 1).iCodeRem Mod 10000 Then
                        'remove remedy with lowest grade
                        If aSymRem(i).iCodeRem < aSymRem(i + 1).iCodeRem Then
                            aRem(recSym.iNumRem \ RemedyFileSize + i).iCodeRem = -1
                        Else
                            aRem(recSym.iNumRem \ RemedyFileSize + i + 1).iCodeRem = -1
                        End If


                    End If
                Next i
            Next recSym

        Catch
        End Try
    End Sub

    Public Sub ScanRemedies(ByVal recSymp(,) As Symptom, ByVal index As Integer, ByRef aRem() As Drug)
        Dim j As Integer
        Dim i As Integer
        Dim aSymRem() As Drug

        For j = 0 To recSymp.GetUpperBound(1)
            ReDim aSymRem(recSymp(index, j).lCrossRef - 1)
            For i = 0 To recSymp(index, j).lCrossRef - 1
                aSymRem(i) = aRem(ClipData(index, j).Firstrem + i)
            Next
            'look for remedies appearing more than once
            For i = 0 To aSymRem.GetUpperBound(0) - 1
                If aSymRem(i).iCodeRem Mod 10000 = aSymRem(i + 1).iCodeRem Mod 10000 Then
                    'remove remedy with lowest grade
                    If aSymRem(i).iCodeRem < aSymRem(i + 1).iCodeRem Then
                        aRem(ClipData(index, j).Firstrem + i).iCodeRem = -1
                    Else
                        aRem(ClipData(index, j).Firstrem + i + 1).iCodeRem = -1
                    End If
                End If
            Next i
        Next j
    End Sub

    Public Sub CheckLimeTrial(ByVal bShow As Boolean)
        Dim result As IsGenuineResult
        Dim s As String

        GC.Collect()

        'Check hardware protection
        If bLog Then LogData("Step 2a")

        If bLog Then LogData("Step 2b")

        sAppPath = System.Windows.Forms.Application.StartupPath

        If bLog Then LogData("Step 2c")

        If Not sAppPath.EndsWith("\") Then
            sAppPath = sAppPath & "\"
        End If

        If bLog Then LogData("Step 2d")
        'get default values if not in INI file
        sBuyLink = GetStringValue("Link Settings", "BuyLink", "https://www.visionshop.example/ourshop/cat_713843-Vision.html", sAppPath & "DRAVIRIOWeb.ini")
        sVidsTutsLink = GetStringValue("Link Settings", "VidsTutsLink", "", sAppPath & "DRAVIRIOWeb.ini")
        sFAQLink = GetStringValue("Link Settings", "FAQLink", "", sAppPath & "DRAVIRIOWeb.ini")
        sMoreInfoLink = GetStringValue("Link Settings", "MoreInfoLink", "", sAppPath & "DRAVIRIOWeb.ini")
        sManualLink = GetStringValue("Link Settings", "ManualLink", "", sAppPath & "DRAVIRIOWeb.ini")
        sNotesLink = GetStringValue("Link Settings", "NotesLink", "", sAppPath & "DRAVIRIOWeb.ini")
        If bLog Then LogData("Step 2e")

        lpFileName = (sAppPath & "DRAVIRIO.INI")

        result = New IsGenuineResult
        Try
            'see if the hardware is genuinely activated/installed 
            'If activated we should double check it every 14 days to match
            ' the installation period
            result = ta.IsGenuine(14, 7, True, False)

            If (result = IsGenuineResult.InternetError) Then
                'user can still run the program until the Offline Grace 
                'period ends
                s = GetLocalString("Vision needs to check the validity of your licence on a regular basis.")
                s = s & vbCrLf & GetLocalString("Unable to check your licence at this time. Probably your internet connection was not available.")
                s = s & vbCrLf & GetLocalString("Vision will continue to run for 3 days before it needs to check online.")
                s = s & vbCrLf & GetLocalString("To ensure continued operation of Vision please ensure you connect to the internet before running Vision within this period.")
                MessageBox.Show(s)
            ElseIf (result = IsGenuineResult.NotGenuine) Then
                Try
                    If ta.IsActivated Then
                        result = ta.IsGenuine
                        Select Case Result
                            Case IsGenuineResult.Genuine
                                'don't care if it's activated, it's genuine so go on your
                                'merry way
                                Exit Select
                            Case IsGenuineResult.NotGenuine
                                'alert the user that it's not genuine
                                MessageBox.Show(GetLocalString("Vision has been unable to check the validity of your licence via the internet and cannot continue.  Please ensure your computer has an active internet connection and then re-start Vision."), "Vision")
                                End
                            Case IsGenuineResult.NotGenuineInVM
                                'alert the user that copy protection cannot run inside a VM
                                'of this version on windows
                                MessageBox.Show(GetLocalString("VM: Vision has been unable to check the validity of your licence via the internet and cannot continue.  Please ensure your computer has an active internet connection and then re-start Vision."), "Vision")
                                End
                            Case IsGenuineResult.InternetError
                                'alert the user that they have no internet access
                                'and ask them to turn it on!
                                MessageBox.Show(GetLocalString("Internet error: Vision has been unable to check the validity of your licence via the internet and cannot continue.  Please ensure your computer has an active internet connection and then re-start Vision."), "Vision")
                                End
                            Case IsGenuineResult.GenuineFeaturesChanged
                                'alert the user that, while the main activation is genuine, 
                                'a key for one of the features has expired
                                MessageBox.Show(GetLocalString("Feature change: Vision has been unable to check the validity of your licence via the internet and cannot continue.  Please ensure your computer has an active internet connection and then re-start Vision."), "Vision")
                        End Select
                    End If
                Catch ex As Exception
                    Dim sMess As String
                    sMess = ex.Message
                    If Not IsNothing(ex.InnerException) Then
                        sMess = sMess & vbCrLf & ex.InnerException.Message
                    End If
                    MessageBox.Show(sMess)
                End Try
            End If

            'the application is either genuinely activated or it's in the Offline grace period
            IsLimeActivated = (result = IsGenuineResult.Genuine) OrElse (result = IsGenuineResult.GenuineFeaturesChanged) OrElse
                result = IsGenuineResult.InternetError

        Catch ex As TurboActivateException
            MessageBox.Show("Failed to check if activated: " & ex.Message)
        End Try

        If IsLimeActivated Then
            'need to check authenticity of TurboActivate.dll
            Dim bVer As Boolean
            bVer = Security.WinTrust.WinTrust.VerifyEmbeddedSignature(My.Application.Info.DirectoryPath & Path.DirectorySeparatorChar & "TurboActivate.dll")
            If Not (bVer) Then
                MsgBox("Hardware protection not detected.  Contact Draleza.")
                End
            End If

            'check if it is a trial
            Try
                s = ta.GetFeatureValue(".Trial?")
                bIsTrial = CBool(s)
            Catch
                bIsTrial = False
            End Try
            'check for trial expired
            Try
                Dim dCurr As Date
                dCurr = CDate(ta.GetFeatureValue(".Expiry Date"))
                If ta.IsDateValid(ta.GetFeatureValue(".Expiry Date"), TA_DateCheckFlags.TA_HAS_NOT_EXPIRED) Then
                    bExpired = False
                Else
                    ta.IsGenuine(0, 0, True, False)
                    Dim dNew As Date
                    dNew = CDate(ta.GetFeatureValue(".Expiry Date"))
                    If dNew > dCurr Then
                        bExpired = False
                    Else
                        bExpired = True
                        If bShow Then
                            Dim fTrial As New FrmTrial
                            fTrial.ShowDialog()
                        End If
                    End If

                End If
            Catch
                bExpired = False
            End Try


        Else
            ta.UseTrial(TA_Flags.TA_SYSTEM Or TA_Flags.TA_VERIFIED_TRIAL, Environment.UserName)
            If bShow Then
                Dim fTrial As New FrmTrial
                fTrial.ShowDialog()
            End If
        End If
    End Sub

    Friend Sub LoadValidBooksLime()
        Dim s As String
        Dim dv As DataView
        Dim dt As DataTable
        Dim cmd As OleDbCommand = Nothing
        Dim da As OleDbDataAdapter = Nothing
        Dim i As Integer
        Dim drv As DataRowView
        Dim bHasFeature As Boolean
        Dim Result As IsGenuineResult

        Try
            Try
                s = ta.GetFeatureValue("..Vision v2")
                bFull = CBool(s)
            Catch
                bFull = False
            End Try

            If Not bFull Then
                ' it may be that you haven't activated the registration key after
                'upgrading- check one more time.
                ta.Activate(Environment.UserName)
                Result = ta.IsGenuine(0, 0, True, False)
                Try
                    s = ta.GetFeatureValue("..Vision v2")
                    bFull = CBool(s)
                Catch
                    bFull = False
                End Try
            End If

            If Not bFull Then
                If ta.GetFeatureValue("..DRAVIRIO Vision") = "0" Then
                    'Version 1 cannot run V2 code
                    s = GetLocalString("Your Product key is not configured for Vision version 2")
                Else
                    s = GetLocalString("Your Product key is configured for Vision version 1 - you must purchase an upgrade to version 2")
                End If
                If Not IsNothing(fSpl) Then
                    fSpl.Hide()
                End If
                MessageBox.Show(s)
                Application.Exit()
                End
            End If

            'check if it is a trial
            Try
                s = ta.GetFeatureValue(".Trial?")
                bIsTrial = CBool(s)
            Catch
                bIsTrial = False
            End Try
            'check for trial expired
            Try
                Dim dCurr As Date
                dCurr = CDate(ta.GetFeatureValue(".Expiry Date"))
                If ta.IsDateValid(ta.GetFeatureValue(".Expiry Date"), TA_DateCheckFlags.TA_HAS_NOT_EXPIRED) Then
                    bExpired = False
                Else
                    bExpired = True
                    Exit Sub

                End If
            Catch
                bExpired = False
            End Try
            'read in which books are valid
            dt = New DataTable
            cmd = Nothing
            da = Nothing
            Try
                If OledbConnection1.State <> ConnectionState.Open Then
                    OledbConnection1.Open()
                End If
                cmd = New OleDbCommand("select * from Books;", OledbConnection1)
                da = New OleDbDataAdapter(cmd)
                da.Fill(dt)
            Catch ex As Exception
                Dim smess As String
                smess = ex.Message
                If Not IsNothing(ex.InnerException) Then
                    smess = smess & vbCrLf & ex.InnerException.Message
                End If
                MsgBox(smess, , "Filling Dataview")
            Finally
                OledbConnection1.Close()
                If Not IsNothing(cmd) Then
                    cmd.Dispose()
                End If
                If Not IsNothing(da) Then
                    da.Dispose()
                End If
            End Try

            dv = New DataView(dt)
            gsMMType.Clear()
            gsRepType.Clear()
            gnMMExtra.Clear()
            'add homoeopathic repertory
            gsRepType.Add("My Repertory")

            For i = 23 To dt.Columns.Count - 1
                If dt.Columns(i).DataType.FullName = "System.Boolean" Then
                    Try
                        s = ta.GetFeatureValue(dt.Columns(i).ColumnName)
                        bHasFeature = CBool(s)
                    Catch ex As Exception
                        bHasFeature = False
                    End Try
                    If bHasFeature Then
                        If String.Compare(dt.Columns(i).ColumnName, "German BgHausen Pack") = 0 Then
                            gnMMExtra.Add("BGGP")
                        End If
                        If String.Compare(dt.Columns(i).ColumnName, "Practical Repertory") = 0 Then
                            gnMMExtra.Add("BGGP")
                        End If
                        For Each drv In dv
                            If drv(dt.Columns(i).ColumnName) = True Then
                                Select Case drv("Book Type").ToString
                                    Case "Repertory"
                                        gsRepType.Add(drv("Book Name").ToString)
                                    Case "Materia Medica"
                                        gsMMType.Add(drv("MatMedFilePrefix").ToString)
                                End Select
                            End If
                        Next
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox("Error:" & vbCrLf & ex.Message & vbCrLf & "in hardware access module")
            bFull = True
            gsRepType.Clear()
            gsRepType.Add("C45")
            gsRUE.Clear()
            gsRUE.Add("RUEng2")
            gsRUG.Clear()
            gsRUG.Add("RUGer2")
            gsM.Clear()
            gsM.Add("M2")
            gnMMClassType.Clear()
            gnMMClassType.Add(1)
            gnMMModernType.Clear()
            gnMMModernType.Add(1)

        End Try
    End Sub

    Public Function SearchRtbMM(ByVal drv As DataRowView) As Boolean
        Return (gsMMType.Contains(drv.Item("MatMedFilePrefix").ToString) Or drv.Item("MM Rhodium Library") = True)
    End Function

    Public Function SearchRepDV(ByVal vHaspValue As Object, ByVal sTitle As String) As Boolean
        'Find book names rather than FileNames                               
        Return (gsRepType.Contains(sTitle))
    End Function

    Friend Sub RealignVisitDB(ByVal sDataBaseFolder As String)
        Dim oledbConnection2 As OleDbConnection
        Dim oledbDataTable1 As DataTable
        Dim sFile As String
        If File.Exists(sDataBaseFolder & "\cases.mdb") Then

            oledbConnection2 = New OleDbConnection
            oledbConnection2.ConnectionString = "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:Database Locking Mode=0;Jet OLEDB:Database Password=;" _
                & "Data Source=""" & sDataBaseFolder & "cases.mdb"";Password=;Jet OLEDB:Engine Type=4;Jet OLEDB:Global Bulk Transactions=1;Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:System database=;Jet OLEDB:SFP=False;Extended Properties=;Mode=Share Deny None;" _
                & "Jet OLEDB:New Database Password=;Jet OLEDB:Create System Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Compact Without Replica Repair=False;User ID=Admin;Jet OLEDB:Encrypt Database=False"
            oledbConnection2.Open()
            Try

            OledbCommand1 = New OleDbCommand("SELECT * FROM Consultation;", oledbConnection2)

            oledbDataTable1 = New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(oledbDataTable1)
            dv = New DataView(oledbDataTable1)
            If dv.Count > 0 Then
                For Each drv As DataRowView In dv
                    If Not IsDBNull(drv("RepCImage")) Then
                        sFile = Path.GetFileName(CStr(drv.Item("RepCImage")))
                        OledbCommand1.Parameters.Clear()
                        If File.Exists(sDataBaseFolder & "CaseImages\" & sFile) Then
                            OledbCommand1.CommandText = "Update Consultation SET RepCImage=? WHERE [Unique id]=?"
                            OledbCommand1.Parameters.AddWithValue("@RepCImage", sDataBaseFolder & "CaseImages\" & sFile)
                        Else
                            OledbCommand1.CommandText = "Update Consultation SET RepCImage=Null WHERE [Unique id]=?"
                        End If
                        OledbCommand1.Parameters.AddWithValue("@UniqueId", drv("Unique id"))
                        OledbCommand1.ExecuteNonQuery()
                    End If

                    If Not IsDBNull(drv("Repertorisation File Name")) Then
                        sFile = Path.GetFileName(CStr(drv.Item("Repertorisation File Name")))
                        OledbCommand1.Parameters.Clear()
                        If File.Exists(sDataBaseFolder & "Cases\" & sFile) Then
                            OledbCommand1.CommandText = "Update Consultation SET [Repertorisation File Name]=? WHERE [Unique id]=?"
                            OledbCommand1.Parameters.AddWithValue("@RepFileName", sDataBaseFolder & "Cases\" & sFile)
                        Else
                            OledbCommand1.CommandText = "Update Consultation SET [Repertorisation File Name]=Null WHERE [Unique id]=?"
                        End If
                        OledbCommand1.Parameters.AddWithValue("@UniqueId", drv("Unique id"))
                        OledbCommand1.ExecuteNonQuery()
                    End If


                    If Not IsDBNull(drv("Case notes")) Then
                        Try
                            sFile = Path.GetFileName(CStr(drv.Item("Case notes")))
                            If File.Exists(sDataBaseFolder & "Cases\Patients\" & sFile) Then
                                OledbCommand1.Parameters.Clear()
                                OledbCommand1.CommandText = "Update Consultation SET [Case notes]=? WHERE [Unique id]=?"
                                OledbCommand1.Parameters.AddWithValue("@CaseNotes", sDataBaseFolder & "Cases\Patients\" & sFile)
                                OledbCommand1.Parameters.AddWithValue("@UniqueId", drv("Unique id"))
                                OledbCommand1.ExecuteNonQuery()
                            End If
                        Catch
                        End Try

                    End If

                Next

            End If
            Finally
                oledbConnection2.Close()
            End Try
        End If
    End Sub

    Friend Sub RunExternalActivate()
        Dim proc As New Process
        proc.StartInfo.FileName = "Turboactivate.exe"
        If nLangNum = 2 OrElse String.Compare(Application.CurrentCulture.TwoLetterISOLanguageName.ToLower, "de") = 0 Then
            If File.Exists("Deutsch.xml") Then
                proc.StartInfo.Arguments = "Deutsch.xml"
            End If

        End If
        proc.Start()
        While Not proc.HasExited
            System.Threading.Thread.Sleep(1000)
        End While
    End Sub

    Friend Sub LoadRubricView(ByVal Rb As Symptom)
        Dim fView As FrmRubric = New FrmRubric
        Dim RTB As RichTextBox
        RTB = fView.RichTextBox1
        Dim di As Drug
        Dim k As Int32
        Dim fntItalic As Font
        Dim bSDA As Boolean

        RTB.Clear()

        'Load Rubric text to the box
        Dim s As String = ""
        If InStr(Rb.strRubric, vbNullChar) > 0 Then
            s = s & ApplyBoennFilter(Rb.strRubric.Substring(0, InStr(Rb.strRubric, vbNullChar) - 1))
        Else
            s = s & ApplyBoennFilter(Rb.strRubric)
        End If

        s = s & " (" & Rb.lCrossRef.ToString & ") "
        fView.ToolStripLabel1.Text = s
        RTB.Font = New Font(fntStd(2).Name, fntStd(2).Size)
        fntItalic = New Font(fntStd(2).Name, fntStd(2).Size - 2, FontStyle.Italic)

        bSDA = FileExists(sAppPath & "Data\SDA" & Format(Rb.lOrdRef \ 1000000, "00000"))
        di = recRemedy(Rb.iNumRem \ RemedyFileSize)
        OledbCommand1 = New OleDbCommand("SELECT * From Remedies ORDER BY Remedy_Number", OledbConnection1)
        Dim i As Integer
        Dim index As Integer
        Dim bAuth As Boolean
        Dim remedyTable As New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(remedyTable)
        Dim dView As DataView
        dView = New DataView(remedyTable)
        dView.Sort = "Remedy_Number"
        For i = 0 To Rb.lCrossRef - 1
            di = recRemedy(Rb.iNumRem \ RemedyFileSize + i)
            bAuth = (asAuthEx.IndexOf(di.iCodeSrc) > -1)
            If Not (bAuth) Then
                index = dView.Find(di.iCodeRem Mod 10000)
                If index > -1 Then
                    s = CStr(dView.Item(index).Item("Abbreviation")).ToLower
                    RTB.AppendText(s)
                    If bShowGrades Then
                        k = GetGradeValue(di.iCodeRem)
                        Select Case k
                            Case 1
                                RTB.SelectionStart = RTB.TextLength - s.Length()
                                RTB.SelectionLength = s.Length
                                RTB.SelectionFont = New Font(RTB.Font, FontStyle.Regular)
                            Case 2
                                RTB.SelectionStart = RTB.TextLength - s.Length()
                                RTB.SelectionLength = s.Length
                                RTB.SelectionFont = New Font(RTB.Font, FontStyle.Italic)
                            Case 3
                                RTB.SelectionStart = RTB.TextLength - s.Length()
                                RTB.SelectionLength = s.Length
                                RTB.SelectedText = RTB.SelectedText.ToUpper
                                RTB.SelectionStart = RTB.TextLength - s.Length()
                                RTB.SelectionLength = s.Length
                                RTB.SelectionFont = New Font(RTB.Font, FontStyle.Bold)
                            Case 4
                                RTB.SelectionStart = RTB.TextLength - s.Length()
                                RTB.SelectionLength = s.Length
                                RTB.SelectedText = RTB.SelectedText.ToUpper
                                RTB.SelectionStart = RTB.TextLength - s.Length()
                                RTB.SelectionLength = s.Length
                                RTB.SelectionFont = New Font(RTB.Font, FontStyle.Bold Or FontStyle.Underline)
                            Case 5
                                RTB.SelectionStart = RTB.TextLength - s.Length()
                                RTB.SelectionLength = s.Length
                                RTB.SelectionFont = New Font(RTB.Font, FontStyle.Italic Or FontStyle.Underline)
                        End Select
                        RTB.SelectionColor = fntCol(k - 1)
                    End If
                End If
                If i < Rb.lCrossRef - 1 Then
                    RTB.AppendText(", ")
                End If
            End If
        Next
        RTB.SelectionStart = 0
        RTB.SelectionLength = 0
        fView.ShowDialog()

    End Sub

    Public Sub StartSplash(ByVal lpFileCt As Integer)

        fSpl.ProgressBar1.Maximum = 10 + lpFileCt
        fSpl.Timer1.Start()

        fSpl.ShowDialog()
        fSpl.Refresh()

    End Sub

    Public Sub SetBackColour(ByVal o As RichTextBoxEx, ByVal col As Color)
        Try
            o.BackColor = col
        Catch
            o.BackColor = Color.White
        End Try
    End Sub

End Module
