' Edits one rubric of the loaded chapter, meaning its text and the remedies it lists with a grade
' and author for each, and saves the result into the chapter's user file. On load the rubric is
' copied from recSymptom, or started fresh at nInsert when nRubNum is negative. Its library
' remedies and stored user remedies are unpacked into alRemedies, the working list that
' LoadListview renders into ListView1 and that the add, edit and remove buttons change. Remedy
' codes pack grade and remedy number as grade * 10000 + number, and numbers above 8999 are
' resolved against the user remedies in aURem while the rest come from the database Remedies
' table. The shared arrays aURem and aUAuth are re-sorted by number or by name before the searches
' that need that order, and dva's Sort is switched to the column its next Find searches. Option
' Compare Text makes = and <> string comparisons in this file case-insensitive.
Option Compare Text
Option Explicit On

Imports System.IO
Imports System.Data.OleDb
Public Class FrmUserRubric

    ''' <summary>
    ''' True after a save and False after Cancel or a declined save prompt; it is Friend, so other
    ''' code in the assembly can read the outcome.
    ''' </summary>
    Friend bAccept As Boolean
    ''' <summary>
    ''' When not negative it indexes recSymptom, from which Load copies aRub and Button5 reads
    ''' lOrdRef.
    ''' </summary>
    Friend nRubNum As Long
    ''' <summary>
    ''' Ordinal reference for a new rubric: Load stores it in aRub.lOrdRef, and Button5 stamps it on
    ''' added remedies when nRubNum is negative.
    ''' </summary>
    Friend nInsert As Long
    ''' <summary>
    ''' When True, saving appends a new entry to the chapter's user file instead of looking for an
    ''' existing entry with the same lOrdRef and lOrdRefAdd.
    ''' </summary>
    Friend bAdd As Boolean
    ''' <summary>
    ''' All rows of the Authors &amp; Books table, filled once at load. Its Sort is switched between
    ''' "Author Name" and "Author Number", and dva.Find searches whichever column is current, so
    ''' each caller sets Sort before calling Find.
    ''' </summary>
    Dim dva As DataView
    ''' <summary>
    ''' Working list of the rubric's remedies, both those read from the library and those added
    ''' here. It is Nothing for a new rubric until the first remedy is added, and only entries with
    ''' bUserAdded reach the file on save.
    ''' </summary>
    Dim alRemedies() As UserDrug
    ''' <summary>
    ''' The rubric being edited; on save its strRubric and uRem are replaced and it is written whole
    ''' into the chosen slot of the user file.
    ''' </summary>
    Dim aRub As Symptom
    ''' <summary>
    ''' Up to three lines describing the selected remedy: abbreviation, long name and common name.
    ''' Panel1_Paint draws it, and an empty value leaves the panel blank.
    ''' </summary>
    Dim sHiRx As String = ""
    ''' <summary>
    ''' Set by every action that alters the rubric or the user lists; when True, closing asks
    ''' whether to save.
    ''' </summary>
    Dim bChanged As Boolean
    ' nRubNum is the index of the rubric to be changed, if it is greater than or equal to 0.
    ' if it is negative the rubric was added by the user
    Dim bRuAdd As Boolean

    ''' <summary>
    ''' Finds the file slot for aRub, then writes the whole chapter back. The chapter's user rubrics
    ''' are read into an array. With bAdd a slot is appended; otherwise the entry whose lOrdRef and
    ''' lOrdRefAdd both match aRub is reused, and a new slot is appended when none matches. For
    ''' example, with three stored entries and a match at index 1, index 1 is overwritten; with no
    ''' match the array grows to four and index 3 receives aRub.
    ''' </summary>
    Private Sub BtnSaveRubric_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSaveRubric.Click
        bAccept = True
        Dim aSym() As Symptom = Nothing

        Dim nCurSym As Integer = 0
        Dim lUsers As New List(Of Symptom)
        ' Without a user file for this chapter lUsers stays empty, and the Else branch below
        ' builds a one-slot array.
        If File.Exists(sAppPath & "User" & Path.DirectorySeparatorChar & "UserSym" & nLoadedChapter.ToString("00000") & ".bin") Then
            UserRepReader(nLoadedChapter, lUsers)
        End If
        If Not IsNothing(lUsers) AndAlso lUsers.Count > 0 Then
            ReDim aSym(lUsers.Count - 1)
            For nCurSym = 0 To aSym.GetUpperBound(0)
                aSym(nCurSym) = lUsers(nCurSym)
            Next
            If bAdd Then
                ' Redimensioning to GetLength(0) adds exactly one slot at the end, and nCurSym
                ' then points at it.
                ReDim Preserve aSym(aSym.GetLength(0))
                nCurSym = aSym.GetUpperBound(0)
                aSym(nCurSym) = New Symptom
                aSym(nCurSym).Initialize()
                aSym(nCurSym).lOrdRefAdd = aRub.lOrdRefAdd
                If bRuAdd Then aSym(nCurSym).lOrdRefAdd += 1
            Else
                For nCurSym = 0 To aSym.GetUpperBound(0)
                    ' Exit For leaves nCurSym at the match; if the loop runs out, nCurSym ends one
                    ' past the upper bound, which the next test detects.
                    If aSym(nCurSym).lOrdRef = aRub.lOrdRef AndAlso aSym(nCurSym).lOrdRefAdd = aRub.lOrdRefAdd Then Exit For
                Next nCurSym
                If nCurSym > aSym.GetUpperBound(0) Then
                    ReDim Preserve aSym(aSym.GetLength(0))
                    nCurSym = aSym.GetUpperBound(0)
                    aSym(nCurSym) = New Symptom
                    aSym(nCurSym).Initialize()
                    aSym(nCurSym).lOrdRefAdd = aRub.lOrdRefAdd
                    If bRuAdd Then aSym(nCurSym).lOrdRefAdd += 1
                End If
            End If
        Else
            ' With no stored entries a single slot holds the rubric, so the written file contains
            ' only this rubric.
            ReDim aSym(0)
            nCurSym = 0
            aSym(nCurSym).Initialize()
        End If
        ' The rubric's remedy list is rebuilt from alRemedies rather than kept, so removals made
        ' in this dialog also take effect in the file.
        aRub.strRubric = TextBox1.Text
        If IsNothing(aRub.uRem) Then
            aRub.uRem = New List(Of Drug)
        Else
            aRub.uRem.Clear()
        End If
        If Not IsNothing(alRemedies) Then
            For Each xRem As UserDrug In alRemedies
                ' Only remedies flagged bUserAdded are stored; library remedies listed through
                ' GetRemedies at load are not written into uRem.
                If xRem.bUserAdded Then
                    aRub.uRem.Add(xRem.ToDrug)
                End If
            Next
        End If
        ' Whichever slot was chosen, aRub replaces its content here, so the stored entry takes its
        ' text, ordinal references and remedies from aRub.
        aSym(nCurSym) = aRub
        ' UserRepWriter receives every entry of the chapter, so entries for other rubrics are
        ' written back alongside this one.
        modUser.UserRepWriter(nLoadedChapter, aSym)
        ' Cleared before Me.Close so the Closing handler does not ask to save again; this also
        ' matters when this method is itself run from that prompt.
        bChanged = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel: bChanged is cleared first so the Closing handler closes without asking to save, and
    ''' nothing is written.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        bAccept = False
        bChanged = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Offers to save pending changes before the dialog goes away. Answering Yes runs
    ''' BtnSaveRubric_Click, which writes the file and calls Me.Close again; because that method
    ''' clears bChanged first, the nested Closing skips the prompt.
    ''' </summary>
    Private Sub FrmUserRubric_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If bChanged Then
            If MessageBox.Show(GetLocalString("Do you want to save your changes?"), GetLocalString("User rubrics"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                bAccept = True
                BtnSaveRubric_Click(sender, New System.EventArgs())
            Else
                bAccept = False
            End If
        End If
        ' The close is always cancelled and the form only hidden, so this instance and its fields,
        ' such as bAccept, survive after the user leaves the dialog.
        ' A dialog closes (only a closed one enables again, on Mono, the forms its ShowDialog disabled).
        If Modal Then Return
        e.Cancel = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Escape closes the form through the Closing handler, so unsaved changes still prompt. Enter
    ''' adds the remedy selected in ListBox1 as Button5 would, and does nothing without a selection
    ''' there.
    ''' </summary>
    Private Sub FrmUserRubric_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = System.Windows.Forms.Keys.Enter Then
            If ListBox1.SelectedIndices.Count > 0 Then
                Button5_Click(Button5, New System.EventArgs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prepares the dialog: it ensures the User folder exists, copies or initializes aRub, unpacks
    ''' its remedies into alRemedies, fills the three pick lists and the authors view, then renders
    ''' ListView1. For an existing rubric with lCrossRef 5 and two stored user remedies, alRemedies
    ''' gets 7 slots: indexes 0 to 4 come from the library through GetRemedies, and 5 and 6 come
    ''' from uRem.
    ''' </summary>
    Private Sub FrmUserRubric_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nRow As Integer
        Dim nCol As Integer
        If Not Directory.Exists(sAppPath & "User") Then
            Directory.CreateDirectory(sAppPath & "User")
        End If
        SetLocalText(Me)
        If nRubNum > -1 Then
            ' aRub is taken from recSymptom at nRubNum and its highlight is cleared, while a new
            ' rubric below is marked highlighted.
            aRub = recSymptom(nRubNum)
            aRub.bHighlight = False
            ' Sized for the library remedies alone; with lCrossRef 0 this yields an empty array,
            ' not Nothing.
            ReDim alRemedies(aRub.lCrossRef - 1)
            If IsNothing(aRub.uRem) Then
                aRub.uRem = New List(Of Drug)
                For nRow = 0 To aRub.lCrossRef - 1
                    ' The chapter passed to GetRemedies is lOrdRef \ 1000000, the same quotient
                    ' Button13 uses as the chapter number.
                    alRemedies(nRow).FromDrug(GetRemedies(aRub.iNumRem, nRow, CInt(aRub.lOrdRef \ 1000000))) ' given in libris
                    alRemedies(nRow).nOrdRef = aRub.lOrdRef
                    alRemedies(nRow).nOldOR = aRub.lOrdRef
                Next
            Else
                ReDim alRemedies(aRub.lCrossRef + aRub.uRem.Count - 1)
                For nRow = 0 To aRub.lCrossRef - 1
                    alRemedies(nRow).FromDrug(GetRemedies(aRub.iNumRem, nRow, CInt(aRub.lOrdRef \ 1000000))) ' given in libris
                    alRemedies(nRow).nOrdRef = aRub.lOrdRef
                    alRemedies(nRow).nOldOR = aRub.lOrdRef
                Next
                ' After the loop nRow is one past the last library index, so user remedies
                ' continue directly after the library ones.
                nCol = nRow
                For nRow = 0 To aRub.uRem.Count - 1
                    alRemedies(nCol + nRow).FromDrug(aRub.uRem(nRow))
                    alRemedies(nCol + nRow).nOrdRef = aRub.lOrdRef
                    alRemedies(nCol + nRow).nOldOR = aRub.lOrdRef
                Next
            End If
        Else
            ' For a new rubric alRemedies stays Nothing until Button5 adds a first remedy.
            aRub.Initialize()
            aRub.lOrdRef = nInsert
            aRub.lOrdRefAdd = 1
            aRub.bHighlight = True
        End If
        ' The shared Remedy list is sorted with RLSorterAlpha only to fill ListBox1 in that order,
        ' and is put back in RLSorter order right after.
        Remedy.Sort(New ClsCompare.RLSorterAlpha)
        For nRow = 0 To Remedy.Count - 1
            ' IDs from 9000 up are left out of the library pick list; remedy numbers above 8999
            ' are handled as user remedies elsewhere in this form.
            If CType(Remedy(nRow), RemedyList).ID < 9000 Then
                Me.ListBox1.Items.Add(CType(Remedy(nRow), RemedyList).sRem)
            End If
        Next
        Remedy.Sort(New ClsCompare.RLSorter)
        ' The authors table is read once here into dva and reused by every author lookup in the
        ' form.
        OledbCommand1 = New OleDbCommand("SELECT * From [Authors & Books];", OledbConnection1)
        Dim nFDC As New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(nFDC)
        dva = New DataView(nFDC)
        dva.Sort = "Author Name"
        ReadUserRemedies()
        If Not IsNothing(aURem) Then
            For nRow = 0 To aURem.GetUpperBound(0)
                ' User remedies with an empty abbreviation are not listed.
                If aURem(nRow).sAbb.Length > 0 Then Me.ListBox2.Items.Add(aURem(nRow).sAbb)
            Next
        End If
        ReadUserAuthors()
        If Not IsNothing(aUAuth) Then
            For nRow = 0 To aUAuth.GetUpperBound(0)
                If aUAuth(nRow).sName.Length > 0 Then Me.ListBox3.Items.Add(aUAuth(nRow).sName)
            Next
        End If
        If Not IsNothing(alRemedies) Then
            If Not IsNothing(aRub.uRem) Then
                If bVersion2 Then
                    For nRow = 0 To aRub.uRem.Count - 1
                        For nCol = 0 To alRemedies.GetUpperBound(0)
                            If aRub.uRem(nRow).iCodeRem = alRemedies(nCol).iCodeRem Then
                                If alRemedies(nCol).iCodeSrc <> -2 Then
                                End If
                                Exit For
                            End If
                        Next nCol
                    Next nRow
                End If
            End If
        End If
        ' LoadListview adds items only, and the three visible columns are added afterwards. Each
        ' item also carries two more subitems, the remedy number and the author number, which
        ' other handlers read as SubItems(3) and SubItems(4).
        LoadListview()
        Me.ListView1.Columns.Add(GetLocalString("Remedy"), 65, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add(GetLocalString("Grade"), 55, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add(GetLocalString("Author"), 120, HorizontalAlignment.Left)
    End Sub
    ''' <summary>
    ''' Rebuilds ListView1 from alRemedies. Each entry's iCodeRem is split into a grade (iCodeRem \
    ''' 10000) and a remedy number (iCodeRem Mod 10000). For example, 29012 gives grade 2 and remedy
    ''' 9012, resolved in aURem, while 30150 gives grade 3 and remedy 150, resolved in the Remedies
    ''' table. An entry whose remedy number is not found adds no row. Each row holds abbreviation,
    ''' grade, author text, remedy number and author number, and its Tag and ForeColor tell the
    ''' other handlers whether the row may be edited or removed.
    ''' </summary>
    Sub LoadListview()
        Dim nRem As Integer
        Dim nRemLOC As Integer
        Dim nRemINDEX As Integer
        Dim nAuth As Integer
        Dim nAuthLoc As Integer
        Dim nAuthIndex As Integer
        Dim nIndex As Integer


        ListView1.Items.Clear()
        ' Author lookups in this method search by number, so the shared view is switched to number
        ' order; handlers that search by name switch it back first.
        dva.Sort = "Author Number"
        OledbCommand1 = New OleDbCommand("SELECT * From Remedies;", OledbConnection1)
        Dim dtRems As New DataTable
        OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
        OledbDataAdapter1.Fill(dtRems)
        Dim hiView As New DataView(dtRems)
        ' hiView is sorted by Remedy_Number so that Find can take the remedy number directly.
        hiView.Sort = "Remedy_Number"

        Dim nLV1 As ListViewItem
        Dim afA As New AuthorFindernum
        Dim auSort As New AuthorSorternum
        Dim urF As New UserRemedyFindernum
        Dim urS As New UserRemedySorternum
        Dim sAu As String = ""
        Dim xRem As UserDrug


        If Not IsNothing(aUAuth) Then
            ' aUAuth is put in number order to match afA, the numeric finder used by the
            ' BinarySearch calls below.
            Array.Sort(aUAuth, auSort)
        End If
        If Not IsNothing(alRemedies) Then
            For nRem = 0 To alRemedies.GetUpperBound(0)
                xRem = alRemedies(nRem)
                If xRem.iCodeRem Mod 10000 > 8999 Then
                    ' Re-sorted by number on each pass, because other handlers leave aURem in name
                    ' order and BinarySearch needs the order that urF compares by.
                    Array.Sort(aURem, urS)
                    nRemLOC = Array.BinarySearch(aURem, xRem.iCodeRem Mod 10000, urF)
                    If nRemLOC > -1 Then
                        nLV1 = New ListViewItem(aURem(nRemLOC).sAbb)
                        nLV1.SubItems.Add(CStr(xRem.iCodeRem \ 10000))

                        If bVersion2 Then
                            nLV1.SubItems.Add("")
                            If Not xRem.bUserAdded Then
                                ' Each of the entry's iAuCt authors is fetched from GetAuthor at
                                ' iAuNum + index, and the names are joined with "; ". For example,
                                ' two authors found as A and B give "A; B", and a name that cannot
                                ' be resolved adds an empty part after the separator.
                                For nAuthIndex = 0 To xRem.iAuCt - 1
                                    If xRem.iAuCt > 0 Then
                                        nAuth = GetAuthor(xRem.iAuNum + nAuthIndex)
                                        ' With iCodeSrc -2 the author number is iAuNum itself,
                                        ' looked up among user authors first and in the database
                                        ' second. Otherwise numbers above 8999 go to user authors
                                        ' only, and other positive numbers go to the database.
                                        If xRem.iCodeSrc = -2 Then
                                            nAuth = xRem.iAuNum
                                            If Not IsNothing(aUAuth) Then nAuthLoc = Array.BinarySearch(aUAuth, nAuth, afA) Else nAuthLoc = -1
                                            If nAuthLoc > -1 Then
                                                sAu = aUAuth(nAuthLoc).sName
                                            Else
                                                nIndex = dva.Find(nAuth)
                                                If nIndex > -1 Then
                                                    sAu = NulltoBlank(dva(nIndex).Item("Author Name"))
                                                Else
                                                    sAu = ""
                                                End If
                                            End If
                                        ElseIf nAuth > 8999 And Not IsNothing(aUAuth) Then
                                            nAuthLoc = Array.BinarySearch(aUAuth, nAuth, afA)
                                            If nAuthLoc > -1 Then
                                                sAu = aUAuth(nAuthLoc).sName
                                            Else
                                                sAu = ""
                                            End If
                                        ElseIf nAuth > 0 Then
                                            nIndex = dva.Find(nAuth)
                                            If nIndex > -1 Then
                                                sAu = NulltoBlank(dva(nIndex).Item("Author Name"))
                                            Else
                                                sAu = ""
                                            End If
                                        Else
                                            sAu = ""
                                        End If
                                    Else
                                        sAu = ""
                                    End If
                                    If nLV1.SubItems(nLV1.SubItems.Count - 1).Text.Length > 0 Then
                                        nLV1.SubItems(nLV1.SubItems.Count - 1).Text += "; "
                                    End If
                                    nLV1.SubItems(nLV1.SubItems.Count - 1).Text += sAu
                                Next nAuthIndex
                            Else
                                ' A user-added entry names a single author. A negative iCodeSrc
                                ' means the number is already in iAuNum; otherwise xRem is
                                ' converted to that form by moving iCodeSrc into iAuNum and
                                ' setting iCodeSrc to -2.
                                If xRem.iCodeSrc < 0 Then
                                    nAuth = xRem.iAuNum
                                Else
                                    nAuth = xRem.iCodeSrc
                                    xRem.iAuNum = xRem.iCodeSrc
                                    xRem.iCodeSrc = -2
                                End If
                                If Not IsNothing(aUAuth) Then nAuthLoc = Array.BinarySearch(aUAuth, nAuth, afA) Else nAuthLoc = -1
                                If nAuthLoc > -1 Then
                                    sAu = aUAuth(nAuthLoc).sName
                                Else
                                    nIndex = dva.Find(nAuth)
                                    If nIndex > -1 Then
                                        sAu = NulltoBlank(dva(nIndex).Item("Author Name"))
                                    Else
                                        sAu = ""
                                    End If
                                End If
                                If nLV1.SubItems(nLV1.SubItems.Count - 1).Text.Length > 0 Then
                                    nLV1.SubItems(nLV1.SubItems.Count - 1).Text += "; "
                                End If
                                nLV1.SubItems(nLV1.SubItems.Count - 1).Text += sAu
                            End If
                        Else
                            ' Without bVersion2 the author number sits in iCodeSrc when it is not
                            ' negative, -2 means it is in iAuNum, and any other negative value
                            ' leaves the author blank. Here the database is searched before the
                            ' user authors.
                            nAuth = xRem.iCodeSrc
                            If xRem.iCodeSrc > -1 Then
                                nIndex = dva.Find(xRem.iCodeSrc)
                                If nIndex > -1 Then
                                    nLV1.SubItems.Add(NulltoBlank(dva(nIndex).Item("Author Name")))
                                Else
                                    If Not IsNothing(aUAuth) Then nAuthIndex = Array.BinarySearch(aUAuth, xRem.iCodeSrc, afA) Else nAuthIndex = -1
                                    If nAuthIndex > -1 Then
                                        nLV1.SubItems.Add(aUAuth(nAuthIndex).sName)
                                    Else
                                        nLV1.SubItems.Add("")
                                    End If
                                End If
                            ElseIf xRem.iCodeSrc = -2 Then
                                nAuth = xRem.iAuNum
                                nIndex = dva.Find(xRem.iAuNum)
                                If nIndex > -1 Then
                                    nLV1.SubItems.Add(NulltoBlank(dva(nIndex).Item("Author Name")))
                                Else
                                    If Not IsNothing(aUAuth) Then nAuthIndex = Array.BinarySearch(aUAuth, xRem.iAuNum, afA) Else nAuthIndex = -1
                                    If nAuthIndex > -1 Then
                                        nLV1.SubItems.Add(aUAuth(nAuthIndex).sName)
                                    Else
                                        nLV1.SubItems.Add("")
                                    End If
                                End If
                            Else
                                nLV1.SubItems.Add("")
                            End If
                        End If
                        ' Hidden subitems 3 and 4 hold the remedy number and the last author
                        ' number resolved; the edit, remove and selection handlers read them back.
                        nLV1.SubItems.Add(CStr(xRem.iCodeRem Mod 10000))
                        nLV1.SubItems.Add(CStr(nAuth))
                        ' Rows for user remedies are always Black with Tag True, so the edit and
                        ' remove handlers accept them.
                        nLV1.Tag = True
                        nLV1.ForeColor = Drawing.Color.Black
                        ListView1.Items.Add(nLV1)
                    End If
                Else
                    ' For a library remedy the abbreviation comes from the Remedies table row with
                    ' this remedy number.
                    nRemINDEX = hiView.Find(xRem.iCodeRem Mod 10000)
                    If nRemINDEX > -1 Then
                        Dim nOffset As Integer
                        nLV1 = New ListViewItem(CStr(hiView(nRemINDEX).Item("Abbreviation")))
                        nLV1.SubItems.Add(CStr(xRem.iCodeRem \ 10000))

                        If bVersion2 Then
                            ' A non-negative iCodeSrc is a single author number, searched first in
                            ' the database and then among user authors; otherwise the author list
                            ' is built from GetAuthor as in the user-remedy branch.
                            If xRem.iCodeSrc > -1 Then
                                nOffset = dva.Find(xRem.iCodeSrc)
                                If nOffset > -1 Then
                                    nLV1.SubItems.Add(NulltoBlank(dva(nOffset).Item("Author Name")))
                                Else
                                    If Not IsNothing(aUAuth) Then nAuthIndex = Array.BinarySearch(aUAuth, xRem.iCodeSrc, afA) Else nAuthIndex = -1
                                    If nAuthIndex > -1 Then
                                        nLV1.SubItems.Add(aUAuth(nAuthIndex).sName)
                                    Else
                                        nLV1.SubItems.Add("")
                                    End If
                                End If
                            Else
                                nLV1.SubItems.Add("")
                                For nAuthIndex = 0 To xRem.iAuCt - 1
                                    If xRem.iAuCt > 0 Then
                                        nAuth = GetAuthor(xRem.iAuNum + nAuthIndex)
                                        If xRem.iCodeSrc = -2 Then
                                            nAuth = xRem.iAuNum
                                            If Not IsNothing(aUAuth) Then
                                                nAuthLoc = Array.BinarySearch(aUAuth, nAuth, afA)
                                            Else
                                                nAuthLoc = -1
                                            End If
                                            If nAuthLoc > -1 Then
                                                sAu = aUAuth(nAuthLoc).sName
                                            Else
                                                nIndex = dva.Find(nAuth)
                                                If nIndex > -1 Then
                                                    sAu = NulltoBlank(dva(nIndex).Item("Author Name"))
                                                Else
                                                    sAu = ""
                                                End If
                                            End If
                                        ElseIf nAuth > 0 Then
                                            ' Numbers above 8999 are tried among user authors
                                            ' before the database; other positive numbers go to
                                            ' the database only.
                                            If nAuth > 8999 And Not IsNothing(aUAuth) Then
                                                If Not IsNothing(aUAuth) Then
                                                    nAuthLoc = Array.BinarySearch(aUAuth, nAuth, afA)
                                                Else
                                                    nAuthLoc = -1
                                                End If
                                                If nAuthLoc > -1 Then
                                                    sAu = aUAuth(nAuthLoc).sName
                                                Else
                                                    If nAuth > 0 Then
                                                        nIndex = dva.Find(nAuth)
                                                        If nIndex > -1 Then
                                                            sAu = NulltoBlank(dva(nIndex).Item("Author Name"))
                                                        Else
                                                            sAu = ""
                                                        End If
                                                    Else
                                                        sAu = ""
                                                    End If
                                                End If
                                            ElseIf nAuth > 0 Then
                                                nIndex = dva.Find(nAuth)
                                                If nIndex > -1 Then
                                                    sAu = NulltoBlank(dva(nIndex).Item("Author Name"))
                                                Else
                                                    sAu = ""
                                                End If
                                            Else
                                                sAu = ""
                                            End If
                                        Else
                                            sAu = ""
                                        End If
                                    Else
                                        sAu = ""
                                    End If
                                    If nLV1.SubItems(nLV1.SubItems.Count - 1).Text.Length > 0 Then
                                        nLV1.SubItems(nLV1.SubItems.Count - 1).Text += "; "
                                    End If
                                    nLV1.SubItems(nLV1.SubItems.Count - 1).Text += sAu
                                Next nAuthIndex
                            End If
                        Else
                            nAuth = xRem.iCodeSrc
                            If xRem.iCodeSrc > -1 Then
                                nIndex = dva.Find(xRem.iCodeSrc)
                                ' A DBNull author name gives an empty author column.
                                If nIndex > -1 AndAlso Not IsDBNull(dva(nIndex)("Author Name")) Then
                                    nLV1.SubItems.Add(dva(nIndex)("Author Name"))
                                Else
                                    nLV1.SubItems.Add("")
                                End If
                            Else
                                If xRem.iCodeSrc = -2 Then
                                    nIndex = dva.Find(xRem.iAuNum)
                                    If nIndex > -1 AndAlso Not IsDBNull(dva(nIndex)("Author Name")) Then
                                        nLV1.SubItems.Add(dva(nIndex)("Author Name"))
                                    Else
                                        If Not IsNothing(aUAuth) Then
                                            nAuthIndex = Array.BinarySearch(aUAuth, xRem.iAuNum, afA)
                                        Else
                                            nAuthIndex = -1
                                        End If

                                        If nAuthIndex > -1 Then
                                            nLV1.SubItems.Add(aUAuth(nAuthIndex).sName)
                                        Else
                                            nLV1.SubItems.Add("")
                                        End If
                                    End If
                                Else
                                    nLV1.SubItems.Add("")
                                End If
                            End If
                        End If
                        ' Stores the number as read from the table row, which equals the remedy
                        ' number that Find matched.
                        nLV1.SubItems.Add(CStr(CInt(hiView(nRemINDEX).Item("Remedy_Number"))))
                        nLV1.SubItems.Add(CStr(nAuth))
                        ' Library remedies added in this dialog are Black with Tag False, while
                        ' those that came with the rubric are Blue with Tag True; the edit and
                        ' remove handlers refuse Blue rows.
                        If xRem.bUserAdded Then
                            nLV1.Tag = False
                            nLV1.ForeColor = Drawing.Color.Black
                        Else
                            nLV1.Tag = True
                            nLV1.ForeColor = Drawing.Color.Blue
                        End If

                        ListView1.Items.Add(nLV1)
                    End If
                End If
            Next nRem
        End If
        ' Sorting runs once, after all rows are added, and follows ListView1's own sort settings.
        ListView1.Sort()
    End Sub

    ''' <summary>
    ''' Opens FrmUserRemedy to create a user remedy, then reloads aURem and relists every
    ''' abbreviation in ListBox2 so the new one can be picked at once. bChanged is set whatever the
    ''' dialog's outcome.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim dlgAU As New FrmUserRemedy
        Dim nRow As Integer
        dlgAU.bAdd = True
        dlgAU.ShowDialog()
        ReadUserRemedies()
        ListBox2.Items.Clear()
        If Not IsNothing(aURem) Then
            For nRow = 0 To aURem.GetUpperBound(0)
                Me.ListBox2.Items.Add(aURem(nRow).sAbb)
            Next
        End If
        bChanged = True
    End Sub

    ''' <summary>
    ''' Opens FrmUserAuthor to create a user author, then reloads aUAuth and relists every name in
    ''' ListBox3. bChanged is set whatever the dialog's outcome.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim dlgAU As New FrmUserAuthor
        Dim nRow As Integer
        dlgAU.bAdd = True ' adding
        dlgAU.ShowDialog()
        ReadUserAuthors()
        ListBox3.Items.Clear()
        If Not IsNothing(aUAuth) Then
            For nRow = 0 To aUAuth.GetUpperBound(0)
                Me.ListBox3.Items.Add(aUAuth(nRow).sName)
            Next
        End If
        bChanged = True
    End Sub

    ''' <summary>
    ''' Keeps only one source list selected, since Button5 takes ListBox1's selection before
    ''' ListBox2's. With a single selection the Remedies table is searched by abbreviation and sHiRx
    ''' becomes abbreviation, long name and common name, one per line. If the abbreviation is not
    ''' found, sHiRx keeps its previous text. Panel1.Refresh redraws the panel through Panel1_Paint.
    ''' </summary>
    Private Sub ListBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedValueChanged
        Dim nIndex As Integer
        Dim sRem As String
        Dim dt As DataTable
        If Not IsNothing(ListBox1.SelectedItem) Then
            ListBox2.SelectedItem = Nothing
        End If
        If ListBox1.SelectedIndices.Count = 1 Then
            sRem = CType(ListBox1.SelectedItem, String)
            OledbCommand1 = New OleDbCommand("SELECT * From Remedies;", OledbConnection1)
            dt = New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dt)
            Dim dv As New DataView(dt)
            dv.Sort = "Abbreviation"
            nIndex = dv.Find(sRem)
            If nIndex > -1 Then
                sHiRx = CType(dv(nIndex).Item("Abbreviation"), String) & vbCrLf & _
                    NulltoBlank(dv(nIndex).Item("Long_Name")) & vbCrLf & _
                    NulltoBlank(dv(nIndex).Item("Common Name"))
            End If
        Else
            sHiRx = ""
        End If
        Panel1.Refresh()
    End Sub

    ''' <summary>
    ''' Works like the ListBox1 handler but reads the details from aURem, which is sorted by name
    ''' first because UserRemedyFinder compares the selected abbreviation against that order.
    ''' </summary>
    Private Sub ListBox2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedValueChanged
        ' make sure that the listbox1 is not selected
        Dim nIndex As Integer
        If Not IsNothing(ListBox2.SelectedItem) Then
            ListBox1.SelectedItem = Nothing
        End If
        If ListBox2.SelectedIndices.Count = 1 Then
            Dim uFind As New UserRemedyFinder
            Dim uSort As New UserRemedySorter
            If Not IsNothing(aURem) Then
                Array.Sort(aURem, uSort)
            End If
            nIndex = Array.BinarySearch(aURem, ListBox2.SelectedItem, uFind)
            If nIndex > -1 Then
                sHiRx = aURem(nIndex).sAbb & vbCrLf & _
                    aURem(nIndex).sLongName & vbCrLf & _
                    aURem(nIndex).sName
            End If
        Else
            sHiRx = ""
        End If
        Panel1.Refresh()

    End Sub

    ''' <summary>
    ''' Adds the remedy selected in ListBox1 (library) or ListBox2 (user) to the rubric.
    ''' FrmEditRemedy opens with grade 1 and the author preselected from ListBox3. After it closes,
    ''' the grade and the chosen author are read from its controls, a UserDrug is built and appended
    ''' to alRemedies, and aRub.uRem and ListView1 are rebuilt from it. For grade 3 and
    ''' Remedy_Number 150 the stored iCodeRem is 30150.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click, ListBox1.DoubleClick
        Dim nIndex As Integer
        Dim OneRem As UserDrug
        Dim aFA As New AuthorFinder
        Dim auSort As New AuthorSorter
        Dim nAu As Integer
        Dim sAu As String = ""
        Dim oFrm As New FrmEditRemedy
        If Not IsNothing(aUAuth) Then
            ' Author searches in this method are by name through AuthorFinder, so aUAuth is put in
            ' name order first.
            Array.Sort(aUAuth, auSort)
        End If
        If Not IsNothing(ListBox1.SelectedItem) Then
            sAu = CStr(ListBox1.SelectedItem)
            OledbCommand1 = New OleDbCommand("SELECT * From Remedies;", OledbConnection1)
            Dim dt As New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dt)
            Dim dv As New DataView(dt)
            dv.Sort = "Abbreviation"
            nIndex = dv.Find(ListBox1.SelectedItem)
            If nIndex > -1 Then
                ' Provisional grade-1 code; the final code is computed again after the dialog,
                ' using the chosen grade.
                OneRem.iCodeRem = CInt(10000 + dv(nIndex).Item("Remedy_Number"))
            End If
        ElseIf Not IsNothing(ListBox2.SelectedItem) Then
            sAu = CStr(ListBox2.SelectedItem)
            Dim uFind As New UserRemedyFinder
            Dim uSort As New UserRemedySorter
            ' Here aURem is searched by name, so it is sorted by name; LoadListview later re-sorts
            ' it by number.
            If Not IsNothing(aURem) Then
                Array.Sort(aURem, uSort)
            End If
            nIndex = Array.BinarySearch(aURem, ListBox2.SelectedItem, uFind)
            If nIndex > -1 Then
                OneRem.iCodeRem = 10000 + aURem(nIndex).nRemNo
                OneRem.iCodeSrc = -1
            End If
        End If
        oFrm.bNew = True
        oFrm.nIndex = nRubNum
        If nRubNum > -1 Then
            OneRem.nOrdRef = aRub.lOrdRef
            OneRem.nOldOR = aRub.lOrdRef
        End If

        oFrm.Label1.Text = sAu

        If Not IsNothing(ListBox3.SelectedItem) Then
            ' An author picked in ListBox3 is preselected in the dialog's combo box; otherwise the
            ' combo box starts empty.
            oFrm.ComboBox1.SelectedIndex = oFrm.ComboBox1.Items.IndexOf(ListBox3.SelectedItem)
            oFrm.ComboBox1.Text = CStr(ListBox3.SelectedItem)
            oFrm.TextBox1.Text = CStr(ListBox3.SelectedItem)
        Else
            oFrm.ComboBox1.SelectedIndex = -1
            oFrm.ComboBox1.Text = ""
            oFrm.TextBox1.Text = ""
        End If

        oFrm.TextBox1.Visible = False
        oFrm.Button3.Visible = False
        oFrm.NumericUpDown1.Value = 1
        oFrm.ShowDialog()
        Dim sSelected As Object = ""
        Dim nComboIndex As Integer
        ' The selection and grade must be read here, before oFrm is closed and disposed just
        ' below.
        nComboIndex = oFrm.ComboBox1.SelectedIndex
        If nComboIndex > -1 Then
            sSelected = oFrm.ComboBox1.SelectedItem
        End If
        Dim nGrade As Integer

        nGrade = CInt(oFrm.NumericUpDown1.Value)
        oFrm.Close()
        oFrm.Dispose()
        If Not IsNothing(ListBox1.SelectedItem) Then
            If nRubNum > -1 Then
                ' The remedy is stamped with the rubric's ordinal reference: the existing rubric's
                ' lOrdRef, or nInsert for a new rubric.
                OneRem.nOrdRef = recSymptom(nRubNum).lOrdRef
            Else
                OneRem.nOrdRef = nInsert
            End If
            OledbCommand1 = New OleDbCommand("SELECT * From Remedies;", OledbConnection1)
            Dim dt As New DataTable
            OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
            OledbDataAdapter1.Fill(dt)
            Dim dv As New DataView(dt)
            dv.Sort = "Abbreviation"
            nIndex = dv.Find(ListBox1.SelectedItem)
            If nIndex > -1 Then
                OneRem.iCodeRem = CInt(nGrade * 10000 + dv(nIndex).Item("Remedy_Number"))
                OneRem.bUserRemedy = False
                OneRem.bUserAdded = True
                ' Author priority: a ListBox3 selection wins. Next comes the combo-box choice,
                ' looked up by name in dva and then among user authors. Without either, iCodeSrc
                ' -1 records no author.
                If Not IsNothing(ListBox3.SelectedItem) Then
                    nAu = Array.BinarySearch(aUAuth, ListBox3.SelectedItem, aFA)
                    If nAu > -1 Then
                        OneRem.iAuNum = aUAuth(nAu).nAuthNo
                        OneRem.iCodeSrc = -2
                        OneRem.iAuCt = 1
                    Else
                        OneRem.iCodeSrc = -1
                        OneRem.iAuCt = 0
                    End If
                ElseIf nComboIndex > -1 Then
                    ' dva is switched to name order for this Find; LoadListview switches it back
                    ' to number order before its own lookups.
                    dva.Sort = "Author Name"
                    nIndex = dva.Find(sSelected)
                    If nIndex > -1 Then
                        OneRem.iAuNum = CType(dva(nIndex).Item("Author Number"), Int32)
                        OneRem.iAuCt = 1
                        OneRem.iCodeSrc = -2
                    Else
                        nAu = Array.BinarySearch(aUAuth, sSelected, aFA)
                        If nAu > -1 Then
                            OneRem.iAuNum = aUAuth(nAu).nAuthNo
                            OneRem.iCodeSrc = -2
                            OneRem.iAuCt = 1
                        Else
                            OneRem.iCodeSrc = -1
                            OneRem.iAuCt = 0
                        End If
                    End If
                Else
                    OneRem.iCodeSrc = -1
                End If
                If Not IsNothing(alRemedies) Then
                    ' Grows the array by one and puts the new entry at the end; a new rubric's
                    ' first remedy creates the array.
                    ReDim Preserve alRemedies(alRemedies.GetUpperBound(0) + 1)
                Else
                    ReDim alRemedies(0)
                End If
                alRemedies(alRemedies.GetUpperBound(0)) = OneRem
            End If
        ElseIf Not IsNothing(ListBox2.SelectedItem) Then
            Dim uFind As New UserRemedyFinder
            Dim uSort As New UserRemedySorter
            If Not IsNothing(aURem) Then
                Array.Sort(aURem, uSort)
            End If
            If nRubNum > -1 Then
                OneRem.nOrdRef = recSymptom(nRubNum).lOrdRef
            Else
                OneRem.nOrdRef = nInsert
            End If
            nIndex = Array.BinarySearch(aURem, ListBox2.SelectedItem, uFind)
            If nIndex > -1 Then
                OneRem.iCodeRem = nGrade * 10000 + aURem(nIndex).nRemNo
                ' User remedies are stored with iCodeSrc -2, so their author, when one is found,
                ' is read from iAuNum.
                OneRem.iCodeSrc = -2
                OneRem.bUserRemedy = True
                If Not IsNothing(ListBox3.SelectedItem) Then
                    nAu = Array.BinarySearch(aUAuth, ListBox3.SelectedItem, aFA)
                    If nAu > -1 Then
                        OneRem.iCodeSrc = -2
                        OneRem.iAuNum = aUAuth(nAu).nAuthNo
                        OneRem.iAuCt = 1
                    End If
                ElseIf nComboIndex > -1 Then
                    dva.Sort = "Author Name"
                    nIndex = dva.Find(sSelected)
                    If nIndex > -1 Then
                        OneRem.iAuNum = CType(dva(nIndex).Item("Author Number"), Integer)
                        OneRem.iAuCt = 1
                    Else
                        If Not IsNothing(aUAuth) Then
                            nAu = Array.BinarySearch(aUAuth, sSelected, aFA)
                            If nAu > -1 Then
                                OneRem.iAuNum = aUAuth(nAu).nAuthNo
                                OneRem.iAuCt = 1
                            Else
                                OneRem.iCodeSrc = -2
                            End If
                        Else
                            OneRem.iCodeSrc = -2
                        End If
                    End If
                End If
                If Not IsNothing(alRemedies) Then
                    ReDim Preserve alRemedies(alRemedies.GetUpperBound(0) + 1)
                Else
                    ReDim alRemedies(0)
                End If
                alRemedies(alRemedies.GetUpperBound(0)) = OneRem
                ' The flag is set on the array element itself so that saving keeps this remedy in
                ' uRem.
                alRemedies(alRemedies.GetUpperBound(0)).bUserAdded = True
            End If
        End If

        ' add the selected remedy/author to the list for the rubric
        ListBox1.SelectedItem = Nothing
        ListBox2.SelectedItem = Nothing
        ListBox3.SelectedItem = Nothing
        'Sort here
        If Not IsNothing(alRemedies) Then
            ' After sorting with UserDrugSorter, aRub.uRem is rebuilt from every entry in
            ' alRemedies, library ones included; the save later narrows it to user-added entries.
            Array.Sort(alRemedies, New UserDrugSorter)
            aRub.uRem = New List(Of Drug)
            For Each uD As UserDrug In alRemedies
                aRub.uRem.Add(uD.ToDrug)
            Next
        End If
        LoadListview()
        bChanged = True
    End Sub

    ''' <summary>
    ''' Draws localized captions one font height above ListBox1's search box (TextBox2), ListBox2
    ''' and ListBox3.
    ''' </summary>
    Private Sub FrmUserRubric_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim oBrush As New Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim nFont As Single
        nFont = Me.Font.Height
        e.Graphics.DrawString(GetLocalString("Remedies"), Me.Font, oBrush, ListBox1.Left, TextBox2.Top - nFont)
        e.Graphics.DrawString(GetLocalString("My Remedies"), Me.Font, oBrush, ListBox2.Left, ListBox2.Top - nFont)
        e.Graphics.DrawString(GetLocalString("My Authors"), Me.Font, oBrush, ListBox3.Left, ListBox3.Top - nFont)
        oBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Linear search for the first ListView1 item whose text equals srem, case-insensitively under
    ''' Option Compare Text; returns -1 when none matches.
    ''' </summary>
    Private Function GetLVLocation(ByVal srem As String) As Integer
        Dim nIndex As Integer

        For nIndex = 0 To ListView1.Items.Count - 1
            If ListView1.Items(nIndex).Text = srem Then
                Return nIndex
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Edits the grade and author of a Black row of ListView1 through FrmEditRemedy. When the
    ''' dialog reports bSave, the row's text is updated in place, and a fresh UserDrug replaces
    ''' every alRemedies entry with the same remedy number while keeping each entry's bUserAdded
    ''' flag. ListView1 is not rebuilt here and aRub.uRem is not touched; saving rebuilds uRem from
    ''' alRemedies.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click, ListView1.DoubleClick ' Edit remedy in rubric
        Dim OneRem As UserDrug
        Dim lvi As ListViewItem
        If ListView1.SelectedItems.Count = 1 Then
            lvi = ListView1.SelectedItems(0)

            ' Blue rows came with the rubric and cannot be edited here; the colour set by
            ' LoadListview is the only marker checked.
            If lvi.ForeColor.ToArgb = System.Drawing.Color.Black.ToArgb Then
            Else
                MessageBox.Show(GetLocalString("You can't edit a preexisting remedy from this rubric."), GetLocalString("Remove remedy"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            With New FrmEditRemedy
                .bNew = False
                .nIndex = nRubNum
                .Label1.Text = lvi.Text
                .ComboBox1.Text = lvi.SubItems(2).Text
                .TextBox1.Text = lvi.SubItems(2).Text
                If CBool(lvi.Tag) Then
                    .ComboBox1.Visible = False
                Else
                    .TextBox1.Visible = False
                End If
                If .ComboBox1.Text.Length > 0 Then
                    .ComboBox1.SelectedIndex = .ComboBox1.Items.IndexOf(.ComboBox1.Text)
                Else
                    .ComboBox1.SelectedIndex = -1
                End If
                .ComboBox1.Visible = True
                .TextBox1.Visible = False
                .Button3.Visible = False
                ' The edit dialog's Button3 shows only for rows whose Tag is True.
                .Button3.Visible = CBool(lvi.Tag)
                ' The current grade from subitem 1 seeds the dialog's numeric control.
                .NumericUpDown1.Value = CDec(lvi.SubItems(1).Text)
                .ShowDialog()
                If .bSave Then
                    Dim nOldRem As Integer
                    Dim nIndexy As Integer

                    ' Subitem 3 holds the remedy number. It is replaced by the table's number when
                    ' the abbreviation is found, and kept as the fallback otherwise.
                    nOldRem = CInt(lvi.SubItems(3).Text)
                    lvi.SubItems(2).Text = .ComboBox1.Text
                    lvi.SubItems(1).Text = CStr(.NumericUpDown1.Value)

                    OneRem = New UserDrug
                    OneRem.nOrdRef = aRub.lOrdRef
                    OneRem.nOldOR = aRub.lOrdRef

                    OledbCommand1 = New OleDbCommand("SELECT * From Remedies;", OledbConnection1)
                    Dim dt As New DataTable
                    OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                    OledbDataAdapter1.Fill(dt)
                    Dim dv As New DataView(dt)
                    dv.Sort = "Abbreviation"
                    nIndexy = dv.Find(.Label1.Text)
                    If nIndexy > -1 Then
                        nOldRem = CInt(dv(nIndexy).Item("Remedy_Number"))
                        ' Example: grade 2 and Remedy_Number 150 give iCodeRem 20150.
                        OneRem.iCodeRem = CInt(.NumericUpDown1.Value * 10000 + dv(nIndexy).Item("Remedy_Number"))
                        OneRem.iCodeSrc = -1
                    Else
                        OneRem.iCodeRem = CInt(.NumericUpDown1.Value * 10000 + nOldRem)
                        OneRem.iCodeSrc = -1
                    End If

                    dva.Sort = "Author Name"
                    ' The chosen author name is looked up in the database first, then among user
                    ' authors. With bVersion2 the number goes to iAuNum with iCodeSrc -2;
                    ' otherwise it goes straight into iCodeSrc.
                    nIndexy = dva.Find(.ComboBox1.Text)
                    If nIndexy > -1 Then
                        If bVersion2 Then
                            OneRem.iAuNum = CType(dva(nIndexy).Item("Author Number"), Int32)
                            OneRem.iAuCt = 1
                            OneRem.iCodeSrc = -2
                        Else
                            OneRem.iCodeSrc = CType(dva(nIndexy).Item("Author Number"), Int32)
                        End If

                    ElseIf Not IsNothing(aUAuth) Then
                        Array.Sort(aUAuth, New AuthorSorter)
                        nIndexy = Array.BinarySearch(aUAuth, .ComboBox1.Text, New AuthorFinder)
                        If nIndexy > -1 Then
                            If bVersion2 Then
                                OneRem.iAuNum = aUAuth(nIndexy).nAuthNo
                                OneRem.iAuCt = 1
                                OneRem.iCodeSrc = -2
                            Else
                                OneRem.iCodeSrc = aUAuth(nIndexy).nAuthNo
                            End If
                        End If
                    Else
                        ' With no user authors loaded and no database match, bVersion2 records
                        ' iAuNum -1 with one author, while the other form records no author.
                        If bVersion2 Then
                            OneRem.iAuNum = -1
                            OneRem.iAuCt = 1
                            OneRem.iCodeSrc = -2
                        Else
                            OneRem.iCodeSrc = -1
                        End If
                    End If

                    ' Every entry with the old remedy number is replaced, so duplicates of one
                    ' remedy all take the new grade and author.
                    For nIndexy = 0 To alRemedies.GetUpperBound(0)
                        If alRemedies(nIndexy).iCodeRem Mod 10000 = nOldRem Then
                            Dim bAdded As Boolean
                            bAdded = alRemedies(nIndexy).bUserAdded
                            alRemedies(nIndexy) = OneRem
                            alRemedies(nIndexy).bUserAdded = bAdded
                        End If
                    Next nIndexy

                End If
                .Close()
                .Dispose()
            End With
            bChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected row's remedy from alRemedies, then re-sorts the list, rebuilds
    ''' aRub.uRem and redraws ListView1. Blue rows are refused, and Black rows of either Tag ask for
    ''' confirmation with Cancel as the default. Only the first entry whose remedy number equals
    ''' subitem 3 is removed.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' remove highlighted remedy/author from the list for the rubric
        Dim nCurRem As Integer
        Dim nj As Integer
        ' alRemedies will never be nothing.
        If ListView1.SelectedItems.Count = 1 Then
            Dim lvi As ListViewItem
            lvi = ListView1.SelectedItems(0)
            If lvi.ForeColor.ToArgb = System.Drawing.Color.Black.ToArgb And Not lvi.Tag Then
                If MessageBox.Show(lvi.Text & vbCrLf & _
                        GetLocalString("Are you sure you want to delete this remedy from this rubric?"), _
                        GetLocalString("Remove remedy"), MessageBoxButtons.OKCancel, _
                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ElseIf lvi.ForeColor.ToArgb = System.Drawing.Color.Black.ToArgb Then
                If MessageBox.Show(lvi.Text & vbCrLf & GetLocalString("Are you sure you want to delete this remedy from this rubric?"), GetLocalString("Remove remedy"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then Exit Sub
            Else
                MessageBox.Show(GetLocalString("You can't remove a preexisting remedy from this rubric."), GetLocalString("Remove remedy"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' Shifting removal: with four entries and a match at index 1, entries 2 and 3 move to
            ' 1 and 2 and the array shrinks to three; removing the only entry leaves an empty
            ' array.
            For nCurRem = 0 To alRemedies.GetUpperBound(0)
                If alRemedies(nCurRem).iCodeRem Mod 10000 = CInt(lvi.SubItems(3).Text) Then
                    If alRemedies.GetUpperBound(0) > 0 Then
                        For nj = nCurRem + 1 To alRemedies.GetUpperBound(0)
                            alRemedies(nj - 1) = alRemedies(nj)
                        Next nj
                        ReDim Preserve alRemedies(alRemedies.GetUpperBound(0) - 1)
                    Else
                        ReDim alRemedies(-1)
                    End If
                    Exit For
                End If
            Next nCurRem
            ' The shared Remedy list is put in RLSorter order again.
            Remedy.Sort(New ClsCompare.RLSorter)
            'Sort here
            Array.Sort(alRemedies, New UserDrugSorter)
            ' uRem gets every remaining entry, as in Button5; saving later keeps only the
            ' user-added ones.
            aRub.uRem.Clear()
            For Each uD As UserDrug In alRemedies
                aRub.uRem.Add(uD.ToDrug)
            Next
            LoadListview()
            bChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead for ListBox1. An exact item match is selected; otherwise the first item in list
    ''' order that starts with the typed text, ignoring case, is selected. For example, typing "ac"
    ''' selects the first item beginning with "Ac" or "ac". Selecting runs
    ''' ListBox1_SelectedValueChanged, which updates the details panel, and nothing changes when no
    ''' item matches.
    ''' </summary>
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        Dim nIndex As Integer
        nIndex = ListBox1.Items.IndexOf(TextBox2.Text)
        If nIndex > -1 Then
            ListBox1.SelectedIndex = nIndex
        Else
            Dim nLen As Integer
            Dim nCount As Integer
            nLen = TextBox2.TextLength
            For nCount = 0 To ListBox1.Items.Count - 1
                ' The length test keeps Substring from failing on items shorter than the typed
                ' text.
                If (CType(ListBox1.Items(nCount), String).Length >= nLen) _
                        AndAlso (String.Compare(TextBox2.Text, _
                        CStr(ListBox1.Items(nCount)).Substring(0, nLen), True) = 0) Then
                    ListBox1.SelectedIndex = nCount
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens FrmUserRemedy prefilled with the user remedy selected in ListBox2, found by
    ''' abbreviation after sorting aURem by name, then reloads aURem and the list. If the search
    ''' fails, the dialog opens with empty fields but still with bAdd False.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If ListBox2.SelectedIndex > -1 Then
            With New FrmUserRemedy
                .bAdd = False
                Array.Sort(aURem, New UserRemedySorter) 'Sorts aUremedies by name
                Dim nLoc As Integer
                nLoc = Array.BinarySearch(aURem, ListBox2.SelectedItem, New UserRemedyFinder)
                If nLoc > -1 Then
                    .TextBox1.Text = aURem(nLoc).sAbb
                    .TextBox2.Text = aURem(nLoc).sLongName
                    .TextBox3.Text = aURem(nLoc).sName
                    .nRemNo = aURem(nLoc).nRemNo
                End If
                .ShowDialog()
                ReadUserRemedies()
                ListBox2.Items.Clear()
                If Not IsNothing(aURem) Then
                    For nLoc = 0 To aURem.GetUpperBound(0)
                        Me.ListBox2.Items.Add(aURem(nLoc).sAbb)
                    Next
                End If
                bChanged = True
            End With
        End If
    End Sub

    ''' <summary>
    ''' Opens FrmUserAuthor prefilled with the author selected in ListBox3, found by name after
    ''' sorting aUAuth by name, then reloads aUAuth and relists the names.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If ListBox3.SelectedIndex > -1 Then
            With New FrmUserAuthor
                .bAdd = False
                Dim nLoc As Integer
                Array.Sort(aUAuth, New AuthorSorter) 'Sorts aUAuth by name
                nLoc = Array.BinarySearch(aUAuth, ListBox3.SelectedItem, New AuthorFinder)
                If nLoc > -1 Then
                    .TextBox1.Text = aUAuth(nLoc).sName
                    .nAuNo = aUAuth(nLoc).nAuthNo
                End If
                .ShowDialog()
                ReadUserAuthors()
                ListBox3.Items.Clear()
                If Not IsNothing(aUAuth) Then
                    For nLoc = 0 To aUAuth.GetUpperBound(0)
                        Me.ListBox3.Items.Add(aUAuth(nLoc).sName)
                    Next
                End If
                bChanged = True
            End With
        End If
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
    End Sub

    ''' <summary>
    ''' Deletes the rubric from the chapter's user file. Every user entry with the same lOrdRef and
    ''' lOrdRefAdd is dropped. The file is rewritten, or deleted when nothing is left.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        If MessageBox.Show(GetLocalString("Are you sure you wish to delete this rubric?"), GetLocalString("Delete rubric"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            Dim nj As Integer
            Dim lstUser As New List(Of Symptom)
            ' Deletion works on a fresh read of the chapter's file rather than on any list held by
            ' this form.
            UserRepReader(nLoadedChapter, lstUser)
            Dim OneSymptom As Symptom
            ' aSym starts as large as the file list, and nCurSym counts the kept entries: three
            ' entries with one match leave nCurSym at 1 and a two-slot array.
            Dim aSym(lstUser.Count - 1) As Symptom
            Dim nCurSym As Integer = -1
            For nj = 0 To lstUser.Count - 1
                OneSymptom = lstUser(nj)
                If OneSymptom.lOrdRef <> aRub.lOrdRef OrElse OneSymptom.lOrdRefAdd <> aRub.lOrdRefAdd Then
                    nCurSym += 1
                    aSym(nCurSym) = OneSymptom
                End If
            Next nj
            ' When every entry matched, nCurSym is -1 and the array is redimensioned to no
            ' elements, which leads to the file being deleted below.
            If nj <> nCurSym Then ReDim Preserve aSym(nCurSym)
            If aSym.GetLength(0) > 0 Then
                modUser.UserRepWriter(nLoadedChapter, aSym)
            Else
                ' With no entries left, the file is removed rather than written empty, so a later
                ' save finds no user file for the chapter.
                If File.Exists(sAppPath & "User" & Path.DirectorySeparatorChar & "UserSym" & nLoadedChapter.ToString("00000") & ".bin") Then
                    File.Delete(sAppPath & "User" & Path.DirectorySeparatorChar & "UserSym" & nLoadedChapter.ToString("00000") & ".bin")
                End If
            End If

            ' The main form reloads the chapter so the deleted rubric disappears there; bChanged
            ' is cleared so closing does not offer to save a rubric that no longer exists.
            fDRAVIRIO.LoadData(nLoadedChapter)
            bChanged = False
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' After confirmation, deletes every user and derived data file of the rubric's chapter, then
    ''' reloads the chapter and its cross-references. The chapter is lOrdRef \ 1000000, padded to
    ''' five digits in file names: lOrdRef 12003456 gives chapter 12 and files such as
    ''' UserSym00012.bin. The form closes whether or not the user confirms.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        If MessageBox.Show(GetLocalString("This action is unrecoverable!  Are you really sure you wish to reset this chapter back to its original state?") & vbCrLf & vbCrLf & GetLocalString("All rubrics you have added yourself will be discarded and all rubrics you have modified will be reset back to their original values. If you proceed you cannot recover your changes - they will be discarded.") & vbCrLf & vbCrLf & GetLocalString("Do you wish to proceed?"), GetLocalString("Reset entire chapter") & ": " & fDRAVIRIO.TreeView1.SelectedNode.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
            Dim nChapter As Integer
            nChapter = CInt(aRub.lOrdRef \ 1000000)
            If File.Exists(sAppPath & "User\UserSym" & Format(nChapter, "00000") & ".bin") Then
                File.Delete(sAppPath & "User\UserSym" & Format(nChapter, "00000") & ".bin")
            End If
            If File.Exists(sAppPath & "User\USERSDL" & Format(nChapter, "00000") & ".bin") Then
                File.Delete(sAppPath & "User\USERSDL" & Format(nChapter, "00000") & ".bin")
            End If
            If File.Exists(sAppPath & "User\USERSDA" & Format(nChapter, "00000") & ".bin") Then
                File.Delete(sAppPath & "User\USERSDA" & Format(nChapter, "00000") & ".bin")
            End If
            If File.Exists(sAppPath & "Data\SYZ" & Format(nChapter, "00000") & ".bin") Then
                File.Delete(sAppPath & "Data\SYZ" & Format(nChapter, "00000") & ".bin")
            End If
            If File.Exists(sAppPath & "Data\SYZ" & Format(nChapter, "00000") & ".bnu") Then
                File.Delete(sAppPath & "Data\SYZ" & Format(nChapter, "00000") & ".bnu")
            End If
            If File.Exists(sAppPath & "Data\SYM" & Format(nChapter, "00000") & ".user.bnu") Then
                File.Delete(sAppPath & "Data\SYM" & Format(nChapter, "00000") & ".user.bnu")
            End If
            If File.Exists(sAppPath & "Data\SYM" & Format(nChapter, "00000") & ".user.bin") Then
                File.Delete(sAppPath & "Data\SYM" & Format(nChapter, "00000") & ".user.bin")
            End If
            If File.Exists(sAppPath & "Data\SYE" & Format(nChapter, "00000") & ".user.bnu") Then
                File.Delete(sAppPath & "Data\SYE" & Format(nChapter, "00000") & ".user.bnu")
            End If
            If File.Exists(sAppPath & "Data\SYE" & Format(nChapter, "00000") & ".user.bin") Then
                File.Delete(sAppPath & "Data\SYE" & Format(nChapter, "00000") & ".user.bin")
            End If
            If File.Exists(sAppPath & "Data\SDL" & Format(nChapter, "00000") & ".user.bnu") Then
                File.Delete(sAppPath & "Data\SDL" & Format(nChapter, "00000") & ".user.bnu")
            End If
            If File.Exists(sAppPath & "Data\SDL" & Format(nChapter, "00000") & ".user.bin") Then
                File.Delete(sAppPath & "Data\SDL" & Format(nChapter, "00000") & ".user.bin")
            End If
            If File.Exists(sAppPath & "Data\SDA" & Format(nChapter, "00000") & ".user.bnu") Then
                File.Delete(sAppPath & "Data\SDA" & Format(nChapter, "00000") & ".user.bnu")
            End If
            If File.Exists(sAppPath & "Data\SDA" & Format(nChapter, "00000") & ".user.bin") Then
                File.Delete(sAppPath & "Data\SDA" & Format(nChapter, "00000") & ".user.bin")
            End If
            ' The sxr files are named by the chapter rounded down to a hundred: chapter 1234 gives
            ' 1200, formatted as 01200.
            If File.Exists(sAppPath & "Data\sxr" & Format((nChapter \ 100) * 100, "00000") & ".user.wcx") Then
                File.Delete(sAppPath & "Data\sxr" & Format((nChapter \ 100) * 100, "00000") & ".user.wcx")
            End If
            If File.Exists(sAppPath & "Data\sxr" & Format((nChapter \ 100) * 100, "00000") & ".user.bnu") Then
                File.Delete(sAppPath & "Data\sxr" & Format((nChapter \ 100) * 100, "00000") & ".user.bnu")
            End If
            ' reload fDRAVIRIO
            fDRAVIRIO.LoadData(nChapter)
            'Reset xref if needed
            LoadXRef(nChapter \ 100, tXRefData)
        End If
        bChanged = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Draws sHiRx wrapped inside the panel's bounds; sender's width and height are read
    ''' late-bound.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        If sHiRx.Length > 0 Then
            e.Graphics.DrawString(sHiRx, Me.Font, Brushes.Black, _
                    New RectangleF(New PointF(0, 0), New SizeF(sender.width, sender.height)))
        End If
    End Sub

    ''' <summary>
    ''' Shows details for the selected ListView1 row. Its remedy number from subitem 3 decides the
    ''' source: aURem, sorted by number for the numeric finder, for numbers above 8999, and
    ''' otherwise the Remedies table sorted by Remedy_Number. An unmatched number leaves sHiRx
    ''' unchanged, and anything but a single selection clears it.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        If ListView1.SelectedIndices.Count = 1 Then
            Dim nSrc As Integer
            nSrc = CInt(ListView1.SelectedItems(0).SubItems(3).Text)
            Dim nIndex As Integer

            If nSrc > 8999 Then
                Dim uFind As New UserRemedyFindernum
                Dim uSort As New UserRemedySorternum
                Array.Sort(aURem, uSort)

                nIndex = Array.BinarySearch(aURem, nSrc, uFind)
                If nIndex > -1 Then
                    sHiRx = aURem(nIndex).sAbb & vbCrLf & _
                        aURem(nIndex).sLongName & vbCrLf & _
                        aURem(nIndex).sName
                End If
            Else
                OledbCommand1 = New OleDbCommand("SELECT * From Remedies;", OledbConnection1)
                Dim dt As New DataTable
                OledbDataAdapter1 = New OleDbDataAdapter(OledbCommand1)
                OledbDataAdapter1.Fill(dt)
                Dim dv As New DataView(dt)
                dv.Sort = "Remedy_Number"
                nIndex = dv.Find(nSrc)
                If nIndex > -1 Then
                    sHiRx = CType(dv(nIndex).Item("Abbreviation"), String) & vbCrLf & _
                        NulltoBlank(dv(nIndex).Item("Long_Name")) & vbCrLf & _
                        NulltoBlank(dv(nIndex).Item("Common Name"))
                End If
            End If
        Else
            sHiRx = ""
        End If
        Panel1.Refresh()
    End Sub
End Class
