' Runs a theme search over the repertory and loads the symptom files holding the connecting words.
' SearchTheme walks the books and chapters in TreeView1, reads the symptoms of each chapter listed
' in anThemeChap, and keeps those whose theme slots match a theme selected in fSrch.TvSelThemes.
' Each hit is stored in SrchSympStore under a "rubric:chapter" key held in asFList and lColFList.
' The hits are mirrored as book and chapter nodes in TreeView5, whose first chapter with results
' is then shown. LoadConnWords fills aConnWords from fixed-width records in a data file.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Imports System.IO
Imports C1.C1Zip

Partial Module modSearch
    ''' <summary>
    ''' Rebuilds TreeView5 and SrchSympStore from scratch on each call. bIncSyn is not read here.
    ''' srchHit is set True only when at least one book node in TreeView5 ends up with a chapter
    ''' child.
    ''' </summary>
    Public Sub SearchTheme(ByVal bIncSyn As Boolean, ByRef srchHit As Boolean)

        Dim bookcode As Integer
        Dim chpcde As Integer
        Dim lastchpcde, ichp, ikeep As Integer
        Dim srchNode As TreeNode

        Dim NewNode As RepData
        Dim Book(2) As TreeNode

        Dim keep As String

        Dim isrch As Integer
        Dim thRemTbl As System.Data.DataTable
        Dim ThemeList As System.Data.DataView
        Dim nnp As Integer

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

        ' ichp is the last used index in asFList and SrchSympStore, so the first hit goes into
        ' slot 0.
        ichp = -1

        ReDim SrchSymp(0)
        SrchSymp(0).Initialize()

        ReDim SrchSympStore(0)
        SrchSympStore(0).Initialize()

        fDRAVIRIO.TreeView5.BeginUpdate()
        fDRAVIRIO.TreeView5.Nodes.Clear()
        fDRAVIRIO.TreeView5.EndUpdate()

        ' asFList and lColFList are kept in step: each key sits in asFList at position ichp, and
        ' lColFList maps the same key back to ichp.
        ReDim asFList(0)
        Do While lColFList.Count > 0
            lColFList.Remove(1)
        Loop

        OledbCommand1 = New System.Data.OleDb.OleDbCommand("SELECT [" & sChapterName & "], [Chapter Code], Chapters.[Book Name] FROM Chapters;", OledbConnection1)
        thRemTbl = New System.Data.DataTable
        OledbDataAdapter1 = New System.Data.OleDb.OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(thRemTbl)
        ThemeList = New System.Data.DataView(thRemTbl)
        ' Sorting on "Chapter Code" lets ThemeList.Find look up a row by chapter code, returning
        ' its row index or -1.
        ThemeList.Sort = "Chapter Code"

        On Error GoTo doErr
        With fDRAVIRIO.TreeView1

            Dim k, l, m, n, p As Integer
            Dim bFound As Boolean
            Dim aSymptoms(0) As Symptom
            ' Top-level nodes are books. A book node is copied into TreeView5 only when its tag
            ' has ChapterCode -1, keeping its Bookcode and BSDO.
            For nnp = 0 To .GetNodeCount(False) - 1

                bookcode = CType(.Nodes(nnp).Tag, RepData).Bookcode
                If CType(.Nodes(nnp).Tag, RepData).ChapterCode = -1 Then
                    srchNode = fDRAVIRIO.TreeView5.Nodes.Add(.Nodes(nnp).Text)
                    NewNode.Bookcode = CType(.Nodes(nnp).Tag, RepData).Bookcode
                    NewNode.ChapterCode = CType(.Nodes(nnp).Tag, RepData).ChapterCode

                    NewNode.BSDO = CType(.Nodes(nnp).Tag, RepData).BSDO
                    srchNode.Tag = NewNode

                End If

                For m = 0 To .Nodes(nnp).GetNodeCount(False) - 1
                    If CType(.Nodes(nnp).Nodes(m).Tag, RepData).ChapterCode <> -1 Then

                        chpcde = CType(.Nodes(nnp).Nodes(m).Tag, RepData).ChapterCode
                        ikeep = ThemeList.Find(chpcde)
                        For k = 0 To anThemeChap.Count - 1
                            If chpcde = anThemeChap.Item(k) Then
                                ' lastchpcde starts at 0 and RepReader runs only when the chapter
                                ' code changes, so a chapter listed more than once in anThemeChap
                                ' is read once.
                                If lastchpcde <> chpcde Then
                                    ' Read repertory file for Chapter chpcde
                                    RepReader(chpcde, aSymptoms, True)
                                    lastchpcde = chpcde
                                End If
                                ' When the chapter is missing from the Chapters table, the rest of
                                ' anThemeChap is skipped for this chapter.
                                If ikeep > -1 Then
                                    For l = 0 To aSymptoms.GetUpperBound(0)

                                        For n = 0 To fSrch.TvSelThemes.GetNodeCount(False) - 1
                                            ' Each symptom carries theme slots 0 to 10. Every slot
                                            ' is compared with the tag of every selected theme, so
                                            ' one symptom can match several times. The key check
                                            ' below keeps such repeats from adding new entries.
                                            For p = 0 To 10
                                                bFound = False
                                                If fSrch.TvSelThemes.Nodes(n).Tag = aSymptoms(l).lthemes(p) Then bFound = True
                                                If bFound Then

                                                    keep = aSymptoms(l).strRubric
                                                    ' Book(0) is the TreeView5 book node at the same
                                                    ' position as the TreeView1 book. Book(2) is any
                                                    ' TreeView5 node already tagged with this chapter
                                                    ' code.
                                                    Book(0) = TVFindNode(fDRAVIRIO.TreeView5, ThemeList.Item(ikeep).Item("Book Name"), fDRAVIRIO.TreeView5.Nodes(nnp).Index, 0, 1)
                                                    Book(2) = TVFindvalue(fDRAVIRIO.TreeView5, ThemeList.Item(ikeep).Item("Chapter Code"), "ChapterCode")

                                                    ' The chapter node is created under the book the
                                                    ' first time a hit occurs in that chapter. Later
                                                    ' hits reuse it through Book(1).
                                                    If IsNothing(Book(2)) Then

                                                        srchNode = Book(0).Nodes.Add(ThemeList.Item(ikeep).Item(sChapterName))
                                                        NewNode.ChapterCode = ThemeList.Item(ikeep).Item("Chapter Code")
                                                        NewNode.Bookcode = bookcode
                                                        srchNode.Tag = NewNode
                                                        Book(1) = srchNode

                                                    Else
                                                        Book(1) = Book(2)
                                                    End If

                                                    ' isrch indexes aSymptoms array by rubric and chaptercode index table lColFList
                                                    isrch = Array.IndexOf(asFList, keep & ":" & chpcde)
                                                    If (isrch = -1) Then
                                                        ichp += 1
                                                        ReDim Preserve asFList(ichp)
                                                        asFList(ichp) = keep & ":" & chpcde
                                                        lColFList.Add(ichp, asFList(ichp), Nothing, Nothing)
                                                        ReDim Preserve SrchSympStore(ichp)
                                                        SrchSympStore(ichp).Initialize()
                                                        ' The whole symptom is copied first. The rubric, the
                                                        ' index l in aSymptoms and the book code of the
                                                        ' chapter node are then written over it.
                                                        SrchSympStore(ichp) = aSymptoms(l)
                                                        With SrchSympStore(ichp)
                                                            .strRubric = keep

                                                            .isrch = l
                                                            .iBkPt = CType(Book(1).Tag, RepData).Bookcode
                                                        End With
                                                    Else
                                                        ' note that Src Array is indexed by ichp
                                                        ' SSt Array is indexed by isrch
                                                        If SrchSympStore(lColFList.Item(asFList(isrch))).lOrdRef \ 1000000 <> ThemeList.Item(ikeep).Item("Chapter Code") Then
                                                            ichp += 1
                                                            ReDim Preserve asFList(ichp)
                                                            asFList(ichp) = keep & ":" & chpcde
                                                            lColFList.Add(ichp, asFList(ichp), Nothing, Nothing)
                                                            ReDim Preserve SrchSympStore(ichp)
                                                            SrchSympStore(ichp).Initialize()

                                                            SrchSympStore(ichp) = aSymptoms(l)
                                                            With SrchSympStore(ichp)
                                                                .strRubric = keep


                                                                .isrch = l
                                                                .iBkPt = CType(Book(1).Tag, RepData).Bookcode
                                                            End With
                                                        End If
                                                    End If

                                                End If
                                            Next

                                        Next
                                    Next
                                Else
                                    Exit For
                                End If
                            End If
                        Next

                    End If

                Next
                ' The cancel flag is checked once per book, after all its chapters are scanned. It
                ' is reset so the next search starts clear.
                Application.DoEvents()
                If fSrch.bCancel Then
                    fSrch.bCancel = False
                    Exit For
                End If
            Next
        End With

        MoveToEndRub(SrchSympStore, 0)

        If fDRAVIRIO.TreeView5.GetNodeCount(False) > 0 Then

            fDRAVIRIO.TreeView5.CollapseAll()
            srchHit = True
            nnp = 0
            ' This skips book nodes with no chapter children. If every book is empty, the "no
            ' results" message is shown and the method returns with srchHit False.
            Do While fDRAVIRIO.TreeView5.Nodes.Item(nnp).GetNodeCount(False) = 0
                nnp += 1
                If nnp >= fDRAVIRIO.TreeView5.GetNodeCount(False) Then
                    MessageBox.Show(LocGetStr(ELocGuruStringID.Hardcode94_str))
                    Cursor.Current = System.Windows.Forms.Cursors.Arrow
                    srchHit = False
                    Exit Sub
                End If
            Loop

            fDRAVIRIO.TreeView5.Nodes.Item(nnp).Expand()
            ' When nDisplay is 1, the first chapter is selected; otherwise the book node itself is
            ' selected.
            If nDisplay = 1 Then
                fDRAVIRIO.TreeView5.SelectedNode = fDRAVIRIO.TreeView5.Nodes.Item(nnp).FirstNode
            Else
                fDRAVIRIO.TreeView5.SelectedNode = fDRAVIRIO.TreeView5.Nodes.Item(nnp)
            End If
            ' SrchSymp is refilled from SrchSympStore for the selected chapter's code before the
            ' click handler draws it.
            RefillSrchSympArray(CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData).ChapterCode, SrchSympStore)

            ' The click handler is called directly so the display updates as if the user had
            ' clicked the node.
            fDRAVIRIO.Treeview5_ItemClick(fDRAVIRIO.TreeView5, New System.Windows.Forms.TreeViewEventArgs(fDRAVIRIO.TreeView5.SelectedNode))
            If CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData).ChapterCode > -1 Then
                fDRAVIRIO.PicDisplay.Refresh()

            End If

            keep = ""

            For nnp = 0 To fSrch.TvSelThemes.GetNodeCount(False) - 1
                ' Each theme is prefixed with ", ". For example, chapter "Mind" of "Combined" with
                ' themes "Anger" and "Fear" gives "Combined, Mind, Anger, Fear".
                keep = keep & ", " & fSrch.TvSelThemes.Nodes.Item(nnp).Text
            Next

            ' A chapter node's label is prefixed with its parent book's text; a book node shows
            ' its own text only.
            If CType(fDRAVIRIO.TreeView5.SelectedNode.Tag, RepData).ChapterCode > -1 Then
                fDRAVIRIO.SRepLabel.Text = fDRAVIRIO.TreeView5.SelectedNode.Parent.Text & ", " & fDRAVIRIO.TreeView5.SelectedNode.Text & keep

            Else
                fDRAVIRIO.SRepLabel.Text = fDRAVIRIO.TreeView5.SelectedNode.Text & keep

            End If

            srchHit = True
        Else
            MessageBox.Show(LocGetStr(ELocGuruStringID.Hardcode94_str))
            srchHit = False

        End If
doExit:
        Cursor.Current = System.Windows.Forms.Cursors.Arrow
        Exit Sub

doErr:
        ' An error with number 35602 resumes at the next statement. Any other error jumps to
        ' doExit, which restores the cursor and leaves srchHit as it stood.
        If Err.Number = 35602 Then Resume Next
        Resume doExit

    End Sub

    ''' <summary>
    ''' Reads the connecting words into aConnWords as 40-character records until the stream ends,
    ''' clearing the list first.
    ''' </summary>
    Public Sub LoadConnWords()
        Dim keep As String
        ' The .dta file, read with fEncU, takes precedence. Otherwise the .dat file is read with
        ' fEncA.
        If File.Exists(sAppPath & "Connections.dta") Then
            Dim fHealthE As New IO.FileStream(sAppPath & "Connections.dta", IO.FileMode.OpenOrCreate)
            Dim hBinaryE As New IO.BinaryReader(fHealthE, fEncU)
            aConnWords.Clear()
            With hBinaryE
                Do While .BaseStream.Position < .BaseStream.Length
                    keep = New String(.ReadChars(40))
                    ' A record is cut at its first NUL when that NUL comes after the first
                    ' character. Records left empty are skipped.
                    If keep.IndexOf(Chr(0)) > 0 Then
                        keep = keep.Substring(0, keep.IndexOf(Chr(0)))
                    End If
                    If keep.Length > 0 Then aConnWords.Add(keep.Trim)
                Loop

                .Close()
            End With
            fHealthE.Close()
        Else

            ' OpenOrCreate creates an empty .dat file when it is missing, in which case the loop
            ' reads nothing and aConnWords stays empty.
            Dim fHealthE As New IO.FileStream(sAppPath & "Connections.dat", IO.FileMode.OpenOrCreate)
            Dim hBinaryE As New IO.BinaryReader(fHealthE, fEncA)
            aConnWords.Clear()
            With hBinaryE
                Do While .BaseStream.Position < .BaseStream.Length
                    keep = New String(.ReadChars(40))
                    If keep.IndexOf(Chr(0)) > 0 Then
                        keep = keep.Substring(0, keep.IndexOf(Chr(0)))
                    End If
                    If keep.Length > 0 Then aConnWords.Add(keep.Trim)
                Loop

                .Close()
            End With
            fHealthE.Close()

        End If

    End Sub

End Module
