Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Data.OleDb
Imports GalroVex.ModSort
Imports GalroVex.ModLocal
Imports GalroVex.ModMain

Partial Module modSearch
	
    ''' <summary>
    ''' Adds the remedies found by the materia medica search as one "Virtual Rubric" clipping in
    ''' each target clipboard. When the target is not clipboard 0, it also adds the same clipping to
    ''' the main clipboard. nGrade picks which search entries count: 2 means all, 1 means the
    ''' selected book, 0 means the selected entry. bCommon keeps only the remedies found in every
    ''' book.
    ''' </summary>
    Public Sub CopySearchMM2(ByVal strSymName As String, ByVal index As Integer, ByVal nGrade As Integer, Optional ByVal bCommon As Boolean = False)
        Dim secd As Short
        Dim secd0 As Short

        Dim Collen As Short
        Dim z As Integer
        Dim nFound As Integer
        Dim v As Integer

        Dim j As Integer

        Dim thisitem As modDeclare.Drug
        Dim coll1 As New ArrayList
        Dim rs1 As DataTable = Nothing
        Dim RemTable As DataTable
        Dim rs4 As DataTable
        Dim MMRemView As DataView = Nothing
        Dim RemView As DataView
        Dim BookNume As String
        Dim ChapNume As String
        Dim v2 As Short
        Dim hh As Integer
        Dim GenMMrubr As DataView = Nothing
        Dim highind As Integer
        Dim stlu As SLU
        Dim tm1 As String
        Dim indx As Integer

        Try
            Dim sko As New ArrayList

            ' Each entry in aCPHL names a target clipboard. The number after its first two
            ' characters is the clipboard index. With no entries, only the passed index is used.
            If fDRAVIRIO.aCPHL.Count > 0 Then
                For hh = 0 To fDRAVIRIO.aCPHL.Count - 1
                    sko.Add(CStr(fDRAVIRIO.aCPHL(hh)).Substring(2))
                Next
            Else
                sko.Add(index)
            End If

            ' Each string from sko is converted to Integer here. A remainder that is not numeric
            ' raises, and the outer Catch ends the whole run.
            For Each indx In sko
                index = indx
                Dim aBookRem As New List(Of Integer())

                If fDRAVIRIO.picrowindex < 0 Then
                    fDRAVIRIO.picrowindex = 0
                End If
                'locate for first empty field 
                For j = 0 To ClipData.GetUpperBound(1)
                    If ClipData(index, j).Counter = 0 Then
                        Exit For
                    End If
                Next j
                secd = CShort(j)
                ' ReDim Preserve can only grow the last dimension, so the slot dimension grows by
                ' one to hold the new clipping.
                If secd > ClipData.GetUpperBound(1) And ClipData(index, ClipData.GetUpperBound(1)).Counter <> 0 Then 'if there's already a clipping
                    ReDim Preserve ClipData(ClipData.GetUpperBound(0), secd)
                End If
                ' A nonzero Counter marks the slot as used. The 1-based position is stored there.
                ClipData(index, secd).Counter = j + 1
                ClipData(index, secd).Book = "Virtual Rubric"
                ClipData(index, secd).Chapter = ""
                ' secd is recomputed as the last used slot, which is the one just written.
                ' Example: slots 0 and 1 used, slot 2 empty. The first scan writes slot 2, this
                ' scan stops at 3, and secd = 2.
                secd = CShort(ClipData.GetUpperBound(1))
                For j = 0 To ClipData.GetUpperBound(1)
                    If ClipData(index, j).Counter = 0 Then
                        secd = CShort(j - 1)
                        Exit For
                    End If
                Next j
                ' ClipSymp keeps the same slot bound as ClipData, so (index, secd) stays valid in
                ' both arrays.
                If Collen + secd >= ClipData.GetUpperBound(1) Then 'redim arrays for clip and symp
                    ReDim Preserve ClipData(ClipData.GetUpperBound(0), Collen + secd)
                    ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), Collen + secd)
                End If
                'show progress bar if necessary
                Dim nPbar As Boolean
                Dim ndiv As Integer = 0
                If nGrade = 2 Then 'show progress only for global grading
                    nPbar = True
                Else
                    nPbar = False
                End If
                If nPbar = True Then
                    If IsNothing(fPr) Then
                        fPr = New FrmProgress
                    End If
                    fPr.ProgressBar1.Value = 0
                    fPr.Refresh()
                    fPr.Show()
                    fPr.Text = LocGetStr(ELocGuruStringID.Hardcode65_str)

                    fPr.ProgressBar1.Maximum = 100

                    ' This only yields at least 1. Both branches below replace it with a value
                    ' based on srchLookup.
                    ndiv = fDRAVIRIO.TvwMMSearch.GetNodeCount(False) \ 100
                    If ndiv < 1 Then
                        ndiv = 1
                    End If

                    fPr.Refresh()
                End If

                'for mm remedies

                OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Remedies;", OLEdbConnection1)
                ' The Remedies table is read again for every target clipboard. RemView finds by
                ' full name and MMRemView by abbreviation.
                RemTable = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(RemTable)
                RemView = New DataView(RemTable)
                RemView.Sort = "Long_Name"
                MMRemView = New DataView(RemTable)
                MMRemView.Sort = "Abbreviation"

                'for mm browse
                OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM [MM Browse];", OLEdbConnection1)
                rs4 = New DataTable
                OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(rs4)
                GenMMrubr = New DataView(rs4)
                GenMMrubr.Sort = "MM Remedy Name"

                Dim HoBi As New ClsCompare.DrugFinder
                Dim HoMa As New ClsCompare.DrugSorter


                With fDRAVIRIO.TvwMMSearch
                    'determine if display mm MMrubrics or rem.rubrics
                    If bShowMMRemedy Then 'MM rubrics
                        OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Books;", OLEdbConnection1)
                        Dim Bookau As DataTable = New DataTable
                        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(Bookau)
                        Dim bview3 As DataView = New DataView(Bookau)
                        bview3.Sort = "Book Code"

                        If nPbar Then fPr.ProgressBar1.Maximum = 100

                        ' Example: 250 lookup entries give ndiv = 3, so the progress bar advances
                        ' on every third entry.
                        ndiv = srchLookup.Count \ 100 + 1
                        If ndiv < 1 Then
                            ndiv = 1
                        End If

                        highind = 0
                        Try
                            ' A selected node without a second tag field leaves highind at 0.
                            highind = .SelectedNode.Tag.split(";")(1)
                        Catch
                        End Try

                        For z = 0 To srchLookup.Count - 1
                            stlu = srchLookup.Item(z)
                            ' For grade 1, highind is compared with the entry's book. For grade 0,
                            ' the entry's remedy is compared with the selected remedy node's.
                            If nGrade = 2 Or (nGrade = 1 And stlu.nBk = highind) Or (nGrade = 0 AndAlso stlu.sWord = CStr(.SelectedNode.Tag)) Then
                                ' Double quotes become apostrophes before any name is matched.
                                tm1 = stlu.sWord.Replace(Chr(34), Chr(39))
                                ' Find needs an exact match on the sort key. Three forms are tried
                                ' in turn: as is, trimmed, and with dots removed.
                                nFound = RemView.Find(tm1) 'find it in all remedy names
                                If nFound = -1 Then 'trim it
                                    nFound = RemView.Find(tm1.Trim)
                                    If nFound = -1 Then 'and in complete form
                                        nFound = RemView.Find(tm1.Replace(Chr(46), ""))
                                    End If
                                End If

                                If nFound > -1 Then 'find it in mm table
                                    ' The remedy number modulo 10000 is the duplicate check key.
                                    ' The stored code adds 10000. Example: Remedy_Number 123 gives
                                    ' key 123 and iCodeRem 10123.
                                    v = RemView(nFound).Item("Remedy_Number") Mod 10000
                                    ' BinarySearch needs coll1 sorted, so the list is sorted again
                                    ' after every Add.
                                    If coll1.BinarySearch(v, HoBi) < 0 Then
                                        thisitem.iCodeRem = CInt(10000 + RemView(nFound).Item("Remedy_Number"))
                                        thisitem.iCodeSrc = -1
                                        coll1.Add(thisitem)
                                        coll1.Sort(HoMa)
                                    End If
                                Else 'at this point, try to locate it within full rubrics
                                    ' This branch finds the book by the entry's nBk, as the
                                    ' rubric branch below does.
                                    nFound = bview3.Find(stlu.nBk) ' find desired mm file
                                    If nFound > -1 Then
                                        ChapNume = bview3.Item(nFound).Item("MatMedFilePrefix") 'ok, found mm file, search desired rubric in it
                                        ' The filter limits GenMMrubr to that book's rows. The
                                        ' Find below then searches only those rows.
                                        GenMMrubr.RowFilter = "[MM Book]=" & "'" & ChapNume & "'"
                                        nFound = GenMMrubr.Find(tm1) 'found rubric in mm file
                                        If nFound = -1 Then 'trim it
                                            nFound = GenMMrubr.Find(tm1.Trim)
                                            If nFound = -1 Then 'and in complete form
                                                nFound = GenMMrubr.Find(tm1.Replace(Chr(46), "")) 'remove the dot
                                            End If
                                        End If
                                        If nFound > -1 Then
                                            ' The rubric's remedy abbreviation is mapped to its
                                            ' row in the Remedies table.
                                            nFound = MMRemView.Find((GenMMrubr.Item(nFound)).Item("MM Remedy Abbrev")) 'found the mm Remedy index in remedies
                                            If nFound > -1 Then
                                                v = MMRemView.Item(nFound).Item("Remedy_Number") Mod 10000
                                                If coll1.BinarySearch(v, HoBi) < 0 Then
                                                    thisitem.iCodeRem = CInt(10000 + MMRemView.Item(nFound).Item("Remedy_Number"))
                                                    thisitem.iCodeSrc = -1
                                                    coll1.Add(thisitem)
                                                    coll1.Sort(HoMa)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                If nFound > -1 Then aBookRem.Add(New Integer() {stlu.nBk, v})
                            End If
                            If nPbar Then
                                If z Mod ndiv = 0 Then
                                    fPr.UpdateProgress()
                                    fPr.Refresh()
                                End If
                            End If
                        Next z
                    Else 'rubrics from rubrics section, but # is  total  #  of rubrics
                        'open books, find book prefix

                        OledbCommand1 = New OleDb.OleDbCommand("SELECT * FROM Books;", OLEdbConnection1)
                        Dim Bookau As DataTable = New DataTable
                        OledbDataAdapter1 = New OleDb.OleDbDataAdapter(OledbCommand1)
                        OledbDataAdapter1.Fill(Bookau)
                        Dim bview3 As DataView = New DataView(Bookau)
                        bview3.Sort = "Book Code"

                        If nPbar Then fPr.ProgressBar1.Maximum = 100

                        ndiv = srchLookup.Count \ 100 + 1
                        If ndiv < 1 Then
                            ndiv = 1
                        End If

                        'determine if symptom is from rubrics or mm rubrics
                        'symptom is searched in MM if lowest collection has a .2 mark on it

                        If .SelectedNode.GetNodeCount(False) = 0 Then 'dabur rubric
                            ' Both fields are read here without a Try. A tag with fewer than three
                            ' parts raises, and the outer Catch ends the run.
                            highind = .SelectedNode.Tag.split(";")(1)
                            BookNume = .SelectedNode.Tag.split(";")(2)
                        Else 'dabur & mm rubrics
                            highind = .SelectedNode.Tag.split(";")(1)
                            BookNume = .SelectedNode.Tag.split(";")(2)
                        End If

                        For z = 0 To srchLookup.Count - 1
                            stlu = srchLookup.Item(z)
                            ' For grade 0, the entry's book is compared with the selected node's, and
                            ' for a chapter node its chapter too.
                            If nGrade = 2 Or (nGrade = 1 And stlu.nBk = highind) Or (nGrade = 0 AndAlso stlu.nBk = highind AndAlso (.SelectedNode.Parent Is Nothing OrElse stlu.nCh = Val(.SelectedNode.Tag.split(";")(5)))) Then
                                tm1 = stlu.sWord.Replace(Chr(34), Chr(39))
                                nFound = RemView.Find(tm1) 'find it in rem names
                                If nFound = -1 Then 'trim in rem names
                                    nFound = RemView.Find(tm1.Trim)
                                    If nFound = -1 Then 'find in complete form
                                        nFound = RemView.Find(tm1.Replace(Chr(46), ""))
                                    End If
                                End If
                                If nFound > -1 Then 'found in remedies, add it to collection
                                    v = RemView(nFound).Item("Remedy_Number") Mod 10000
                                    If coll1.BinarySearch(v, HoBi) < 0 Then
                                        thisitem.iCodeRem = CInt(10000 + RemView(nFound).Item("Remedy_Number"))
                                        thisitem.iCodeSrc = -1
                                        coll1.Add(thisitem)
                                        coll1.Sort(HoMa)
                                    End If
                                Else 'at this point, try to locate it within full rubrics
                                    nFound = bview3.Find(stlu.nBk)
                                    If nFound > -1 Then
                                        ChapNume = bview3.Item(nFound).Item("MatMedFilePrefix") 'open rubric for that section
                                        GenMMrubr.RowFilter = "[MM Book]=" & "'" & ChapNume & "'" 'mm remedy grid connects to mm file
                                        nFound = GenMMrubr.Find(tm1) 'find the mm remedy from the full list in full rubrics
                                        If nFound = -1 Then 'trim it
                                            nFound = GenMMrubr.Find(tm1.Trim)
                                            If nFound = -1 Then 'try complete
                                                nFound = GenMMrubr.Find(tm1.Replace(Chr(46), "")) 'remove the dots
                                            End If
                                        End If
                                        If nFound > -1 Then
                                            nFound = MMRemView.Find((GenMMrubr.Item(nFound)).Item("MM Remedy Abbrev")) 'find the remedy in remedy grids
                                            If nFound > -1 Then
                                                v = MMRemView.Item(nFound).Item("Remedy_Number") Mod 10000
                                                If coll1.BinarySearch(v, HoBi) < 0 Then
                                                    thisitem.iCodeRem = CInt(10000 + MMRemView.Item(nFound).Item("Remedy_Number"))
                                                    thisitem.iCodeSrc = -1
                                                    coll1.Add(thisitem)
                                                    coll1.Sort(HoMa)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                If nFound > -1 Then aBookRem.Add(New Integer() {stlu.nBk, v})
                            End If
                            If nPbar Then
                                If z Mod ndiv = 0 Then
                                    fPr.UpdateProgress()
                                    fPr.Refresh()
                                End If
                            End If
                        Next z
                    End If
                End With
                ' Common remedies only: each book's hits count as one rubric.
                If bCommon Then coll1 = New ArrayList(coll1.Cast(Of modDeclare.Drug)().Where(Function(d) aBookRem.Select(Function(p) p(0)).Distinct().All(Function(b) aBookRem.Exists(Function(p) p(0) = b AndAlso p(1) = d.iCodeRem Mod 10000))).ToArray())

                MoveToEndRem(coll1, 0, 0, 0)

                ' An iCodeRem of -1 in slot 0 marks ClipRem as unused. Otherwise one free slot is
                ' added at the end.
                If ClipRem(0).iCodeRem <> -1 Then
                    ReDim Preserve ClipRem(ClipRem.GetUpperBound(0) + 1)
                End If

                v2 = CShort(ClipRem.GetUpperBound(0))

                ' The new remedy range must start after the previous clipping's Lastrem so the two
                ' ranges never overlap.
                If secd > 0 Then
                    If ClipData(index, secd - 1).Lastrem >= v2 Then
                        v2 = CShort(ClipData(index, secd - 1).Lastrem + 1)
                        ReDim Preserve ClipRem(v2)
                    End If
                End If
                ClipData(index, secd).Firstrem = v2

                If coll1.Count > 0 Then
                    ' Slot v2 already exists, so only count - 1 more slots are added. Example: v2
                    ' = 10 with 3 remedies gives upper bound 12 and uses slots 10 to 12.
                    ReDim Preserve ClipRem(ClipRem.GetUpperBound(0) + coll1.Count - 1)
                Else
                    ' With no remedies, the bound stays the same. Lastrem then ends as Firstrem -
                    ' 1, which makes lCrossRef 0.
                    ReDim Preserve ClipRem(ClipRem.GetUpperBound(0))
                End If

                For z = 0 To coll1.Count - 1
                    ClipRem(v2).iCodeRem = CType(coll1(z), modDeclare.Drug).iCodeRem
                    ClipRem(v2).iCodeSrc = CType(coll1(z), modDeclare.Drug).iCodeSrc
                    v2 = CShort(v2 + 1)
                Next


                ClipData(index, secd).Lastrem = v2 - 1

                If bEqualisation Then RepEqualisation(ClipData(index, secd), ClipRem)

                ' A weight of 0 is stored as 1.
                If nWeight = 0 Then
                    ClipData(index, secd).Weight = 1
                Else
                    ClipData(index, secd).Weight = nWeight
                End If

                With ClipSymp(index, secd)
                    .Initialize()
                    .strRubric = strSymName
                    BreakSymptom(.strRubric, .sNode, Nothing, 0, 0)
                    ' This is the number of ClipRem slots from Firstrem to Lastrem.
                    .lCrossRef = ClipData(index, secd).Lastrem - ClipData(index, secd).Firstrem + 1
                    .iNumRem = coll1.Count
                End With

                'all rubrics have been replace, CR links in the symptom rubric and rem nbrs in symptom

                If index <> 0 Then
                    For j = 0 To ClipData.GetUpperBound(1)
                        If ClipData(0, j).Counter = 0 Then
                            Exit For
                        End If
                    Next j
                    ' This finds the first empty slot in main clipboard 0, using the same rules as
                    ' for the target clipboard.
                    secd0 = CShort(j)
                    If secd0 > ClipData.GetUpperBound(1) And ClipData(0, ClipData.GetUpperBound(1)).Counter <> 0 Then 'is there already a clipping?
                        ReDim Preserve ClipData(ClipData.GetUpperBound(0), secd0)
                    End If
                    ClipData(0, secd0).Counter = j + 1
                    ' A selected node without a parent is itself the book, so its own text is
                    ' the book name.
                    If fDRAVIRIO.TvwMMSearch.SelectedNode.Parent Is Nothing Then
                        ClipData(0, secd0).Book = fDRAVIRIO.TvwMMSearch.SelectedNode.Text
                    Else
                        ClipData(0, secd0).Book = fDRAVIRIO.TvwMMSearch.SelectedNode.Parent.Text
                    End If
                    ClipData(0, secd0).Chapter = fDRAVIRIO.TvwMMSearch.SelectedNode.Text
                    secd0 = CShort(ClipData.GetUpperBound(1))
                    For j = 0 To ClipData.GetUpperBound(1)
                        If ClipData(0, j).Counter = 0 Then
                            secd0 = CShort(j - 1)
                            Exit For
                        End If
                    Next j
                    If Collen + secd0 >= ClipData.GetUpperBound(1) Then 'redim arrays for clip and symp
                        ReDim Preserve ClipData(ClipData.GetUpperBound(0), Collen + secd0)
                        ReDim Preserve ClipSymp(ClipSymp.GetUpperBound(0), Collen + secd0)
                    End If

                    ' The main clipboard's clipping points at the same ClipRem range as the
                    ' target's. No remedies are copied.
                    ClipData(0, secd0).Firstrem = ClipData(index, secd).Firstrem
                    ClipData(0, secd0).Lastrem = ClipData(index, secd).Lastrem

                    If bEqualisation Then RepEqualisation(ClipData(0, secd0), ClipRem)

                    If nWeight = 0 Then
                        ClipData(0, secd0).Weight = 1
                    Else
                        ClipData(0, secd0).Weight = nWeight
                    End If

                    With ClipSymp(0, secd0)
                        .Initialize()
                        .strRubric = strSymName
                        ' Unlike the call for the target clipboard, this one passes j, the slot
                        ' found by the scan above.
                        BreakSymptom(.strRubric, .sNode, Nothing, j, 0)
                        .lCrossRef = ClipData(index, secd).Lastrem - ClipData(index, secd).Firstrem + 1
                        .iNumRem = coll1.Count
                    End With

                    'rubric replaced, ready for book/chapter and transfer to true clipboard
                    ActivateClipboard(0, New FrmClip)
                End If
                ' The main clipboard is activated before the target clipboard.
                ActivateClipboard(index, New FrmClip)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' Every error is shown, and any remaining target clipboards are skipped.
            ' This block still hides the progress window and redraws both pictures.
            If Not IsNothing(MMRemView) Then
                MMRemView.Dispose()
            End If
            If Not IsNothing(rs1) Then
                rs1.Dispose()
            End If
            If Not IsNothing(GenMMrubr) Then
                GenMMrubr.Dispose()
            End If
            If Not IsNothing(OledbDataAdapter1) Then
                OledbDataAdapter1.Dispose()
            End If
            If Not IsNothing(OledbCommand1) Then
                OledbCommand1.Dispose()
            End If
            If Not IsNothing(fPr) Then
                fPr.Hide()
            End If
            fDRAVIRIO.PicDisplay.Refresh()
            fDRAVIRIO.PicClips.Refresh()
        End Try


    End Sub
	
	
End Module
