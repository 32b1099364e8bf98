' Copies highlighted rubrics from a symptom grid into a numbered clipboard window, creates and
' sizes those windows, and holds helpers for settings lookup, text measurement and chart tallies.
' CopyClipReptoClipboard calls ActivateClipboard to fetch or build the FrmClip for a clipboard
' index. It then appends each accepted rubric to that clipboard's row of the shared ClipSymp
' array, adds a matching ClipData record, and copies the rubric's remedies to the end of ClipRem,
' which ClipData's Firstrem and Lastrem point into. GetDefaultSng and GetDefaultLng prefer the
' VisionSettings.mdb store, fall back to the INI file and write the value back to the store. The
' two FillData overloads count, per named field, how many of a rubric's remedies carry each value,
' into either a two-row string array or a list.
Option Strict Off
Option Explicit On

Imports System.IO

Imports GalroVex.modDeclare

Partial Module modMain

    ''' <summary>
    ''' Appends rubrics from row sourceIndex of aSymptom to clipboard index: either only the entry
    ''' at nRepIndex when bSingleRep is set, or every highlighted entry in the row. An entry is
    ''' copied only if it is highlighted and NewRubric accepts it for the form. Any exception is
    ''' swallowed, but the Finally block still marks the clipboards changed and resizes the window.
    ''' </summary>
    Public Sub CopyClipReptoClipboard(ByVal aSymptom(,) As Symptom, ByVal sourceIndex As Integer, ByVal index As Integer, Optional ByVal bSingleRep As Boolean = False, Optional ByVal nRepIndex As Integer = 0)
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim n As Integer
        Dim f As FrmClip = Nothing

        Try
            ' Must run first: it sets f, and f.clipindex selects the ClipSymp and ClipData row
            ' used below.
            ActivateClipboard(index, f)
            ' n becomes the column of the last filled rubric in this clipboard, or -1 when it is
            ' empty. A single-column array whose only slot has no rubric counts as empty.
            ' Otherwise the first empty rubric ends the filled run: rubrics in columns 0 to 2 with
            ' column 3 empty give n = 2, and a row with no empty slot gives n = the upper bound.
            If ClipSymp.GetUpperBound(1) = 0 And Len(ClipSymp(f.clipindex, ClipSymp.GetUpperBound(1)).strRubric) = 0 Then
                n = -1
            Else
                For i = 0 To ClipSymp.GetUpperBound(1)
                    If Len(ClipSymp(f.clipindex, i).strRubric) = 0 Then Exit For
                Next i
                If i <= ClipSymp.GetUpperBound(1) Then
                    n = i - 1
                Else
                    n = ClipSymp.GetUpperBound(1)
                End If
            End If

            ' Single mode looks only at nRepIndex but applies the same highlight and NewRubric
            ' checks as the loop below.
            If bSingleRep Then
                i = nRepIndex
                If aSymptom(sourceIndex, i).bHighlight = True Then
                    If NewRubric(aSymptom(sourceIndex, i), f) Then
                        n = n + 1
                        ' The first dimension stays fixed at 10, because ReDim Preserve may only
                        ' change the last dimension; growing the column count keeps every
                        ' clipboard row.
                        If n > ClipSymp.GetUpperBound(1) Then ReDim Preserve ClipSymp(10, n)
                        With ClipSymp(f.clipindex, n)
                            .Initialize()
                            ' The whole structure is assigned first, then bHighlight is cleared so
                            ' the copy does not appear selected in the clipboard. The field
                            ' assignments that follow set the same values from the source again.
                            ClipSymp(f.clipindex, n) = aSymptom(sourceIndex, i)
                            .bHighlight = False
                            .combine = aSymptom(sourceIndex, i).combine
                            .iBkPt = aSymptom(sourceIndex, i).iBkPt
                            .iBkSrc = aSymptom(sourceIndex, i).iBkSrc
                            .iNumRem = aSymptom(sourceIndex, i).iNumRem
                            .isrch = aSymptom(sourceIndex, i).isrch
                            .lAudRef = aSymptom(sourceIndex, i).lAudRef
                            .lBmpRef = aSymptom(sourceIndex, i).lBmpRef
                            .lCrossRef = aSymptom(sourceIndex, i).lCrossRef
                            .lOrdRef = aSymptom(sourceIndex, i).lOrdRef
                            .lPosn = aSymptom(sourceIndex, i).lPosn
                            .lRemAdd = aSymptom(sourceIndex, i).lRemAdd
                            .lthemes = aSymptom(sourceIndex, i).lthemes
                            .lVidRef = aSymptom(sourceIndex, i).lVidRef
                            .strRubric = aSymptom(sourceIndex, i).strRubric
                            .sNode = aSymptom(sourceIndex, i).sNode
                        End With

                        ' ClipData is kept at least as wide as the rubric columns, and its first
                        ' dimension is kept unchanged.
                        If n > ClipData.GetUpperBound(1) Then ReDim Preserve ClipData(ClipData.GetUpperBound(0), n)
                        ' Counter keeps the 1-based position of the rubric in the source row.
                        ' Weight resets to 1 and the Elim, Caus and RuleOut flags are cleared,
                        ' while Chapter and Book come from the source's ClipData record.
                        ClipData(f.clipindex, n).Counter = i + 1
                        ClipData(f.clipindex, n).Weight = 1
                        ClipData(f.clipindex, n).Elim = False
                        ClipData(f.clipindex, n).Caus = False
                        ClipData(f.clipindex, n).RuleOut = False
                        ClipData(f.clipindex, n).Chapter = ClipData(sourceIndex, i).Chapter
                        ClipData(f.clipindex, n).Book = ClipData(sourceIndex, i).Book
                        ' The remedies are copied to the end of the shared ClipRem array. Example:
                        ' with ClipRem's upper bound at 49 and lCrossRef = 3, Firstrem is 50 and
                        ' the array grows to 52. Entries 50 to 52 then receive the source's
                        ' remedies, starting at the source's Firstrem, and Lastrem is 52.
                        ClipData(f.clipindex, n).Firstrem = ClipRem.GetUpperBound(0) + 1
                        j = ClipRem.GetUpperBound(0)
                        ReDim Preserve ClipRem(UBound(ClipRem) + aSymptom(sourceIndex, i).lCrossRef)
                        For k = 0 To aSymptom(sourceIndex, i).lCrossRef - 1
                            j = j + 1
                            ClipRem(j) = ClipRem(ClipData(sourceIndex, i).Firstrem + k)
                        Next k
                        ClipData(f.clipindex, n).Lastrem = j
                        ' With lCrossRef = 0 nothing is copied and j stays at the old upper bound,
                        ' one below Firstrem, so Lastrem is raised to Firstrem to keep Lastrem >=
                        ' Firstrem.
                        If ClipData(f.clipindex, n).Lastrem < ClipData(f.clipindex, n).Firstrem Then ClipData(f.clipindex, n).Lastrem = ClipData(f.clipindex, n).Firstrem
                        ' Applied only when the bEqualisation setting is on, and only after the
                        ' remedy range is in place, since RepEqualisation receives the new
                        ' ClipData record together with ClipRem.
                        If bEqualisation Then RepEqualisation(ClipData(f.clipindex, n), ClipRem)
                    End If
                End If

            Else

                ' Scans every column of the source row. The body repeats the single-entry steps
                ' above for each highlighted, accepted rubric, with i as the source column.
                For i = 0 To aSymptom.GetUpperBound(1)
                    If aSymptom(sourceIndex, i).bHighlight = True Then
                        If NewRubric(aSymptom(sourceIndex, i), f) Then
                            n = n + 1
                            If n > ClipSymp.GetUpperBound(1) Then ReDim Preserve ClipSymp(10, n)
                            With ClipSymp(f.clipindex, n)
                                .Initialize()
                                ClipSymp(f.clipindex, n) = aSymptom(sourceIndex, i)
                                .bHighlight = False
                                .combine = aSymptom(sourceIndex, i).combine
                                .iBkPt = aSymptom(sourceIndex, i).iBkPt
                                .iBkSrc = aSymptom(sourceIndex, i).iBkSrc
                                .iNumRem = aSymptom(sourceIndex, i).iNumRem
                                .isrch = aSymptom(sourceIndex, i).isrch
                                .lAudRef = aSymptom(sourceIndex, i).lAudRef
                                .lBmpRef = aSymptom(sourceIndex, i).lBmpRef
                                .lCrossRef = aSymptom(sourceIndex, i).lCrossRef
                                .lOrdRef = aSymptom(sourceIndex, i).lOrdRef
                                .lPosn = aSymptom(sourceIndex, i).lPosn
                                .lRemAdd = aSymptom(sourceIndex, i).lRemAdd
                                .lthemes = aSymptom(sourceIndex, i).lthemes
                                .lVidRef = aSymptom(sourceIndex, i).lVidRef
                                .strRubric = aSymptom(sourceIndex, i).strRubric
                                .sNode = aSymptom(sourceIndex, i).sNode
                            End With

                            If n > ClipData.GetUpperBound(1) Then ReDim Preserve ClipData(ClipData.GetUpperBound(0), n)
                            ClipData(f.clipindex, n).Counter = i + 1
                            ClipData(f.clipindex, n).Weight = 1
                            ClipData(f.clipindex, n).Elim = False
                            ClipData(f.clipindex, n).Caus = False
                            ClipData(f.clipindex, n).RuleOut = False
                            ClipData(f.clipindex, n).Chapter = ClipData(sourceIndex, i).Chapter
                            ClipData(f.clipindex, n).Book = ClipData(sourceIndex, i).Book
                            ClipData(f.clipindex, n).Firstrem = ClipRem.GetUpperBound(0) + 1
                            j = ClipRem.GetUpperBound(0)
                            ReDim Preserve ClipRem(UBound(ClipRem) + aSymptom(sourceIndex, i).lCrossRef)
                            For k = 0 To aSymptom(sourceIndex, i).lCrossRef - 1
                                j = j + 1
                                ClipRem(j) = ClipRem(ClipData(sourceIndex, i).Firstrem + k)
                            Next k
                            ClipData(f.clipindex, n).Lastrem = j
                            If ClipData(f.clipindex, n).Lastrem < ClipData(f.clipindex, n).Firstrem Then ClipData(f.clipindex, n).Lastrem = ClipData(f.clipindex, n).Firstrem
                            If bEqualisation Then RepEqualisation(ClipData(f.clipindex, n), ClipRem)
                        End If
                    End If
                Next i
            End If

        Catch ex As Exception

        Finally
            ' Runs even after an error, so the clipboards are flagged as changed whenever this
            ' method is called.
            bChangedClipboards = True

            ' A maximized window keeps its size. Otherwise the height becomes the painted content
            ' height plus the form's space outside PicDisplay plus 10 pixels, then it is trimmed
            ' so the bottom edge stays on the desktop.
            If f.WindowState <> FormWindowState.Maximized Then
                Using gPaint As Graphics = f.PicDisplay.CreateGraphics
                    f.Height = f.PaintPage(f.PicDisplay, New System.Windows.Forms.PaintEventArgs(gPaint, New Rectangle(0, 0, f.PicDisplay.Width, f.PicDisplay.Height))) + f.Height - f.PicDisplay.Height + 10
                End Using
                If f.Bottom > DeskTopRct.Bottom Then f.Height = DeskTopRct.Height - f.Top
            End If
            ' The window is shown only if the clipboard holds at least one rubric, whether from
            ' before or added here.
            If n > -1 Then f.Show()
        End Try

    End Sub


    ''' <summary>
    ''' Returns through f the clipboard window for index, taken from the cClipForm collection under
    ''' the key "C" &amp; index. When that lookup throws, a new window is built from the saved
    ''' gaCBSet(index) settings and registered instead. The Finally block runs in both cases and
    ''' grows a normal-state window to fit its rubrics.
    ''' </summary>
    Public Sub ActivateClipboard(ByVal index As Integer, ByRef f As FrmClip)
        Dim i As Integer
        Dim j As Single

        Try
            ' A missing key makes the collection lookup throw, and that exception is the path that
            ' creates the form.
            f = cClipForm(CStr("C" & index))
        Catch ex As Exception
            f = New FrmClip
            cClipForm.Add(f, CStr("C" & index))
            With f
                .Username = gaCBSet(index).Username
                .bShowClipNoRem = gaCBSet(index).bShowClipNoRem
                .Size = gaCBSet(index).clientsize
                .Location = gaCBSet(index).location
                ' Positions left of or above the desktop are moved to 0. Positions past the right
                ' or bottom edge are moved so the form's far edge lines up with that desktop edge;
                ' for example, with the desktop right at 1920 and width 400, X = 2000 becomes
                ' 1520.
                If .Location.X < 0 Then
                    .SetBounds(0, .Location.Y, 0, 0, BoundsSpecified.Location)
                ElseIf .Location.X > DeskTopRct.Right Then
                    .SetBounds(DeskTopRct.Right - .Width, .Location.Y, 0, 0, BoundsSpecified.Location)
                End If
                If .Location.Y < 0 Then
                    .SetBounds(.Location.X, 0, 0, 0, BoundsSpecified.Location)
                ElseIf .Location.Y > DeskTopRct.Bottom Then
                    .SetBounds(.Location.X, DeskTopRct.Bottom - .Height, 0, 0, BoundsSpecified.Location)
                End If
                .WindowState = gaCBSet(index).Windowstate

                ' clipindex ties the form to its row in ClipSymp, ClipData and fntClipStd. Slot 0
                ' of the row is initialized so a new clipboard starts empty.
                .clipindex = index
                ClipSymp(f.clipindex, 0).Initialize()
                ' A user-given name is used as the caption; otherwise the localized word is
                ' followed by the clipboard index.
                If Len(.Username) > 0 Then
                    .Text = .Username
                Else
                    .Text = GetLocalString("Clipboard") & " " & .clipindex
                End If
            End With
        Finally
            ' TsbRepMultiAn on fDRAVIRIO is enabled only while cClipForm holds more than one form.
            fDRAVIRIO.TsbRepMultiAn.Enabled = cClipForm.Count > 1

            ' A minimized window is restored so that the size fitting below applies to it.
            If f.WindowState = FormWindowState.Minimized Then f.WindowState = FormWindowState.Normal

            If f.WindowState = FormWindowState.Normal Then
                ' The style flags of the clipboard's standard font are combined into nStyle, a
                ' module-level field, to build the font used for measuring.
                With fntClipStd(f.clipindex, 0)
                    nStyle = FontStyle.Regular
                    If .Bold Then nStyle = nStyle + FontStyle.Bold
                    If .Italic Then nStyle = nStyle + FontStyle.Italic
                    If .Underline Then nStyle = nStyle + FontStyle.Underline
                    Dim fReading As New Font(.Name, .Size, nStyle)
                    Dim gReading As Graphics = f.PicDisplay.CreateGraphics
                    ' Sums the wrapped height of each non-null rubric at the display width less
                    ' 75. The form is then made at least that sum plus 100 tall; it is never
                    ' shrunk here.
                    For i = 0 To ClipSymp.GetUpperBound(1)
                        If Not IsNothing(ClipSymp(f.clipindex, i).strRubric) Then j = j + gReading.MeasureString(ClipSymp(f.clipindex, i).strRubric, fReading, f.PicDisplay.Width - 75).Height
                    Next i
                    fReading.Dispose()
                    gReading.Dispose()
                    If f.Height < j + 100 Then f.Height = j + 100
                End With
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Maps sField through two lookup tables, reading both whole tables on each call through the
    ''' shared OledbCommand1 and OledbDataAdapter1 fields. A row of [Miasm Types] whose [Type Text]
    ''' equals sField yields the column named by sMiasmTypeText. Failing that, a row of States whose
    ''' StateTypeText equals it yields the column named by sStateTypeText. Failing both, sField
    ''' comes back unchanged, and any error returns an empty string.
    ''' </summary>
    Public Function FieldNameTranslate(ByVal sField As String) As String
        Dim dTable As DataTable = Nothing
        Dim dView As DataView = Nothing

        Try
            OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM [Miasm Types];", OledbConnection1)
            dTable = New DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dTable)

            dView = New DataView(dTable)
            ' Single quotes are doubled so the value stays a literal inside the RowFilter
            ' expression, e.g. a'b becomes 'a''b'.
            dView.RowFilter = "[Type Text] = '" & Replace(sField, "'", "''") & "'"
            If dView.Count > 0 Then
                ' Only the first match is used, and the Finally block still disposes the objects
                ' after this Return.
                Return dView(0)(sMiasmTypeText)
            End If

            ' The first query's objects are disposed before the shared fields are reassigned for
            ' the second query.
            If Not IsNothing(dView) Then dView.Dispose()
            If Not IsNothing(dTable) Then dTable.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

            OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM States;", OledbConnection1)
            dTable = New DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dTable)

            dView = New DataView(dTable)
            dView.RowFilter = "StateTypeText = '" & Replace(sField, "'", "''") & "'"
            If dView.Count > 0 Then
                Return dView(0)(sStateTypeText)
            End If

            Return sField

        Catch
        Finally

            If Not IsNothing(dView) Then dView.Dispose()
            If Not IsNothing(dTable) Then dTable.Dispose()
            If Not IsNothing(OledbDataAdapter1) Then OledbDataAdapter1.Dispose()
            If Not IsNothing(OledbCommand1) Then OledbCommand1.Dispose()

        End Try

        Return ""
    End Function


    ''' <summary>
    ''' Reads a Single setting for section sAppName and key sKeyName. When VisionSettings.mdb exists
    ''' in sAppPath, a value found by ReadSettingsFile is returned directly. Otherwise the value
    ''' comes from the INI file lpFileName with nDefault as its default, and is then written into
    ''' the database so later calls find it there.
    ''' </summary>
    Function GetDefaultSng(ByVal sAppName As String, ByVal sKeyName As String, ByVal nDefault As Single) As Single
        Dim iResult As Integer
        Dim nReturn As Single
        Dim nSize As Integer
        Dim sReturn As String

        If File.Exists(sAppPath & "VisionSettings.mdb") Then
            If ReadSettingsFile(sAppName, sKeyName, nReturn, nDefault) Then
                Return nReturn
            End If
        End If
        ' A 255-space buffer receives the text. The API returns the count of characters it copied,
        ' so only that prefix is used.
        sReturn = Space(255)
        nSize = Len(sReturn)
        iResult = GetPrivateProfileString(sAppName, sKeyName, nDefault, sReturn, nSize, lpFileName)
        ' With Option Strict Off the text is converted to Single on assignment.
        GetDefaultSng = Left(sReturn, iResult)
        If File.Exists(sAppPath & "VisionSettings.mdb") Then
            WriteSettingsFile(sAppName, sKeyName, GetDefaultSng)
        End If
    End Function

    ''' <summary>
    ''' Performs the same lookup and write-back as GetDefaultSng, but for an Integer setting, with
    ''' nDefault defaulting to 0.
    ''' </summary>
    Function GetDefaultLng(ByVal sAppName As String, ByVal sKeyName As String, Optional ByVal nDefault As Integer = 0) As Integer
        Dim iResult As Integer
        Dim nReturn As Integer
        Dim nSize As Integer
        Dim sReturn As String

        If File.Exists(sAppPath & "VisionSettings.mdb") Then
            If ReadSettingsFile(sAppName, sKeyName, nReturn, nDefault) Then
                Return nReturn
            End If
        End If
        sReturn = Space(255)
        nSize = Len(sReturn)
        iResult = GetPrivateProfileString(sAppName, sKeyName, nDefault, sReturn, nSize, lpFileName)
        ' Substring keeps the iResult characters copied by the API before CLng converts them.
        GetDefaultLng = CLng(sReturn.Substring(0, iResult))
        If File.Exists(sAppPath & "VisionSettings.mdb") Then
            WriteSettingsFile(sAppName, sKeyName, GetDefaultLng)
        End If

    End Function


    ''' <summary>
    ''' Returns two regions within rDraw: element 0 covers the first character of measureString and
    ''' element 1 its last, marking where the drawn text starts and ends. MeasureTrailingSpaces
    ''' keeps a trailing space measurable. The string needs at least one character, since the second
    ''' range starts at its length minus one.
    ''' </summary>
    Function GetLimitRegions(ByVal measureString As String, _
            ByVal stringFont As Font, ByVal rDraw As RectangleF, _
            ByVal eg As Graphics) As Region()

        Dim stringRanges(1) As CharacterRange
        stringRanges(0) = New CharacterRange(0, 1)
        stringRanges(1) = New CharacterRange(Len(measureString) - 1, 1)
        Dim firstLastFormat As New StringFormat()
        firstLastFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        firstLastFormat.SetMeasurableCharacterRanges(stringRanges)
        ' The array created here is replaced by the one MeasureCharacterRanges returns, which has
        ' one region per range.
        Dim drawRegions(2) As Region
        ' Measure the width of the first and last characters.
        drawRegions = eg.MeasureCharacterRanges(measureString, _
            stringFont, rDraw, firstLastFormat)
        Return drawRegions
    End Function

    ''' <summary>
    ''' Returns one region covering the whole of measureString as laid out in rDraw, with trailing
    ''' spaces counted.
    ''' </summary>
    Function GetWholeRegions(ByVal measureString As String, _
            ByVal stringFont As Font, ByVal rDraw As RectangleF, _
            ByVal eg As Graphics) As Region()

        Dim stringRanges(0) As CharacterRange
        stringRanges(0) = New CharacterRange(0, Len(measureString))
        Dim firstLastFormat As New StringFormat()
        firstLastFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        firstLastFormat.SetMeasurableCharacterRanges(stringRanges)
        Dim drawRegions(1) As Region
        ' Measure the whole string.
        drawRegions = eg.MeasureCharacterRanges(measureString, _
            stringFont, rDraw, firstLastFormat)
        Return drawRegions
    End Function

    ''' <summary>
    ''' The grade is the part of the code above the low four digits, which FillData reads with Mod
    ''' 10000 as the remedy number. Results below 1 become 1: for example, 30123 gives 3, and 512
    ''' gives 0, which is raised to 1.
    ''' </summary>
    Public Function GetGradeValue(ByVal iCodeRem As Integer) As Integer
        GetGradeValue = iCodeRem \ 10000
        If GetGradeValue < 1 Then GetGradeValue = 1
    End Function

    Public Sub FullRestriction()
        ' Shows the localized text for Hardcode183_str as an information box.
        MsgBox(LocGetStr(ELocGuruStringID.Hardcode183_str), MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Counts, for rubric Index in recSymptom, how many of its remedies carry each value of the
    ''' fields named in sField, using dv as the remedy table. chdata is a two-row table: row 0 holds
    ''' value names and row 1 their counts as text. New names are appended after the last filled
    ''' column, and errors are reported in a message box titled FillData.
    ''' </summary>
    Public Sub FillData(ByRef chdata(,) As String, ByVal Index As Integer, ByVal dv As DataView, ByVal sField() As String, ByVal sCode() As String)

        Dim i As Integer, k As Integer, j As Integer, iCt As Integer, l As Integer
        Dim bFound As Boolean, bOK As Boolean, RemField As String
        Dim lRemArr As New List(Of Drug)

        ' iCt is the last used column, and an empty name in the final column is treated as an
        ' unused slot. The array then gets 100 spare columns, which are trimmed at the end.
        If Len(chdata(0, chdata.GetUpperBound(1))) = 0 Then
            iCt = chdata.GetUpperBound(1) - 1
        Else
            iCt = chdata.GetUpperBound(1)
        End If

        Try
            ReDim Preserve chdata(1, iCt + 100)
            Dim I1 As Integer
            Dim I2 As Integer

            ' Both branches give the same bounds, so the loop covers only Index, and Index = -1
            ' processes nothing.
            If booCompressRubric Then
                I1 = Index
                I2 = Index
            Else
                I1 = Index
                I2 = Index
            End If

            ' DataView.Find searches the sort key, so sorting on Remedy_Number lets Find look up a
            ' remedy number.
            dv.Sort = "Remedy_Number"
            For Index = I1 To I2
                If Index = -1 Then Exit For

                'Append sub-rubric remedies
                For i = 0 To recSymptom(Index).lCrossRef - 1
                    RemField = ""
                    ' The rubric's remedies are lCrossRef consecutive recRemedy entries starting
                    ' at iNumRem \ RemedyFileSize, and the entries in uRem are appended after
                    ' them. A remedy present in both lists is counted twice.
                    lRemArr.Add(recRemedy(recSymptom(Index).iNumRem \ RemedyFileSize + i))
                Next i

                If Not IsNothing(recSymptom(Index).uRem) Then
                    For j = 0 To recSymptom(Index).uRem.Count - 1
                        lRemArr.Add(recSymptom(Index).uRem(j))
                    Next
                End If


                For i = 0 To lRemArr.Count - 1
                    ' Remedies rejected by NotExcludedAuthor are skipped, as are those whose
                    ' number, iCodeRem Mod 10000, has no row in dv.
                    If NotExcludedAuthor(lRemArr(i)) Then

                        l = dv.Find(lRemArr(i).iCodeRem Mod 10000)
                        If l > -1 Then
                            bFound = False
                            ' Each named field adds separately, so one remedy can raise several
                            ' names. A null field is skipped. When sCode(j) names a column, the
                            ' field counts only if that column is non-zero, while an empty
                            ' sCode(j) accepts it unconditionally.
                            For j = 0 To UBound(sField)
                                If Not IsDBNull(dv(l).Item(sField(j))) Then
                                    RemField = CStr(dv(l).Item(sField(j))).ToUpper
                                    If Len(sCode(j)) = 0 Then
                                        bOK = True
                                    Else
                                        bOK = (NulltoZero(dv(l).Item(sCode(j))) <> 0)
                                    End If
                                    If bOK Then
                                        bFound = False
                                        ' Names compare case-insensitively, so SULPHUR from the
                                        ' data matches a stored Sulphur and raises its count. The
                                        ' scan also passes the empty spare columns, which never
                                        ' match a non-empty name.
                                        For k = 0 To chdata.GetUpperBound(1)
                                            If String.Compare(chdata(0, k), RemField, True) = 0 Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next k
                                        If bFound Then
                                            chdata(1, k) = CStr(Val(chdata(1, k)) + 1)
                                        Else
                                            iCt = iCt + 1
                                            If iCt > chdata.GetUpperBound(1) Then ReDim Preserve chdata(1, iCt + 100)
                                            ' A new name is stored with its first letter
                                            ' upper-case and the rest lower-case, e.g. SULPHUR
                                            ' becomes Sulphur, with count 1. The array gets
                                            ' another 100 columns whenever iCt runs past its end.
                                            chdata(0, iCt) = RemField.Substring(0, 1) & RemField.Substring(1).ToLower
                                            chdata(1, iCt) = 1
                                        End If
                                    End If
                                End If
                            Next j
                        End If
                    End If
                Next i
            Next Index

            ' The spare columns are cut off, and when no name exists at all a single empty column
            ' remains.
            If iCt > -1 Then
                ReDim Preserve chdata(1, iCt)
            Else
                ReDim chdata(1, 0)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, , "FillData")

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Performs the same count as the array overload, but each name is an RCRemedy in chdata with
    ''' SRem and Count. New names are simply added to the list, so no growing or trimming is needed.
    ''' </summary>
    Public Sub FillData(ByRef chdata As List(Of RCRemedy), ByVal Index As Integer, ByVal dv As DataView, ByVal sField() As String, ByVal sCode() As String)

        Dim i As Integer, k As Integer, j As Integer, l As Integer
        Dim bFound As Boolean, bOK As Boolean, RemField As String
        Dim lRemArr As New List(Of Drug)

        Try

            Dim I1 As Integer
            Dim I2 As Integer

            If booCompressRubric Then
                I1 = Index
                I2 = Index
            Else
                I1 = Index
                I2 = Index
            End If

            ' As in the array overload, Find needs Remedy_Number as the sort key.
            dv.Sort = "Remedy_Number"

            For Index = I1 To I2
                If Index = -1 Then Exit For

                'Append sub-rubric remedies
                For i = 0 To recSymptom(Index).lCrossRef - 1
                    RemField = ""
                    lRemArr.Add(recRemedy(recSymptom(Index).iNumRem \ RemedyFileSize + i))
                Next i

                If Not IsNothing(recSymptom(Index).uRem) Then
                    For j = 0 To recSymptom(Index).uRem.Count - 1
                        lRemArr.Add(recSymptom(Index).uRem(j))
                    Next
                End If


                For i = 0 To lRemArr.Count - 1
                    If NotExcludedAuthor(lRemArr(i)) Then

                        l = dv.Find(lRemArr(i).iCodeRem Mod 10000)
                        If l > -1 Then
                            bFound = False
                            For j = 0 To UBound(sField)
                                If Not IsDBNull(dv(l).Item(sField(j))) Then
                                    RemField = CStr(dv(l).Item(sField(j))).ToUpper
                                    If Len(sCode(j)) = 0 Then
                                        bOK = True
                                    Else
                                        bOK = (NulltoZero(dv(l).Item(sCode(j))) <> 0)
                                    End If
                                    If bOK Then
                                        bFound = False
                                        ' Case-insensitive search. A match raises Count; otherwise
                                        ' a new RCRemedy with the capitalised name and Count 1 is
                                        ' added.
                                        For k = 0 To chdata.Count - 1
                                            If String.Compare(chdata(k).SRem, RemField, True) = 0 Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next k
                                        If bFound Then
                                            chdata(k).Count += 1
                                        Else
                                            Dim crec As New RCRemedy
                                            crec.SRem = RemField.Substring(0, 1) & RemField.Substring(1).ToLower
                                            crec.Count = 1
                                            chdata.Add(crec)
                                        End If
                                    End If
                                End If
                            Next j
                        End If
                    End If
                Next i
            Next Index

        Catch ex As Exception
            MsgBox(ex.Message, , "FillData")

        Finally

        End Try

    End Sub

End Module
