' Saves the exclusion lists and the materia medica search order as files in the application
' folder, reads caption text from database column names, and reads single symptom records from
' chapter data files. Each list is a module-level string list. A Read routine clears and refills
' it, and a Write routine saves it. Reads prefer the binary .dta file of length-prefixed strings
' and fall back to a text .dat file with one entry per line. Writes produce only .dta, and delete
' both forms when the list is empty. GetRepertory seeks to a fixed-size record in a per-chapter
' SYM file, rebuilds its order reference, cleans its rubric text and reads the numeric fields that
' follow it.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports C1.C1Zip
Imports System.Reflection
Imports PVS.MediaPlayer
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports OxyPlot.Series

Partial Module modMain

    ''' <summary>
    ''' Saves asMMSrchBook in list order to MMSrchOrder.dta as length-prefixed strings, then saves
    ''' the search exclusions through WriteMMSrchExcl, so one call stores both. An empty list still
    ''' produces an empty file rather than deleting it.
    ''' </summary>
    Public Sub WriteMMSrchOrder()
        Dim i As Integer
        Dim bFile As FileStream
        Dim bReader As BinaryWriter

        Try
            ' FileMode.Create truncates any earlier file, so entries no longer in the list
            ' disappear from disk.
            bFile = New FileStream(sAppPath & "MMSrchOrder.dta", FileMode.Create)
            bReader = New BinaryWriter(bFile, fEncU)

            For i = 0 To asMMSrchBook.Count - 1
                bReader.Write(asMMSrchBook(i))
            Next

            bReader.Close()
            bFile.Close()
            ' This runs only when the order was written without error, so a failure above also
            ' skips saving the exclusions.
            WriteMMSrchExcl()

        Catch ex As Exception
            MsgBox(ex.Message, 0, "WriteMMSrchOrder")
        Finally
            ' These closes cover the error path, and the inner Try discards any error raised by
            ' closing a stream that is already closed.
            Try
                If bReader IsNot Nothing Then bReader.Close()
                If bFile IsNot Nothing Then bFile.Close()
            Catch
            End Try

        End Try

    End Sub

    ''' <summary>
    ''' The list is cleared first, so when neither file exists it ends up empty instead of keeping
    ''' earlier entries.
    ''' </summary>
    Public Sub ReadRepExcl()
        'reads repertory exclusions to new list and marks if found
        '-----------------------------------------------------------
        Dim iFileNum As Integer
        Dim bFile As FileStream
        Dim bReader As BinaryReader

        Try
            asRepExcl.Clear()
            ' The binary .dta form takes priority, and the text .dat form is read only when no
            ' .dta file exists.
            If IO.File.Exists(sAppPath & "RepExcl.dta") Then
                bFile = New FileStream(sAppPath & "repExcl.dta", FileMode.Open)
                bReader = New BinaryReader(bFile, fEncU)

                ' Reading continues until the position reaches the stream length, and each
                ' ReadString consumes one length-prefixed entry in the format WriteRepExcl
                ' produces.
                While bReader.BaseStream.Position < bReader.BaseStream.Length
                    asRepExcl.Add(bReader.ReadString())
                End While

                bReader.Close()
                bFile.Close()
            ElseIf IO.File.Exists(sAppPath & "RepExcl.dat") Then
                iFileNum = FreeFile()
                FileOpen(iFileNum, sAppPath & "RepExcl.dat", OpenMode.Input)

                ' Each text line becomes one entry, read in order up to end of file.
                While Not EOF(iFileNum)
                    asRepExcl.Add(LineInput(iFileNum))
                End While
            End If
        Catch ex As Exception
            MsgBox(ex.Message, 0, "ReadRepExcl")
        Finally
            If bReader IsNot Nothing Then bReader.Close()
            If bFile IsNot Nothing Then bFile.Close()
            ' iFileNum stays 0 unless the text branch ran, so only a file number that was actually
            ' opened gets closed.
            If iFileNum > 0 Then
                FileClose(iFileNum)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern as ReadRepExcl, for asMMExcl and the MMExcl files.
    ''' </summary>
    Public Sub ReadMMExcl()
        '--- reads materia medica exclusions to new list
        '-----------------------------------------------------------

        Dim iFileNum As Integer
        Dim bFile As FileStream
        Dim bReader As BinaryReader

        Try

            asMMExcl.Clear()
            If IO.File.Exists(sAppPath & "MMExcl.dta") Then
                bFile = New FileStream(sAppPath & "MMExcl.dta", FileMode.Open)
                bReader = New BinaryReader(bFile, fEncU)

                While bReader.BaseStream.Position < bReader.BaseStream.Length
                    asMMExcl.Add(bReader.ReadString())
                End While

                bReader.Close()
                bFile.Close()
            ElseIf IO.File.Exists(sAppPath & "MMExcl.dat") Then
                iFileNum = FreeFile()
                FileOpen(iFileNum, sAppPath & "MMExcl.dat", OpenMode.Input)

                While Not EOF(iFileNum)
                    asMMExcl.Add(LineInput(iFileNum))
                End While

                FileClose(iFileNum)
            Else
                ' Leaving here still runs the Finally block, which finds nothing open.
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message, 0, "ReadMMExcl")
        Finally
            If bReader IsNot Nothing Then bReader.Close()
            If bFile IsNot Nothing Then bFile.Close()
            If iFileNum > 0 Then
                FileClose(iFileNum)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' An empty list removes both file forms, so the next ReadRepExcl returns an empty list.
    ''' Otherwise only .dta is written, and ReadRepExcl prefers it over any .dat that remains.
    ''' </summary>
    Public Sub WriteRepExcl()
        'writes repertory exclusions to a text file
        '-----------------------------------------------------------
        Dim i As Integer
        Dim bFile As FileStream
        Dim bReader As BinaryWriter

        Try
            If asRepExcl.Count = 0 Then
                'if file exists delete it
                If IO.File.Exists(sAppPath & "RepExcl.dta") Then
                    File.Delete(sAppPath & "RepExcl.dta")
                End If
                If IO.File.Exists(sAppPath & "RepExcl.dat") Then
                    File.Delete(sAppPath & "RepExcl.dat")
                End If
            Else
                ' FileMode.Create replaces the previous contents, so the file holds exactly the
                ' current list.
                bFile = New FileStream(sAppPath & "RepExcl.dta", FileMode.Create)
                bReader = New BinaryWriter(bFile, fEncU)
                For i = 0 To asRepExcl.Count - 1
                    bReader.Write(asRepExcl(i))
                Next

                bReader.Close()
                bFile.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, 0, "WriteRepExcl")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors WriteRepExcl for asMMExcl: an empty list deletes both MMExcl files, otherwise the
    ''' whole list is rewritten to MMExcl.dta.
    ''' </summary>
    Public Sub WriteMMExcl()
        'writes materia medica exclusions to a text file
        '-----------------------------------------------------------
        Dim i As Integer
        Dim bFile As FileStream
        Dim bReader As BinaryWriter
        Try
            If asMMExcl.Count = 0 Then
                'if filr exists delete it
                If IO.File.Exists(sAppPath & "MMExcl.dta") Then
                    File.Delete(sAppPath & "MMExcl.dta")
                End If
                If IO.File.Exists(sAppPath & "MMExcl.dat") Then
                    File.Delete(sAppPath & "MMExcl.dat")
                End If
            Else
                bFile = New FileStream(sAppPath & "MMExcl.dta", FileMode.Create)
                bReader = New BinaryWriter(bFile, fEncU)
                For i = 0 To asMMExcl.Count - 1
                    bReader.Write(asMMExcl(i))
                Next

                bReader.Close()
                bFile.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, 0, "WriteMMExcl")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Loads asMMSrchExcl, the list that WriteMMSrchExcl saves, using the same .dta-first,
    ''' .dat-fallback order.
    ''' </summary>
    Public Sub ReadMMSrchExcl()
        'reads materia medica exclusions to new list
        '-----------------------------------------------------------

        Dim iFileNum As Integer
        Dim bFile As FileStream
        Dim bReader As BinaryReader
        Try
            asMMSrchExcl.Clear()
            If IO.File.Exists(sAppPath & "MMSrchExcl.dta") Then
                bFile = New FileStream(sAppPath & "MMSrchExcl.dta", FileMode.Open)
                bReader = New BinaryReader(bFile, fEncU)
                While bReader.BaseStream.Position < bReader.BaseStream.Length
                    asMMSrchExcl.Add(bReader.ReadString())
                End While

                bReader.Close()
                bFile.Close()
            ElseIf IO.File.Exists(sAppPath & "MMSrchExcl.dat") Then
                iFileNum = FreeFile()
                FileOpen(iFileNum, sAppPath & "MMSrchExcl.dat", OpenMode.Input)

                While Not EOF(iFileNum)
                    asMMSrchExcl.Add(LineInput(iFileNum))
                End While

                FileClose(iFileNum)
            Else
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message, 0, "ReadMMSrchExcl")
        Finally
            If bReader IsNot Nothing Then bReader.Close()
            If bFile IsNot Nothing Then bFile.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Called directly and also at the end of WriteMMSrchOrder. An empty asMMSrchExcl deletes both
    ''' MMSrchExcl files, so ReadMMSrchExcl then returns an empty list.
    ''' </summary>
    Public Sub WriteMMSrchExcl()
        'writes materia medica exclusions to a text file
        '-----------------------------------------------------------
        Dim i As Integer
        Dim bFile As FileStream
        Dim bReader As BinaryWriter

        Try
            If asMMSrchExcl.Count = 0 Then
                'if file exists delete it
                If IO.File.Exists(sAppPath & "MMSrchExcl.dta") Then
                    File.Delete(sAppPath & "MMSrchExcl.dta")
                End If
                If IO.File.Exists(sAppPath & "MMSrchExcl.dat") Then
                    File.Delete(sAppPath & "MMSrchExcl.dat")
                End If
            Else
                bFile = New FileStream(sAppPath & "MMSrchExcl.dta", FileMode.Create)
                bReader = New BinaryWriter(bFile, fEncU)
                For i = 0 To asMMSrchExcl.Count - 1
                    bReader.Write(asMMSrchExcl(i))
                Next

                bReader.Close()
                bFile.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, 0, "WriteMMSrchExcl")
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Captions come from column names, not row data. Each table's columns are laid out per
    ''' language, and nLangNum selects which column name becomes the caption. A fixed low column is
    ''' used when the computed index is past the last column. OledbCommand1 and OledbDataAdapter1
    ''' are module fields reused for every table, and the old adapter is disposed before a new one
    ''' replaces it. There is no Try, so a failing query raises to the caller.
    ''' </summary>
    Public Sub LoadInternationalStr()
        '------------------------- Classification Text -------------------------------
        Dim dt As Data.DataTable = New Data.DataTable()
        OledbCommand1 = New OleDbCommand("SELECT * FROM Classifications;", OledbConnection1)
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        If nLangNum < dt.Columns.Count Then
            ' There is one column per language, starting at index 1. nLangNum 2 picks column 2,
            ' while in a three-column table nLangNum 3 falls back to column 1.
            sClassText = dt.Columns.Item(nLangNum).ColumnName
        Else
            sClassText = dt.Columns.Item(1).ColumnName
        End If
        dt.Dispose()

        '------------------------- Chapter Text -------------------------------
        dt = New Data.DataTable()
        OledbDataAdapter1.Dispose()
        OledbCommand1 = New OleDbCommand("SELECT * FROM Chapters;", OledbConnection1)
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        ' The chapter caption always comes from column 3, whatever nLangNum is.
        sChapterName = dt.Columns.Item(3).ColumnName
        dt.Dispose()
        '---------------------- State Descriptions Text --------------------------------
        dt = New Data.DataTable()
        OledbDataAdapter1.Dispose()
        OledbCommand1 = New OleDbCommand("SELECT * FROM States;", OledbConnection1)
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        ' States has two columns per language, the type at 2n-1 and the description at 2n. For
        ' nLangNum 2 these are columns 3 and 4, with fallbacks to columns 1 and 2.
        If nLangNum * 2 - 1 < dt.Columns.Count Then
            sStateTypeText = dt.Columns.Item(nLangNum * 2 - 1).ColumnName
        Else
            sStateTypeText = dt.Columns.Item(1).ColumnName
        End If
        If nLangNum * 2 < dt.Columns.Count Then
            sDescription = dt.Columns.Item(nLangNum * 2).ColumnName
        Else
            sDescription = dt.Columns.Item(2).ColumnName
        End If
        dt.Dispose()

        '---------------------- Family Text --------------------------------
        dt = New Data.DataTable()
        OledbDataAdapter1.Dispose()
        OledbCommand1 = New OleDbCommand("SELECT * FROM Families;", OledbConnection1)
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        If nLangNum < dt.Columns.Count Then
            sFamilyText = dt.Columns.Item(nLangNum).ColumnName
        Else
            sFamilyText = dt.Columns.Item(1).ColumnName
        End If
        dt.Dispose()
        '------------------------- Family Themes Text -------------------------------
        dt = New Data.DataTable
        OledbDataAdapter1.Dispose()
        OledbCommand1 = New OleDbCommand("SELECT * FROM FamilyThemes;", OledbConnection1)
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        ' FamilyThemes has five columns per language, with the family name at (n-1)*5+1 and the
        ' sensation just after it. For nLangNum 2 these are columns 6 and 7.
        If (nLangNum - 1) * 5 + 1 < dt.Columns.Count Then
            sFamilyName = dt.Columns.Item((nLangNum - 1) * 5 + 1).ColumnName
        Else
            sFamilyName = dt.Columns.Item(1).ColumnName
        End If
        If (nLangNum - 1) * 5 + 2 < dt.Columns.Count Then
            sSensation = dt.Columns.Item((nLangNum - 1) * 5 + 2).ColumnName
        Else
            sSensation = dt.Columns.Item(2).ColumnName
        End If
        dt.Dispose()
        '------------------------- Generals Text -------------------------------
        dt = New Data.DataTable
        OledbDataAdapter1.Dispose()
        OledbCommand1 = New OleDbCommand("SELECT * FROM Generals;", OledbConnection1)
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        If nLangNum < dt.Columns.Count Then
            sGeneralsText = dt.Columns.Item(nLangNum).ColumnName
        Else
            sGeneralsText = dt.Columns.Item(1).ColumnName
        End If
        dt.Dispose()
        '------------------------- Miasm Types Text -------------------------------
        dt = New Data.DataTable
        OledbDataAdapter1.Dispose()
        OledbCommand1 = New OleDbCommand("SELECT * FROM [Miasm Types];", OledbConnection1)
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        If nLangNum < dt.Columns.Count Then
            sMiasmTypeText = dt.Columns.Item(nLangNum).ColumnName
        Else
            sMiasmTypeText = dt.Columns.Item(1).ColumnName
        End If

        dt.Dispose()
        '------------------------- Periods Text -------------------------------
        dt = New Data.DataTable
        OledbDataAdapter1.Dispose()
        OledbCommand1 = New OleDbCommand("SELECT * FROM Period;", OledbConnection1)
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        ' A "Family Code" column shifts the layout one place to the right. With it, nLangNum 2
        ' reads column 4; without it, column 3.
        If dt.Columns.IndexOf("Family Code") > -1 Then
            If (nLangNum - 1) * 2 + 2 < dt.Columns.Count Then
                sPeriodDesc = dt.Columns.Item((nLangNum - 1) * 2 + 2).ColumnName
            Else
                sPeriodDesc = dt.Columns.Item(1).ColumnName
            End If
        Else
            If (nLangNum - 1) * 2 + 1 < dt.Columns.Count Then
                sPeriodDesc = dt.Columns.Item((nLangNum - 1) * 2 + 1).ColumnName
            Else
                sPeriodDesc = dt.Columns.Item(1).ColumnName
            End If
        End If
        dt.Dispose()

        '------------------------- Size Text -------------------------------
        dt = New Data.DataTable
        OledbDataAdapter1.Dispose()
        OledbCommand1 = New OleDbCommand("SELECT * FROM Sizes;", OledbConnection1)
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        If nLangNum < dt.Columns.Count Then
            sSizeTypeText = dt.Columns.Item(nLangNum).ColumnName
        Else
            sSizeTypeText = dt.Columns.Item(1).ColumnName
        End If
        dt.Dispose()

        '------------------------- Sub Class 1 Text -------------------------------
        dt = New Data.DataTable
        OledbDataAdapter1.Dispose()
        OledbCommand1 = New OleDbCommand("SELECT * FROM [Sub Class 1];", OledbConnection1)
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        ' The sub class tables have one extra leading column, so language n sits at column n+1,
        ' and nLangNum 1 reads column 2.
        If nLangNum + 1 < dt.Columns.Count Then
            sSubClass1Name = dt.Columns.Item(nLangNum + 1).ColumnName
        Else
            sSubClass1Name = dt.Columns.Item(1).ColumnName
        End If
        dt.Dispose()

        '------------------------- Sub Class 2 Text -------------------------------
        dt = New Data.DataTable
        OledbDataAdapter1.Dispose()
        OledbCommand1 = New OleDbCommand("SELECT * FROM [Sub Class 2];", OledbConnection1)
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        If nLangNum + 1 < dt.Columns.Count Then
            sSubClass2Name = dt.Columns.Item(nLangNum + 1).ColumnName
        Else
            sSubClass2Name = dt.Columns.Item(1).ColumnName
        End If

        If Not IsNothing(dt) Then
            dt.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Reads record number Index (counted from 1) of chapter nchCode and returns it as a Symptom,
    ''' or Nothing if reading fails. The file is opened before the Try, so a missing .bin file
    ''' raises to the caller rather than returning Nothing.
    ''' </summary>
    Public Function GetRepertory(Index As Long, ByVal nchCode As Integer, ByVal bFilter As Boolean) As Symptom

        '-----------------------------------------------------------------------
        Dim bFile As FileStream
        Dim bReader As BinaryReader
        Dim strHolder As String
        Dim i As Integer
        Dim iCount As Integer
        Dim iForward As Integer
        Dim ipos As Integer
        Dim b As Symptom

        b = New Symptom
        ' A .bnu file is preferred, read with fEncU in 486-byte records; otherwise the .bin file
        ' is read with fEncA in 286-byte records. nRecordLength is a module field, so it keeps the
        ' size of the last file opened. Format pads the code to five digits, so chapter 7 opens
        ' SYM00007.
        If IO.File.Exists(sAppPath & "Data\SYM" & Format(nchCode, "00000") & ".bnu") Then
            bFile = New FileStream(sAppPath & "Data\SYM" & Format(nchCode, "00000") & ".bnu", FileMode.OpenOrCreate, FileAccess.Read)
            bReader = New BinaryReader(bFile, fEncU)
            nRecordLength = 486
        Else
            bFile = New FileStream(sAppPath & "Data\SYM" & Format(nchCode, "00000") & ".bin", FileMode.Open, FileAccess.Read)
            bReader = New BinaryReader(bFile, fEncA)
            nRecordLength = 286
        End If


        Try
            ' Records are fixed size, so record Index starts at (Index-1)*nRecordLength. For
            ' example, Index 3 in a .bnu file starts at byte 972.
            bReader.BaseStream.Position = (Index - 1) * nRecordLength
            bReader.BaseStream.Seek(0, SeekOrigin.Current)
            b.Initialize()
            b.lOrdRef = CLng(bReader.ReadUInt32())

            'this new code replaces the odd internal orderref number with the sequential one, sort of...
            If bFilter Then
                iCount = Index - 1
                While b.lOrdRef Mod 1000000 > Index - 1
                    iCount = iCount - 1
                    bReader.BaseStream.Position = iCount * nRecordLength
                    bReader.BaseStream.Seek(0, SeekOrigin.Current)
                    b.lOrdRef = CLng(bReader.ReadUInt32())
                End While

                While b.lOrdRef Mod 1000000 < Index - 1
                    iCount = iCount + 1
                    bReader.BaseStream.Position = iCount * nRecordLength
                    bReader.BaseStream.Seek(0, SeekOrigin.Current)
                    b.lOrdRef = CLng(bReader.ReadUInt32())
                End While
            End If

            ' The millions part of lOrdRef carries the chapter. When it does not match nchCode,
            ' the value is rebuilt and the low six digits are kept, so a stored 3000012 in chapter
            ' 905 becomes 905000012.
            If Not b.lOrdRef \ 1000000 = nchCode Then
                b.lOrdRef = CLng(nchCode) * 1000000 + b.lOrdRef Mod 1000000
            End If

            strHolder = bReader.ReadString()
            ' Strips the phrase from the rubric, trying each listed capitalisation in turn and
            ' replacing only the first one found.
            If strHolder.ToLower.IndexOf("allgemeine arzneien") > 0 Then

                If strHolder.IndexOf("allgemeine arzneien") > 0 Then
                    strHolder = strHolder.Replace("allgemeine arzneien", "")
                ElseIf strHolder.IndexOf("Allgemeine Arzneien") > 0 Then
                    strHolder = strHolder.Replace("Allgemeine Arzneien", "")
                ElseIf strHolder.IndexOf("allgemeine Arzneien;") > 0 Then
                    strHolder = strHolder.Replace("allgemeine Arzneien;", "")
                ElseIf strHolder.IndexOf("allgemeine Arzneien") > 0 Then
                    strHolder = strHolder.Replace("allgemeine Arzneien", "")
                End If
            End If
            ' When bSuppressForward is set, rubrics in chapters 900 and above lose their "(see
            ' ...)" reference. For example, "Pain (see Head)" becomes "Pain", and a "(see" with no
            ' closing bracket cuts everything from that point on.
            If bSuppressForward And nchCode >= 900 Then
                ipos = strHolder.ToLower.IndexOf("(see")
                If ipos > -1 Then
                    iForward = strHolder.IndexOf(")", ipos)
                    If iForward = -1 Then
                        strHolder = strHolder.Substring(0, ipos).Trim
                    ElseIf strHolder.IndexOf("(", ipos + 1) > -1 And strHolder.IndexOf("(", ipos + 1) < iForward Then
                        If strHolder.IndexOf(")", iForward + 1) > -1 Then 'and m-2 subscripts
                            strHolder = strHolder.Substring(0, ipos).Trim & strHolder.Substring(strHolder.IndexOf(")", iForward + 1) + 1).Trim
                        Else
                            strHolder = strHolder.Substring(0, ipos).Trim
                        End If
                    Else
                        If iForward < strHolder.Length Then
                            strHolder = strHolder.Substring(0, ipos).Trim & strHolder.Substring(iForward + 1).Trim
                        Else
                            strHolder = strHolder.Substring(0, ipos).Trim & strHolder.Substring(iForward).Trim
                        End If
                    End If
                End If
            End If
            ' A fixed-length record can pad the string with Chr(0). InStr is 1-based, so taking
            ' ipos-1 characters keeps exactly the text before the first null.
            ipos = InStr(strHolder, Chr(0), CompareMethod.Text)
            If ipos > 0 Then
                b.strRubric = strHolder.Substring(0, ipos - 1)
            Else
                b.strRubric = strHolder.Trim
            End If
            BreakSymptom(b.strRubric, b.sNode, Nothing, i, nchCode)
            ' Twenty Int32 values follow the rubric string in a fixed order: five fields, eleven
            ' theme slots, then four reference fields. Reading them in any other order would
            ' misalign every field after the change.
            b.iBkPt = bReader.ReadInt32()
            b.iBkSrc = bReader.ReadInt32()
            b.lRemAdd = bReader.ReadInt32()
            b.iNumRem = bReader.ReadInt32()
            b.lCrossRef = bReader.ReadInt32()
            For i = 0 To 10
                b.lthemes(i) = bReader.ReadInt32()
            Next
            b.lAudRef = bReader.ReadInt32()
            b.lBmpRef = bReader.ReadInt32()
            b.lVidRef = bReader.ReadInt32()
            b.isrch = bReader.ReadInt32()
            Return b

        Catch ex As Exception
            ' Any read error, such as a position past the end of the file, yields Nothing rather
            ' than a partly filled Symptom.
            b = Nothing
            Return b
        Finally
            ' Runs on both the normal return and the error return, so the chapter file is never
            ' left open by the reads above.
            bReader.Close()
            bFile.Close()
        End Try

    End Function
End Module
