' Backs up chosen groups of user data into a zip archive and restores them, reading two archive
' layouts. The backup handler counts each ticked group to size the progress form, then adds the
' same groups through AddFiles, which keeps one entry per source path in lZipList; loose case
' files come from a drive scan in LoadFiles. Each backup first adds a temporary .tmp file, and
' restore uses any .tmp entry to choose the newer layout, placing entries through GetExtractPath
' and merging settings rows through TransferAndUpdateJetTable. Option Compare Text makes the =, <>
' and Like string tests here ignore case.
Option Compare Text
Imports System.Data.OleDb
Imports C1.C1Zip
Imports System.ComponentModel

Friend Class FrmBackup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Full paths already collected by the drive scan in LoadFiles, used to spot a path seen twice.
    ''' It is recreated just before each scan, and it must exist before LoadFiles is called, since
    ''' LoadFiles calls IndexOf on it without a Nothing check.
    ''' </summary>
    Private aCheckFiles As List(Of String)

    ''' <summary>
    ''' Source paths already added to the archive being built. It is renewed at the start of each
    ''' backup and checked by AddFiles, so a file matched by two groups is stored once; for example
    ''' a Media file named r1.user.jpg fits both the *.user.* and the r*.* patterns. The test is
    ''' case-sensitive, because List(Of String).Contains is a method call and Option Compare Text
    ''' does not reach it.
    ''' </summary>
    Dim lZipList As List(Of String)

    ''' <summary>
    ''' Builds the backup in two passes over the same checkboxes. The first pass only counts
    ''' matching files into iTotalFiles to size the progress bar, and the second pass adds them, so
    ''' a pattern changed in one pass has to be changed in the other. Cancelling the case dialog
    ''' ends the method after the archive and its marker entry already exist on disk.
    ''' </summary>
    Private Sub CmdBackup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdBackup.Click

        Dim i As Integer, j As Integer
        Dim sFiles() As String
        Dim asFolders() As String
        Dim asSubFolders() As String
        Dim iTotalFiles As Integer
        Dim dForm As FrmBackupQuestion
        Dim iLoop As Integer
        Dim sDrives() As String

        lZipList = New List(Of String)

        ' Make sure the backups folder exists
        If IO.Directory.Exists(sAppPath & "Backups\") = False Then IO.Directory.CreateDirectory(sAppPath & "Backups\")

        Dim sZipFile As String = SaveFile("Zip Files (*.zip)|*.zip", LocGetStr(ELocGuruStringID.Hardcode106_str), "Vision Backup " & Format(Now, "ddMMMyy"), sAppPath & "Backups\")

        ' Leaving here writes nothing, because Create is only called below once a path has been
        ' chosen.
        If sZipFile.Length = 0 Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        Dim C1Zip As New C1ZipFile

        ' Every later entry goes into this file through Entries.Add; nothing further down in the
        ' method saves or closes C1Zip.
        C1Zip.Create(sZipFile)

        ' Add a short text file to the zip file
        Dim tempFolder As String = System.IO.Path.GetTempFileName()

        ' Create a new file and save it to the temporary folder.
        Dim fs As IO.FileStream = New IO.FileStream(tempFolder, IO.FileMode.Create)
        Dim bwriter As IO.BinaryWriter = New IO.BinaryWriter(fs)
        ' BinaryWriter.Write(String) puts a length prefix before the text, so the marker is a
        ' binary string, not plain text. Its content is never read back: restore only looks for an
        ' entry whose name ends in .tmp, and GetTempFileName always returns a name with that
        ' extension.
        bwriter.Write("Version 2")
        bwriter.Close()
        fs.Close()

        ' Add the temporary file to the zip file
        C1Zip.Entries.Add(tempFolder)
        ' Delete the temporary file.
        IO.File.Delete(tempFolder)

        iTotalFiles = 0

        Dim asCaseFiles As New List(Of String)
        ' Besides returning a path, this call replaces the ifr reader. It returns the database
        ' folder from Cases.xml, the application folder when that file gives no usable path, or an
        ' empty string if reading the file throws.
        Dim sCasePath As String = LoadNetworkXMLSettings()
        dForm = New FrmBackupQuestion()
        dForm.sPath = sCasePath
        If ChkCases.CheckState = CheckState.Checked Then
            ' Backing up case files
            dForm.ShowDialog()
            ' nValue picks where case files come from: -1 cancels, 1 scans every drive, 2 uses the
            ' folder typed in TextBox1, and any other value uses the Cases folder under the path
            ' read from Cases.xml.
            If dForm.nValue = -1 Then
                MessageBox.Show(GetLocalString("Backup cancelled"))
                Exit Sub
            ElseIf dForm.nValue = 1 Then
                ' Scan the drives for case files
                sDrives = IO.Directory.GetLogicalDrives()
                Cursor.Current = Cursors.WaitCursor

                ' sAppPath is reset here to the startup folder with a trailing backslash. Every
                ' later path in this method, and the depth test in AddFiles, uses the new value.
                sAppPath = Application.StartupPath
                If Not sAppPath.EndsWith("\") Then sAppPath = sAppPath & "\"

                aCheckFiles = New List(Of String)

                ' The progress form is created on first use and reused afterwards. The maximum is
                ' a fixed 1000 because the number of folders is unknown before the scan, and
                ' LoadFiles calls UpdateProgress once for each folder it visits.
                If IsNothing(fPr) Then fPr = New FrmProgress
                fPr.ProgressBar1.Value = 0
                fPr.ProgressBar1.Maximum = 1000
                fPr.Height = 104
                fPr.Show()
                asCaseFiles.Clear()
                ' Each drive is scanned inside its own Try, so a drive that throws, for example
                ' one that is not ready, only loses that drive and the loop moves on. The A:\
                ' drive is skipped, and DoEvents lets the progress window repaint between drives.
                For iLoop = 0 To sDrives.GetUpperBound(0)
                    Try
                        fPr.Text = "Scanning " & sDrives(iLoop) & " for case files"
                        fPr.ProgressBar1.Value = 0
                        fPr.Refresh()
                        Application.DoEvents()

                        If sDrives(iLoop) <> "A:\" Then LoadFiles(sDrives(iLoop), "*.cdt", asCaseFiles)
                    Catch
                    End Try
                Next iLoop
                fPr.Hide()
                fPr.Height = 120

                ' The scan result stays in asCaseFiles and is handed to AddFiles in the second
                ' pass, so the drives are searched only once.
                iTotalFiles = iTotalFiles + asCaseFiles.Count
            Else
                ' Patients and visits
                Try
                    ' This changes sCasePath itself, so the adding pass below starts from the same
                    ' Cases folder without appending it again. Only the folder, its subfolders and
                    ' their subfolders are counted; deeper levels are not visited in either pass.
                    sCasePath = sCasePath & "Cases\"
                    If dForm.nValue = 2 Then sCasePath = dForm.TextBox1.Text
                    If sCasePath.EndsWith("\") = False Then sCasePath = sCasePath & "\"
                    sFiles = IO.Directory.GetFiles(sCasePath, "*.*")
                    iTotalFiles = iTotalFiles + sFiles.GetLength(0)

                    asFolders = IO.Directory.GetDirectories(sCasePath)
                    For i = 0 To asFolders.GetUpperBound(0)
                        sFiles = IO.Directory.GetFiles(asFolders(i), "*.*")
                        iTotalFiles = iTotalFiles + sFiles.GetLength(0)

                        asSubFolders = IO.Directory.GetDirectories(asFolders(i))
                        For j = 0 To asSubFolders.GetUpperBound(0)
                            sFiles = IO.Directory.GetFiles(asSubFolders(j), "*.*")
                            iTotalFiles = iTotalFiles + sFiles.GetLength(0)
                        Next j
                    Next i
                Catch ex As Exception
                    ' A failure here stops only the remaining counts for this group; the method
                    ' goes on to the other groups with a lower total.
                    MsgBox(ex.Message)
                End Try
            End If
        End If

        ' Count the files to add to the zip file
        If ChkNotes.CheckState = CheckState.Checked Then
            ' My Notes and index files
            sFiles = IO.Directory.GetFiles(sAppPath & "My Notes\", "*.rtf")
            ' These GetFiles calls have no Try around them, so the My Notes, Data\Notes and Index
            ' folders must exist when notes are ticked. The same rule holds for the keynote,
            ' relationship, repertory, media and Data folders used by the later groups.
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)

            asFolders = IO.Directory.GetDirectories(sAppPath & "My Notes\")
            For i = 0 To asFolders.GetUpperBound(0)
                sFiles = IO.Directory.GetFiles(asFolders(i), "*.rtf")
                iTotalFiles = iTotalFiles + sFiles.GetLength(0)

                asSubFolders = IO.Directory.GetDirectories(asFolders(i))
                For j = 0 To asSubFolders.GetUpperBound(0)
                    sFiles = IO.Directory.GetFiles(asSubFolders(j), "*.rtf")
                    iTotalFiles = iTotalFiles + sFiles.GetLength(0)
                Next j
            Next i

            ' Index files
            sFiles = IO.Directory.GetFiles(sAppPath & "Data\Notes\", "*.brn")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)

            sFiles = IO.Directory.GetFiles(sAppPath & "Index\", "MyIndex.*")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)
        End If

        If ChkKeynote.CheckState = CheckState.Checked Then
            ' Keynotes
            sFiles = IO.Directory.GetFiles(sAppPath & "My KeyNotes\", "*.user.key*")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)
        End If

        If ChkRelationship.CheckState = CheckState.Checked Then
            ' Relationships
            sFiles = IO.Directory.GetFiles(sAppPath & "Relate\", "*.user." & sRelExt & "*")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)
        End If

        If ChkRepertory.CheckState = CheckState.Checked Then
            ' My Repertory
            sFiles = IO.Directory.GetFiles(sAppPath & "Data\", "S??00038.bin")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)
        End If

        If ChkSynonyms.CheckState = CheckState.Checked Then
            ' Synonyms, Connections, Links, Book orders, GroupText, SymIndex, Turbo Activate, Turbo Activate64
            sFiles = IO.Directory.GetFiles(sAppPath, "*.dat")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)
        End If

        If ChkCasesVisits.CheckState = CheckState.Checked Then
            ' My Cases & Cases/Visits
            sFiles = IO.Directory.GetFiles(sDataBaseFolder, "cases.mdb")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)

            If IO.Directory.Exists(sDataBaseFolder & "CaseImages\") Then
                Try
                    sFiles = IO.Directory.GetFiles(sDataBaseFolder & "CaseImages\", "*.jpg")
                    iTotalFiles = iTotalFiles + sFiles.GetLength(0)
                Catch ex As Exception
                End Try

            End If

            Try
                ' SearchOption.AllDirectories takes every file at any depth under the database
                ' Cases folder, unlike the three-level walk used for the case folder above.
                sFiles = IO.Directory.GetFiles(sDataBaseFolder & "Cases\", "*.*", IO.SearchOption.AllDirectories)
                iTotalFiles = iTotalFiles + sFiles.GetLength(0)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If

        If ChkImages.CheckState = CheckState.Checked Then
            ' MM files
            sFiles = IO.Directory.GetFiles(sAppPath & "Media\", "*.user.*")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)
            sFiles = IO.Directory.GetFiles(sAppPath & "Media\", "r*.*")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)
        End If

        If ChkConfig.Checked = True Then
            ' Config files
            sFiles = Array.FindAll(IO.Directory.GetFiles(sAppPath), Function(s) s Like "*.ini")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)
            sFiles = IO.Directory.GetFiles(sAppPath, "*.dta")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)
            sFiles = IO.Directory.GetFiles(sAppPath, "cases.xml")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)
            sFiles = IO.Directory.GetFiles(sAppPath, "VisionSettings.mdb")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)
        End If

        If ChkRepChanges.Checked = True Then
            ' User changes to rubrics
            If IO.Directory.Exists(sAppPath & "User\") Then
                sFiles = IO.Directory.GetFiles(sAppPath & "User\", "*.*")
                iTotalFiles = iTotalFiles + sFiles.GetLength(0)
            End If

            sFiles = IO.Directory.GetFiles(sAppPath & "Data\", "*.user.*")
            iTotalFiles = iTotalFiles + sFiles.GetLength(0)
        End If

        If IsNothing(fPr) Then fPr = New FrmProgress
        fPr.ProgressBar1.Value = 0
        ' AddFiles calls UpdateProgress at positions 0, 10, 20 and so on of each list it receives,
        ' so the maximum is about a tenth of the total with ten steps spare. For example, 257
        ' files give 25 + 10 = 35.
        fPr.ProgressBar1.Maximum = (iTotalFiles \ 10) + 10
        fPr.Height = 104
        fPr.Show()

        If ChkCases.CheckState = CheckState.Checked Then
            If dForm.nValue = -1 Then
                MessageBox.Show(GetLocalString("Backup cancelled"))
                Exit Sub
            ElseIf dForm.nValue = 1 Then
                ' Add the case files found on the drives
                AddFiles(C1Zip, asCaseFiles.ToArray)
            Else
                ' Patients and visits
                Try
                    ' The folders are read from disk again rather than reused from the counting
                    ' pass, so files created between the two passes are also included, and the
                    ' earlier total is only an estimate.
                    If dForm.nValue = 2 Then sCasePath = dForm.TextBox1.Text
                    If sCasePath.EndsWith("\") = False Then sCasePath = sCasePath & "\"
                    sFiles = IO.Directory.GetFiles(sCasePath, "*.*")
                    ' Add
                    AddFiles(C1Zip, sFiles)

                    asFolders = IO.Directory.GetDirectories(sCasePath)
                    For i = 0 To asFolders.GetUpperBound(0)
                        sFiles = IO.Directory.GetFiles(asFolders(i), "*.*")
                        ' Add
                        AddFiles(C1Zip, sFiles)

                        asSubFolders = IO.Directory.GetDirectories(asFolders(i))
                        For j = 0 To asSubFolders.GetUpperBound(0)
                            sFiles = IO.Directory.GetFiles(asSubFolders(j), "*.*")
                            ' Add
                            AddFiles(C1Zip, sFiles)
                        Next j
                    Next i
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
            ' The case dialog is closed and disposed only in this branch, which is also the only
            ' branch that showed it.
            dForm.Close()
            dForm.Dispose()
        End If

        If ChkNotes.CheckState = CheckState.Checked Then
            ' My Notes
            sFiles = IO.Directory.GetFiles(sAppPath & "My Notes\", "*.rtf")
            AddFiles(C1Zip, sFiles)

            asFolders = IO.Directory.GetDirectories(sAppPath & "My Notes\")
            For i = 0 To asFolders.GetUpperBound(0)
                sFiles = IO.Directory.GetFiles(asFolders(i), "*.rtf")
                AddFiles(C1Zip, sFiles)

                asSubFolders = IO.Directory.GetDirectories(asFolders(i))
                For j = 0 To asSubFolders.GetUpperBound(0)
                    sFiles = IO.Directory.GetFiles(asSubFolders(j), "*.rtf")
                    AddFiles(C1Zip, sFiles)
                Next j
            Next i
            ' Index files
            sFiles = IO.Directory.GetFiles(sAppPath & "Data\Notes\", "*.brn")
            AddFiles(C1Zip, sFiles)

            ' Index files
            sFiles = IO.Directory.GetFiles(sAppPath & "Index\", "MyIndex.*")
            AddFiles(C1Zip, sFiles)
        End If

        If ChkKeynote.CheckState = CheckState.Checked Then
            ' Keynotes
            sFiles = IO.Directory.GetFiles(sAppPath & "My KeyNotes\", "*.user.key*")
            AddFiles(C1Zip, sFiles)
        End If

        If ChkRelationship.CheckState = CheckState.Checked Then
            ' Relationships
            sFiles = IO.Directory.GetFiles(sAppPath & "Relate\", "*.user." & sRelExt & "*")
            AddFiles(C1Zip, sFiles)
        End If

        If ChkRepertory.CheckState = CheckState.Checked Then
            ' My Repertory
            sFiles = IO.Directory.GetFiles(sAppPath & "Data\", "S??00038.bin")
            AddFiles(C1Zip, sFiles)
        End If

        If ChkSynonyms.CheckState = CheckState.Checked Then
            ' Synonyms, Connections, Links, Book orders, GroupText, SymIndex
            sFiles = IO.Directory.GetFiles(sAppPath, "*.dat")
            ' Remove TA
            Dim lsFiles As New List(Of String)
            ' Names containing turboactivate are dropped here, and both restore layouts also skip
            ' extracting such entries, so those files are neither backed up from this group nor
            ' overwritten on restore.
            For Each s As String In sFiles
                If s.ToLower.Contains("turboactivate") = False Then lsFiles.Add(s)
            Next
            AddFiles(C1Zip, lsFiles.ToArray)
        End If

        If ChkCasesVisits.CheckState = CheckState.Checked Then
            ' My Cases & Cases/Visits
            sFiles = IO.Directory.GetFiles(sDataBaseFolder, "cases.mdb")
            AddFiles(C1Zip, sFiles)

            If IO.Directory.Exists(sDataBaseFolder & "CaseImages\") Then
                Try
                    sFiles = IO.Directory.GetFiles(sDataBaseFolder & "CaseImages\", "*.jpg")
                    ' Add
                    AddFiles(C1Zip, sFiles)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If

            Try
                sFiles = IO.Directory.GetFiles(sDataBaseFolder & "Cases\", "*.*", IO.SearchOption.AllDirectories)
                AddFiles(C1Zip, sFiles)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If

        If ChkImages.CheckState = CheckState.Checked Then
            ' User media files, Repertory media files
            sFiles = IO.Directory.GetFiles(sAppPath & "Media\", "*.user.*")
            AddFiles(C1Zip, sFiles)

            sFiles = IO.Directory.GetFiles(sAppPath & "Media\", "r*.*")
            AddFiles(C1Zip, sFiles)
        End If

        If ChkConfig.Checked = True Then
            ' Config files
            sFiles = Array.FindAll(IO.Directory.GetFiles(sAppPath), Function(s) s Like "*.ini")
            AddFiles(C1Zip, sFiles)

            sFiles = IO.Directory.GetFiles(sAppPath, "*.dta")
            Dim lsFiles As New List(Of String)
            For Each s As String In sFiles
                ' Any .dta whose name contains locdata is left out of the config group; the test
                ' is on the lowercase path, so it matches any mix of case.
                If s.ToLower.Contains("locdata") = False Then lsFiles.Add(s)
            Next
            AddFiles(C1Zip, lsFiles.ToArray)

            sFiles = IO.Directory.GetFiles(sAppPath, "cases.xml")
            AddFiles(C1Zip, sFiles)

            sFiles = IO.Directory.GetFiles(sAppPath, "VisionSettings.mdb")
            AddFiles(C1Zip, sFiles)
        End If

        If ChkRepChanges.Checked = True Then
            ' User changes to rubrics
            If IO.Directory.Exists(sAppPath & "User\") Then
                sFiles = IO.Directory.GetFiles(sAppPath & "User\", "*.*")
                AddFiles(C1Zip, sFiles)
            End If

            sFiles = IO.Directory.GetFiles(sAppPath & "Data\", "*.user.*")
            AddFiles(C1Zip, sFiles)
        End If

        ' Test the zip file for errors.
        For Each entry As C1ZipEntry In C1Zip.Entries
            ' CRC32 is checked for every entry only after all groups have been added. The first
            ' failing entry shows its name and ends the method at once, so the Finished message
            ' does not appear.
            If entry.CheckCRC32() = False Then
                MessageBox.Show("** Entry " + entry.FileName + " has errors.", "C1Zip", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Exit Sub
            End If
        Next entry

        lZipList.Clear()
        If IsNothing(fPr) = False Then fPr.Hide()
        MessageBox.Show(GetLocalString("Finished"))
        Cursor.Current = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Add the files to the zipfile
    ''' </summary>
    ''' <param name="C1Zip"></param>
    ''' <param name="sFilelist"></param>
    ''' <remarks></remarks>
    Private Sub AddFiles(ByRef C1Zip As C1ZipFile, ByVal sFilelist() As String)

        Dim iLoop As Integer
        Dim iDepth As Integer

        ' Each path is added at most once per backup, tracked in lZipList. A failure on one file
        ' shows its path and message and the loop moves on to the next file, so one unreadable
        ' file does not stop the backup. An empty list has an upper bound of -1, so the loop body
        ' never runs.
        For iLoop = 0 To sFilelist.GetUpperBound(0)
            Try
                ' iDepth is passed to Entries.Add as its path-level count. Inside the application
                ' folder it equals the number of folders below that folder. With sAppPath C:\App\,
                ' the path C:\App\My Notes\Sub\a.rtf splits into three parts, plus one gives 4,
                ' and minus two below gives 2; C:\App\x.dat gives 2 and then 0.
                If sFilelist(iLoop).ToLower.Contains(sAppPath.ToLower) Then
                    ' If the file contains the base of the application path then assume that this file we want to add is somewhere within the applcation structure, so find out just how deep it is
                    iDepth = sFilelist(iLoop).Substring(sAppPath.Length).Split({"\"c, "/"c}, StringSplitOptions.RemoveEmptyEntries).GetLength(0) + 1
                Else
                    ' The file isn't in part of the application folder structure so add it as close to the roots as possible
                    iDepth = sFilelist(iLoop).Split(IO.Path.DirectorySeparatorChar).GetLength(0) - 1
                End If

                ' For a path outside the application folder, the count is all parts minus one and
                ' then minus two here. D:\Data\Cases\Patients\p.x has five parts, so it gives 4
                ' and then 2, which fits the entry names starting with Cases that the restore
                ' tests for; D:\Data\cases.mdb gives 0. Any value of one or less becomes 0.
                If iDepth > 1 Then
                    iDepth = iDepth - 2
                Else
                    iDepth = 0
                End If

                ' See if we have already added this file
                If lZipList.Contains(sFilelist(iLoop)) = False Then
                    ' Add file
                    C1Zip.Entries.Add(sFilelist(iLoop), iDepth)
                    lZipList.Add(sFilelist(iLoop))
                End If
                ' Progress is reported at positions 0, 10, 20 and so on of this list, so even a
                ' one-file list reports once. Positions of duplicate paths that were skipped still
                ' count toward these steps.
                If IsNothing(fPr) = False Then
                    If (iLoop Mod 10) = 0 Then
                        fPr.UpdateProgress()
                        fPr.Text = "Backing up files"
                        fPr.Refresh()
                        Application.DoEvents()
                    End If
                End If
            Catch ex As Exception
                Dim sTemp As String = ex.Message
                MsgBox(sFilelist(iLoop) & vbCrLf & sTemp)
            End Try
        Next iLoop

    End Sub

    ''' <summary>
    ''' Restores from an archive the user picks. Each entry name is tested against an ordered chain
    ''' of rules, each gated by a restore checkbox; the first rule that matches sets bSucc and the
    ''' base folder in sSourceDirName, and only a matched entry is extracted. Afterwards the notes
    ''' list, repertory data, settings, fonts, colours, toolbar and tabs of the main window are
    ''' reloaded, whether or not anything was restored.
    ''' </summary>
    Private Sub CmdRestore_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdRestore.Click

        Dim sZipFile As String
        Dim sFile As String
        Dim sTemp As String = ""
        Dim i As Integer
        Dim bIsKey As Boolean
        Dim bSucc As Boolean
        Dim sSourceDirName As String = ""
        Dim bTAFileImport As Boolean
        Dim sShortFile As String
        Dim bV2Backup As Boolean = False
        Dim sOldFilesPath As String = ""

        ' Make sure the backups folder exists
        If IO.Directory.Exists(sAppPath & "Backups\") = False Then IO.Directory.CreateDirectory(sAppPath & "Backups\")

        sZipFile = OpenFile("", "Zip Files (*.zip)|*.zip", GetLocalString("Restore backup"), sAppPath & "Backups\")

        ' No backup selected so leave
        If sZipFile.Length = 0 Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        ' If the picked file no longer exists, no entry is read, but all the reload steps after
        ' this block still run.
        If IO.File.Exists(sZipFile) Then
            Dim C1BackupZip As New C1ZipFile
            C1BackupZip.Open(sZipFile)

            ' The .tmp marker written by every backup from this form marks the newer layout; an
            ' archive with no entry ending in .tmp is read with the older rules in the Else
            ' branch. EndsWith is a method call, so this test is case-sensitive despite Option
            ' Compare Text.
            For i = 0 To C1BackupZip.Entries.Count - 1
                If C1BackupZip.Entries(i).FileName.EndsWith(".tmp") Then bV2Backup = True
            Next i

            If bV2Backup Then
                ' Restore the files from the most recent version of Vision (>=2.0.4)
                For i = 0 To C1BackupZip.Entries.Count - 1
                    sFile = C1BackupZip.Entries(i).FileName
                    ' bSucc is reset for each entry, and each later If bSucc = False block is
                    ' skipped once a rule has matched, so the order of the rules decides which
                    ' folder an entry goes to.
                    bSucc = False

                    ' Restoring the user's data

                    ' Restore Cases
                    If bSucc = False Then
                        bSucc = ChkRCases.CheckState = CheckState.Checked And InStr(1, sFile, ".cdt", CompareMethod.Text) > 0
                        ' In this layout the base folder is only ever sAppPath or sDataBaseFolder;
                        ' the folders below it come from the entry name itself, so files return to
                        ' the paths recorded at backup time.
                        sSourceDirName = sAppPath
                    End If

                    ' User media files
                    If bSucc = False And ChkRMM.CheckState = CheckState.Checked Then
                        ' InStr returns a position, and Or combines the positions bitwise, so the
                        ' result is non-zero exactly when at least one suffix occurs. For example,
                        ' a match at position 12 and none elsewhere gives 12, which passes the <>
                        ' 0 test.
                        bSucc = ((InStr(1, sFile, ".user.jpg", CompareMethod.Text) Or InStr(1, sFile, ".user.bmp", CompareMethod.Text) Or InStr(1, sFile, ".user.dib", CompareMethod.Text) Or InStr(1, sFile, ".user.png", CompareMethod.Text) Or InStr(1, sFile, ".user.png", CompareMethod.Text) Or InStr(1, sFile, ".user.mpg", CompareMethod.Text) Or InStr(1, sFile, ".user.mov", CompareMethod.Text) Or InStr(1, sFile, ".user.avi", CompareMethod.Text) Or InStr(1, sFile, ".user.wav", CompareMethod.Text) Or InStr(1, sFile, ".user.mp3", CompareMethod.Text)) <> 0)
                        sSourceDirName = sAppPath
                        ' Repertory media files
                        If bSucc = False Then
                            ' Repertory media are recognised by media/r written with a forward
                            ' slash; the Text comparison also lets Media/r1.jpg match.
                            bSucc = InStr(1, sFile, "media/r", CompareMethod.Text) <> 0
                            sSourceDirName = sAppPath
                        End If
                    End If

                    ' Patients and visits
                    If bSucc = False Then
                        ' The four visit-database rules come before the notes and config rules in
                        ' this layout. With the visits box ticked, an entry such as
                        ' Cases/Patients/x.rtf is therefore claimed here and not by the .rtf notes
                        ' rule.
                        bSucc = ChkRCasesVisits.CheckState = CheckState.Checked And InStr(1, sFile, "cases.mdb", CompareMethod.Text) > 0
                        If bSucc Then sSourceDirName = sDataBaseFolder
                    End If

                    If bSucc = False Then
                        bSucc = ChkRCasesVisits.CheckState = CheckState.Checked And sFile.IndexOf("RepChart") > -1
                        If bSucc Then sSourceDirName = sDataBaseFolder
                    End If

                    If bSucc = False Then
                        bSucc = ChkRCasesVisits.CheckState = CheckState.Checked And sFile.IndexOf("CaseImage") > -1
                        If bSucc Then sSourceDirName = sDataBaseFolder
                    End If

                    If bSucc = False Then
                        ' IndexOf is case-sensitive and must find Cases at position 0, so only
                        ' entries whose names start with that exact word match; RepChart and
                        ' CaseImage above may appear anywhere in the name.
                        bSucc = ChkRCasesVisits.CheckState = CheckState.Checked And sFile.IndexOf("Cases") = 0
                        If bSucc Then sSourceDirName = sDataBaseFolder
                    End If

                    ' My Notes
                    If bSucc = False Then
                        bSucc = ChkRNotes.CheckState = CheckState.Checked And InStr(1, sFile, ".rtf", CompareMethod.Text) > 0
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    ' Index files
                    If bSucc = False Then
                        bSucc = ChkRNotes.CheckState = CheckState.Checked And InStr(1, sFile, ".brn", CompareMethod.Text) > 0
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    ' Notes index files 
                    If bSucc = False Then
                        bSucc = ChkRNotes.CheckState = CheckState.Checked And InStr(1, sFile, "MyIndex", CompareMethod.Text) > 0
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    ' Keynotes
                    If bSucc = False Then
                        bSucc = ChkRKeynotes.CheckState = CheckState.Checked And InStr(1, sFile, ".user." & sKeyExt, CompareMethod.Text) > 0
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    ' Relationships
                    If bSucc = False Then
                        bSucc = ChkRRelationships.CheckState = CheckState.Checked And InStr(1, sFile, ".user." & sRelExt, CompareMethod.Text) > 0
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    ' My Repertory
                    If bSucc = False Then
                        ' bTAFileImport stays True for the rest of the restore once any wcx entry
                        ' has matched, and after the loop it triggers the rebuild of the bin
                        ' files.
                        bSucc = ChkRRepertory.CheckState = CheckState.Checked And InStr(1, sFile, "00038.wcx", CompareMethod.Text) > 0
                        If bSucc Then
                            sSourceDirName = sAppPath
                            If bSucc And sFile.ToLower.IndexOf("00038.wcx") > -1 Then
                                bTAFileImport = True
                            End If
                        End If
                    End If

                    If bSucc = False Then
                        bSucc = ChkRRepertory.CheckState = CheckState.Checked And InStr(1, sFile, "00038.bin", CompareMethod.Text) > 0
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    ' Synonyms, Connections, Links, Book orders etc.
                    If bSucc = False Then
                        ' Any .dat not claimed earlier lands here. As a result, remedies.dat and
                        ' author.dat reach the repertory-changes rules below only when the
                        ' synonyms box is unticked.
                        bSucc = ChkRSynonyms.CheckState = CheckState.Checked And InStr(1, sFile, ".dat", CompareMethod.Text) > 0
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    ' Config files
                    If bSucc = False Then
                        bSucc = ChkRConfig.Checked And InStr(1, sFile, ".ini", CompareMethod.Text) > 0
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    ' Config files
                    If bSucc = False Then
                        bSucc = ChkRConfig.Checked And InStr(1, sFile, ".dta", CompareMethod.Text) > 0
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    ' Network case settings file
                    If bSucc = False Then
                        ' A matched cases.xml entry is still never extracted in this layout,
                        ' because the extraction step below skips it; the database location
                        ' already set on this machine is kept.
                        bSucc = ChkRConfig.Checked And InStr(1, sFile, "cases.xml", CompareMethod.Text) > 0
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    ' Visions settings db
                    If bSucc = False Then
                        bSucc = ChkRConfig.Checked And InStr(1, sFile, "VisionSettings.mdb", CompareMethod.Text) > 0
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    ' User changes to Repertory
                    If bSucc = False Then
                        bSucc = ChkRRepChanges.Checked And sFile.ToLower.IndexOf(".user.b") > -1
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    If bSucc = False Then
                        bSucc = ChkRRepChanges.Checked And sFile.ToLower.IndexOf("users") > -1
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    If bSucc = False Then
                        bSucc = ChkRRepChanges.Checked And sFile.ToLower.IndexOf("remedies.dat") > -1
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    If bSucc = False Then
                        bSucc = ChkRRepChanges.Checked And sFile.ToLower.IndexOf("author.dat") > -1
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    If bSucc = False Then
                        ' The .1 and .2 rules match those two characters anywhere in the lowercase
                        ' name. For example, Index/MyIndex.1 reaches them only when the notes box
                        ' is unticked, since the MyIndex rule above would otherwise claim it
                        ' first.
                        bSucc = ChkRRepChanges.Checked And sFile.ToLower.IndexOf(".1") > -1
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    If bSucc = False Then
                        bSucc = ChkRRepChanges.Checked And sFile.ToLower.IndexOf(".2") > -1
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    ' My Book Orders
                    If bSucc = False Then
                        bSucc = ChkRNotes.CheckState = CheckState.Checked And InStr(1, sFile, ".brn", CompareMethod.Text) > 0
                        If bSucc Then sSourceDirName = sAppPath
                    End If

                    ' In this layout, as in the older layout below, a failing entry shows a
                    ' warning per file.
                    Try
                        If bSucc Then

                            ' Restore the cases to the default location
                            If sFile.Contains(".cdt") = True Then
                                ' A rooted entry, or one directly in a folder named Cases
                                ' (compared ignoring case), goes below sDataBaseFolder with its
                                ' Cases folder kept, so Cases/a.cdt lands in the database Cases
                                ' folder. Any other entry goes below the application's Cases
                                ' folder: a.cdt gives Cases\a.cdt there, and x/y/a.cdt gives
                                ' Cases\x\y\a.cdt.
                                If IO.Path.IsPathRooted(sFile) = True OrElse IO.Path.GetDirectoryName(sFile) = "Cases" Then
                                    ' Write to the case image db location only

                                    Dim sDest As String = GetExtractPath(sDataBaseFolder, sFile)
                                    If IO.Directory.Exists(sDataBaseFolder & "Cases\") = False Then IO.Directory.CreateDirectory(sDataBaseFolder & "Cases\")
                                    C1BackupZip.Entries.Extract(sFile, sDest)
                                Else
                                    ' Write to the case image db location and GalroVex root folder (old cases folder)

                                    Dim sDest As String = GetExtractPath(sAppPath & "Cases\", sFile)
                                    If IO.Directory.Exists(IO.Path.GetDirectoryName(sDest)) = False Then IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sDest))
                                    C1BackupZip.Entries.Extract(sFile, sDest)
                                End If
                            Else
                                ' Extract everything else from the backup
                                If sFile.ToLower.Contains("cases.xml") = True Then
                                    ' Skip this extraction

                                ElseIf sFile.ToLower.Contains("visionsettings.mdb") = True Then
                                    ' Process the Jet database 'Vision' table
                                    Dim sDest As String = GetExtractPath(sSourceDirName, sFile.Replace(".mdb", "1.mdb"))
                                    ' The settings database is extracted beside the live one under
                                    ' the same name with 1 inserted before .mdb, and its table is
                                    ' then merged row by row into the open settings connection
                                    ' instead of replacing the file. Any earlier copy with that
                                    ' name is deleted first.
                                    If IO.File.Exists(sDest) Then IO.File.Delete(sDest)

                                    C1BackupZip.Entries.Extract(sFile, sDest)

                                    ' Open source and destination connections
                                    Dim sConnStr As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};", sDest)
                                    Dim sourceConn As OleDbConnection = New OleDbConnection(sConnStr)

                                    ' The source connection is closed in Finally, so the extracted
                                    ' file is released even when the merge throws; the exception
                                    ' then reaches the outer Catch and shows the per-file warning.
                                    Try
                                        sourceConn.Open()

                                        ' Import the table
                                        TransferAndUpdateJetTable(sourceConn, oledbSettings, "Vision")
                                    Finally
                                        sourceConn.Close()
                                        sourceConn.Dispose()
                                    End Try

                                ElseIf IO.Path.GetDirectoryName(sSourceDirName & sFile).Contains("Cases\Patients") Then
                                    ' GetDirectoryName turns the forward slashes of the entry into
                                    ' backslashes, so an entry Cases/Patients/p1.dat under
                                    ' D:\Data\ yields D:\Data\Cases\Patients and matches this
                                    ' branch. The Contains test is case-sensitive.
                                    Dim sDest As String = GetExtractPath(sSourceDirName, sFile)
                                    If IO.Directory.Exists(sSourceDirName) = False Then IO.Directory.CreateDirectory(sSourceDirName)

                                    Dim s As String = IO.Path.GetDirectoryName(sDest)

                                    ' Make sure the directory exists
                                    If IO.Directory.Exists(s) = False Then IO.Directory.CreateDirectory(s)

                                    C1BackupZip.Entries.Extract(sFile, sDest)
                                ElseIf IO.Path.GetDirectoryName(sSourceDirName & sFile).Contains("CaseImages") Then
                                    Dim sDest As String = GetExtractPath(sSourceDirName, sFile)
                                    If IO.Directory.Exists(sSourceDirName) = False Then IO.Directory.CreateDirectory(sSourceDirName)

                                    Dim s As String = IO.Path.GetDirectoryName(sDest)

                                    ' Make sure the directory exists
                                    If IO.Directory.Exists(s) = False Then IO.Directory.CreateDirectory(s)

                                    C1BackupZip.Entries.Extract(sFile, sDest)
                                ElseIf sFile.ToLower.Contains("cases.mdb") Then
                                    Dim sDest As String = GetExtractPath(sSourceDirName, sFile)
                                    If IO.Directory.Exists(sSourceDirName) = False Then IO.Directory.CreateDirectory(sSourceDirName)

                                    Dim s As String = IO.Path.GetDirectoryName(sDest)

                                    ' Make sure the directory exists
                                    If IO.Directory.Exists(s) = False Then IO.Directory.CreateDirectory(s)

                                    C1BackupZip.Entries.Extract(sFile, sDest)

                                ElseIf sFile.ToLower.Contains("turboactivate") = False Then
                                    ' Every other matched entry is extracted below its base
                                    ' folder, except names containing turboactivate, which fall
                                    ' through all branches and are left in the archive.
                                    Dim sDest As String = GetExtractPath(sSourceDirName, sFile)
                                    ' Only an entry whose whole name is dravirio.ini, with no
                                    ' folder, matches here. The Save folder value is read before
                                    ' Extract replaces the file, so it reflects the settings in
                                    ' place before the restore.
                                    If String.Compare(sFile.ToLower, "dravirio.ini") = 0 Then
                                        sTemp = GetStringValue("Expert", "Save folder", "")
                                        bIsKey = True
                                    End If

                                    If IO.Directory.Exists(sSourceDirName) = False Then IO.Directory.CreateDirectory(sSourceDirName)

                                    Dim s As String = IO.Path.GetDirectoryName(sDest)

                                    ' Make sure the directory exists
                                    If IO.Directory.Exists(s) = False Then IO.Directory.CreateDirectory(s)

                                    C1BackupZip.Entries.Extract(sFile, sDest)
                                End If
                            End If
                        End If

                    Catch ex As Exception
                        sShortFile = ex.Message
                        ' The warning shows only the file-name part of the entry, followed by the
                        ' exception message and, when present, the inner exception's message.
                        If IsNothing(ex.InnerException) = False Then sShortFile = sShortFile & vbCrLf & ex.InnerException.Message
                        MsgBox(GetLocalString("Warning - unable to restore") & " " & IO.Path.GetFileName(sFile) & vbCrLf & sShortFile)
                    End Try
                Next i
            Else
                ' Restore the files from older versions of Vision (<2.0.0 to 2.0.3)
                For i = 0 To C1BackupZip.Entries.Count - 1

                    sFile = C1BackupZip.Entries(i).FileName

                    bSucc = False

                    ' Restoring the user's data

                    ' Restore Cases
                    If bSucc = False Then
                        ' In this layout each rule names a fixed target folder and the entry's own
                        ' path is appended to it; for example, a matched .rtf goes below My Notes.
                        ' sSourceDirName is assigned even when a rule fails, but it is only used
                        ' after a match, and the next rule overwrites it anyway.
                        bSucc = ChkRCases.CheckState = CheckState.Checked And InStr(1, sFile, ".cdt", CompareMethod.Text) > 0
                        sSourceDirName = sAppPath & "Cases\"
                    End If

                    ' User media files
                    If bSucc = False And ChkRMM.CheckState = CheckState.Checked Then
                        bSucc = ((InStr(1, sFile, ".user.jpg", CompareMethod.Text) Or InStr(1, sFile, ".user.bmp", CompareMethod.Text) Or InStr(1, sFile, ".user.dib", CompareMethod.Text) Or InStr(1, sFile, ".user.png", CompareMethod.Text) Or InStr(1, sFile, ".user.png", CompareMethod.Text) Or InStr(1, sFile, ".user.mpg", CompareMethod.Text) Or InStr(1, sFile, ".user.mov", CompareMethod.Text) Or InStr(1, sFile, ".user.avi", CompareMethod.Text) Or InStr(1, sFile, ".user.wav", CompareMethod.Text) Or InStr(1, sFile, ".user.mp3", CompareMethod.Text)) <> 0)
                        sSourceDirName = sAppPath & "Media\"
                    End If

                    ' My Notes
                    If bSucc = False Then
                        bSucc = ChkRNotes.CheckState = CheckState.Checked And InStr(1, sFile, ".rtf", CompareMethod.Text) > 0
                        sSourceDirName = sAppPath & "My Notes\"
                    End If

                    ' Index files
                    If bSucc = False Then
                        bSucc = ChkRNotes.CheckState = CheckState.Checked And InStr(1, sFile, ".brn", CompareMethod.Text) > 0
                        sSourceDirName = sAppPath & "Data\Notes\"
                    End If

                    ' Notes index files 
                    If bSucc = False Then
                        bSucc = ChkRNotes.CheckState = CheckState.Checked And InStr(1, sFile, "MyIndex", CompareMethod.Text) > 0
                        sSourceDirName = sAppPath & "My Notes\"
                    End If

                    ' Keynotes
                    If bSucc = False Then
                        bSucc = ChkRKeynotes.CheckState = CheckState.Checked And InStr(1, sFile, ".user." & sKeyExt, CompareMethod.Text) > 0
                        sSourceDirName = sAppPath & "My KeyNotes\"
                    End If

                    ' Relationships
                    If bSucc = False Then
                        bSucc = ChkRRelationships.CheckState = CheckState.Checked And InStr(1, sFile, ".user." & sRelExt, CompareMethod.Text) > 0
                        sSourceDirName = sAppPath & "Relate\"
                    End If

                    ' My Repertory
                    If bSucc = False Then
                        bSucc = ChkRRepertory.CheckState = CheckState.Checked And InStr(1, sFile, "00038.wcx", CompareMethod.Text) > 0
                        sSourceDirName = sAppPath & "Data\"
                        If bSucc And sFile.ToLower.IndexOf("00038.wcx") > -1 Then
                            bTAFileImport = True
                        End If
                    End If

                    If bSucc = False Then
                        bSucc = ChkRRepertory.CheckState = CheckState.Checked And InStr(1, sFile, "00038.bin", CompareMethod.Text) > 0
                        sSourceDirName = sAppPath & "Data\"
                    End If

                    ' Synonyms, Connections, Links, Book orders etc.
                    If bSucc = False Then
                        bSucc = ChkRSynonyms.CheckState = CheckState.Checked And InStr(1, sFile, ".dat", CompareMethod.Text) > 0
                        sSourceDirName = sAppPath
                    End If

                    ' Patients and visits
                    If bSucc = False Then
                        ' Here the visit-database rules come after the notes, keynote,
                        ' relationship, repertory and .dat rules, the reverse of the newer layout,
                        ' so the same entry can land in a different folder depending on which
                        ' layout the archive uses.
                        bSucc = ChkRCasesVisits.CheckState = CheckState.Checked And InStr(1, sFile, "cases.mdb", CompareMethod.Text) > 0
                        sSourceDirName = sDataBaseFolder
                    End If

                    If bSucc = False Then
                        bSucc = ChkRCasesVisits.CheckState = CheckState.Checked And sFile.IndexOf("RepChart") > -1
                        ' RepChart entries go to the database CaseImages folder and CaseImage
                        ' entries go to the application's Cases folder. A CaseImage entry whose
                        ' name begins with Tmp and a separator therefore lands in Cases\Tmp, where
                        ' the step after this loop moves it.
                        sSourceDirName = sDataBaseFolder & "CaseImages\"
                    End If

                    If bSucc = False Then
                        bSucc = ChkRCasesVisits.CheckState = CheckState.Checked And sFile.IndexOf("CaseImage") > -1
                        sSourceDirName = sAppPath & "Cases\"
                    End If

                    If bSucc = False Then
                        bSucc = ChkRCasesVisits.CheckState = CheckState.Checked And sFile.IndexOf("Cases") = 0
                        sSourceDirName = sAppPath & "Cases\"
                    End If

                    ' Config files
                    If bSucc = False Then
                        bSucc = ChkRConfig.Checked And InStr(1, sFile, ".ini", CompareMethod.Text) > 0
                        sSourceDirName = sAppPath
                    End If

                    ' Config files
                    If bSucc = False Then
                        bSucc = ChkRConfig.Checked And InStr(1, sFile, ".dta", CompareMethod.Text) > 0
                        sSourceDirName = sAppPath
                    End If

                    ' Network case settings file
                    If bSucc = False Then
                        bSucc = ChkRConfig.Checked And InStr(1, sFile, "cases.xml", CompareMethod.Text) > 0
                        sSourceDirName = sAppPath
                    End If

                    ' Visions settings db
                    If bSucc = False Then
                        bSucc = ChkRConfig.Checked And InStr(1, sFile, "VisionSettings.mdb", CompareMethod.Text) > 0
                        sSourceDirName = sAppPath
                    End If

                    ' User changes to Repertory
                    If bSucc = False Then
                        bSucc = ChkRRepChanges.Checked And sFile.ToLower.IndexOf(".user.b") > -1
                        sSourceDirName = sAppPath & "Data\"
                    End If

                    If bSucc = False Then
                        bSucc = ChkRRepChanges.Checked And sFile.ToLower.IndexOf("users") > -1
                        sSourceDirName = sAppPath & "User\"
                    End If

                    If bSucc = False Then
                        bSucc = ChkRRepChanges.Checked And sFile.ToLower.IndexOf("remedies.dat") > -1
                        sSourceDirName = sAppPath & "User\"
                    End If

                    If bSucc = False Then
                        bSucc = ChkRRepChanges.Checked And sFile.ToLower.IndexOf("author.dat") > -1
                        sSourceDirName = sAppPath & "User\"
                    End If

                    If bSucc = False Then
                        bSucc = ChkRRepChanges.Checked And sFile.ToLower.IndexOf(".1") > -1
                        sSourceDirName = sAppPath & "Index\"
                    End If

                    If bSucc = False Then
                        bSucc = ChkRRepChanges.Checked And sFile.ToLower.IndexOf(".2") > -1
                        sSourceDirName = sAppPath & "Index\"
                    End If

                    If bSucc = False Then
                        bSucc = ChkRNotes.CheckState = CheckState.Checked And InStr(1, sFile, ".brn", CompareMethod.Text) > 0
                        sSourceDirName = sAppPath & "Data\Notes\"
                    End If

                    Try
                        If bSucc Then

                            ' Restore the cases to the default location
                            If IO.Path.GetExtension(sFile) = ".cdt" = True Then
                                ' The = test on GetExtension ignores case. Rooted entries and
                                ' entries directly in Cases are flattened to their file name in
                                ' the application's Cases folder, while any other folder path is
                                ' kept below that folder.
                                If IO.Path.IsPathRooted(sFile) = True OrElse IO.Path.GetDirectoryName(sFile) = "Cases" Then
                                    ' Write to the cases folder only

                                    If IO.Directory.Exists(sAppPath & "Cases\") = False Then IO.Directory.CreateDirectory(sAppPath & "Cases\")
                                    C1BackupZip.Entries.Extract(sFile, sAppPath & "Cases\" & IO.Path.GetFileName(sFile))
                                Else
                                    ' Write to the GalroVex root folder (old cases folder)

                                    Dim sDest As String = GetExtractPath(sAppPath & "Cases\", sFile)
                                    If IO.Directory.Exists(IO.Path.GetDirectoryName(sDest)) = False Then IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sDest))
                                    C1BackupZip.Entries.Extract(sFile, sDest)
                                End If
                            Else
                                ' Extract everything else from the backup
                                Dim sDest As String = GetExtractPath(sSourceDirName, sFile)
                                If String.Compare(sFile.ToLower, "dravirio.ini") = 0 Then
                                    sTemp = GetStringValue("Expert", "Save folder", "")
                                    bIsKey = True
                                End If

                                If IO.Directory.Exists(sSourceDirName) = False Then IO.Directory.CreateDirectory(sSourceDirName)

                                Dim s As String = IO.Path.GetDirectoryName(sDest)

                                ' Make sure the directory exists
                                If IO.Directory.Exists(s) = False Then IO.Directory.CreateDirectory(s)

                                If sFile.ToLower.Contains("turboactivate") = False Then
                                    C1BackupZip.Entries.Extract(sFile, sDest)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        sShortFile = ex.Message
                        If IsNothing(ex.InnerException) = False Then sShortFile = sShortFile & vbCrLf & ex.InnerException.Message
                        MsgBox(GetLocalString("Warning - unable to restore") & " " & IO.Path.GetFileName(sFile) & vbCrLf & sShortFile)
                    End Try

                Next i

                ' Move cases images to the right folder 
                Try
                    If IO.Directory.Exists(sAppPath & "Cases\Tmp\") = True Then

                        Dim entries As String() = IO.Directory.GetFiles(sAppPath & "Cases\Tmp\", "*.*")
                        For Each file As String In entries
                            ' For example, C:\App\Cases\Tmp\CaseImage12.jpg is copied to
                            ' C:\App\Cases\12.jpg. File.Copy without overwrite throws when the
                            ' target exists, which is why the target is deleted first. The
                            ' Contains test is case-sensitive, and files that fail it are deleted
                            ' below without being copied.
                            If file.Contains("Cases\Tmp\CaseImage") Then
                                ' Case images must be moved to the folder specified during Set up
                                If IO.File.Exists(file.Replace("Cases\Tmp\CaseImage", "Cases\")) Then IO.File.Delete(file.Replace("Cases\Tmp\CaseImage", "Cases\"))
                                IO.File.Copy(file, file.Replace("Cases\Tmp\CaseImage", "Cases\"))
                            End If
                        Next

                        ' Every case image is copied before any file is deleted. An exception jumps to the
                        ' empty Catch and leaves Cases\Tmp in place.
                        For Each file As String In entries
                            IO.File.Delete(file)
                        Next

                        IO.Directory.Delete(sAppPath & "Cases\Tmp\", True)
                    End If


                Catch ex As Exception

                End Try
            End If
        End If

        ' The notes list is rebuilt from disk after every restore, whichever boxes were ticked.
        ' Only My Notes and one level of subfolders are read, and names that start with ~ or have
        ' an empty base name, such as .rtf, are skipped.
        If IO.Directory.Exists(sAppPath & "My Notes\") = False Then IO.Directory.CreateDirectory(sAppPath & "My Notes\")
        Dim asFiles() As String = IO.Directory.GetFiles(sAppPath & "My Notes\", "*.rtf")
        Dim lsFiles As List(Of String) = New List(Of String)
        For Each sNote As String In asFiles
            If IO.Path.GetFileName(sNote).StartsWith("~") Then Continue For
            If IO.Path.GetFileNameWithoutExtension(sAppPath & "My Notes\" & sNote).Length = 0 Then Continue For
            lsFiles.Add(sNote)
        Next
        Dim sSubDir As String
        For Each sfolder As String In IO.Directory.GetDirectories(sAppPath & "My Notes\")
            asFiles = IO.Directory.GetFiles(sfolder & "\", "*.rtf")
            For Each sNote As String In asFiles
                If IO.Path.GetFileName(sNote).StartsWith("~") Then Continue For
                If IO.Path.GetFileNameWithoutExtension(sfolder & "\" & sNote).Length = 0 Then Continue For
                lsFiles.Add(sNote)
            Next
        Next

        Dim sFileName As String
        Dim se As MyNoteBook
        ' g_asBook is cleared and refilled, so notes that are no longer on disk drop out of the
        ' list. Notes in a Readme folder are left out, matched ignoring case under Option Compare
        ' Text.
        g_asBook.Clear()
        For i = 0 To lsFiles.Count - 1
            sFileName = IO.Path.GetFileNameWithoutExtension(lsFiles.Item(i))
            ' The folder name is what remains after the "My Notes" prefix with its separators
            ' removed. "C:\App\My Notes\Sub" gives "\Sub" and then "Sub". Files directly in My
            ' Notes get an empty folder.
            sSubDir = IO.Path.GetDirectoryName(lsFiles.Item(i)).Remove(0, (sAppPath & "My Notes").Length)
            If sSubDir.Length > 0 Then sSubDir = sSubDir.Replace("\", "").Replace("/", "")

            If sSubDir <> "Readme" And Len(lsFiles.Item(i)) > 0 Then
                se = New MyNoteBook
                se.SFile = sFileName
                se.SFolder = sSubDir
                If g_asBook.IndexOf(se) = -1 Then g_asBook.Add(se)
            End If
        Next i

        ' LoadMyNotes and SaveMyNotesFiles both run after g_asBook has been rebuilt, so they work
        ' on the restored list.
        fDRAVIRIO.LoadMyNotes()

        SaveMyNotesFiles()

        If ChkRRepertory.CheckState = CheckState.Checked Then
            ' File.Delete does not throw for a missing file, so these deletes work whether or not
            ' the bin files were restored. The wcx files are still on disk while UpgradeWCX runs,
            ' and they are removed only after it returns.
            If bTAFileImport Then
                ' Delete the bin files and re-sort from WCX
                IO.File.Delete(sAppPath & "Data\SYM00038.bin")
                IO.File.Delete(sAppPath & "Data\SDL00038.bin")

                UpgradeWCX(38)

                IO.File.Delete(sAppPath & "Data\sym00038.wcx")
                IO.File.Delete(sAppPath & "Data\sdl00038.wcx")
            End If
            ' The chapter is reloaded only when it is the one currently loaded, whether or not a
            ' wcx file was part of the restore.
            If nLoadedChapter = 38 Then fDRAVIRIO.LoadData(nLoadedChapter)
        End If

        ' The registry value gets a trailing backslash so it can be compared with the Save folder
        ' setting, which is written just below as the application's Cases folder ending in one.
        sTemp = GetRegistryKeyValue("Vision", "")

        If sTemp.EndsWith("\") = False Then sTemp = sTemp & "\"

        SaveDir = sAppPath & "Cases\"
        WriteSettingsFile("Expert", "Save folder", SaveDir)

        ' Going to check here if the DB needs to be realigned if the paths have change, for example restoring backups after a move from 32bit to 64bit
        If ChkRCasesVisits.Checked Then

            ' Read the save folder setting from dravirio.ini
            Dim sSaveFolder As String = GetStringValue("Expert", "Save folder", "")

            ' The comparison ignores case. RealignVisitDB runs on sDataBaseFolder only when the
            ' visits box is ticked and the registry path differs from the Save folder value
            ' written just above.
            If String.Compare(sTemp, sSaveFolder, True) <> 0 Then
                ' Looks like the folder has changed (restored to a 64bit OS or a user or transferring data to a new computer or an upgraded version of windows)
                MessageBox.Show(GetLocalString("Updating your Cases database to reflect location changes."))

                RealignVisitDB(sDataBaseFolder)
            End If
        End If

        Cursor.Current = Cursors.Arrow

        ' This extra message appears only when case restoring was ticked, before the general
        ' Finished message at the end.
        If ChkRCases.Checked = True Then
            MsgBox(GetLocalString("Vision has completed restoring the files you requested. All case repertorisations restored have been saved into the default folder"))
        End If

        ' These reloads run after every restore, so settings, themes and colour files extracted
        ' from the archive take effect before the fonts and colours below are applied to the main
        ' window.
        LoadThemes()
        LoadIniFileSettings()
        FrmDRAVIRIOMain.ReColourDisplay(False)
        LoadDNBMColours()

        ' SaveDir is assigned again after the settings reload, so the save folder is the
        ' application's Cases folder whatever that reload left in it.
        SaveDir = sAppPath & "Cases\"

        ' Reload My Library and My Multimedia
        ReadRepOrder(Nothing)
        ReadMMOrder(Nothing)

        ' Reload my repertory
        fDRAVIRIO.TreeView1.Nodes.Clear()
        fDRAVIRIO.LoadBooks(1, False)

        ' Reload fonts
        Dim Style As FontStyle
        ' Style starts as Regular, which is zero, and each flag is added at most once. Because the
        ' flags are distinct bits, + gives the same value as Or; for example, bold and italic give
        ' 1 + 2 = 3.
        If fntStd(15).Bold Then Style = Style + FontStyle.Bold
        If fntStd(15).Italic Then Style = Style + FontStyle.Italic
        If fntStd(15).Underline Then Style = Style + FontStyle.Underline

        fDRAVIRIO.TreeView1.Font = New Font(fntStd(15).Name, fntStd(15).Size, Style)
        fDRAVIRIO.TreeView2.Font = New Font(fntStd(15).Name, fntStd(15).Size, Style)
        fDRAVIRIO.TreeView3.Font = New Font(fntStd(15).Name, fntStd(15).Size, Style)
        fDRAVIRIO.TreeView4.Font = New Font(fntStd(15).Name, fntStd(15).Size, Style)
        fDRAVIRIO.TreeView5.Font = New Font(fntStd(15).Name, fntStd(15).Size, Style)
        fDRAVIRIO.TreeView6.Font = New Font(fntStd(15).Name, fntStd(15).Size, Style)
        fDRAVIRIO.TvwMMSearch.Font = New Font(fntStd(15).Name, fntStd(15).Size, Style)

        fDRAVIRIO.TreeView1.ForeColor = fntStd(15).Colour
        fDRAVIRIO.TreeView2.ForeColor = fntStd(15).Colour
        fDRAVIRIO.TreeView3.ForeColor = fntStd(15).Colour
        fDRAVIRIO.TreeView4.ForeColor = fntStd(15).Colour
        fDRAVIRIO.TreeView5.ForeColor = fntStd(15).Colour
        fDRAVIRIO.TreeView6.ForeColor = fntStd(15).Colour
        fDRAVIRIO.TvwMMSearch.ForeColor = fntStd(15).Colour


        ' Reload background colour
        Select Case nTabCtlIndex
            ' Tab indexes 1 to 4 map to fntPane entries 0 to 3; any other value leaves the
            ' background colour unchanged.
            Case 1
                fDRAVIRIO.PicDisplay.BackColor = fntPane(0)
            Case 2
                fDRAVIRIO.PicDisplay.BackColor = fntPane(1)
            Case 3
                fDRAVIRIO.PicDisplay.BackColor = fntPane(2)
            Case 4
                fDRAVIRIO.PicDisplay.BackColor = fntPane(3)
        End Select

        fDRAVIRIO.PicDisplay.Refresh()

        If fDRAVIRIO.PicWizard.Visible Then fDRAVIRIO.PicWizard.Refresh()

        ' Reload toolbar buttons
        RebuildToolbar(fDRAVIRIO.ToolStrip2)

        ' Reload tab buttons
        RebuildTabControl(fDRAVIRIO.TabControl2)
        fDRAVIRIO.TabControl2.Refresh()

        ReloadLastPosition(fDRAVIRIO)

        MessageBox.Show(GetLocalString("Finished"))

    End Sub

    ''' <summary>
    ''' Merges every row of tableName from sourceConn into the same table on destConn, keyed on the
    ''' Section Name and Key Name columns. A row whose key pair already exists has its other columns
    ''' overwritten, and any other row is inserted with all its columns. Both tables must share
    ''' these column names. A connection that arrives closed is opened here and left open for the
    ''' caller.
    ''' </summary>
    Private Sub TransferAndUpdateJetTable(ByVal sourceConn As OleDbConnection, ByVal destConn As OleDbConnection, ByVal tableName As String)

        ' Open the connections if necessary.
        If sourceConn.State <> ConnectionState.Open Then sourceConn.Open()
        If destConn.State <> ConnectionState.Open Then destConn.Open()

        ' Create a command to select all rows from the source table.
        Dim sourceCmd As OleDbCommand = New OleDbCommand(String.Format("SELECT * FROM [{0}]", tableName), sourceConn)

        ' Execute the command to get a data reader.
        Using reader As OleDbDataReader = sourceCmd.ExecuteReader()

            ' Get the schema of the source table to determine columns
            Dim schemaTable As DataTable = reader.GetSchemaTable()
            ' Column names are taken from the reader's schema in source order, and the UPDATE and
            ' INSERT texts and their parameters below are built from this one list.
            Dim columns = New List(Of String)

            For Each row As DataRow In schemaTable.Rows
                columns.Add(row.Item("ColumnName").ToString())
            Next row

            ' Loop through the source table rows and check if they exist in the destination database
            Do While reader.Read()

                ' Get the values of "Section Name" and "Key Name" columns
                Dim sectionName = reader("Section Name")
                Dim keyName = reader("Key Name")

                ' Check if the row already exists in the destination table
                Dim checkCmd As OleDbCommand = New OleDbCommand(String.Format("SELECT COUNT(*) FROM [{0}] WHERE [Section Name] = ? AND [Key Name] = ?", tableName), destConn)
                ' OLE DB matches ? markers by position, not by name, so the section value must be
                ' added before the key value, in the order of the WHERE clause. A key that is
                ' DBNull never compares equal with =, so such a row counts as missing and is
                ' inserted.
                checkCmd.Parameters.AddWithValue("?", sectionName)
                checkCmd.Parameters.AddWithValue("?", keyName)

                ' ExecuteScalar returns the count as an object, and CInt converts it before the
                ' comparison.
                Dim rowExists As Boolean = CInt(checkCmd.ExecuteScalar()) > 0

                If rowExists Then

                    ' Update the existing row in the destination table with the data from the source row
                    Dim updateCmd As OleDbCommand = New OleDbCommand(String.Format("UPDATE [{0}] SET {1} WHERE [Section Name] = ? AND [Key Name] = ?",
                                                                                   tableName,
                                                                                   String.Join(", ", columns.Where(Function(c) c <> "Section Name" And c <> "Key Name").Select(Function(c) String.Format("[{0}] = ?", c)))), destConn)

                    ' With the columns Section Name, Key Name and Value, the text becomes UPDATE
                    ' [t] SET [Value] = ? WHERE [Section Name] = ? AND [Key Name] = ?, and the
                    ' parameters follow as Value, section, key, the same order this loop and the
                    ' two lines after it use.
                    For Each column In columns.Where(Function(c) c <> "Section Name" And c <> "Key Name")
                        updateCmd.Parameters.AddWithValue("?", reader(column))
                    Next

                    updateCmd.Parameters.AddWithValue("?", sectionName)
                    updateCmd.Parameters.AddWithValue("?", keyName)

                    ' Execute the update command.
                    updateCmd.ExecuteNonQuery()
                Else

                    ' Insert a new row into the destination table containing the data from the row in the source that doesn't currently exist in the destination table
                    Dim insertCmd As OleDbCommand = New OleDbCommand(String.Format("INSERT INTO [{0}] ({1}) VALUES ({2})",
                                                                                    tableName,
                                                                                    String.Join(", ", columns.Select(Function(c) String.Format("[{0}]", c))),
                                                                                    String.Join(", ", columns.Select(Function(c) "?"))), destConn)

                    ' The INSERT lists every column with one marker each, in the order of columns,
                    ' and this loop fills the markers in that same order.
                    For Each column In columns
                        insertCmd.Parameters.AddWithValue("?", reader(column))
                    Next

                    ' Execute the insert command.
                    insertCmd.ExecuteNonQuery()
                End If
            Loop
        End Using

    End Sub

    ''' <summary>
    ''' Returns the full path for an archive entry below sBaseFolder and throws IOException when it
    ''' would resolve outside that folder; the restore's Catch shows this as a per-file warning.
    ''' With the base C:\App\, Cases/a.cdt gives C:\App\Cases\a.cdt, while ..\x.ini resolves to
    ''' C:\x.ini and is refused. The check adds a separator to the base but the result joins
    ''' sBaseFolder as passed, so the base must already end in one.
    ''' </summary>
    Private Function GetExtractPath(ByVal sBaseFolder As String, ByVal sEntryName As String) As String
        ' Resolve the entry name below the folder and make sure it stays inside it
        Dim sRoot As String = IO.Path.GetFullPath(If(String.IsNullOrEmpty(sBaseFolder), ".", sBaseFolder)).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        If IO.Path.GetFullPath(sRoot & sEntryName).StartsWith(sRoot, StringComparison.OrdinalIgnoreCase) = False Then
            Throw New IO.IOException(sEntryName & " is outside " & sRoot)
        End If
        Return IO.Path.GetFullPath(sBaseFolder & sEntryName)
    End Function

    ''' <summary>
    ''' Saves the current size under Backup.W and Backup.H, which the Load handler reads back with
    ''' defaults when they are missing.
    ''' </summary>
    Private Sub FrmBackup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ptBackupRestoreSize = Me.Size
        WriteSettingsFile("Settings", "Backup.W", ptBackupRestoreSize.Width.ToString)
        WriteSettingsFile("Settings", "Backup.H", ptBackupRestoreSize.Height.ToString)
    End Sub

    Private Sub FrmBackup_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        '   check the key
        Select Case KeyCode
            ' The help file path is wrapped in Chr(34) quotes so that a path with spaces reaches
            ' hh.exe as a single argument.
            Case System.Windows.Forms.Keys.F1
                ' Show help
                Dim X1 As Double = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
        End Select
    End Sub

    ''' <summary>
    ''' Restores the saved size, falling back to 450 by 338 scaled by nDPIx, and localises the
    ''' captions. SetBounds with BoundsSpecified.Size leaves the location alone. The visits backup
    ''' box is disabled and unticked when sDataBaseFolder holds no cases.mdb.
    ''' </summary>
    Private Sub FrmBackup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load

        ptBackupRestoreSize.Width = GetSngValue("Settings", "Backup.W", 450 * nDPIx)
        ptBackupRestoreSize.Height = GetSngValue("Settings", "Backup.H", 338 * nDPIx)

        SetLocalText(Me)

        Dim bUseVisitDatabase As Boolean = IO.File.Exists(sDataBaseFolder & "\cases.mdb")
        ChkCasesVisits.Enabled = bUseVisitDatabase

        If bUseVisitDatabase = False Then ChkCasesVisits.CheckState = CheckState.Unchecked

        Me.SetBounds(0, 0, ptBackupRestoreSize.Width, ptBackupRestoreSize.Height, BoundsSpecified.Size)
    End Sub

    ''' <summary>
    ''' Draws a black line across the full client width at half its height, using integer division;
    ''' for example, a 300-pixel-high client area gives y = 150.
    ''' </summary>
    Private Sub FrmBackup_Paint(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        eventArgs.Graphics.DrawLine(Pens.Black, 0, Me.ClientRectangle.Height \ 2, Me.ClientRectangle.Width, Me.ClientRectangle.Height \ 2)
    End Sub

    ''' <summary>
    ''' Recursively adds files matching sFilter under sPath to sFileList, skipping any path that
    ''' contains windows in any case. This folder's files are listed first and then each subfolder
    ''' is searched, always with *.cdt below the first level. An exception in one subfolder is
    ''' swallowed, so only that branch is lost, but an exception from GetDirectories on sPath itself
    ''' goes to the caller.
    ''' </summary>
    Public Sub LoadFiles(ByVal sPath As String, ByVal sFilter As String, ByRef sFileList As List(Of String))

        If sPath.ToLower.Contains("windows") = True Then Exit Sub

        Dim sSubFolders As String() = IO.Directory.GetDirectories(sPath)
        Dim iLoop As Integer
        Dim sFiles() As String
        Dim i As Integer
        Dim sFolder As String
        Dim sExt As String
        Dim sFilenamePart As String
        Dim sSplitChar As String

        ' Both branches collect this folder's files in the same way; the only difference is that
        ' the Else branch then recurses into the subfolders.
        If sSubFolders.GetUpperBound(0) = -1 Then

            ' No subfolders so just get the files
            If IsNothing(fPr) = False Then fPr.UpdateProgress()

            sFiles = IO.Directory.GetFiles(sPath, sFilter)
            If sFiles.GetLongLength(0) > 0 Then
                ' Build an array of files first 
                sSplitChar = IO.Path.DirectorySeparatorChar

                For Each sFile As String In sFiles
                    ' When a path is already in aCheckFiles, i counts up from 1 until the name
                    ' built with (i) is not in the list, and that built name is what both lists
                    ' receive.
                    If aCheckFiles.IndexOf(sFile) > -1 Then
                        ' This file is already in the list so create a non clashing filename so we don't lose data due to duplicates.
                        sFolder = IO.Path.GetDirectoryName(sFile)
                        sExt = IO.Path.GetExtension(sFile)
                        sFilenamePart = IO.Path.GetFileNameWithoutExtension(sFile)

                        ' Find a non clashing name
                        i = 1
                        Do While aCheckFiles.IndexOf(sFolder & sSplitChar & sFilenamePart & "(" & i.ToString & ")" & sSplitChar & sExt) > -1
                            i = i + 1
                        Loop
                        sFile = sFolder & sSplitChar & sFilenamePart & "(" & i.ToString & ")" & sSplitChar & sExt
                    End If
                    sFileList.Add(sFile)
                    aCheckFiles.Add(sFile)
                Next
            End If
        Else

            ' There are subfolders so process those first - by getting the folders and getting the files contained in those subfolders 
            If IsNothing(fPr) = False Then fPr.UpdateProgress()

            sFiles = IO.Directory.GetFiles(sPath, sFilter)
            If sFiles.GetLongLength(0) > 0 Then
                ' Build an array of files first - starting with those located in this folder
                sSplitChar = IO.Path.DirectorySeparatorChar

                For Each sFile As String In sFiles
                    If aCheckFiles.IndexOf(sFile) > -1 Then
                        ' This file is already in the list so create a non clashing filename so we don't lose data due to duplicates.
                        sFolder = IO.Path.GetDirectoryName(sFile)
                        sExt = IO.Path.GetExtension(sFile)
                        sFilenamePart = IO.Path.GetFileNameWithoutExtension(sFile)

                        ' Find a non clashing name
                        i = 1
                        Do While aCheckFiles.IndexOf(sFolder & sSplitChar & sFilenamePart & "(" & i.ToString & ")" & sSplitChar & sExt) > -1
                            i = i + 1
                        Loop
                        sFile = sFolder & sSplitChar & sFilenamePart & "(" & i.ToString & ")" & sSplitChar & sExt
                    End If
                    sFileList.Add(sFile)
                    aCheckFiles.Add(sFile)
                Next
            End If

            ' Each subfolder gets its own Try, so a folder that cannot be read, such as one
            ' without access, drops only its own branch of the tree.
            For iLoop = 0 To sSubFolders.GetUpperBound(0)
                Try
                    ' Get cases in each subfolder
                    LoadFiles(sSubFolders(iLoop), "*.cdt", sFileList)
                Catch
                End Try
            Next iLoop

        End If
    End Sub

    ''' <summary>
    ''' Moves the visits database and its case files from sfrom to sto, then records sto as the
    ''' database path. Names are appended to sfrom directly, so it must end in a backslash; sto gets
    ''' one added. The move runs only when the two paths differ ignoring case. The settings at the
    ''' end are written either way, unless a missing destination drive returns early, and ifr must
    ''' already hold the Cases.xml reader.
    ''' </summary>
    Public Sub MovePVFiles(ByVal sfrom As String, ByVal sto As String, ByVal bV2 As Boolean)

        If String.Compare(sfrom, sto, True) <> 0 Then

            ' When bV2 is False, a destination equal to this literal default folder is replaced by
            ' sAppPath.
            If sto = "C:\GalroVex\" And bV2 = False Then sto = sAppPath

            If IO.Directory.Exists(IO.Path.GetPathRoot(sto)) = False Then
                MessageBox.Show(GetLocalString("Unable to connect to your Patients and Visits database.") & vbCrLf & sDataBaseFolder & vbCrLf & GetLocalString("Check the path is valid and connected."))
                Exit Sub
            End If

            If sto.EndsWith("\") = False Then sto = sto & "\"

            If IO.File.Exists(sfrom & "cases.mdb") Then
                ' The user has selected a database
                If IO.File.Exists(sto & "cases.mdb") Then
                    ' An existing cases.mdb at the destination is kept by renaming it to Cases
                    ' plus the date as yyyyMMdd with .mdb. An earlier rename from the same day is
                    ' deleted first, because File.Move throws when the target exists.
                    If IO.File.Exists(sto & "Cases" & Today.ToString("yyyyMMdd") & ".mdb") Then IO.File.Delete(sto & "Cases" & Today.ToString("yyyyMMdd") & ".mdb")
                    IO.File.Move(sto & "cases.mdb", sto & "Cases" & Today.ToString("yyyyMMdd") & ".mdb")
                End If

                If IO.Directory.Exists(sto) Then
                    IO.File.Copy(sfrom & "cases.mdb", sto & "cases.mdb")
                End If
            End If

            If IO.Directory.Exists(sto & "Cases") = False Then IO.Directory.CreateDirectory(sto & "Cases")
            ' bToEmpty is taken after the Cases folder is ensured and before any image is copied
            ' into it, so it records whether the destination held no files beforehand. Case files
            ' are moved in below only when it is True.
            Dim bToEmpty As Boolean = IO.Directory.GetFiles(sto & "Cases").GetLength(0) = 0

            If IO.Directory.Exists(sto & "Cases") And IO.Directory.Exists(sfrom & "Cases") Then
                Dim asFiles() As String
                Dim i As Integer

                ' Images in the source Cases folder are copied, not moved, and only jpg, dib and
                ' bmp files are handled. A same-named target is deleted first because File.Copy
                ' will not overwrite.
                asFiles = IO.Directory.GetFiles(sfrom & "Cases", "*.jpg")
                For i = 0 To asFiles.GetUpperBound(0)
                    If IO.File.Exists(sto & "Cases\" & IO.Path.GetFileName(asFiles(i))) Then IO.File.Delete(sto & "Cases\" & IO.Path.GetFileName(asFiles(i)))
                    IO.File.Copy(asFiles(i), sto & "Cases\" & IO.Path.GetFileName(asFiles(i)))
                Next i

                asFiles = IO.Directory.GetFiles(sfrom & "Cases", "*.dib")
                For i = 0 To asFiles.GetUpperBound(0)
                    If IO.File.Exists(sto & "Cases\" & IO.Path.GetFileName(asFiles(i))) Then IO.File.Delete(sto & "Cases\" & IO.Path.GetFileName(asFiles(i)))
                    IO.File.Copy(asFiles(i), sto & "Cases\" & IO.Path.GetFileName(asFiles(i)))
                Next i

                asFiles = IO.Directory.GetFiles(sfrom & "Cases", "*.bmp")
                For i = 0 To asFiles.GetUpperBound(0)
                    If IO.File.Exists(sto & "Cases\" & IO.Path.GetFileName(asFiles(i))) Then IO.File.Delete(sto & "Cases\" & IO.Path.GetFileName(asFiles(i)))
                    IO.File.Copy(asFiles(i), sto & "Cases\" & IO.Path.GetFileName(asFiles(i)))
                Next i
            End If

            ' Transfer the jpgs here
            If IO.Directory.Exists(sto & "\CaseImages\") = False Then
                ' The destination CaseImages folder is created only when the source has files.
                ' When the source folder is missing, the GetFiles call below throws and the empty
                ' Catch skips the move.
                If IO.Directory.Exists(sfrom & "CaseImages\") = True Then
                    If IO.Directory.GetFiles(sfrom & "CaseImages\").GetLength(0) > 0 Then
                        IO.Directory.CreateDirectory(sto & "\CaseImages\")
                    End If
                End If
            End If

            ' Files
            Try
                ' Move CaseImages to the destination folder
                Dim entries As String() = IO.Directory.GetFiles(sfrom & "CaseImages\")
                ' A failed move stops the loop, and the empty Catch hides the error. The Finally
                ' then removes the source CaseImages folder only when no files are left in it, so
                ' any images that were not moved stay at the source.
                For Each file As String In entries
                    IO.File.Move(file, sto & "CaseImages\" & IO.Path.GetFileName(file))
                Next
            Catch ex As Exception

            Finally
                ' Check source for CaseImages folder and delete it as long as it is empty
                If IO.Directory.Exists(sfrom & "CaseImages\") = True AndAlso IO.Directory.GetFiles(sfrom & "CaseImages\").GetLength(0) = 0 Then
                    ' Delete the CaseImages folder
                    IO.Directory.Delete(sfrom & "CaseImages\")
                End If
            End Try

            ' Transfer any cases here too 
            If bToEmpty Then
                ' Case files are moved, not copied, with same-named targets deleted first because
                ' File.Move throws on an existing file. The source Cases folder is removed
                ' afterwards only if it ends up empty.
                If IO.Directory.Exists(sfrom & "Cases\") Then
                    If IO.Directory.GetFiles(sfrom & "Cases\").GetLength(0) > 0 Then

                        Try
                            IO.Directory.CreateDirectory(sto & "\Cases\")

                            ' Files
                            Dim entries As String() = IO.Directory.GetFiles(sfrom & "Cases\")
                            For Each file As String In entries
                                If IO.File.Exists(sto & "Cases\" & IO.Path.GetFileName(file)) Then IO.File.Delete(sto & "Cases\" & IO.Path.GetFileName(file))
                                IO.File.Move(file, sto & "Cases\" & IO.Path.GetFileName(file))
                            Next
                        Catch ex As Exception

                        Finally
                            ' Source Cases dir
                            ' Check source for Cases folder and delete it as long as it is empty
                            If IO.Directory.Exists(sfrom & "Cases\") = True AndAlso IO.Directory.GetFiles(sfrom & "Cases\").GetLength(0) = 0 Then
                                ' Delete the Cases folder
                                IO.Directory.Delete(sfrom & "Cases\")
                            End If
                        End Try
                    End If
                End If
            End If

            ' RealignVisitDB runs on the destination only when the two paths differed and a move
            ' was attempted.
            RealignVisitDB(sto)
        End If

        ' These lines run even when sfrom and sto match. The path stored in Cases.xml is sto as it
        ' stands, which ends in a backslash only if the move branch added one or the caller passed
        ' one, while sDataBaseFolder always gets one below.
        ifr.SetIniValue("Settings", "Database Path", sto)
        ifr.XmlDoc.Save(sAppPath & "Cases.xml")
        sDataBaseFolder = sto

        If sDataBaseFolder.EndsWith("\") = False Then sDataBaseFolder = sDataBaseFolder & "\"
        ' The Save folder setting points at the database folder's Cases subfolder, while SaveDir
        ' is set to the application's Cases folder.
        WriteSettingsFile("Expert", "Save folder", sDataBaseFolder & "Cases\")
        SaveDir = sAppPath & "Cases\"
    End Sub

    ''' <summary>
    ''' Returns the database folder stored under Settings, Database Path in Cases.xml. It falls back
    ''' to sAppPath when the file has no sections, no settings section, no such key, an empty value,
    ''' or a value equal to the application folder ignoring case. The reader is left in ifr for
    ''' MovePVFiles. If reading throws, the message is shown and an empty string is returned.
    ''' </summary>
    Public Function LoadNetworkXMLSettings() As String

        ' Load the network location of our data
        Dim sCasePath As String = ""

        Try
            ifr = New IniFileReader(ApplicationFolder & "Cases.xml")
            Dim bValid As Boolean = ifr.AllSections.Count > 0

            ' Each test runs only if the previous one passed, so a missing section or key never
            ' reaches GetIniValue.
            If bValid Then bValid = ifr.AllSections.Contains("settings")
            If bValid Then bValid = ifr.AllKeysInSection("settings").Contains("database path")
            If bValid Then bValid = ifr.GetIniValue("Settings", "Database Path").Length > 0
            If bValid Then bValid = String.Compare(ifr.GetIniValue("Settings", "Database Path"), ApplicationFolder, True) <> 0

            If bValid = False Then
                sCasePath = sAppPath
            Else
                ' Network
                sCasePath = ifr.GetIniValue("Settings", "Database Path")
            End If
        Catch ex As Exception
            ' Something has gone wrong trying to extract the database path from Cases.xml
            MessageBox.Show(ex.Message)
        Finally
            If IsNothing(sCasePath) Then sCasePath = ""
        End Try

        Return sCasePath
    End Function

End Class
