''' <summary>
''' Replaces the open case with one parsed from text that holds one rubric per
''' carriage-return-separated line. After an optional save, it clears the clipboard and analysis
''' arrays, closes the repertory forms and refreshes the main form. Each line's chapter is looked up
''' in the Chapters table to choose a book. Its semicolon-separated levels fill the symptom nodes.
''' Its comma-separated remedies are matched against the Remedy list or the user remedies and
''' appended to ClipRem.
''' </summary>
Module modImport
    Friend Sub ImportMacRepCase(ByVal sText As String)
        ' The prompt appears only when the case has changes and ClipRem holds more than one entry.
        ' Yes saves first, No goes on without saving, and Cancel abandons the import.
        If bChangedClipboards And ClipRem.GetUpperBound(0) > 0 Then
            Select Case MessageBox.Show(GetLocalString("You already have a case open.  Do you want to save it?"), GetLocalString("Save"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case Windows.Forms.DialogResult.Yes : fDRAVIRIO.SaveCase(False, "", True, True)
                Case Windows.Forms.DialogResult.Cancel : Exit Sub
            End Select
        End If
        If Not IsNothing(sText) Then
            ' The first dimensions are kept and only one rubric column is left, while the single
            ' ClipRem entry with -1 codes marks it as empty.
            ReDim ClipData(ClipData.GetUpperBound(0), 0)
            ReDim ClipSymp(ClipSymp.GetUpperBound(0), 0)
            ReDim ClipRem(0)
            ClipRem(0).iCodeRem = -1
            ClipRem(0).iCodeSrc = -1
            SaveFileName = ""
            If System.IO.File.Exists(TempSaveDir & sTempFile) Then System.IO.File.Delete(TempSaveDir & sTempFile)
            fDRAVIRIO.PicClips.Refresh()
            Dim FrRep As FrmRepert
            For Each FrRep In cRepertForm
                FrRep.Close()
                FrRep = Nothing
            Next
            ReDim asFreq(10, 0)
            ReDim asMiasm(10, 0)
            ReDim asFamily(10, 0)
            ReDim asState(10, 0)
            ReDim asClass(10, 0)
            ReDim asGeneral(10, 0)
            ReDim asPer(10)
            anRubrictoClip.Clear()
            If booCompressRubric Then
                fDRAVIRIO.PnlExplorer.Refresh()
            Else
                fDRAVIRIO.PicDisplay.Refresh()
            End If
            fDRAVIRIO.Text = "Main"
            For i As Integer = 0 To qItem.GetUpperBound(0)
                qItem(i).Selected = False
            Next
            If fDRAVIRIO.PnlQRep.Visible Then
                fDRAVIRIO.PnlQRep.Refresh()
            End If
            Call ReadUserRemedies()
            ' Chapters are sorted by name so that FindRows can look up each line's chapter by that
            ' key.
            OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Chapters;", OledbConnection1)
            Dim dtCh As New System.Data.DataTable
            OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dtCh)
            dv = New DataView(dtCh)
            dv.Sort = "[Chapter Name]"
            Dim iCount, jCount, iCountRem, iFindResults, iWeight As Integer
            Dim dr() As DataRowView
            Dim drv As DataRowView
            ' The counters start at -1 so that the first increment gives index 0.
            iCount = -1
            jCount = -1
            iCountRem = -1
            Dim sCodes() As String = sText.Split(vbCr)
            Dim RLFA As New ClsCompare.RLFinderAlphaNoCase
            Dim sItm As String
            Dim sRubric As String
            Dim sChaptCode() As String
            ' BinarySearch needs the list sorted by the same alphabetic rule the finder uses, and
            ' the RLSorter order is put back after the loop.
            Remedy.Sort(New ClsCompare.RLSorterAlpha)
            For Each s As String In sCodes
                If s.Trim.Length > 0 Then
                    ' An expected line looks like "Mind;Anxiety;night:3Acon.,Bell", where the text
                    ' before the colon holds the chapter and levels and the text after it holds
                    ' the remedies.
                    sChaptCode = s.Split(":")
                    Dim sTemp As String() = sChaptCode(0).Trim.Split(";")
                    iCount = iCount + 1
                    sItm = ""
                    sRubric = ""
                    ' ReDim Preserve can only grow the last dimension, so each rubric becomes a
                    ' new column.
                    ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), iCount)
                    ReDim Preserve ClipData(ClipData.GetUpperBound(0), iCount)
                    ClipSymp(0, iCount).Initialize()
                    'See if it is a known chapter
                    dr = dv.FindRows(sTemp(0))
                    If Not IsNothing(dr) Then
                        If dr.GetLength(0) > 0 Then
                            ' A book is recorded only when a matching chapter row names a 2012
                            ' book; otherwise the value stays empty and the check below sets
                            ' Imported.
                            For Each drv In dr
                                If drv("Book Name").ToString.Contains("2012") Then
                                    ClipData(0, iCount).Book = dr(0)("Book Name")
                                    Exit For
                                End If
                            Next
                        Else
                            ClipData(0, iCount).Book = "Imported"
                        End If
                    Else
                        ClipData(0, iCount).Book = "Imported"
                    End If
                    If String.IsNullOrEmpty(ClipData(0, iCount).Book) Then ClipData(0, iCount).Book = "Imported"
                    For jCount = 1 To sTemp.GetUpperBound(0)
                        ' Characters are cut from the end until no "(" remains, so "night (2)"
                        ' becomes "night", and any text after the bracket is lost as well.
                        While sTemp(jCount).Contains("(")
                            sTemp(jCount) = sTemp(jCount).Substring(0, sTemp(jCount).Length - 1).Trim
                        End While
                        ' The separator is added only when both sides are non-empty, so blank
                        ' levels don't leave a doubled "; ".
                        If sRubric.Length > 0 And sTemp(jCount).Length > 0 Then sRubric = sRubric & "; "
                        sRubric = sRubric & sTemp(jCount)
                        ' Levels 1 to 3 go into sNode(0) to sNode(2), and deeper levels are joined
                        ' with no separator into sNode(4).
                        If jCount < 4 Then
                            ClipSymp(0, iCount).sNode(jCount - 1) = sTemp(jCount)
                        Else
                            sItm = sItm & sTemp(jCount)
                            If jCount = sTemp.GetUpperBound(0) Then
                                ClipSymp(0, iCount).sNode(4) = sItm
                                Exit For
                            End If
                        End If
                    Next
                    ClipSymp(0, iCount).strRubric = sRubric
                    ClipData(0, iCount).Weight = 1
                    ' Firstrem and Lastrem mark this rubric's range in ClipRem; when no remedy
                    ' matches, Lastrem is Firstrem - 1 and lCrossRef is 0.
                    ClipData(0, iCount).Firstrem = iCountRem + 1
                    ClipData(0, iCount).Chapter = sTemp(0)
                    ' Remedies are read only when the line has exactly one colon, so a line with
                    ' none or with several colons keeps an empty range.
                    If sChaptCode.GetLength(0) = 2 Then
                        Dim sRem() As String = sChaptCode(1).Split(",")
                        For Each sRemed As String In sRem
                            ' Dots are removed and a single leading digit becomes the weight, so
                            ' "3Acon." gives weight 3 and the name "Acon"; with no digit the
                            ' weight is 1.
                            sRemed = sRemed.Replace(".", "").Trim
                            If sRemed.Length > 0 Then
                                If IsNumeric(sRemed.Substring(0, 1)) Then
                                    iWeight = CInt(sRemed.Substring(0, 1))
                                    sRemed = sRemed.Substring(1)
                                Else
                                    iWeight = 1
                                End If
                                ' The slot is reserved before the lookup, and if every lookup
                                ' fails the counter steps back so the next remedy reuses that
                                ' slot.
                                iCountRem = iCountRem + 1
                                ReDim Preserve ClipRem(iCountRem)
                                iFindResults = Remedy.BinarySearch(sRemed, RLFA)
                                If iFindResults > -1 Then
                                    ClipRem(iCountRem).iCodeSrc = -1
                                    ' The weight and the remedy ID are packed into one number, so
                                    ' weight 3 and ID 42 give 30042.
                                    ClipRem(iCountRem).iCodeRem = (iWeight * 10000) + CType(Remedy(iFindResults), RemedyList).ID
                                Else
                                    ' The search is retried with a trailing dot, because the dots
                                    ' were removed above.
                                    iFindResults = Remedy.BinarySearch(sRemed & ".", RLFA)
                                    If iFindResults > -1 Then
                                        ClipRem(iCountRem).iCodeSrc = -1
                                        ClipRem(iCountRem).iCodeRem = (iWeight * 10000) + CType(Remedy(iFindResults), RemedyList).ID
                                    Else
                                        If Not IsNothing(aURem) Then
                                            ' As a last step, the abbreviation is matched against
                                            ' the user remedies, ignoring case.
                                            iFindResults = Array.FindIndex(aURem, Function(u) String.Compare(u.sAbb, sRemed, True) = 0)
                                            If iFindResults > -1 Then
                                                ClipRem(iCountRem).iCodeSrc = -1
                                                ClipRem(iCountRem).iCodeRem = (iWeight * 10000) + aURem(iFindResults).nRemNo
                                            Else
                                                iCountRem = iCountRem - 1
                                            End If
                                        Else
                                            iCountRem = iCountRem - 1
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                    ClipData(0, iCount).Lastrem = iCountRem
                    ClipSymp(0, iCount).lCrossRef = iCountRem - ClipData(0, iCount).Firstrem + 1
                End If
            Next
            Remedy.Sort(New ClsCompare.RLSorter)
            fDRAVIRIO.TsddRepertorise.Enabled = True
            MessageBox.Show(GetLocalString("Case imported."))
        Else
            MessageBox.Show(GetLocalString("Select a case to import."))
        End If
    End Sub
End Module
