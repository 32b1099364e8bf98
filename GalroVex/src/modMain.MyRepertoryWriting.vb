' Restores the remembered position in the main repertory tree, writes symptom and remedy arrays to
' binary files, builds display labels that join a chapter name, rubric text and a short book tag,
' and reads and writes string settings in the registry. ReloadLastPosition reads the shared
' sRememberRep string, selects the matching node in fDRAVIRIO.TreeView1 and asks that form to load
' the node's chapter when it differs from nLoadedChapter. TVFindvalue runs a similar two-level
' search keyed on RepData codes. Option Compare Text makes the string = comparisons, InStr and
' Select Case here case-insensitive, while the String.IndexOf calls stay case-sensitive.
Option Compare Text

Imports System.IO
Imports PVS.MediaPlayer
Imports Microsoft.Win32

Partial Module modMain

    ''' <summary>
    ''' sRememberRep may hold "path:listindex:scroll", and booCompressRubric picks whether the list
    ''' position goes to VscrValue(0) or VscrValue(1). Only top-level nodes and their direct
    ''' children are searched, in order, and the first node whose FullPath matches is selected.
    ''' </summary>
    Public Sub ReloadLastPosition(ByVal form As Windows.Forms.Form)
        Dim nNd1, nNd2 As Short
        Dim ParaBkSect() As String

        If booCompressRubric Then
            ' For "X:12:340" the path becomes "X", Listindex 12 and ScrollPosn 340, while "X:12"
            ' sets only Listindex. sRememberRep is overwritten with the bare path, so a later call
            ' finds no colon and leaves the scroll values alone. A path that itself contains a
            ' colon is cut at its first colon.
            If sRememberRep.IndexOf(":") > -1 Then
                ParaBkSect = sRememberRep.Split(":")
                sRememberRep = ParaBkSect(0)
                If ParaBkSect.GetUpperBound(0) >= 1 Then VscrValue(0).Listindex = ParaBkSect(1)
                If ParaBkSect.GetUpperBound(0) >= 2 Then VscrValue(0).ScrollPosn = ParaBkSect(2)
            End If

            ' Each top-level node is compared before its children, so a matching parent is chosen
            ' over any child.
            For nNd1 = 0 To fDRAVIRIO.TreeView1.GetNodeCount(False) - 1
                ' Any exception while testing a top-level node ends the whole search and leaves
                ' the result to the fallback after the loop.
                Try
                    If fDRAVIRIO.TreeView1.Nodes(nNd1).FullPath = sRememberRep Then
                        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(nNd1)
                        ' LoadDisplay runs only when the node's chapter differs from the loaded
                        ' one, so moving within the same chapter does not reload the display.
                        If nLoadedChapter <> CType(fDRAVIRIO.TreeView1.SelectedNode.Tag, RepData).ChapterCode Then
                            fDRAVIRIO.LoadDisplay(CType(fDRAVIRIO.TreeView1.SelectedNode.Tag, RepData).ChapterCode)
                        End If
                        Exit For
                    End If
                Catch ex As Exception
                    Exit For
                End Try
                '
                For nNd2 = 0 To fDRAVIRIO.TreeView1.Nodes(nNd1).GetNodeCount(False) - 1
                    ' With three children and a match at index 1, nNd2 stays 1, which is below the
                    ' count 3 and ends the outer loop; with no match nNd2 finishes at 3 and the
                    ' search moves to the next top-level node.
                    If fDRAVIRIO.TreeView1.Nodes(nNd1).Nodes(nNd2).FullPath = sRememberRep Then
                        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(nNd1).Nodes(nNd2)
                        If nLoadedChapter <> CType(fDRAVIRIO.TreeView1.SelectedNode.Tag, RepData).ChapterCode Then
                            fDRAVIRIO.LoadDisplay(CType(fDRAVIRIO.TreeView1.SelectedNode.Tag, RepData).ChapterCode)
                        End If
                        ' Exit For here leaves only the inner loop; the outer loop stops on the
                        ' inner-loop index test that follows.
                        Exit For
                    End If
                Next nNd2
                '
                If nNd2 < fDRAVIRIO.TreeView1.Nodes(nNd1).GetNodeCount(False) Then Exit For
            Next nNd1
            ' When nothing was selected, the first child of the first top-level node is used; if
            ' that node has no children, FirstNode is Nothing and the selection stays empty.
            If IsNothing(fDRAVIRIO.TreeView1.SelectedNode) Then fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(0).FirstNode
        Else
            ' Same parsing as above, but the positions go to VscrValue(1).
            If InStr(sRememberRep, ":") > 0 Then
                ParaBkSect = sRememberRep.Split(":")
                sRememberRep = ParaBkSect(0)
                If ParaBkSect.GetUpperBound(0) >= 1 Then VscrValue(1).Listindex = ParaBkSect(1)
                If ParaBkSect.GetUpperBound(0) >= 2 Then VscrValue(1).ScrollPosn = ParaBkSect(2)
            End If

            ' Same two-level search with no Try guard and no fallback, so an unmatched path leaves
            ' the current selection unchanged.
            For nNd1 = 0 To fDRAVIRIO.TreeView1.GetNodeCount(False) - 1
                If fDRAVIRIO.TreeView1.Nodes(nNd1).FullPath = sRememberRep Then
                    fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(nNd1)
                    If nLoadedChapter <> CType(fDRAVIRIO.TreeView1.SelectedNode.Tag, RepData).ChapterCode Then
                        fDRAVIRIO.LoadDisplay(CType(fDRAVIRIO.TreeView1.SelectedNode.Tag, RepData).ChapterCode)
                    End If
                    Exit For
                End If
                '
                For nNd2 = 0 To fDRAVIRIO.TreeView1.Nodes(nNd1).GetNodeCount(False) - 1
                    If fDRAVIRIO.TreeView1.Nodes(nNd1).Nodes(nNd2).FullPath = sRememberRep Then
                        fDRAVIRIO.TreeView1.SelectedNode = fDRAVIRIO.TreeView1.Nodes(nNd1).Nodes(nNd2)
                        If nLoadedChapter <> CType(fDRAVIRIO.TreeView1.SelectedNode.Tag, RepData).ChapterCode Then
                            fDRAVIRIO.LoadDisplay(CType(fDRAVIRIO.TreeView1.SelectedNode.Tag, RepData).ChapterCode)
                        End If
                        Exit For
                    End If
                Next nNd2
                '
                If nNd2 < fDRAVIRIO.TreeView1.Nodes(nNd1).GetNodeCount(False) Then Exit For
            Next nNd1
        End If
    End Sub

    ''' <summary>
    ''' Writes one record per element of LRC to SYM plus the book number as five digits, so nBk 7
    ''' gives SYM00007.bin. Each record is an Int32 ordinal reference, then the rubric string, then
    ''' 20 more Int32 values (five reference fields, 11 themes, and four media and search fields),
    ''' which is 84 bytes of integers per record besides the string.
    ''' </summary>
    Public Sub Write38Data(ByVal nBk As Integer, ByRef LRC() As Symptom)
        ' FileMode.Create replaces any existing file, so the seek to the end below lands at
        ' position 0 and the file holds only this call's records.
        Dim fs As New FileStream(sAppPath & "Data\SYM" & Format(nBk, "00000") & ".bin", FileMode.Create)
        Dim bw As New BinaryWriter(fs, fEnc)
        Dim lsNum, j, i As Integer

        ' now write the wanted elements to the file
        ' the F storage should be UNICODE
        bw.BaseStream.Seek(0, SeekOrigin.End)
        Try
            For j = 0 To LRC.GetUpperBound(0)
                Dim lsPos As Long
                i = Convert.ToInt32(LRC(j).lOrdRef)
                ' write the index no and word length
                bw.Write(i)
                ' pad the word to 200 bytes
                Dim sWord As String = Convert.ToString(LRC(j).strRubric)
                ' PadRight and Substring count characters, not bytes, so the string's byte length,
                ' and whether records keep a fixed stride, depend on fEnc encoding every character
                ' to the same number of bytes.
                If sWord.Length < 200 Then
                    sWord = sWord.PadRight(200)
                ElseIf sWord.Length > 200 Then
                    sWord = sWord.Substring(0, 200)
                End If
                lsPos = bw.BaseStream.Position
                ' BinaryWriter.Write(String) puts a 7-bit encoded byte count before the encoded
                ' characters.
                bw.Write(sWord)
                i = Convert.ToInt32(LRC(j).iBkPt)
                bw.Write(i)
                i = Convert.ToInt32(LRC(j).iBkSrc)
                bw.Write(i)
                i = Convert.ToInt32(LRC(j).lRemAdd)
                bw.Write(i)
                i = Convert.ToInt32(LRC(j).iNumRem)
                bw.Write(i)
                i = Convert.ToInt32(LRC(j).lCrossRef)
                bw.Write(i)
                ' lthemes needs at least 11 elements; fewer raise an exception that stops the
                ' loop.
                For lsNum = 0 To 10
                    i = Convert.ToInt32(LRC(j).lthemes(lsNum))
                    bw.Write(i)
                Next lsNum
                ' added refs
                i = Convert.ToInt32(LRC(j).lAudRef)
                bw.Write(i)
                i = Convert.ToInt32(LRC(j).lBmpRef)
                bw.Write(i)
                i = Convert.ToInt32(LRC(j).lVidRef)
                bw.Write(i)
                i = Convert.ToInt32(LRC(j).isrch)
                bw.Write(i)
            Next j
        Catch ex As Exception
            ' Convert.ToInt32 throws on values outside the Int32 range. The catch only reports it,
            ' and records written before the failure stay in the file because the stream is closed
            ' afterwards either way.
            MsgBox("WRITE EXCEPTION: " & vbCr &
               "The information you want to write cannot be " &
               "written in the format requested.")
        End Try
        fs.Close()
    End Sub

    ''' <summary>
    ''' Writes each Drug as two Int32 values, remedy code then source code, into SDL plus the
    ''' five-digit book number, so record j starts at byte j * 8 and three drugs make a 24-byte
    ''' file. The file is recreated on every call.
    ''' </summary>
    Public Sub Write38Rem(ByVal nBk As Integer, ByVal MyRepRemedy() As Drug)
        Dim j, i As Integer
        Dim fs As New FileStream(sAppPath & "Data\SDL" & Format(nBk, "00000") & ".bin", FileMode.Create)
        Dim bw As New BinaryWriter(fs, fEnc)

        ' now write the wanted elements to the file
        ' the F storage should be UNICODE
        bw.BaseStream.Seek(0, SeekOrigin.End)
        Try
            For j = 0 To MyRepRemedy.GetUpperBound(0)
                i = Convert.ToInt32(MyRepRemedy(j).iCodeRem)
                bw.Write(i)
                i = Convert.ToInt32(MyRepRemedy(j).iCodeSrc)
                bw.Write(i)
            Next j
        Catch ex As Exception
            MsgBox("WRITE EXCEPTION: " & vbCr &
               "The information you want to write cannot be " &
               "written in the format requested.")
        End Try
        fs.Close()
    End Sub

    ' the following version is used by AddList2MyRep
    ' check myrep version for same named sub
    Public Function MyRepAddBookChap(ByVal sRubric As Symptom, ByVal dv As System.Data.DataView) As String
        Dim ic As Integer
        ' dv must be sorted on the chapter-code column for Find to work. The chapter code is
        ' lOrdRef without its six low decimal digits, so 18012345 \ 1000000 = 18.
        ic = dv.Find(sRubric.lOrdRef \ 1000000)
        ' No chapter row: an ordinal of 0 is labelled as a localized combination, and any other
        ' ordinal returns the bare rubric.
        If ic = -1 Then
            If sRubric.lOrdRef = 0 Then
                Return ModLocal.GetLocalString("Combination") & " " & sRubric.strRubric
            Else
                Return sRubric.strRubric
            End If
        End If
        ' Exact book names match case-insensitively. For Phatak with chapter "Mind" and rubric
        ' "anger" the result is "MIND anger Ph". The chapter text comes from the column named by
        ' sChapterName.
        Select Case CStr(dv.Item(ic).Item("Book Name"))
            Case "Phatak"
                Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sRubric.strRubric & " Ph"
            Case "Murphy"
                Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sRubric.strRubric & " Mu"
            Case "Boenninghausen"
                Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sRubric.strRubric & " Bg"
            Case "Clarke"
                Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sRubric.strRubric & " Cl"
            Case Else
                ' These IndexOf tests are case-sensitive and run in this order, so a name
                ' containing both "Complete" and "Boericke" gets Cp. RU counts only at the very
                ' start of the name, and any other book returns the bare rubric without a chapter.
                If CStr(dv.Item(ic).Item("Book Name")).IndexOf("Complete") > -1 Or
                        CStr(dv.Item(ic).Item("Book Name")).IndexOf("CRBasic") > -1 Then
                    Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sRubric.strRubric & " Cp"
                ElseIf CStr(dv.Item(ic).Item("Book Name")).IndexOf("Combined") > -1 Then
                    Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sRubric.strRubric & " Co"
                ElseIf CStr(dv.Item(ic).Item("Book Name")).IndexOf("Boericke") > -1 Then
                    Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sRubric.strRubric & " Bo"
                ElseIf CStr(dv.Item(ic).Item("Book Name")).IndexOf("RU") = 0 Then
                    Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sRubric.strRubric & " RU"
                Else
                    Return sRubric.strRubric
                End If
        End Select
    End Function

    ' alternative form as only rubric code is passed
    Public Function MyRepAddBookChap(ByVal sText As String, ByVal sRubric As Symptom) As String
        Dim ic As Integer
        Dim dv As System.Data.DataView
        ' Re-reads the whole Chapters table on each call and replaces the module's shared
        ' OledbCommand1 and OledbDataAdapter1. Fill opens and closes the connection itself when it
        ' is closed.
        OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT * FROM Chapters;", OledbConnection1)
        Dim dt As New DataTable
        OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dt)
        dv = New DataView(dt)
        ' Sorting on [Chapter Code] is what makes dv.Find below search that column.
        dv.Sort = "[Chapter Code]"

        ' Only lOrdRef is taken from sRubric and the label text comes from sText; otherwise the
        ' rules match the other overload.
        ic = dv.Find(sRubric.lOrdRef \ 1000000)
        If ic = -1 Then
            If sRubric.lOrdRef = 0 Then
                Return ModLocal.GetLocalString("Combination") & " " & sText
            Else
                Return sText
            End If
        End If
        Select Case CStr(dv.Item(ic).Item("Book Name"))
            Case "Phatak"
                Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sText & " Ph"
            Case "Murphy"
                Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sText & " Mu"
            Case "Boenninghausen"
                Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sText & " Bg"
            Case "Clarke"
                Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sText & " Cl"
            Case Else
                If CStr(dv.Item(ic).Item("Book Name")).IndexOf("Complete") > -1 Or
                        CStr(dv.Item(ic).Item("Book Name")).IndexOf("CRBasic") > -1 Then
                    Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sText & " Cp"
                ElseIf CStr(dv.Item(ic).Item("Book Name")).IndexOf("Combined") > -1 Then
                    Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sText & " Co"
                ElseIf CStr(dv.Item(ic).Item("Book Name")).IndexOf("Boericke") > -1 Then
                    Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sText & " Bo"
                ElseIf CStr(dv.Item(ic).Item("Book Name")).IndexOf("RU") = 0 Then
                    Return CStr(dv.Item(ic).Item(sChapterName)).ToUpper & " " & sText & " RU"
                Else
                    Return sText
                End If
        End Select
    End Function

    ''' <summary>
    ''' Reads a value from a fixed key under HKEY_LOCAL_MACHINE, opened read-only. A missing value
    ''' yields sDefault, but a missing key yields a fixed install path joined with sSubKey and
    ''' ignores sDefault.
    ''' </summary>
    Public Function GetRegistryKeyValue(ByVal sSubKey As String, ByVal sDefault As String) As String
        Dim RegistryKey As Microsoft.Win32.RegistryKey
        Dim sRegistryKeyName As String

        sRegistryKeyName = "Software\\Draleza"

        RegistryKey = Global.Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sRegistryKeyName, False)
        If RegistryKey IsNot Nothing Then
            GetRegistryKeyValue = RegistryKey.GetValue(sSubKey, sDefault)
            RegistryKey.Close()
        Else
            GetRegistryKeyValue = "C:\Program Files\Draleza\" & sSubKey
        End If
    End Function

    ''' <summary>
    ''' Same read for any key path under HKEY_LOCAL_MACHINE; here a missing key and a missing value
    ''' both return sDefault. The Object from GetValue is converted to String implicitly.
    ''' </summary>
    Public Function GetRegistryKeyValue(ByVal sKeyname As String, ByVal sSubKey As String, ByVal sDefault As String) As String
        Dim RegistryKey As Microsoft.Win32.RegistryKey
        Dim sRegistryKeyName As String

        sRegistryKeyName = sKeyname
        RegistryKey = Global.Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sRegistryKeyName, False)
        If RegistryKey IsNot Nothing Then
            GetRegistryKeyValue = RegistryKey.GetValue(sSubKey, sDefault)
            RegistryKey.Close()
        Else
            GetRegistryKeyValue = sDefault
        End If
    End Function

    ' the version is used to get a registry key from current User. THIS USES A KEYNAME FOR THE START POINT
    Public Function GetRegistryKeyLocale(ByVal sKeyname As String, ByVal sSubKey As String, ByVal sDefault As String) As String
        Dim RegistryKey As Microsoft.Win32.RegistryKey
        Dim sRegistryKeyName As String

        sRegistryKeyName = sKeyname

        ' Opens the key read-only under HKEY_CURRENT_USER; a missing key or value returns
        ' sDefault.
        RegistryKey = Global.Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sRegistryKeyName, False)
        If RegistryKey IsNot Nothing Then
            GetRegistryKeyLocale = RegistryKey.GetValue(sSubKey, sDefault)
            RegistryKey.Close()
        Else
            GetRegistryKeyLocale = sDefault
        End If
    End Function

    ' the version is used to set a registry key from the LocalMachine Root.
    Public Sub SetRegistryKeyValue(ByVal sSubKey As String, ByVal sValue As String)
        Dim RegistryKey As Microsoft.Win32.RegistryKey = Nothing
        Dim sRegistryKeyName As String

        sRegistryKeyName = "Software\\Draleza"

        Try
            ' Opens the fixed key for writing. When it does not exist, it is created, closed and
            ' reopened for writing, so SetValue gets a writable handle if creation succeeded.
            RegistryKey = Global.Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sRegistryKeyName, True)
            ' check the registrykey is not missing - missing branch after installation on larger machines - maybe not a user install
            If IsNothing(RegistryKey) Then
                ' add the missing key
                RegistryKey = Global.Microsoft.Win32.Registry.LocalMachine.CreateSubKey(sRegistryKeyName)
                If RegistryKey IsNot Nothing Then RegistryKey.Close()
                RegistryKey = Global.Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sRegistryKeyName, True)
            End If
            ' write the value
            If RegistryKey IsNot Nothing Then
                ' Passing a String stores a registry string value and replaces any existing value
                ' of that name.
                RegistryKey.SetValue(sSubKey, sValue)
                RegistryKey.Close()
            End If
            ' write a log file
            If bLog Then LogData(sAppPath & "written to Registry")
        Catch ex As Exception
            ' Failures such as missing write access to HKEY_LOCAL_MACHINE are swallowed and show
            ' up only in the log, and only when bLog is set.
            If bLog Then LogData("Error writing to Registry")
        Finally
            ' Closes the key when an exception skipped the Close above.
            If Not IsNothing(RegistryKey) Then RegistryKey.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Removes every semicolon when the loaded chapter code divided by 100 is 18, that is codes
    ''' 1800 to 1899. For 1805, 1805 \ 100 = 18 and the text is filtered; 1900 gives 19 and the text
    ''' is returned unchanged.
    ''' </summary>
    Public Function ApplyBoennFilter(ByVal sText As String) As String
        If nLoadedChapter \ 100 = 18 Then
            Return sText.Replace(";", "")
        Else
            Return sText
        End If
    End Function

    ''' <summary>
    ''' Returns the first node, in top-level-then-child order, whose RepData tag has the given book
    ''' or chapter code. sField is lowercased, so any casing works. An unknown field or no match
    ''' returns Nothing, and only two tree levels are searched.
    ''' </summary>
    Public Function TVFindvalue(ByVal tv As TreeView, ByVal nValue As Integer, ByVal sField As String) As TreeNode
        Dim nNdCan, nNdRub As Integer
        Dim dataTest As RepData
        Select Case sField.ToLower
            Case "bookcode"
                For nNdCan = 0 To tv.GetNodeCount(False) - 1
                    ' test canreps
                    dataTest = tv.Nodes(nNdCan).Tag
                    ' A parent is tested before its children, so when a parent and its child share
                    ' the code, the parent is returned.
                    If dataTest.Bookcode = nValue Then
                        Return tv.Nodes(nNdCan)
                    End If
                    For nNdRub = 0 To tv.Nodes(nNdCan).GetNodeCount(False) - 1
                        dataTest = tv.Nodes(nNdCan).Nodes(nNdRub).Tag
                        If dataTest.Bookcode = nValue Then
                            Return tv.Nodes(nNdCan).Nodes(nNdRub)
                        End If
                    Next nNdRub
                Next nNdCan

            Case "chaptercode"
                For nNdCan = 0 To tv.GetNodeCount(False) - 1
                    ' test canreps
                    dataTest = tv.Nodes(nNdCan).Tag
                    If dataTest.ChapterCode = nValue Then
                        Return tv.Nodes(nNdCan)
                    End If
                    For nNdRub = 0 To tv.Nodes(nNdCan).GetNodeCount(False) - 1
                        dataTest = tv.Nodes(nNdCan).Nodes(nNdRub).Tag
                        If dataTest.ChapterCode = nValue Then
                            Return tv.Nodes(nNdCan).Nodes(nNdRub)
                        End If
                    Next nNdRub
                Next nNdCan
        End Select
        Return Nothing
    End Function

End Module
