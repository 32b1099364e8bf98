Imports System.IO
Imports System.Math
Imports Microsoft.Win32
Imports System.Drawing.Printing

Imports C1.C1Zip

Partial Module modMain

    ''' <summary>
    ''' This adds aSymptom as the next rubric of clipboard index, along with its remedies, book and
    ''' chapter, and its polarity data when BGGP is enabled. It then re-solves, resizes the
    ''' clipboard, and refreshes or opens the repertorisation form.
    ''' </summary>
    Public Sub CopySingleReptoClipboard(ByVal aSymptom As Symptom, ByVal index As Integer)

        'Copy repertoire to clipboard
        'Copy the selected repertory entry to clipboard
        Dim strNodes() As String = Nothing
        Dim Ctr As Integer
        Dim llRubricCtr As Integer
        Dim nRubCtr As Integer
        Dim curNode As TreeNode
        Dim frmC As FrmClip = Nothing
        Dim nMax As Integer
        Dim tPol() As Polarities
        Dim tRepert As Symptom

        Try

            '12/04/06 get book and chapter of selected rubric from tree view
            If nTabCtlIndex = 1 Then
                'get chapter from selected item in tree view
                strNodes = fDRAVIRIO.TreeView1.SelectedNode.FullPath.Split(CChar(fDRAVIRIO.TreeView1.PathSeparator))
                ' Exactly two path segments means a chapter-level selection; the tree node whose
                ' Chaptercode is nLoadedChapter is expanded.
                If strNodes.GetUpperBound(0) = 1 Then
                    curNode = TVFindvalue(fDRAVIRIO.TreeView1, nLoadedChapter, "Chaptercode")
                    If Not IsNothing(curNode) Then
                        curNode.Expand()
                    End If
                End If
            ElseIf nTabCtlIndex = 5 And srchIndex = 1 Then
                'get chapter from selected item in tree view
                strNodes = fDRAVIRIO.TreeView5.SelectedNode.FullPath.Split(CChar(fDRAVIRIO.TreeView5.PathSeparator))
                If strNodes.GetUpperBound(0) = 1 Then
                    curNode = TVFindvalue(fDRAVIRIO.TreeView5, nLoadedChapter, "Chaptercode")
                    If Not IsNothing(curNode) Then
                        curNode.Expand()
                    End If
                End If
            End If

            ' ActivateClipboard supplies frmC, and every ClipSymp and ClipData access below is
            ' indexed by frmC.clipindex.
            ActivateClipboard(index, frmC)

            ' An empty clipboard is one with upper bound 0 and a blank first rubric. Setting -1
            ' makes the increment below place the rubric in slot 0.
            If ClipSymp.GetUpperBound(1) = 0 And Len(ClipSymp(frmC.clipindex, ClipSymp.GetUpperBound(1)).strRubric) = 0 Then
                'No remedies or rubrics in clipboard
                llRubricCtr = -1
            Else
                'Check if last rubric is empty (deleted) in clipboard
                nMax = ClipSymp.GetUpperBound(1)
                Ctr = 0
                ' This stops at the first blank strRubric. The new rubric reuses that slot; if
                ' none is blank, it goes one past the end.
                Do Until Ctr > nMax
                    If Len(ClipSymp(frmC.clipindex, Ctr).strRubric) = 0 Then Exit Do
                    Ctr = Ctr + 1
                Loop
                If Ctr > ClipSymp.GetUpperBound(1) Then
                    llRubricCtr = ClipSymp.GetUpperBound(1)
                Else
                    llRubricCtr = Ctr - 1
                End If
            End If

            ' One element keeps tPol non-empty for BinarySearch when the polarity file is absent
            ' or the BGGP option is off.
            ReDim tPol(0)
            If gnMMExtra.IndexOf("BGGP") > -1 Then
                ' The polarity file name is the chapter number padded to five digits, for example
                ' chapter 42 reads Data\SDP00042.
                If FileExists(sAppPath + "Data\SDP" + Format(nLoadedChapter, "00000")) Then
                    PolarityReader(nLoadedChapter, tPol, True) '22/11/07 added to only load applicable polarisation file
                    ' Array.BinarySearch below needs tPol sorted in the same order that PolFinder
                    ' compares by.
                    Array.Sort(tPol, New PolSorter)
                End If
            End If

            ' A rubric with no links is still copied when uRem has entries.
            If aSymptom.lCrossRef > 0 OrElse (Not IsNothing(aSymptom.uRem) AndAlso aSymptom.uRem.Count > 0) Then '10/06/09 added a "cleared" rubric scenario for deleted links
                If NewRubric(aSymptom, frmC) Then
                    'Add the rubric to the clipboard

                    llRubricCtr = llRubricCtr + 1
                    'Increment ClipSymp array dim by 1 - no need to prelim redim
                    If llRubricCtr > ClipSymp.GetUpperBound(1) Then
                        ' ReDim Preserve can only change the last dimension, so the first bound
                        ' written here must stay equal to ClipSymp's existing first upper bound of
                        ' 10.
                        ReDim Preserve ClipSymp(10, llRubricCtr)
                    End If

                    With ClipSymp(frmC.clipindex, llRubricCtr)

                        .Initialize() '13/09/09 need to initialise array
                        ClipSymp(frmC.clipindex, llRubricCtr) = aSymptom

                        ' The clipboard copy always starts unhighlighted, whatever the source
                        ' symptom had.
                        .bHighlight = False

                        .combine = aSymptom.combine
                        .iBkPt = aSymptom.iBkPt
                        .iBkSrc = aSymptom.iBkSrc
                        .iNumRem = aSymptom.iNumRem
                        .isrch = aSymptom.isrch
                        .lAudRef = aSymptom.lAudRef
                        .lBmpRef = aSymptom.lBmpRef
                        .lCrossRef = aSymptom.lCrossRef
                        .lOrdRef = aSymptom.lOrdRef
                        .lPosn = aSymptom.lPosn
                        .lRemAdd = aSymptom.lRemAdd
                        .lthemes = aSymptom.lthemes
                        .lVidRef = aSymptom.lVidRef
                        .strRubric = aSymptom.strRubric
                        .sNode = aSymptom.sNode

                        If gnMMExtra.IndexOf("BGGP") > -1 Then
                            ' A negative result means this rubric has no polarity entry, so oPol
                            ' and oRem are left as they are.
                            nRubCtr = Array.BinarySearch(tPol, ClipSymp(frmC.clipindex, llRubricCtr).lOrdRef, New PolFinder)
                            If nRubCtr > -1 Then
                                ' nTo packs two numbers. 42000157 passes 158 (the low six digits
                                ' plus one) as the first argument and 42 (the part above a
                                ' million) as the second.
                                tRepert = GetRepertory(tPol(nRubCtr).nTo Mod 1000000 + 1, tPol(nRubCtr).nTo \ 1000000, True)
                                ClipSymp(frmC.clipindex, llRubricCtr).oPol = tRepert
                                ' With lCrossRef 0 this gives oRem(-1), a zero-length array, and
                                ' the loop does not run.
                                ReDim ClipSymp(frmC.clipindex, llRubricCtr).oRem(tRepert.lCrossRef - 1)
                                For nRubCtr = 0 To tRepert.lCrossRef - 1
                                    ClipSymp(frmC.clipindex, llRubricCtr).oRem(nRubCtr) = GetRemedies(tRepert.iNumRem, nRubCtr, tRepert.lOrdRef \ 1000000, False)
                                Next
                            End If
                        End If

                    End With

                    With ClipData
                        'Redim anything??
                        If llRubricCtr > .GetUpperBound(1) Then
                            ' Only the rubric dimension grows; the first dimension keeps its
                            ' current bound so Preserve is allowed.
                            ReDim Preserve ClipData(.GetUpperBound(0), llRubricCtr)
                        End If
                        ' Counter is always the new slot index plus one. If slots 0 to 2 hold
                        ' rubrics and slot 3 is blank, Ctr is 3, the rubric goes into slot 3 and
                        ' Counter is 4. For an empty clipboard Ctr stays 0 and Counter is 1.
                        ClipData(frmC.clipindex, llRubricCtr).Counter = Ctr + 1
                        ClipData(frmC.clipindex, llRubricCtr).Weight = 1
                        ClipData(frmC.clipindex, llRubricCtr).Elim = False
                        ClipData(frmC.clipindex, llRubricCtr).Caus = False
                        ClipData(frmC.clipindex, llRubricCtr).RuleOut = False

                        ' strNodes is Nothing unless tab 1, or tab 5 with srchIndex 1, was active.
                        ' In that case book and chapter come from dvChapter only.
                        If Not IsNothing(strNodes) Then '18/11/09 prob in delete links
                            ' Path segment 1 is taken as the book and segment 2 as the chapter.
                            If strNodes.GetUpperBound(0) >= 2 Then
                                ClipData(frmC.clipindex, llRubricCtr).Chapter = strNodes(2)
                                ClipData(frmC.clipindex, llRubricCtr).Book = strNodes(1)
                            Else
                                ' DataView.Find searches on dvChapter's Sort key and returns -1
                                ' when no row matches. The key is the chapter part of lOrdRef,
                                ' e.g. 42 for 42000157.
                                Dim LoadedChapterRow = dvChapter.Find(aSymptom.lOrdRef \ 1000000)
                                If LoadedChapterRow = -1 Then
                                    If strNodes.GetLength(0) = 3 Then
                                        ClipData(frmC.clipindex, llRubricCtr).Chapter = strNodes(2)
                                    Else
                                        ClipData(frmC.clipindex, llRubricCtr).Chapter = ""
                                    End If
                                    ClipData(frmC.clipindex, llRubricCtr).Book = strNodes(1)
                                Else
                                    ClipData(frmC.clipindex, llRubricCtr).Chapter = CStr(dvChapter(LoadedChapterRow)(2)) '23/02/06 Chapter name
                                    ClipData(frmC.clipindex, llRubricCtr).Book = CStr(dvChapter(LoadedChapterRow)(1)) '23/02/06 book name
                                End If
                            End If
                        Else
                            Dim LoadedChapterRow = dvChapter.Find(aSymptom.lOrdRef \ 1000000)
                            ClipData(frmC.clipindex, llRubricCtr).Chapter = If(LoadedChapterRow = -1, "", CStr(dvChapter(LoadedChapterRow)(2))) '23/02/06 Chapter name
                            ClipData(frmC.clipindex, llRubricCtr).Book = If(LoadedChapterRow = -1, "", CStr(dvChapter(LoadedChapterRow)(1))) '23/02/06 book name
                        End If

                        ' The rubric's remedies are appended as one contiguous run at the end of
                        ' ClipRem. For example, if ClipRem's upper bound is 99 and lCrossRef is 5,
                        ' then Firstrem is 100, the array grows to 104 and Lastrem is 104. With
                        ' lCrossRef 0 (allowed when uRem has items), Firstrem is 100 and Lastrem
                        ' is 99, an empty range.
                        ClipData(frmC.clipindex, llRubricCtr).Firstrem = ClipRem.GetUpperBound(0) + 1
                        nRubCtr = ClipRem.GetUpperBound(0)
                        ReDim Preserve ClipRem(UBound(ClipRem) + aSymptom.lCrossRef)
                        For lRemCtr = 0 To aSymptom.lCrossRef - 1
                            nRubCtr = nRubCtr + 1
                            ClipRem(nRubCtr) = GetRemedies(aSymptom.iNumRem, lRemCtr, aSymptom.lOrdRef \ 1000000, False) '23/02/06
                        Next
                        ClipData(frmC.clipindex, llRubricCtr).Lastrem = nRubCtr

                        ' Equalisation must run after Firstrem and Lastrem are set, because it
                        ' receives this entry together with ClipRem.
                        If bEqualisation Then RepEqualisation(ClipData(frmC.clipindex, llRubricCtr), ClipRem)
                        'insert the rubric into the clipboard
                        Dim tCBRubric As CBRubs
                        tCBRubric.lOrdref = aSymptom.lOrdRef
                        tCBRubric.nAdd = aSymptom.lOrdRefAdd
                        ' Each lOrdRef and nAdd pair is listed once, however often it is copied.
                        If anRubrictoClip.IndexOf(tCBRubric) = -1 Then
                            anRubrictoClip.Add(tCBRubric)
                        End If

                        ' A qItem that is Nothing or too short throws here, and the empty Catch
                        ' keeps that from skipping ScanRemedies.
                        Try
                            'Checks if qrep format and sets the field to highlight once the store is loaded
                            If ((ClipSymp(frmC.clipindex, llRubricCtr).lOrdRef \ 100000000) = 17 OrElse (ClipSymp(frmC.clipindex, llRubricCtr).lOrdRef \ 100000000) = 61) AndAlso qItem.GetLength(0) > 0 Then
                                ' The low six digits of lOrdRef index qItem. For example, lOrdRef
                                ' 1700000123 has prefix 17 and marks qItem(123).
                                qItem(ClipSymp(frmC.clipindex, llRubricCtr).lOrdRef Mod 1000000).Highlight = True
                            End If
                        Catch ex1 As Exception
                        End Try
                    End With
                End If
            End If

            'solve the clipboard
            ScanRemedies(ClipSymp, frmC.clipindex, ClipRem)
        Catch ex As Exception

        Finally
            ' This runs even after an exception. frmC is only used below when ActivateClipboard
            ' has set it.
            fDRAVIRIO.PicDisplay.Refresh()
            fDRAVIRIO.PicClips.Refresh() '06/11/09 adding a rubric does not change the ClipData array
            bChangedClipboards = True
            '26/08/05 changed the clipboard resize so it fits on the screen
            If Not IsNothing(frmC) AndAlso frmC.WindowState <> FormWindowState.Maximized Then
                ' The new height is the painted content height plus the form's non-picture border
                ' plus 10. For example, content 300, form 400 and picture 350 give 300 + 50 + 10 =
                ' 360.
                Using gPaint As Graphics = frmC.PicDisplay.CreateGraphics
                    frmC.Height = frmC.PaintPage(frmC.PicDisplay, New System.Windows.Forms.PaintEventArgs(gPaint, New Rectangle(0, 0, frmC.PicDisplay.Width, frmC.PicDisplay.Height))) + frmC.Height - frmC.PicDisplay.Height + 10
                End Using
                ' This clamps the height so the clipboard's bottom edge stays on the desktop.
                If frmC.Bottom > DeskTopRct.Bottom Then frmC.Height = DeskTopRct.Height - frmC.Top '27/06/06 sort out clipboard bottom margin on large screens
            End If
            If Not IsNothing(frmC) Then frmC.Visible = False

            '24/03/06 allow for the fact that a repert form may not exist
            '21/03/18 Autorepert problems in multiple clipboards
            If bAutoRepert Then
                Dim frm As FrmRepert = Nothing
                Dim bFound As Boolean = False
                ' Every repertorisation form bound to this clipboard is redrawn, not just the
                ' first one found.
                For Each frm In cRepertForm
                    If frm.clipindex = index Then
                        bFound = True
                        frm.Redraw()
                        frm.Show()
                        If frm.WindowState <> FormWindowState.Normal Then frm.WindowState = FormWindowState.Normal
                        ' The height grows on every call. For example, nRemHt 12 with an upper
                        ' bound of 3 adds 144 pixels each time.
                        If Not IsNothing(g_aRSSymp) Then '07/08/07 Added for mult clipboards
                            '30/09/08 added line to cope with rem changes
                            '20/12/14 Fix best remedy panel position
                            '21/03/18 Autorepert problems in multiple clipboards
                            '26/07/18 Re-work how highlight line is shown in Stats grid
                            frm.Height = CInt(frm.Height + (nRemHt * g_aRSSymp.GetUpperBound(0) * 4))

                        End If
                        frm.Refresh()
                        ' The mouse-move handler is called directly with no buttons at (0, 10), so
                        ' its display update runs without real mouse input.
                        frm.PicSymp_MouseMove(frm.PicSymp, New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 0, 0, 10))
                    End If
                Next
                '12/01/08 if the repert form does not exist open it
                If Not bFound Then
                    '13/01/16 Copying to repert should always open it
                    Dim fr As New FrmRepert
                    fr.clipindex = CShort(index)
                    frm = fr
                    ' The collection key is "R" plus the clipboard number, e.g. "R3".
                    ' Collection.Add throws if that key is already present.
                    cRepertForm.Add(frm, "R" & index.ToString)
                    frm.Show()
                    If frm.WindowState <> FormWindowState.Normal Then frm.WindowState = FormWindowState.Normal
                    If Not IsNothing(g_aRSSymp) Then '07/08/07 Added for mult clipboards
                        '30/09/08 added line to cope with rem changes
                        '20/12/14 Fix best remedy panel position
                        '21/03/18 Autorepert problems in multiple clipboards
                        '26/07/18 Re-work how highlight line is shown in Stats grid
                        frm.Height = CInt(frm.Height + (nRemHt * UBound(g_aRSSymp) * 4))
                    End If
                    frm.Refresh()
                    frm.PicSymp_MouseMove(frm.PicSymp, New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 0, 0, 10))
                End If
            End If
            ' The Repertorise item is enabled after every attempt, including one that failed or
            ' added nothing.
            fDRAVIRIO.TsddRepertorise.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Unlike CopySingleReptoClipboard, this copies only highlighted symptoms that have links. It
    ''' loads polarity data per rubric chapter, handles Sherr Qrep paths, and does not mark qItem.
    ''' </summary>
    Public Sub CopyQReptoClipboard(ByVal aSymptom As Symptom, ByVal clipindex As Integer)

        'Copy repertoire to clipboard
        'Copy the selected repertory entry to clipboard
        Dim strNodes() As String = Nothing
        Dim Ctr As Integer
        Dim llRubricCtr As Integer
        Dim nRubCtr As Integer
        Dim tNode As TreeNode
        Dim frmC As FrmClip = Nothing

        Try

            '12/04/06 get book and chapter of selected rubric from tree view
            If nTabCtlIndex = 1 Then
                'get chapter from selected item in tree view
                strNodes = fDRAVIRIO.TreeView1.SelectedNode.FullPath.Split(CChar(fDRAVIRIO.TreeView1.PathSeparator))
                If strNodes.GetUpperBound(0) = 1 Then
                    tNode = TVFindvalue(fDRAVIRIO.TreeView1, nLoadedChapter, "Chaptercode")
                    If Not IsNothing(tNode) Then
                        tNode.Expand()
                    End If
                End If
            ElseIf nTabCtlIndex = 5 And srchIndex = 1 Then
                'get chapter from selected item in tree view
                strNodes = fDRAVIRIO.TreeView5.SelectedNode.FullPath.Split(CChar(fDRAVIRIO.TreeView5.PathSeparator))
                If strNodes.GetUpperBound(0) = 1 Then
                    tNode = TVFindvalue(fDRAVIRIO.TreeView5, nLoadedChapter, "Chaptercode")
                    If Not IsNothing(tNode) Then
                        tNode.Expand()
                    End If
                End If
            End If

            ActivateClipboard(clipindex, frmC)

            'Add symptom as a rubric to the clipboards
            '09/05/06 check symptom found - frmrubree changes to fix this

            If ClipSymp.GetUpperBound(1) = 0 And Len(ClipSymp(frmC.clipindex, ClipSymp.GetUpperBound(1)).strRubric) = 0 Then
                'No remedies or rubrics in clipboard
                llRubricCtr = -1
            Else
                'Check if last rubric is empty (deleted) in clipboard
                Dim l As Integer = ClipSymp.GetUpperBound(1)
                Ctr = 0
                Do Until Ctr > l
                    If Len(ClipSymp(frmC.clipindex, Ctr).strRubric) = 0 Then Exit Do
                    Ctr += 1
                Loop
                If Ctr > ClipSymp.GetUpperBound(1) Then
                    llRubricCtr = ClipSymp.GetUpperBound(1)
                Else
                    llRubricCtr = Ctr - 1
                End If
            End If

            ' Both conditions must hold; a symptom with uRem entries but no links is not copied
            ' here.
            If aSymptom.bHighlight And aSymptom.lCrossRef > 0 Then
                'Only copy if highlight and have some links
                If NewRubric(aSymptom, frmC) Then
                    'Add the rubric to the clipboard

                    llRubricCtr = llRubricCtr + 1
                    'Increment ClipSymp array dim by 1 - no need to prelim redim
                    If llRubricCtr > ClipSymp.GetUpperBound(1) Then ReDim Preserve ClipSymp(10, llRubricCtr)

                    With ClipSymp(frmC.clipindex, llRubricCtr)

                        .Initialize() '13/09/09 need to initialise array
                        ClipSymp(frmC.clipindex, llRubricCtr) = aSymptom

                        .bHighlight = False

                        .combine = aSymptom.combine
                        .iBkPt = aSymptom.iBkPt
                        .iBkSrc = aSymptom.iBkSrc
                        .iNumRem = aSymptom.iNumRem
                        .isrch = aSymptom.isrch
                        .lAudRef = aSymptom.lAudRef
                        .lBmpRef = aSymptom.lBmpRef
                        .lCrossRef = aSymptom.lCrossRef
                        .lOrdRef = aSymptom.lOrdRef
                        .lPosn = aSymptom.lPosn
                        .lRemAdd = aSymptom.lRemAdd
                        .lthemes = aSymptom.lthemes
                        .lVidRef = aSymptom.lVidRef
                        .strRubric = aSymptom.strRubric
                        .sNode = aSymptom.sNode

                        If gnMMExtra.IndexOf("BGGP") > -1 Then
                            ' The polarity file is chosen by the chapter in lOrdRef, not by
                            ' nLoadedChapter.
                            Dim tPol(0) As Polarities
                            If FileExists(sAppPath + "Data\SDP" + Format(ClipSymp(frmC.clipindex, llRubricCtr).lOrdRef \ 1000000, "00000")) Then
                                PolarityReader(ClipSymp(frmC.clipindex, llRubricCtr).lOrdRef \ 1000000, tPol, True) '22/11/07 added to only load applicable polarisation file
                                Array.Sort(tPol, New PolSorter)
                            End If
                            nRubCtr = Array.BinarySearch(tPol, ClipSymp(frmC.clipindex, llRubricCtr).lOrdRef, New PolFinder)
                            If nRubCtr > -1 Then
                                Dim tRepert As Symptom = GetRepertory(tPol(nRubCtr).nTo Mod 1000000 + 1, tPol(nRubCtr).nTo \ 1000000, True)
                                ClipSymp(frmC.clipindex, llRubricCtr).oPol = tRepert
                                ReDim ClipSymp(frmC.clipindex, llRubricCtr).oRem(tRepert.lCrossRef - 1)
                                For nRubCtr = 0 To tRepert.lCrossRef - 1
                                    ClipSymp(frmC.clipindex, llRubricCtr).oRem(nRubCtr) = GetRemedies(tRepert.iNumRem, nRubCtr, tRepert.lOrdRef \ 1000000, False)
                                Next
                            End If
                        End If

                    End With

                    With ClipData
                        'Redim anything??
                        If llRubricCtr > .GetUpperBound(1) Then ReDim Preserve ClipData(.GetUpperBound(0), llRubricCtr)
                        ClipData(frmC.clipindex, llRubricCtr).Counter = Ctr + 1
                        ClipData(frmC.clipindex, llRubricCtr).Weight = 1
                        ClipData(frmC.clipindex, llRubricCtr).Elim = False
                        ClipData(frmC.clipindex, llRubricCtr).Caus = False
                        ClipData(frmC.clipindex, llRubricCtr).RuleOut = False

                        If Not IsNothing(strNodes) Then '18/11/09 prob in delete links
                            ' A path whose root contains "Sherr Qrep" uses segment 0 as the book
                            ' and segment 1 as the chapter.
                            If strNodes(0).Contains("Sherr Qrep") Then
                                ClipData(frmC.clipindex, llRubricCtr).Chapter = strNodes(1)
                                ClipData(frmC.clipindex, llRubricCtr).Book = strNodes(0)
                            ElseIf strNodes.GetUpperBound(0) >= 2 Then
                                ClipData(frmC.clipindex, llRubricCtr).Chapter = strNodes(2)
                                ClipData(frmC.clipindex, llRubricCtr).Book = strNodes(1)
                            Else
                                Dim LoadedChapterRow = dvChapter.Find(aSymptom.lOrdRef \ 1000000)
                                If LoadedChapterRow = -1 Then
                                    ClipData(frmC.clipindex, llRubricCtr).Chapter = ""
                                    ClipData(frmC.clipindex, llRubricCtr).Book = If(strNodes.GetUpperBound(0) >= 1, strNodes(1), "")
                                Else
                                    ClipData(frmC.clipindex, llRubricCtr).Chapter = CStr(dvChapter(LoadedChapterRow)(2)) '23/02/06 Chapter name
                                    ClipData(frmC.clipindex, llRubricCtr).Book = CStr(dvChapter(LoadedChapterRow)(1)) '23/02/06 book name
                                End If
                            End If
                        Else
                            Dim LoadedChapterRow = dvChapter.Find(aSymptom.lOrdRef \ 1000000)
                            ClipData(frmC.clipindex, llRubricCtr).Chapter = If(LoadedChapterRow = -1, "", CStr(dvChapter(LoadedChapterRow)(2))) '23/02/06 Chapter name
                            ClipData(frmC.clipindex, llRubricCtr).Book = If(LoadedChapterRow = -1, "", CStr(dvChapter(LoadedChapterRow)(1))) '23/02/06 book name
                        End If

                        'To speed up review of this rubric - copy the remedies into a seperate array
                        ClipData(frmC.clipindex, llRubricCtr).Firstrem = ClipRem.GetUpperBound(0) + 1
                        nRubCtr = ClipRem.GetUpperBound(0)
                        ReDim Preserve ClipRem(UBound(ClipRem) + aSymptom.lCrossRef)
                        For lRemCtr = 0 To aSymptom.lCrossRef - 1
                            nRubCtr = nRubCtr + 1
                            ' Remedies are read from the chapter taken from lOrdRef, as the
                            ' polarity lookup above is.
                            ClipRem(nRubCtr) = GetRemedies(aSymptom.iNumRem, lRemCtr, aSymptom.lOrdRef \ 1000000, False) '23/02/06
                        Next
                        ClipData(frmC.clipindex, llRubricCtr).Lastrem = nRubCtr

                        If bEqualisation Then RepEqualisation(ClipData(frmC.clipindex, llRubricCtr), ClipRem)
                        'insert the rubric into the clipboard
                        Dim tCBRubric As CBRubs
                        tCBRubric.lOrdref = aSymptom.lOrdRef
                        tCBRubric.nAdd = aSymptom.lOrdRefAdd
                        If anRubrictoClip.IndexOf(tCBRubric) = -1 Then anRubrictoClip.Add(tCBRubric)
                    End With
                End If
            End If 'Copy symptom to clipboard

        Catch ex As Exception

        Finally
            bChangedClipboards = True
            '26/08/05 changed the clipboard resize so it fits on the screen
            If Not IsNothing(frmC) AndAlso frmC.WindowState <> FormWindowState.Maximized Then
                Using gPaint As Graphics = frmC.PicDisplay.CreateGraphics
                    frmC.Height = frmC.PaintPage(frmC.PicDisplay, New System.Windows.Forms.PaintEventArgs(gPaint, New Rectangle(0, 0, frmC.PicDisplay.Width, frmC.PicDisplay.Height))) + frmC.Height - frmC.PicDisplay.Height + 10
                End Using
                If frmC.Bottom > DeskTopRct.Bottom Then frmC.Height = DeskTopRct.Height - frmC.Top '27/06/06 sort out clipboard bottom margin on large screens
            End If
            If Not IsNothing(frmC) Then frmC.Visible = False

            '24/03/06 allow for the fact that a repert form may not exist
            '21/03/18 Autorepert problems in multiple clipboards
            If bAutoRepert Then
                Dim frm As FrmRepert = Nothing
                Dim bFound As Boolean = False
                For Each frm In cRepertForm
                    If frm.clipindex = clipindex Then
                        bFound = True
                        frm.Redraw()
                        frm.Show()
                        If frm.WindowState <> FormWindowState.Normal Then frm.WindowState = FormWindowState.Normal
                        If Not IsNothing(g_aRSSymp) Then '07/08/07 Added for mult clipboards
                            '20/12/14 Fix best remedy panel position
                            '21/03/18 Autorepert problems in multiple clipboards
                            '26/07/18 Re-work how highlight line is shown in Stats grid
                            frm.Height = CInt(frm.Height + (nRemHt * g_aRSSymp.GetUpperBound(0) * 4))

                        End If
                        frm.Refresh()
                        frm.PicSymp_MouseMove(frm.PicSymp, New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 0, 0, 10))
                    End If
                Next
                '12/01/08 if the repert form does not exist open it
                If Not bFound Then
                    Dim fr As New FrmRepert
                    fr.clipindex = CShort(clipindex)
                    frm = fr
                    cRepertForm.Add(frm, "R" & clipindex.ToString)
                    frm.Show()
                    If frm.WindowState <> FormWindowState.Normal Then frm.WindowState = FormWindowState.Normal
                    If Not IsNothing(g_aRSSymp) Then '07/08/07 Added for mult clipboards
                        '20/12/14 Fix best remedy panel position
                        '21/03/18 Autorepert problems in multiple clipboards
                        '26/07/18 Re-work how highlight line is shown in Stats grid
                        frm.Height = CInt(frm.Height + (nRemHt * UBound(g_aRSSymp) * 4))
                    End If
                    frm.Refresh()
                    frm.PicSymp_MouseMove(frm.PicSymp, New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 0, 0, 10))
                End If
            End If
            fDRAVIRIO.TsddRepertorise.Enabled = True
            fDRAVIRIO.PicClips.Refresh()
        End Try

    End Sub

End Module
