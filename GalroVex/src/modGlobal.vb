Option Compare Text
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports System.Text

''' <summary>
''' All Global module variable are stored in the Module
''' </summary>
''' <remarks>
''' It is then imported into form classes in those classes that need access
''' to the stored variable
''' </remarks>
Module modGlobal
    ''' <summary>
    ''' Both sizes stay 0 until Initialise runs to its end; an early return or an error leaves them
    ''' 0.
    ''' </summary>
    Public SizeOfTextFields As Int16
    Public SizeOfPhoneNumber As Int16
    Public Const SizeOfID As Int16 = 6
#Region "Global variables"
    Friend fCon As FrmCVConsultation
    ''' <summary>
    ''' Set by ConnectTo. Helpers open it when closed and close it when done, so it is normally
    ''' closed between calls.
    ''' </summary>
    Friend oleConn As OleDbConnection                        ' OleDb connection object
    ''' <summary>
    ''' Initialise, FillCombo, FillListView and AmendTableStructure each replace this view, so code
    ''' reading dv after calling any of them sees the new rows.
    ''' </summary>
    Friend dv As DataView                                    ' Dataview object
    Friend strSQL As String                                  ' SQL string
    Friend Const defaultDatabaseName As String = "cases.mdb"
    Friend Const rxDatabaseName As String = "msmc62.dll"
    Friend Const defaultAthenaEXE As String = "Vision.exe"
    Friend Const defaultCasesFolder As String = "Cases"
    Friend Const defaultRepChartImageFolder As String = "CaseImages"
    Friend ApplicationFolder As String                       ' Application Folder
    Friend ifr As IniFileReader
    Friend dregion As System.Globalization.DateTimeFormatInfo
#End Region

    ''' <summary>
    ''' Initialises the Application
    ''' </summary>
    ''' <remarks>
    ''' <list >
    ''' <item>Loads the XML settings </item>
    ''' <item>Created the Cases Folder if it does not exist</item>
    ''' <item>Attempts to connect to the Access Database engine if it can</item>
    ''' <item>Otherwise it shows and error, but the operator still gets access to "App Settings"</item>
    ''' <item>If it connects, it then reads the connection string, one
    ''' </list>
    ''' </remarks>
    Sub Initialise()
        ' This sub checks to see that all the folders are in place.
        ' not sure why we should create folders if they don't exist,but
        ' can't create a database (if it doesn't exist)
        On Error GoTo Err_Form_Load
        ApplicationFolder = Application.StartupPath()
        If Not ApplicationFolder.EndsWith("\") Then ApplicationFolder = ApplicationFolder + "\"
        ' Starts as the application folder so that a failure in LoadXMLSettings, which overwrites
        ' it, still leaves a usable path.
        sDataBaseFolder = ApplicationFolder
        If Not sDataBaseFolder.EndsWith("\") Then sDataBaseFolder = sDataBaseFolder + "\"
        ' Must run before the folder checks below, because the folders and the database file are
        ' looked up under the path it sets.
        LoadXMLSettings()
        ' The language number is set before the local strings are loaded.
        LoadLangNum()
        ModLocal.LoadLocalString()

        If System.IO.Directory.Exists(sDataBaseFolder + defaultCasesFolder) = False Then
            ' create a case folder
            System.IO.Directory.CreateDirectory(sDataBaseFolder + defaultCasesFolder)
        End If
        If System.IO.Directory.Exists(sDataBaseFolder + defaultCasesFolder + "\" + "Patients" + System.IO.Path.DirectorySeparatorChar) = False Then
            ' create a case folder
            System.IO.Directory.CreateDirectory(sDataBaseFolder + defaultCasesFolder + "\" + "Patients" + System.IO.Path.DirectorySeparatorChar)
        End If
        If System.IO.Directory.Exists(sDataBaseFolder + defaultRepChartImageFolder) = False Then
            ' create a case folder
            System.IO.Directory.CreateDirectory(sDataBaseFolder + defaultRepChartImageFolder)
        End If

        ' Load only if it exists
        If System.IO.Directory.Exists(sDataBaseFolder) Then
            If System.IO.File.Exists(sDataBaseFolder + "cases.mdb") Then
            Else
                System.Windows.Forms.MessageBox.Show(ModLocal.GetLocalString("Unable to connect to") + " " + sDataBaseFolder)
                ' Returning here leaves oleConn unset and the size fields at 0.
                Return
            End If
        Else
            System.Windows.Forms.MessageBox.Show(ModLocal.GetLocalString("Unable to connect to") + " " + sDataBaseFolder)
            Return
        End If
        'select the database
        ConnectTo(sDataBaseFolder + "cases.mdb")
        If oleConn Is Nothing OrElse oleConn.State <> ConnectionState.Open Then Return
        ' Each of these steps opens the connection if needed and closes it before the next one
        ' runs.
        Amenddatabase(oleConn)
        AmendDBStructure(oleConn)

        ' CheckFieldSize also returns False when the column is missing or the query fails, so
        ' those cases take this path too. Only Consultation is checked, but both tables are
        ' rebuilt.
        If Not CheckFieldSize("Repertorisation File Name", 255) Then
            ' Is repertorisation file in use ...
            AmendTableStructure("Consultation", "Repertorisation File Name", "Field1", "Unique ID", oleConn)
            AmendTableStructure("Consultation", "Field1", "Repertorisation File Name", "Unique ID", oleConn)
            AmendTableStructure("Current Patient", "Rep File Name", "Field1", "Patient Unique ID", oleConn)
            AmendTableStructure("Current Patient", "Field1", "Rep File Name", "Patient Unique ID", oleConn)
        End If

        Addtodatabase(oleConn)
        strSQL = "Select * from Consultation;"
        dv = FillDataView(strSQL, oleConn)
        Dim nn As Int16
        Dim bFound As Boolean

        ' Option Compare Text makes StrComp case-insensitive here. A missing "Rx prescribed 2"
        ' column marks an older database layout.
        For nn = 0 To dv.Table.Columns.Count - 1
            If StrComp(dv.Table.Columns(nn).ColumnName, "Rx prescribed 2") = 0 Then
                bFound = True
                Exit For
            End If
        Next
        If bFound = False Then
            If System.IO.File.Exists(ApplicationFolder + "CVUpdate.exe") Then
                MsgBox(ModLocal.GetLocalString("Upgrading your files to the latest version of CaseRecorder") + vbCrLf + ModLocal.GetLocalString("You must restart CaseRecorder"))
                ' Shell returns at once; Initialise carries on with the current files while the
                ' updater runs.
                Shell(ApplicationFolder + "CVUpdate.exe", AppWinStyle.NormalFocus)
            Else
                MsgBox(ModLocal.GetLocalString("You must upgrade your files to the latest version of CaseRecorder") + vbCrLf + ModLocal.GetLocalString("You must acquire and run CVUpdate from Draleza"))
            End If
        End If
        dv = FillDataView("SELECT * FROM Patient;", oleConn)
        SizeOfPhoneNumber = 15
        SizeOfTextFields = 255
        Exit Sub
' Any runtime error above lands here; the remaining steps are skipped and the size fields stay 0.
Err_Form_Load:
        MsgBox("" & Err.Number & " " & Err.Description & " (in Initialise function)", vbOKOnly, Err.Source)
    End Sub
    ''' <summary>
    ''' Several flags can be set up here if the language selection is set
    ''' by default in the relevant section of the INI file.
    ''' The settings file is hand edited.
    ''' </summary>
    ''' <remarks>
    ''' These partially determine which materia medica file is loaded, the
    ''' local language, which language "special" file is loaded e.g.(xxxAppHelp.rel).
    ''' They also affect anything that depends upon the language setting,
    ''' such as keynotes and the optional help files, 
    ''' </remarks>
    Sub LoadLangNum()
        ' These can be set up here if the language selection is set
        ' by default in the relevant section of the INI file.
        ' The settings file is hand edited.
        Try
            nLangNum = GetDefaultLng("Settings", "Language", "1")
            ' Now decide what the language dependent extensions are
            If nLangNum = 2 Then
                sRelExt = "de.rel"
            Else
                sRelExt = "rel"
            End If
            If nLangNum = 2 Then
                sKingExt = "de.htm"
            Else
                sKingExt = "htm"
            End If
            nKeyNotes = CInt(GetSngValue("Settings", "Keynotes", "0"))
            ' Keynote values other than 1 or 2 leave sKeyExt as it was.
            If nKeyNotes = 1 Then
                sKeyExt = "key"
            ElseIf nKeyNotes = 2 Then
                sKeyExt = "de.key"
            End If
        Catch e As Exception
            ' Language 1 is forced only when valid is above 1; otherwise nLangNum keeps its
            ' earlier value.
            If valid > 1 Then
                nLangNum = 1
                MsgBox("Ini file override")
            Else
                MsgBox("Ini file misread")
            End If
        End Try
    End Sub
    Sub FillCombo(ByRef combo As ComboBox, ByRef field As String, ByRef SQL As String, Optional ByRef SelectFirst As Boolean = True)
        ' Loads the values of one field into the combo box
        On Error GoTo Err
        dv = FillDataView(SQL, oleConn)
        combo.Items.Clear()
        Dim nn As Int32
        For nn = 0 To dv.Count - 1
            ' CStr fails on a DBNull value, which jumps to the handler and leaves the combo filled
            ' only up to that row.
            combo.Items.Add(ModLocal.GetLocalString(CStr(dv(nn)(field))))
        Next
        ' Setting SelectedIndex raises SelectedIndexChanged, so its handlers run during the fill.
        If SelectFirst And combo.Items.Count > 0 Then
            combo.SelectedIndex = 0
        End If
        Exit Sub
Err:
        MsgBox("" & Err.Number & " " & Err.Description & " (in FillCombo function)", vbOKOnly, Err.Source)
    End Sub
    Sub FillCombo(ByRef combo As ComboBox, ByVal field1 As String, ByVal field2 As String, ByRef SQL As String, Optional ByRef SelectFirst As Boolean = True)
        ' Loads the values of two fields into the combo box
        On Error GoTo Err
        dv = FillDataView(SQL, oleConn)
        combo.Items.Clear()
        Dim nn As Int32
        For nn = 0 To dv.Count - 1
            ' Only the second field goes through GetLocalString; the first is shown as stored.
            combo.Items.Add(dv(nn)(field1) & " " & ModLocal.GetLocalString(CStr(dv(nn)(field2))))
        Next
        If SelectFirst And combo.Items.Count > 0 Then
            combo.SelectedIndex = 0
        End If
        Exit Sub
Err:
        MsgBox("" & Err.Number & " " & Err.Description & " (in FillCombo function)", vbOKOnly, Err.Source)
    End Sub
#Region "Key press and field entry filters"
    ''' <summary>
    ''' Bit flags combined with Or and tested with And. Worked values: filterDigitwithDecimal = 1 Or
    ''' 2 = 3, filterAllValidChar = 63, filterAll = 127, filterEmail = 47.
    ''' </summary>
    Friend Enum FilterCriteria
        filterdigit = 1
        filterDecimal = 2
        filterLower = 4
        filterUpper = 8
        filterspace = 16
        filterValidChar = 32
        filterInvalidChar = 64
        filterHyphen = 128
        filterNone = 0
        filterDigitwithDecimal = filterdigit Or filterDecimal
        filteralpha = filterLower Or filterUpper
        filterDigitwithAlpha = filterdigit Or filteralpha
        filterAlphawithSpace = filteralpha Or filterspace
        filterDigitwithSpacewithHyphen = filterdigit Or filterspace Or filterHyphen
        filterAllValidChar = filterdigit Or filterDecimal Or filterLower Or filterUpper Or filterspace Or filterValidChar
        filterAll = filterAllValidChar Or filterValidChar Or filterInvalidChar
        filterEmail = filterDigitwithAlpha Or filterDecimal Or filterValidChar
    End Enum
    ''' <summary>
    ''' Used to filter acceptable char entry from keyboard character input.
    ''' Any rejected chars are  replaced by chr(0)
    ''' </summary>
    ''' <param name="KeyNum">Byte => The key code</param>
    ''' <param name="Criteria">Filter Criteria.</param>
    ''' <returns>numeric code indicating disallowed values</returns>
    ''' <remarks>
    ''' notably numbers and decimal point
    ''' </remarks>
    Function KeyFilter(ByRef KeyNum As Byte, ByRef Criteria As FilterCriteria, Optional ByRef ignoreBacspace As Boolean = True) As Byte
        ' a general purpose filter for keyfress input to text
        ' criteria can be specified to govern what chars are valid
        ' The chars that fail the test are replaced by the byte 0

        On Error GoTo Err
        Dim NewKeyCode As Byte = KeyNum
        Select Case KeyNum
            Case 48 To 57 ' number
                If (Criteria And (FilterCriteria.filterdigit)) = 0 Then Return 0
            Case 46
                If (Criteria And (FilterCriteria.filterDecimal)) = 0 Then Return 0
            Case 97 To 122
                If (Criteria And (FilterCriteria.filterLower)) = 0 Then Return 0
            Case 65 To 90
                If (Criteria And (FilterCriteria.filterUpper)) = 0 Then Return 0
            Case 32
                If (Criteria And (FilterCriteria.filterspace)) = 0 Then Return 0
            ' A hyphen is always accepted, whatever Criteria holds, so filterHyphen has no effect
            ' here.
            Case 45
                Return NewKeyCode
            ' Select Case takes the first matching branch, so 196 must stay before the "Is > 127"
            ' case. It is accepted when Criteria shares any bit with filterEmail, e.g. filterdigit
            ' alone.
            Case 196
                If (Criteria And (FilterCriteria.filterEmail)) = 0 Then Return 0
            Case Is > 127
                If (Criteria And (FilterCriteria.filterInvalidChar)) = 0 Then Return 0
            ' Control characters are blanked unless filterInvalidChar is set, but backspace (8)
            ' comes back unchanged when ignoreBacspace is True, even without that bit.
            Case Is < 32
                If (Criteria And (FilterCriteria.filterInvalidChar)) = 0 Then
                    NewKeyCode = 0
                End If
                If KeyNum = 8 And ignoreBacspace Then Return KeyNum
            ' Covers the codes 33 to 127 not matched above, such as "@" for filterEmail.
            Case Else
                If (Criteria And (FilterCriteria.filterValidChar)) = 0 Then Return 0
        End Select
        Return NewKeyCode
Err:
        MsgBox("" & Err.Number & " " & Err.Description & " (in KeyFilter function)", vbOKOnly, Err.Source)
        Return NewKeyCode
    End Function

    ''' <summary>
    ''' Used to filter acceptable chars from STring input. 
    ''' Wll Reject any invalid chars based upon the criteria or
    ''' If a SizeLimit is specified, will ensure that the returned string
    ''' is SizeLimit length or less. The criteria criteria is overriden
    ''' in this instance, and the string is filtered on length alone.
    ''' </summary>
    ''' <param name="inString">in string </param>
    ''' <param name="Criteria">Filter criteria</param>
    ''' <param name="SizeLimit">Limit the size of returned string</param>
    ''' <param name="ignoreBacspace">if true then backspace is always accepted</param>
    ''' <returns>If a SizeLimit is specified, will ensure that the returned string
    ''' is SizeLimit length or less. The criteria criteria is overriden
    ''' in this instance, and the string is filtered on length alone.
    ''' </returns>
    ''' <remarks></remarks>
    Public Function StringFilter(ByRef inString As String, ByRef Criteria As FilterCriteria, Optional ByRef SizeLimit As Int16 = 0, Optional ByRef ignoreBacspace As Boolean = True) As String
        ' A general purpose filter for keyfress or udated text input to text fields
        ' Criteria can be specified to govern what chars are valid
        ' If a SizeLimit is specified, will ensure that the returned string
        ' is SizeLimit length or less. The criteria criteria is overriden
        ' in this instance, and the string is filtered on length alone.
        On Error GoTo Err
        Dim OutString As String = ""
        Dim ii As Int16
        For ii = 1 To Len(inString)
            ' Asc gives the code in the current ANSI code page; a value above 255 overflows CByte
            ' and the handler returns only the text filtered so far. Chr below maps the byte back
            ' through the same code page.
            Dim KeyNum As Byte = CByte((Asc(Mid(inString, ii, 1))))
            Dim valid As Byte = KeyFilter(KeyNum, Criteria, ignoreBacspace)
            If valid > 0 Then
                OutString = OutString + Chr(CInt(valid))
            End If
        Next
        ' Filtering happens first and the limit applies to what is left; SizeLimit 0 or less means
        ' no limit. Example: "12a34" with filterdigit and SizeLimit 3 gives "123".
        If SizeLimit > 0 And Len(OutString) > SizeLimit Then
            Return Left(OutString, SizeLimit)
        Else
            Return OutString
        End If
' Reached only through an error, because both branches above return.
Err:
        MsgBox("" & Err.Number & " " & Err.Description & " (in StringFilter function)", vbOKOnly, Err.Source)
        Return OutString
    End Function
    ''' <summary>
    ''' Filter character according to rules in explicity paramters.
    ''' This makes it into a type of "Masked Entry" control.
    ''' </summary>
    ''' <param name="txtBox">Text box i/o</param>
    ''' <param name="Criteria">Validation Criteria</param>
    ''' <param name="SizeLimit">Limit the length of string</param>
    ''' <remarks>
    ''' <paramref name="SizeLimit">puts a numerical limit on the string length 
    ''' based only on the SizeLimit number of characters </paramref>
    ''' <paramref name="txtBox"> The line of text box text is updated</paramref>
    ''' <paramref name="Criteria">Kind of Mask, e..g TelePhone number, email, 
    ''' alpha only, numeric only, etc etc</paramref>
    ''' </remarks>
    Sub ValidateTextBox(ByRef txtBox As TextBox, ByRef Criteria As FilterCriteria, ByRef SizeLimit As Int16)
        ' Filter character according to rules in explicity paramters.
        ' This makes it into a type of "Masked Entry" control.
        ' SizeLimit puts a numerical limit on the string length 
        ' based only on the SizeLimit number of characters
        ' The line of text box text is updated
        ' Criteria is a kind of maskl, e..g TelePhone number, email, 
        ' alpha only, numeric only, etc etc
        On Error GoTo Err
        ' Setting Text below raises TextChanged, so a handler that calls this again would
        ' re-enter; the Tag value stops that second pass. The box's Tag is overwritten, so it
        ' cannot carry other data.
        If txtBox.Tag = "ValidateMode" Then Exit Sub ' don't allow recursion here
        txtBox.Tag = "ValidateMode"
        ' The caret is kept as an offset from the end of the text. Example: "12a3" with the caret
        ' at 3 gives -1; after filtering to "123" it becomes 3 + (-1) = 2, still just before the
        ' "3".
        Dim CursorPos As Int16 = CShort(txtBox.SelectionStart - Len(txtBox.Text))
        txtBox.Text = StringFilter(txtBox.Text, Criteria, SizeLimit)
        CursorPos = CursorPos + CShort(Len(txtBox.Text))
        If CursorPos < 0 Then
            txtBox.SelectionStart = 0
        ElseIf CursorPos > Len(txtBox.Text) Then
            txtBox.SelectionStart = Len(txtBox.Text)
        Else
            txtBox.SelectionStart = CursorPos
        End If
        ' The guard is cleared only here; if an error jumps to the handler, Tag keeps
        ' "ValidateMode" and later calls return at once.
        txtBox.Tag = ""
        Exit Sub
Err:
        MsgBox("" & Err.Number & " " & Err.Description & " (in ValidateTextBox function)", vbOKOnly, Err.Source)
    End Sub


#End Region

#Region "Module Functions"
    Sub FillListView(ByRef lstView As ListView, ByRef SQL As String, Optional ByRef keyField As Int16 = 0, Optional ByRef HideKey As Boolean = True)
        ' Loads Data from rs onto the object using the keyfield as a unique identifier

        Dim n As Int16
        Dim objX As ListViewItem
        Dim strKey As String
        Dim firstp As Int16

        Try

            dv = FillDataView(SQL, oleConn)
            ' Key Fieled Ok?
            If keyField < 0 Then keyField = 0
            ' keyField is clamped to the column range, so an out-of-range value picks the first or
            ' last column instead of failing.
            If keyField >= dv.Table.Columns.Count Then keyField = CType(dv.Table.Columns.Count - 1, Short)
            ' With HideKey, column 0 is not shown and the row text starts at column 1; the key
            ' column still supplies the Tag.
            If HideKey Then
                firstp = 1
            End If
            Dim i As Int32
            ' Add Columns for each field
            For n = firstp To dv.Table.Columns.Count - 1
                ' Headers are added only past those already present, so refilling the same
                ' ListView does not duplicate them; existing headers keep their old text even if
                ' the query changes.
                If lstView.Columns.Count + firstp > n Then Continue For
                lstView.Columns.Add(GetLocalString(dv.Table.Columns(n).ColumnName), 100, HorizontalAlignment.Left)
            Next
            ' A view with fewer columns than set here throws; the Try ignores it after the widths
            ' already set.
            Try
                If lstView.Name = "lvPatient" Then
                    lstView.Columns(0).Width = 160
                    lstView.Columns(1).Width = 120
                    lstView.Columns(2).Width = 36
                Else
                    lstView.Columns(0).Width = 84
                    lstView.Columns(1).Width = 84
                    lstView.Columns(2).Width = 84
                    lstView.Columns(3).Width = 84
                End If

            Catch ex As Exception
                ' ignore this
            End Try

            lstView.Items.Clear()
            ' Load the View Item, with subitems
            For i = 0 To dv.Count - 1
                If IsDBNull(dv(i)(keyField)) Then
                    ' Null keys get "Null" plus the item count so each Tag stays distinct.
                    strKey = "Null" & CStr(lstView.Items.Count)
                Else
                    strKey = dv(i)(keyField)
                End If
                If Not IsDBNull(dv(i)(firstp)) Then
                    ' A single-column result with HideKey set has no column 1, which throws here
                    ' and ends in the Catch message.
                    objX = lstView.Items.Add(New ListViewItem With {.Text = dv(i)(firstp), .Tag = strKey})
                Else
                    objX = lstView.Items.Add(New ListViewItem With {.Text = "", .Tag = strKey})
                End If
                For n = firstp + 1 To dv.Table.Columns.Count - 1
                    If Not IsDBNull(dv(i)(n)) Then
                        objX.SubItems.Add(dv(i)(n))
                    Else
                        objX.SubItems.Add("")
                    End If
                Next
            Next

            If lstView.Items.Count > 0 Then lstView.Items(0).Selected = True

        Catch
            MsgBox("" & Err.Number & " " & Err.Description & " (in FillListView function)", vbOKOnly, Err.Source)
        Finally
            ' Move along!
        End Try
    End Sub


    ''' <summary>
    ''' dvl is a separate reference, so it keeps the rows passed in even when the caller passes the
    ''' module dv, which FillDataView below replaces.
    ''' </summary>
    Sub FillListView(ByRef lstView As ListView, ByRef SQL As String, ByVal dvl As DataView, Optional ByRef keyField As Int16 = 0, Optional ByRef HideKey As Boolean = True)

        ' Loads Data from rs onto the object using the keyfield as a unique identifier
        Dim n As Int16
        Dim objX As ListViewItem
        Dim strKey As String
        Dim firstp As Int16

        Try
            dv = FillDataView(SQL, oleConn)
            ' Key Fieled Ok?
            If keyField < 0 Then keyField = 0
            If keyField >= dv.Table.Columns.Count Then keyField = CType(dv.Table.Columns.Count - 1, Short)
            If HideKey Then
                firstp = 1
            End If
            Dim i As Int32
            ' Add Coloumns for each field
            For n = firstp To dv.Table.Columns.Count - 1
                If lstView.Columns.Count + firstp > n Then Continue For
                lstView.Columns.Add(GetLocalString(dv.Table.Columns(n).ColumnName), 100, HorizontalAlignment.Left)
            Next
            Try
                If lstView.Name = "lvPatient" Then
                    lstView.Columns(0).Width = 160
                    lstView.Columns(1).Width = 120
                    lstView.Columns(2).Width = 36
                Else
                    lstView.Columns(0).Width = 84
                    lstView.Columns(1).Width = 84
                    lstView.Columns(2).Width = 84
                    lstView.Columns(3).Width = 84
                End If

            Catch ex As Exception
                ' ignore this
            End Try

            lstView.Items.Clear()
            ' Load the View Item, with subitems
            For i = 0 To dv.Count - 1
                If IsDBNull(dv(i)(keyField)) Then
                    strKey = "Null" & CStr(lstView.Items.Count)
                Else
                    strKey = dv(i)(keyField)
                End If
                If Not IsDBNull(dv(i)(firstp)) Then
                    objX = lstView.Items.Add(New ListViewItem With {.Text = dv(i)(firstp), .Tag = strKey})
                Else
                    objX = lstView.Items.Add(New ListViewItem With {.Text = "", .Tag = strKey})
                End If
                For n = firstp + 1 To dv.Table.Columns.Count - 1
                    If Not IsDBNull(dv(i)(n)) Then
                        objX.SubItems.Add(dv(i)(n))
                    Else
                        objX.SubItems.Add("")
                    End If
                Next
            Next
            ' dvl must have at least one row with a "Visit Unique ID" column; its first row picks
            ' the item to select, focus and scroll into view. The Tag comparison follows Option
            ' Compare Text.
            If lstView.Name = "LvConsultation" Then
                For i = 0 To lstView.Items.Count - 1
                    If lstView.Items(i).Tag = dvl(0)("Visit Unique ID") Then
                        lstView.FocusedItem = lstView.Items(i)
                        lstView.Items(i).Selected = True
                        lstView.Select()
                        lstView.EnsureVisible(i)
                        lstView.Items(i).Selected = True
                        Exit For
                    End If
                Next
            End If

        Catch
            MsgBox("" & Err.Number & " " & Err.Description & " (in FillListView function)", vbOKOnly, Err.Source)
        Finally
            ' Move along!
        End Try
    End Sub
    ''' <summary>
    ''' The key is the largest numeric value of field plus one, read on the client. Example: rows 3,
    ''' "7" and "x" give 8, since Val("x") is 0; no rows give 1.
    ''' </summary>
    Function GetAvailableValue(ByRef field As String, ByRef SQL As String) As Int32
        ' Get a Unique Value
        ' Use this to generate primary keys, not autonumber
        On Error GoTo Err
        Dim nval As Int32 = 0
        dv = FillDataView(SQL, oleConn)
        Dim itemp As Int32
        For itemp = 0 To dv.Count - 1
            If Val(dv(itemp)(field)) > nval Then nval = CInt(Val(dv(itemp)(field)))
        Next
        Return nval + 1
Err:
        MsgBox("" & Err.Number & " " & Err.Description & " (in Get Available value function)", vbOKOnly, Err.Source)
        ' On error the largest value read so far is returned without adding one, or 0 if none was
        ' read.
        Return nval
    End Function
    Sub DisplayImage(ByVal img As PictureBox, ByVal filename As String, ByVal pnl1 As Panel)
        ' Display the image in the box
        Dim imgCheck As New PictureBox
        ' Any failure, such as a missing file, skips to the next line without a message, so the
        ' box may be left empty.
        On Error Resume Next
        If img.Image IsNot Nothing Then img.Image.Dispose()
        img.Image = Nothing
        imgCheck.SizeMode = PictureBoxSizeMode.AutoSize
        imgCheck.Image = Image.FromFile(sDataBaseFolder + "Cases\" + filename)
        Dim imgHeight As Single = imgCheck.Size.Height ' Unscaled original width and height
        Dim imgWidth As Single = imgCheck.Size.Width
        ' The 1 keeps the ratio below from dividing by a zero height.
        If imgHeight = 0 Then
            imgHeight = 1
            If imgWidth = 0 Then imgWidth = 1
        End If
        ' Portrait example: a 400 wide by 800 high image in a 300 by 200 panel gets height 200,
        ' width 200 / 2 = 100 and x = (300 - 100) / 2 = 100.
        Dim ImageRatio As Single = imgHeight / imgWidth 'Watch out, the width and heigth are integer
        'Proportional resizing when Image is portrait
        Dim xcoord, ycoord As Single
        If imgHeight > imgWidth Then
            ycoord = 0
            imgHeight = pnl1.Size.Height
            imgWidth = pnl1.Size.Height / ImageRatio 'new width
            xcoord = (pnl1.Size.Width - imgWidth) / 2
            'Proportional resizing when Image is landscape
        ElseIf imgHeight < imgWidth Then
            xcoord = 0
            imgWidth = pnl1.Size.Width
            imgHeight = pnl1.Size.Width * ImageRatio 'new height
            ycoord = (pnl1.Size.Height - imgHeight) / 2
        Else
            If imgHeight > pnl1.Size.Height Then
                xcoord = 0
                ycoord = 0
                imgHeight = pnl1.Size.Height
                imgWidth = pnl1.Size.Height
            ElseIf imgHeight < pnl1.Size.Height Then
                xcoord = 0
                ycoord = 0
                imgHeight = pnl1.Size.Height
                imgWidth = pnl1.Size.Height
            Else
                xcoord = 0
                ycoord = 0
                imgHeight = pnl1.Size.Height
                imgWidth = pnl1.Size.Width
            End If
        End If
        'Transfer the coordinates to the image and resize it
        If imgCheck.Image IsNot Nothing Then imgCheck.Image.Dispose()
        imgCheck.Image = Nothing
        imgCheck.Dispose()
        ' Image.FromFile keeps the file open while the image lives. Tag stores the file name
        ' alone, without the Cases folder.
        img.Image = Image.FromFile(sDataBaseFolder + "Cases\" + filename)
        img.SetBounds(CInt(xcoord), CInt(ycoord), CInt(imgWidth), CInt(imgHeight))
        img.Tag = filename
        img.Parent.Refresh()
    End Sub
    ''' <summary>
    ''' path is joined directly to filename, so it must end with a separator.
    ''' </summary>
    Sub DisplayImage(ByVal img As PictureBox, ByVal path As String, ByVal filename As String, ByVal pnl1 As Panel)
        ' Display the image in the box
        Dim imgCheck As New PictureBox
        On Error Resume Next
        If img.Image IsNot Nothing Then img.Image.Dispose()
        img.Image = Nothing
        imgCheck.SizeMode = PictureBoxSizeMode.AutoSize
        imgCheck.Image = Image.FromFile(path + filename)
        Dim imgHeight As Single = imgCheck.Size.Height ' Unscaled original width and height
        Dim imgWidth As Single = imgCheck.Size.Width
        If imgHeight = 0 Then
            imgHeight = 1
            If imgWidth = 0 Then imgWidth = 1
        End If
        Dim ImageRatio As Single = imgHeight / imgWidth 'Watch out, the width and heigth are integer
        'Proportional resizing when Image is portrait
        Dim xcoord, ycoord As Single
        If imgHeight > imgWidth Then
            ycoord = 0
            imgHeight = pnl1.Size.Height
            imgWidth = pnl1.Size.Height / ImageRatio 'new width
            xcoord = (pnl1.Size.Width - imgWidth) / 2
            ' When the width overflows, the height shrinks by the same factor so the shape is
            ' kept.
            If xcoord < 0 Then
                imgHeight = (pnl1.Size.Height * pnl1.Size.Width) / imgWidth
                imgWidth = pnl1.Size.Width
                xcoord = 0
            End If
            'Proportional resizing when Image is landscape
        ElseIf imgHeight < imgWidth Then
            xcoord = 0
            imgWidth = pnl1.Size.Width
            imgHeight = pnl1.Size.Width * ImageRatio 'new height
            ycoord = (pnl1.Size.Height - imgHeight) / 2
            ' Example: a 400 by 300 image in a 300 by 100 panel first gets height 225, which
            ' overflows, so width becomes 300 × 100 / 225 ≈ 133 and height 100.
            If ycoord < 0 Then
                imgWidth = (pnl1.Size.Width * pnl1.Size.Height) / imgHeight
                imgHeight = pnl1.Size.Height
                ycoord = 0
            End If
        Else
            If imgHeight > pnl1.Size.Height Then
                xcoord = 0
                ycoord = 0
                imgHeight = pnl1.Size.Height
                imgWidth = pnl1.Size.Height
            ElseIf imgHeight < pnl1.Size.Height Then
                xcoord = 0
                ycoord = 0
                imgHeight = pnl1.Size.Height
                imgWidth = pnl1.Size.Height
            Else
                xcoord = 0
                ycoord = 0
                imgHeight = pnl1.Size.Height
                imgWidth = pnl1.Size.Width
            End If
        End If
        'Transfer the coordinates to the image and resize it
        If imgCheck.Image IsNot Nothing Then imgCheck.Image.Dispose()
        imgCheck.Image = Nothing
        imgCheck.Dispose()
        Dim fileLoc As String = path + filename
        Dim fstr As FileStream = New FileStream(fileLoc, FileMode.Open, FileAccess.Read)
        Dim fstrImage As Image = Image.FromStream(fstr)
        img.Image = New Bitmap(fstrImage)
        fstrImage.Dispose()
        fstr.Close()
        img.SetBounds(CInt(xcoord), CInt(ycoord), CInt(imgWidth), CInt(imgHeight))
        img.Tag = filename
        img.Parent.Refresh()
    End Sub
    Function GetScreenResolution() As Rectangle
        ' Bounds is the whole primary screen, taskbar included, not the working area.
        Return System.Windows.Forms.Screen.PrimaryScreen.Bounds
    End Function
    Function FillDataView(ByVal sql As String, ByVal cnn As System.Data.OleDb.OleDbConnection) As DataView
        Dim dt As New DataTable
        Dim comm As OleDbCommand = Nothing
        Dim adapter As OleDbDataAdapter = Nothing
        Try
            If cnn.State <> ConnectionState.Open Then
                cnn.Open()
            End If
            ' must create  OleDBCommand
            comm = New OleDbCommand(sql, cnn)
            adapter = New OleDbDataAdapter(comm)
            adapter.Fill(dt)
        Catch ex As Exception
            Dim S As String
            S = ex.Message
            If Not (IsNothing(ex.InnerException)) Then
                S = S & vbCrLf & ex.InnerException.Message()
            End If
            MsgBox(S, MsgBoxStyle.OkOnly, "Filling Dataview")
        Finally
            ' The connection is closed even if it was open before the call, so callers cannot keep
            ' it open across FillDataView.
            cnn.Close()
            If Not (IsNothing(comm) = True) Then
                comm.Dispose()
            End If
            If Not (IsNothing(adapter) = True) Then
                adapter.Dispose()
            End If
        End Try
        ' On failure the message is shown and an empty view is returned, never Nothing, so callers
        ' see zero rows.
        Return New DataView(dt)
    End Function

    Sub ConnectTo(ByVal sDBName As String)
        ' Connect to database
        If System.IO.File.Exists(sDBName) Then
            ' Share Deny None lets other processes open the same database file at the same time.
            oleConn = New OleDbConnection With {.ConnectionString = "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;" & _
          "Jet OLEDB:Database Locking Mode=0;Jet OLEDB:Database Password=YOUR_DATABASE_PASSWORD;" & _
          "Data Source=""" & sDBName & """;Password=;Jet OLEDB:Engine Type=4;" & _
          "Jet OLEDB:Global Bulk Transactions=1;Provider=""Microsoft.Jet.OLEDB.4.0"";" & _
          "Jet OLEDB:System database=;Jet OLEDB:SFP=False;Extended Properties=;" & _
          "Mode=Share Deny None;Jet OLEDB:New Database Password=;" & _
          "Jet OLEDB:Create System Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;" & _
          "Jet OLEDB:Compact Without Replica Repair=False;User ID=Admin;Jet OLEDB:Encrypt Database=False"}
        Else
            System.Windows.Forms.MessageBox.Show(ModLocal.GetLocalString("Unable to connect to") + " " + sDBName, ModLocal.GetLocalString("Cases And Visits"))
        End If

        Try
            ' The connection opened here stays open until the first helper closes it.
            oleConn.Open()
        Catch e As Exception
            System.Windows.Forms.MessageBox.Show(ModLocal.GetLocalString("There is a problem connecting to") + " " + ApplicationFolder, ModLocal.GetLocalString("Cases and Visits"))
        End Try
    End Sub

    ''' <summary>
    ''' Each call runs alone and commits at once; errors are shown, not raised, so a caller cannot
    ''' tell that a statement failed, and earlier statements stay applied.
    ''' </summary>
    Public Sub ExecuteNonQuery(ByVal strSQL As String)
        ' Because this saves to the database, it must be transactional.
        ' If multiple calls are made to this, all previous calls that
        ' are part of the same Transaction should be reversed if there is a failure.

        Try
            If oleConn.State <> ConnectionState.Open Then
                oleConn.Open()
            End If
            Dim comm As New OleDbCommand(strSQL, oleConn)
            comm.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.OkOnly, "Saving record")
            If Not (IsNothing(ex.InnerException)) Then
                MsgBox(ex.InnerException.Message(), MsgBoxStyle.OkOnly, "Saving record")
            End If
        Finally
            oleConn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Finds the row whose entry for the current language matches Searched, ignoring case, and
    ''' returns that row's first entry. Example: with nLangNum 2 and a row ("Low", "X"), "x" returns
    ''' "Low".
    ''' </summary>
    Function GetUKString(ByVal Searched As String) As String

        Try
            If Searched.Length = 0 Then
                Return Searched
            ElseIf Searched = "-" Then
                Return Searched
            End If
            Dim n As Int32
            Dim idx As Int32 = -1
            ' Search all over array for this string
            For n = 0 To asLocValue.Count - 1
                ' Rows too short for the language column throw and are skipped.
                Try
                    If String.Compare(asLocValue(n)(nLangNum - 1), Searched, True) = 0 Then Exit For
                Catch ex As Exception

                End Try
            Next
            ' If nothing matched, n ends at Count, so the range test below returns Searched
            ' unchanged.
            idx = n
            If idx >= 0 And idx <= asLocValue.Count - 1 Then
                If nLangNum > 0 Then
                    Return asLocValue(idx)(0)
                Else
                    Return asLocValue(idx)(0)
                End If
            Else
                Return Searched
            End If
        Catch
            Return Searched
        End Try
    End Function
#End Region

#Region "Application Specific Functions Add items to the Database"
    ''' <summary>
    ''' Ensures the Potency rows "3c" and "MT" exist; running it again adds nothing. Errors are
    ''' swallowed.
    ''' </summary>
    Private Sub Addtodatabase(ByVal cnn As System.Data.OleDb.OleDbConnection)
        ' First time around
        Dim strOutcome As String = "select * from Potency;"
        Try
            If cnn.State <> ConnectionState.Open Then
                cnn.Open()
            End If
            Dim comm As New OleDbCommand(strOutcome, cnn)
            Dim adapter As New OleDbDataAdapter(comm)
            Dim dt As New DataTable
            adapter.Fill(dt)
            ' This local dv leaves the module dv untouched. Find uses the table's default
            ' case-insensitive compare, so "3C" counts as present.
            Dim dv As New DataView(dt) With {.Sort = "Potency"}
            Dim indx As Int32 = dv.Find("3c")
            If indx < 0 Then
                strOutcome = "INSERT INTO [Potency] ([Potency]) Values(" & Chr(34) & "3c" & Chr(34) & ")"
                comm = New OleDbCommand(strOutcome, oleConn)
                indx = comm.ExecuteNonQuery
            End If
            indx = dv.Find("MT")
            If indx < 0 Then
                strOutcome = "INSERT INTO [Potency] ([Potency]) Values(" & Chr(34) & "MT" & Chr(34) & ")"
                comm = New OleDbCommand(strOutcome, oleConn)
                indx = comm.ExecuteNonQuery
            End If

        Catch ex As Exception
        Finally
            cnn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites outcomes containing "Detioration"; once none are left, later starts change nothing.
    ''' </summary>
    Private Sub Amenddatabase(ByVal cnn As System.Data.OleDb.OleDbConnection)
        ' First time around
        Dim strOutcome As String = "select * from outcomes;"
        Dim comm As OleDbCommand = Nothing
        Dim adapter As OleDbDataAdapter = Nothing
        Dim dt As DataTable = Nothing
        Dim dv As DataView = Nothing
        Try
            If cnn.State <> ConnectionState.Open Then
                cnn.Open()
            End If
            comm = New OleDbCommand(strOutcome, cnn)
            adapter = New OleDbDataAdapter(comm)
            dt = New DataTable
            adapter.Fill(dt)
            dv = New DataView(dt)
            ' Closed before the loop because ExecuteNonQuery opens and closes oleConn for each
            ' update.
            cnn.Close()
            Dim n As Int32
            For n = 0 To dv.Count - 1
                If CStr(dv(n)("Outcome")).IndexOf("Detioration") > -1 Then
                    ' The new value is in single quotes with ' doubled, the match in double quotes
                    ' with " doubled, so either quote in the text stays inside its literal.
                    strOutcome = "UPDATE Outcomes SET [Outcome]='" & CStr(dv(n)("Outcome")).Replace("Detioration", "Deterioration").Replace("'", "''") _
                      & "' WHERE Outcome=""" & CStr(dv(n)("Outcome")).Replace("""", """""") & """"
                    ExecuteNonQuery(strOutcome)
                End If
            Next
        Catch ex As Exception
        Finally
            cnn.Close()
            If Not IsNothing(dv) Then dv.Dispose()
            If Not IsNothing(dt) Then dt.Dispose()
            If Not IsNothing(comm) Then comm.Dispose()
            If Not IsNothing(adapter) Then adapter.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads xml settings from the Cases.xml file
    ''' </summary>
    ''' <remarks>
    ''' This is a generic file for storing the XML settings
    ''' The database folder is expliclitly stored within it.
    ''' It also stores the case summary field settings.
    ''' The file is stored as a pure text file with XML tags and
    ''' strives to follow the ".ini" convention as closely as possible.
    ''' </remarks>
    Sub LoadXMLSettings()
        Try
            ' This local ifr hides the module-level one, which stays unset.
            Dim ifr As New IniFileReader(ApplicationFolder + "Cases.xml")
            Dim bSetting As Boolean = ifr.AllSections.Count > 0
            If bSetting Then bSetting = ifr.AllSections.Contains("settings")
            If bSetting Then bSetting = ifr.AllKeysInSection("settings").Contains("database path")
            If bSetting Then bSetting = ifr.GetIniValue("Settings", "Database Path").Length > 0
            ' An empty file, no Settings section, no Database Path key or an empty value all fall
            ' back to the application folder.
            If Not bSetting Then
                sDataBaseFolder = ApplicationFolder
            Else
                sDataBaseFolder = ifr.GetIniValue("Settings", "Database Path")
            End If
            If Not sDataBaseFolder.EndsWith("\") Then sDataBaseFolder = sDataBaseFolder + "\"

        Catch ex As Exception
            ' On an exception sDataBaseFolder keeps the value it had before the call.
            MessageBox.Show(ex.Message)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Copies oldfield into a new varchar(255) newfield row by row, matched on UID, then drops
    ''' oldfield. UID values are written without quotes, so UID must be numeric. Null values become
    ''' "".
    ''' </summary>
    Sub AmendTableStructure(ByVal table_name As String, ByVal oldfield As String, ByVal newfield As String, ByVal UID As String, ByVal cnn As System.Data.OleDb.OleDbConnection)
        Dim sqlStr As String
        Try
            If cnn.State <> ConnectionState.Open Then cnn.Open()
            ' If the column already exists, the error is shown and the copy still runs into it.
            sqlStr = "ALTER TABLE [" & table_name & "] ADD [" & newfield & "] varchar(255) NULL"
            Dim command = New OleDbCommand(sqlStr, cnn)
            command.ExecuteNonQuery()
        Catch e As Exception
            MsgBox(e.Message(), MsgBoxStyle.OkOnly, "Amending structure")
        End Try

        'Get the record
        Dim cmd As New OleDbCommand("SELECT * FROM [" & table_name & "];", cnn)
        Dim oleAdapter As New OleDbDataAdapter(cmd)
        Dim dt As New DataTable
        Dim i As Int32
        oleAdapter.Fill(dt)
        dv = New DataView(dt)
        ' This loop has no Try of its own, so a failure here reaches the caller and the old column
        ' is not dropped.
        For i = 0 To dv.Count - 1
            sqlStr = "UPDATE [" & table_name & "] SET [" & newfield & "] = " & Chr(34) & Replace("" & dv(i)(oldfield), Chr(34), Chr(34) & Chr(34)) & Chr(34) & " WHERE(["
            sqlStr = sqlStr & UID & "] = " & dv(i)(UID) & ")"
            cmd = New OleDbCommand(sqlStr, cnn)
            cmd.ExecuteNonQuery()
        Next

        Try
            sqlStr = "ALTER TABLE [" & table_name & "] DROP Column [" & oldfield & "]"
            cmd = New OleDbCommand(sqlStr, cnn)
            cmd.ExecuteNonQuery()
        Catch e As Exception
            MsgBox(e.Message(), MsgBoxStyle.OkOnly, "Amending structure")
        Finally
            cnn.Close()
            cmd.Dispose()
            dt.Dispose()
            oleAdapter.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Runs the upgrade only while Patient has no SSID column. All steps share one Try, so a
    ''' failure stops the rest; once SSID exists, a later start will not retry them.
    ''' </summary>
    Sub AmendDBStructure(ByVal cnn As System.Data.OleDb.OleDbConnection)
        Dim dt As New DataTable
        Dim comm As OleDbCommand = Nothing
        Dim adapter As OleDbDataAdapter = Nothing
        Dim sqlStr As String
        Try
            If cnn.State <> ConnectionState.Open Then
                cnn.Open()
            End If
            ' If this read fails, dt has no columns and the upgrade below runs.
            comm = New OleDbCommand("Select * from Patient;", oleConn)
            adapter = New OleDbDataAdapter(comm)
            adapter.Fill(dt)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Filling Datatable")
        Finally
            If Not IsNothing(comm) Then comm.Dispose()
            If Not IsNothing(adapter) Then adapter.Dispose()
        End Try
        If dt.Columns.IndexOf("SSID") > -1 Then
            'if the Patient table contains SSID then we assume everything is fine
            Return
        End If
        'if not,
        Try
            'Add to the Patient table: Occupation, SSID, Diagnosis1, Diagnosis2
            'and Diagnosis3 variables
            sqlStr = "ALTER TABLE [Patient] ADD [Occupation] varchar(50) NULL, [SSID] varchar(20) NULL, [Diagnosis1] memo, [Diagnosis2] memo, [Diagnosis3] memo"
            comm = New OleDbCommand(sqlStr, cnn)
            comm.ExecuteNonQuery()
            'Add "Confidence" variable to the Consultation table
            'and add "RepCImage" & "Hering" to Consultation table
            sqlStr = "ALTER TABLE [Consultation] ADD [Confidence] varchar(20) NULL, [RepCImage] varchar(255), [Hering] INT"
            comm = New OleDbCommand(sqlStr, cnn)
            comm.ExecuteNonQuery()

            'Create new "Confidence" table into the database
            sqlStr = "CREATE TABLE [Confidence] ([Confidence] varchar(20) NULL)"
            comm = New OleDbCommand(sqlStr, cnn)
            comm.ExecuteNonQuery()
            ' The first row is a single space, giving a blank choice.
            sqlStr = "INSERT INTO [Confidence] ([Confidence]) Values(" & Chr(34) & " " & Chr(34) & ")"
            comm = New OleDbCommand(sqlStr, cnn)
            comm.ExecuteNonQuery()
            sqlStr = "INSERT INTO [Confidence] ([Confidence]) Values(" & Chr(34) & "Low" & Chr(34) & ")"
            comm = New OleDbCommand(sqlStr, cnn)
            comm.ExecuteNonQuery()
            sqlStr = "INSERT INTO [Confidence] ([Confidence]) Values(" & Chr(34) & "Fair" & Chr(34) & ")"
            comm = New OleDbCommand(sqlStr, cnn)
            comm.ExecuteNonQuery()
            sqlStr = "INSERT INTO [Confidence] ([Confidence]) Values(" & Chr(34) & "Good" & Chr(34) & ")"
            comm = New OleDbCommand(sqlStr, cnn)
            comm.ExecuteNonQuery()
            sqlStr = "INSERT INTO [Confidence] ([Confidence]) Values(" & Chr(34) & "High" & Chr(34) & ")"
            comm = New OleDbCommand(sqlStr, cnn)
            comm.ExecuteNonQuery()

            sqlStr = "CREATE TABLE [Hering] ([ID] INT, [Hering] varchar(50) NULL)"
            comm = New OleDbCommand(sqlStr, cnn)
            comm.ExecuteNonQuery()

            Dim Hering As New StringBuilder
            ' Entries are "ID_text" separated by "|"; the last has no trailing "|", so Split gives
            ' no empty element. Example: "3_L1 Ectoderm - Deposition / Sycotic" inserts ID 3 with
            ' the text after the underscore; text past a second underscore would be lost.
            Hering.Append("0_ |")
            Hering.Append("1_L1 Ectoderm - Excretion / Psora|")
            Hering.Append("2_L1 Ectoderm - Inflammation / Psora|")
            Hering.Append("3_L1 Ectoderm - Deposition / Sycotic|")
            Hering.Append("4_L1 Ectoderm - Impregnation / Sycotic|")
            Hering.Append("5_L1 Ectoderm - Degeneration / Syphiltic|")
            Hering.Append("6_L1 Ectoderm - Dedifferentiation / Syphiltic|")
            Hering.Append("7_L2 Endoderm - Excretion / Psora|")
            Hering.Append("8_L2 Endoderm - Inflammation / Psora|")
            Hering.Append("9_L2 Endoderm - Deposition / Sycotic|")
            Hering.Append("10_L2 Endoderm - Impregnation / Sycotic|")
            Hering.Append("11_L2 Endoderm - Degeneration / Syphiltic|")
            Hering.Append("12_L2 Endoderm - Dedifferentiation / Syphiltic|")
            Hering.Append("13_L3 Mesenchyme - Excretion / Psora|")
            Hering.Append("14_L3 Mesenchyme - Inflammation / Psora|")
            Hering.Append("15_L3 Mesenchyme - Deposition / Sycotic|")
            Hering.Append("16_L3 Mesenchyme - Impregnation / Sycotic|")
            Hering.Append("17_L3 Mesenchyme - Degeneration / Syphiltic|")
            Hering.Append("18_L3 Mesenchyme - Dedifferentiation / Syphiltic|")
            Hering.Append("19_L4 Mesothilium - Excretion / Psora|")
            Hering.Append("20_L4 Mesothilium - Inflammation / Psora|")
            Hering.Append("21_L4 Mesothilium - Deposition / Sycotic|")
            Hering.Append("22_L4 Mesothilium - Impregnation / Sycotic|")
            Hering.Append("23_L4 Mesothilium - Degeneration / Syphiltic|")
            Hering.Append("24_L4 Mesothilium - Dedifferentiation / Syphiltic|")
            Hering.Append("25_L5 APU - Excretion / Psora|")
            Hering.Append("26_L5 APU - Inflammation / Psora|")
            Hering.Append("27_L5 APU - Deposition / Sycotic|")
            Hering.Append("28_L5 APU - Impregnation / Sycotic|")
            Hering.Append("29_L5 APU - Degeneration / Syphiltic|")
            Hering.Append("30_L5 APU - Dedifferentiation / Syphiltic|")
            Hering.Append("31_L6 Neural - Excretion / Psora|")
            Hering.Append("32_L6 Neural - Inflammation / Psora|")
            Hering.Append("33_L6 Neural - Deposition / Sycotic|")
            Hering.Append("34_L6 Neural - Impregnation / Sycotic|")
            Hering.Append("35_L6 Neural - Degeneration / Syphiltic|")
            Hering.Append("36_L6 Neural - Dedifferentiation / Syphiltic|")
            Hering.Append("37_L7 Celleular - Excretion / Psora|")
            Hering.Append("38_L7 Celleular - Inflammation / Psora|")
            Hering.Append("39_L7 Celleular - Deposition / Sycotic|")
            Hering.Append("40_L7 Celleular - Impregnation / Sycotic|")
            Hering.Append("41_L7 Celleular - Degeneration / Syphiltic|")
            Hering.Append("42_L7 Celleular - Dedifferentiation / Syphiltic")

            Dim strArrayHering() As String
            Dim i1 As Integer
            strArrayHering = Hering.ToString.Split("|")
            Dim HeringVariables As String

            For i1 = 0 To strArrayHering.GetUpperBound(0)
                HeringVariables = strArrayHering(i1).Split("_")(0)
                sqlStr = "INSERT INTO [Hering] ([ID], [Hering]) Values(" & HeringVariables & ", " & Chr(34) & strArrayHering(i1).Split("_")(1) & Chr(34) & ")"
                comm = New OleDbCommand(sqlStr, cnn)
                comm.ExecuteNonQuery()
            Next

        Catch e As Exception
            MsgBox(e.Message(), MsgBoxStyle.OkOnly, "Amending table structure")
        Finally
            cnn.Close()
            comm.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Reads only Consultation's schema; ColumnSize is the maximum text length. A missing column or
    ''' any error returns False.
    ''' </summary>
    Function CheckFieldSize(ByVal sField As String, ByVal nSize As Int16) As Boolean
        Try
            If oleConn.State <> ConnectionState.Open Then
                oleConn.Open()
            End If
            Dim comm As New OleDbCommand("select * from Consultation", oleConn)
            Dim reader As OleDbDataReader
            Dim schemaTable As New DataTable
            reader = comm.ExecuteReader()
            schemaTable = reader.GetSchemaTable()
            comm.Dispose()
            reader.Close()
            oleConn.Close()
            Dim row As DataRow() = schemaTable.Select("ColumnName='" + sField + "'")
            Return row(0)("ColumnSize") = nSize
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Replaces a currency symbol to be based upon the current locale's setting
    ''' This is more global than simply the $ or the £ sign.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetCurrencySymbol() As String
        ' Formats zero as currency and strips digits, "." and ","; e.g. "£0.00" gives "£" and
        ' "0,00 €" gives "€". Other separators stay in the result.
        Return Replace(Replace(Replace(Format(0, "Currency"), ".", ""), "0", ""), ",", "").Trim
    End Function

#End Region

End Module
