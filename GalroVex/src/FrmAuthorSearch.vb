' Lets the user pick a chapter, or a node grouping several chapters, from a copy of fDRAVIRIO's
' tree and an author from a list. It then finds every rubric with a remedy entry attributed to
' that author. Load fills the tree and the author list. Button1 scans each chapter's rubric and
' remedy data and collects matches in the shared aSymp list. Loadlistview then reads aSymp, with
' the same tree and author selections, to show each rubric beside the names of its matching
' remedies, and Button2 saves those rows to a text file. Attribution comes from publication and
' author records when bVersion2 is set, and from each remedy's source code otherwise.
Imports System.Text
Public Class FrmAuthorSearch

    ''' <summary>
    ''' Matched rubrics, rebuilt on each search. The list is re-sorted with OrdRefSorter after every
    ''' add, so each later BinarySearch by lOrdRef stays valid and no rubric is stored twice.
    ''' </summary>
    Private aSymp As ArrayList

    Private Sub FrmAuthorSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetLocalText(Me)

        TreeView1.BeginUpdate()
        TreeView1.Nodes.Clear()
        TreeView1.EndUpdate()
        ListBox1.Items.Clear()
        ' Any exception while filling the tree or the author list ends the filling without a
        ' message, and whatever was already added stays.
        Try
            Dim n As TreeNode
            Dim i As Integer
            ' Nodes are cloned because a TreeNode can belong to only one tree. The clones keep
            ' their Tag, so the RepData the search reads is still there.
            For Each n In fDRAVIRIO.TreeView1.Nodes
                i = TreeView1.Nodes.Add(n.Clone)
            Next
            ' Sorting by name and clearing the filter lists every author alphabetically. Each
            ' entry is "number, tab, name", and the search later splits on the tab to recover the
            ' name.
            With dvAuth
                .Sort = "Author Name"
                .RowFilter = ""

                For i = 0 To .Count - 1
                    ListBox1.Items.Add(NulltoBlank(.Item(i).Item("Author Number")) & vbTab & NulltoBlank(.Item(i).Item("Author Name")))
                Next
            End With
            ' Authors from aUAuth come after the view's authors, in array order.
            With aUAuth
                For i = 0 To .GetUpperBound(0)
                    ListBox1.Items.Add(aUAuth(i).nAuthNo.ToString & vbTab & aUAuth(i).sName)
                Next
            End With
        Catch ex As Exception

        End Try
        ' The two columns take 80% and 19% of the width and match the Text and SubItems(1) that
        ' Loadlistview fills and Button2 writes.
        ListView1.Columns.Add("Rubric", CInt(ListView1.Width * 0.8), HorizontalAlignment.Left)
        ListView1.Columns.Add("Remedy", CInt(ListView1.Width * 0.19), HorizontalAlignment.Left)
    End Sub
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Close()
    End Sub
    ''' <summary>
    ''' Writes one line per list row, as rubric, "; " and the remedy names, followed by CRLF. Output
    ''' mode creates or overwrites the chosen file, and Cancel writes nothing.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim SF As New SaveFileDialog
        If SF.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            Dim i As Integer
            Dim iFileNum As Integer
            iFileNum = FreeFile()
            FileOpen(iFileNum, SF.FileName, OpenMode.Output)
            For i = 0 To ListView1.Items.Count - 1
                Print(iFileNum, ListView1.Items(i).Text & "; " & ListView1.Items(i).SubItems(1).Text & vbCrLf)
            Next
            FileClose(iFileNum)
        End If
    End Sub

    ''' <summary>
    ''' Needs both a tree node and an author selected. It collects matching rubrics from each chosen
    ''' chapter into aSymp, reports the count and fills the list view.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not IsNothing(TreeView1.SelectedNode) Then
            If ListBox1.SelectedIndex > -1 Then
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                aSymp = New ArrayList
                Dim aRubric() As Symptom = Nothing
                Dim aRemedies() As Drug = Nothing
                Dim RepRec As RepData = TreeView1.SelectedNode.Tag
                Dim BookRec() As Integer
                Dim aTKey As String() = Nothing

                Dim RRSort As New OrdRefSorter
                Dim SymCompare As New SymptomIDComparer
                ' The text after the first tab of the selected entry is the author name, used for
                ' the name lookups below.
                Dim s As String = CStr(ListBox1.SelectedItem).Split(vbTab)(1)
                ' A ChapterCode of -1 marks a grouping node: each child is one chapter, and its
                ' text becomes the rubric prefix. Any other node is searched as its own single
                ' chapter.
                If RepRec.ChapterCode = -1 Then
                    ReDim BookRec(TreeView1.SelectedNode.GetNodeCount(False) - 1)
                    ReDim aTKey(TreeView1.SelectedNode.GetNodeCount(False) - 1)
                    Dim m As Integer = -1
                    For Each n As TreeNode In TreeView1.SelectedNode.Nodes
                        m += 1
                        BookRec(m) = CType(n.Tag, RepData).ChapterCode
                        aTKey(m) = n.Text
                    Next
                Else
                    ReDim BookRec(0)
                    BookRec(0) = RepRec.ChapterCode
                End If
                Dim AuCl As New AuthorFinder
                Dim m1 As Integer
                For m1 = 0 To BookRec.GetUpperBound(0)
                    ' Fills aRubric with this chapter's rubrics; aRemedies is cleared first so
                    ' that a chapter without a remedy file is skipped rather than reusing the
                    ' previous one.
                    RepReader(BookRec(m1), aRubric, True)
                    ' The chapter number is padded to five digits, so 12 looks for SDL00012. When
                    ' neither file exists, the chapter is skipped.
                    aRemedies = Nothing
                    If System.IO.File.Exists(sAppPath & "Data\SDL" & Format(BookRec(m1), "00000") & ".bin") Or System.IO.File.Exists(sAppPath & "Data\SDL" & Format(BookRec(m1), "00000") & ".bnu") Then RemReader(BookRec(m1), aRemedies, True, True)
                    If IsNothing(aRemedies) Then Continue For


                    Dim AuthNo As Integer
                    Dim AuthIndex As Integer


                    ' Find only works on the view's current sort column, so the sort is set first.
                    ' Names not in the view are searched in aUAuth, which is sorted just before
                    ' because BinarySearch needs sorted input.
                    With dvAuth
                        .Sort = "Author Name"
                        AuthIndex = .Find(s)
                        If AuthIndex > -1 Then
                            AuthNo = .Item(AuthIndex).Item("Author Number")
                        Else
                            Array.Sort(aUAuth, New AuthorSorter)
                            AuthIndex = Array.BinarySearch(aUAuth, s, AuCl)
                            If AuthIndex > -1 Then
                                AuthNo = aUAuth(AuthIndex).nAuthNo
                            End If
                        End If
                    End With
                    ' The bar goes from 0 to the last rubric index and is advanced only in the
                    ' bVersion2 scan, never past its maximum.
                    ProgressBar1.Maximum = aRubric.GetUpperBound(0)
                    ProgressBar1.Minimum = 0
                    ProgressBar1.Value = 0
                    ProgressBar1.Refresh()
                    If AuthIndex > -1 Then
                        Dim i As Integer
                        Dim j As Integer
                        If bVersion2 Then
                            For i = 0 To aRubric.GetUpperBound(0)
                                If ProgressBar1.Maximum > ProgressBar1.Value Then ProgressBar1.Value += 1 : ProgressBar1.Refresh()
                                ' The prefix is added only when several chapters are searched, so
                                ' results from different chapters can be told apart.
                                If BookRec.GetUpperBound(0) > 0 Then aRubric(i).strRubric = "Chapter " & aTKey(m1) & ": " & aRubric(i).strRubric
                                For j = 0 To aRubric(i).lCrossRef - 1
                                    ' Each rubric owns lCrossRef consecutive remedy records
                                    ' starting at iNumRem \ RemedyFileSize. For example, an
                                    ' iNumRem of five record sizes with lCrossRef 3 examines
                                    ' records 5, 6 and 7.
                                    With aRemedies(aRubric(i).iNumRem \ RemedyFileSize + j)
                                        If .iAuCt > 0 Or .iLibCt > 0 Then
                                            Dim k As Integer
                                            ' And binds tighter than Or, so library entries are
                                            ' checked when the box is unchecked, or when it is
                                            ' checked and the remedy has exactly one library
                                            ' entry.
                                            If CheckBox1.Checked And .iLibCt = 1 Or Not CheckBox1.Checked Then
                                                For k = 0 To .iLibCt - 1
                                                    ' Each library entry maps to a publication number,
                                                    ' whose row in dvPub gives the Author ID compared
                                                    ' with the chosen author.
                                                    Dim PubNo As Integer = GetPublication(.iLibNum + k, BookRec(m1))
                                                    Dim PubIndex As Integer = dvPub.Find(PubNo)
                                                    If PubIndex > -1 Then
                                                        If NulltoZero(dvPub.Item(PubIndex).Item("Author ID")) = AuthNo Then
                                                            If IsNothing(aSymp) Then
                                                                aSymp.Add(aRubric(i))
                                                                aSymp.Sort(RRSort)
                                                            ElseIf aSymp.BinarySearch(aRubric(i).lOrdRef, SymCompare) < 0 Then
                                                                aSymp.Add(aRubric(i))
                                                                aSymp.Sort(RRSort)
                                                            End If
                                                            ' This leaves only the library loop. Later remedies
                                                            ' of the same rubric are still checked, and the
                                                            ' duplicate test keeps one copy.
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            ElseIf CheckBox1.Checked And .iAuCt = 1 Then
                                                For k = 0 To .iAuCt - 1
                                                    Dim AuNo2 As Integer
                                                    AuNo2 = GetAuthor(.iAuNum + k, BookRec(m1), .iCodeRem Mod 10000)
                                                    If AuNo2 = AuthNo Then
                                                        If IsNothing(aSymp) Then
                                                            aSymp.Add(aRubric(i))
                                                            aSymp.Sort(RRSort)
                                                        ElseIf aSymp.BinarySearch(aRubric(i).lOrdRef, SymCompare) < 0 Then
                                                            aSymp.Add(aRubric(i))
                                                            aSymp.Sort(RRSort)
                                                        End If
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End With
                                Next

                            Next
                        Else
                            ' Without bVersion2, a remedy belongs to the author when its iCodeSrc
                            ' equals the author number.
                            For i = 0 To aRubric.GetUpperBound(0)
                                If BookRec.GetUpperBound(0) > 0 Then aRubric(i).strRubric = "Chapter " & aTKey(m1) & ": " & aRubric(i).strRubric
                                For j = 0 To aRubric(i).lCrossRef - 1
                                    If aRemedies(aRubric(i).iNumRem \ RemedyFileSize + j).iCodeSrc = AuthNo Then
                                        If IsNothing(aSymp) Then
                                            aSymp.Add(aRubric(i))
                                            aSymp.Sort(RRSort)
                                        ElseIf aSymp.BinarySearch(aRubric(i).lOrdRef, SymCompare) < 0 Then
                                            aSymp.Add(aRubric(i))
                                            aSymp.Sort(RRSort)
                                        End If
                                        ' Here Exit For leaves the remedy loop, moving straight to
                                        ' the next rubric after the first match.
                                        Exit For
                                    End If
                                Next

                            Next
                        End If
                    Else
                        ' An unknown author stops all remaining chapters. Rubrics already gathered
                        ' are kept and still counted below.
                        MessageBox.Show(GetLocalString("Author not found"))
                        Exit For
                    End If

                Next


                MessageBox.Show(aSymp.Count.ToString & " " & GetLocalString("found"))

                ListView1.Items.Clear()
                If aSymp.Count > 0 Then Loadlistview()
                System.Windows.Forms.Cursor.Current = Cursors.Default
            Else
                MessageBox.Show(GetLocalString("Select an author"))
            End If
        Else
            MessageBox.Show(GetLocalString("Select a chapter"))
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the list view from aSymp, giving each rubric the comma-separated names of the
    ''' remedies the chosen author is credited with. It repeats the search's author lookup and
    ''' attribution rules.
    ''' </summary>
    Private Sub Loadlistview()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l2 As Integer
        Dim AuthNo As Integer
        Dim s As String = CStr(ListBox1.SelectedItem).Split(vbTab)(1)
        Dim AuthIndex As Integer
        With dvAuth
            .Sort = "Author Name"
            AuthIndex = .Find(s)
            If AuthIndex > -1 Then
                AuthNo = .Item(AuthIndex).Item("Author Number")
            Else
                Dim AuCl As New AuthorFinder
                Array.Sort(aUAuth, New AuthorSorter)
                AuthIndex = Array.BinarySearch(aUAuth, s, AuCl)
                If AuthIndex > -1 Then
                    AuthNo = aUAuth(AuthIndex).nAuthNo
                End If
            End If
        End With
        If AuthIndex > -1 Then
            Dim RepRec As RepData = TreeView1.SelectedNode.Tag
            Dim aRemedies() As Drug = Nothing
            Dim lvi As ListViewItem
            Dim iNumRem As Integer
            Dim iCrossRefCt As Integer
            Dim RemFinder As New ClsCompare.RLFinder
            Dim ChapIndex As Integer = -1
            Dim iChapt As Integer
            ' Remedy is sorted with RLSorter so the BinarySearch calls below, made with RLFinder,
            ' can find remedy names.
            Remedy.Sort(New ClsCompare.RLSorter)
            For i = 0 To aSymp.Count - 1
                lvi = New ListViewItem()
                lvi.Text = DirectCast(aSymp(i), Symptom).strRubric
                iNumRem = DirectCast(aSymp(i), Symptom).iNumRem
                iCrossRefCt = DirectCast(aSymp(i), Symptom).lCrossRef
                ' The chapter is the lOrdRef divided by 1000000, so an lOrdRef of 12000345 belongs
                ' to chapter 12.
                iChapt = CInt(DirectCast(aSymp(i), Symptom).lOrdRef \ 1000000)
                Dim sRemedies As New StringBuilder
                ' Remedy data is reloaded only when the chapter differs from the previous
                ' rubric's. Rubrics from the same chapter that follow each other share one load.
                If ChapIndex <> iChapt Then
                    If System.IO.File.Exists(sAppPath & "Data\SDL" & Format(iChapt, "00000") & ".bin") Or System.IO.File.Exists(sAppPath & "Data\SDL" & Format(iChapt, "00000") & ".bnu") Then RemReader(iChapt, aRemedies, True, False)
                    ChapIndex = iChapt
                End If

                If bVersion2 Then
                    With dvAuth
                        With dvPub
                            With Remedy
                                For j = 0 To iCrossRefCt - 1
                                    With aRemedies(iNumRem \ RemedyFileSize + j)
                                        If .iLibCt > 0 Or .iAuCt > 0 Then
                                            ' The same library-or-author rule as the search, so
                                            ' the names shown match the rubrics found.
                                            If CheckBox1.Checked And .iLibCt = 1 Or Not CheckBox1.Checked Then
                                                For k = 0 To .iLibCt - 1
                                                    Dim PubNo As Integer = GetPublication(.iLibNum + k, iChapt)
                                                    Dim PubIndex As Integer = dvPub.Find(PubNo)
                                                    If PubIndex > -1 Then
                                                        If NulltoZero(dvPub.Item(PubIndex).Item("Author ID")) = AuthNo Then
                                                            If sRemedies.Length > 0 Then sRemedies.Append(", ")
                                                            ' The remedy code is the low four digits of
                                                            ' iCodeRem, so 123456 looks up remedy 3456.
                                                            l2 = Remedy.BinarySearch(aRemedies(iNumRem \ RemedyFileSize + j).iCodeRem Mod 10000, RemFinder)
                                                            If l2 > -1 Then sRemedies.Append(DirectCast(Remedy.Item(l2), RemedyList).sRem)
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            ElseIf CheckBox1.Checked And .iAuCt = 1 Then
                                                For k = 0 To .iAuCt - 1
                                                    Dim AuNo2 As Integer
                                                    AuNo2 = GetAuthor(.iAuNum + k, iChapt, .iCodeRem Mod 10000)
                                                    If AuNo2 = AuthNo Then
                                                        If sRemedies.Length > 0 Then sRemedies.Append(", ")
                                                        l2 = Remedy.BinarySearch(aRemedies(iNumRem \ RemedyFileSize + j).iCodeRem Mod 10000, RemFinder)
                                                        If l2 > -1 Then sRemedies.Append(DirectCast(Remedy.Item(l2), RemedyList).sRem)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End With
                                Next
                            End With
                        End With
                    End With
                Else
                    With dvPub
                        With Remedy
                            For j = 0 To iCrossRefCt - 1
                                ' Unlike the search, which stops at the first match, every remedy
                                ' credited to the author adds its name here.
                                If aRemedies(iNumRem \ RemedyFileSize + j).iCodeSrc = AuthNo Then
                                    If sRemedies.Length > 0 Then sRemedies.Append(", ")
                                    l2 = .BinarySearch(aRemedies(iNumRem \ RemedyFileSize + j).iCodeRem Mod 10000, RemFinder)
                                    If l2 > -1 Then sRemedies.Append(DirectCast(Remedy.Item(l2), RemedyList).sRem)
                                End If

                            Next
                        End With
                    End With
                End If
                ' The joined names become the Remedy column, which Button2 reads as SubItems(1).
                lvi.SubItems.Add(sRemedies.ToString)
                ListView1.Items.Add(lvi)

            Next
        End If
    End Sub
End Class
