' Drives the search dialog: it sets up the form from saved settings, keeps the query box and the
' pick lists in step with each other, and saves the search flags when the form closes or is
' hidden. FrmSearch_Load reads each flag from DRAVIRIO.INI into shared variables such as bSyn,
' bRepWW and bRepFC. The option handlers update those same variables, and FrmSearch_Closed and
' FrmSearch_VisibleChanged write them back. The tab strip and several option buttons update shared
' state (srchIndex, nSearch, nDisplay, nTabCtlIndex) and then call fDRAVIRIO.BuildDisplay so the
' main window follows the chosen search kind. Drag and double-click handlers move nodes between
' the source trees and the selection trees, and FindNode keeps duplicates out.
Option Compare Text
Option Explicit On


Partial Friend Class FrmSearch
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when the form loads. Any exception is shown in a message box instead of ending the
    ''' load, and the Finally block puts focus in Text1 whether or not the load succeeded.
    ''' </summary>
    Private Sub FrmSearch_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            SetLocalText(Me)
            LblMMSelect.Text = LocGetStr(ELocGuruStringID.HardCode32_str)
            OptMMSelect0.Text = LocGetStr(ELocGuruStringID.Hardcode75_str)
            OptMMSelect1.Text = LocGetStr(ELocGuruStringID.HardCode50_str)
            Frame2.Text = LocGetStr(ELocGuruStringID.HardCode50_str) & " " & LocGetStr(ELocGuruStringID.HardCode32_str)
            ChkSearchWords.Checked = bShowSearchWords
            Select Case TabStrip.SelectedIndex
                Case 0
                    ' The pop-up index list grows one font height per entry up to 385 pixels. For
                    ' example, 20 entries at a font height of 13 give 260 pixels, but 100 entries
                    ' would give 1300, so the list is capped at 385 and the scroll bar covers the
                    ' rest.
                    If (aAthIndex.Count * LstIndex.Font.Height) > 385 Then
                        LstIndex.Height = 385
                    Else
                        LstIndex.Height = aAthIndex.Count * LstIndex.Font.Height
                    End If
                    ' Maximum is the last item index, so a list of 40 entries gives 39.
                    VScrollBar1.Maximum = aAthIndex.Count - 1
                Case 1
                    If (aMMIndex.Count * LstIndex.Font.Height) > 385 Then
                        LstIndex.Height = 385
                    Else
                        LstIndex.Height = aMMIndex.Count * LstIndex.Font.Height
                    End If
                    VScrollBar1.Maximum = aMMIndex.Count - 1
            End Select
            ' A zero nSearch is treated as unset and defaults to the first search mode.
            If nSearch = 0 Then
                nSearch = 1
            End If
            ' srchIndex is the tab position counted from one, and the main form shows its
            ' drag-and-drop hint only on the first tab.
            srchIndex = (TabStrip.SelectedIndex + 1)
            fDRAVIRIO.LblRepDragDrop.Visible = (srchIndex = 1)
            ' The kingdom frame wins when a family or kingdom box is ticked; the remedy frame
            ' shows only when neither is ticked and the remedy box is.
            If ChkMMFamilies.Checked Or ChkMMKing.Checked Then
                FraKingdom.Visible = True
                FraRemedy.Visible = False
            ElseIf ChkMMRemedy.Checked Then
                FraKingdom.Visible = False
                FraRemedy.Visible = True
            Else
                FraKingdom.Visible = False
                FraRemedy.Visible = False
            End If
            lpFileName = sAppPath & "DRAVIRIO.INI"
            lpReturnstring = Space(128)
            nSize = 128
            bSyn = CBool(GetBoolValue("Search", "Synonym", True))
            ChkSynonym.Checked = bSyn
            bSynMM = CBool(GetBoolValue("Search", "Synonym MM", True))
            ChkSymMM.Checked = bSynMM
            bRepStem = CBool(GetBoolValue("Search", "Stemming", True))
            bRepStem = False
            OptStemming.Checked = bRepStem
            ChkSynonym.Enabled = True
            bRepStemMM = CBool(GetBoolValue("Search", "Stemming MM", True))
            ChkMMStemming.Checked = bRepStemMM
            ChkSymMM.Enabled = True

            ' Each flag is read from the settings file into its shared Boolean first and then
            ' copied to its control, so the handlers and the close code all work from the same
            ' variables.
            bRepFC = CBool(GetBoolValue("Search", "First chapter", True))
            ChkChapter.Checked = bRepFC

            bRepWW = CBool(GetBoolValue("Search", "Whole word", True))

            OptWhole.Checked = bRepWW
            bAutoCombine = CBool(GetBoolValue("Search", "MM Autocombine", False))
            ChkAutoCombine.Checked = bAutoCombine
            bDoNotShowAgain = CBool(GetBoolValue("Settings", "Do not show again", False))
            loading = False


            ' bRepSearchByAll picks between the two display-scope radio buttons, so exactly one of
            ' them starts checked.
            If bRepSearchByAll Then
                RadDispRepAll.Checked = True
            Else
                RadDispRepBook.Checked = True
            End If
            Me.KeyPreview = True
            Me.Cursor = System.Windows.Forms.Cursors.Arrow
            ' nDisplay 0 leaves the radio buttons as designed, while 1 and 2 check Option21 and
            ' Option22.
            If nDisplay = 0 Then
            ElseIf nDisplay = 1 Then
                Option21.Checked = True
            ElseIf nDisplay = 2 Then
                Option22.Checked = True
            End If

            NumericUpDown2.Value = nSrchRemCount

            LoadChapterList()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Search Load")
        Finally
            Me.Text1.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Saves the search flags as "True"/"False" text when the form closes, and copies the
    ''' remedy-count spinner into nSrchRemCount after writing it to the Settings section.
    ''' </summary>
    Private Sub FrmSearch_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        lpFileName = sAppPath & "DRAVIRIO.INI"

        '*** Writing the selection for Synonym into the file
        WriteSettingsFile("Search", "Synonym", CStr(bSyn))
        '*** Writing the selection for Stmming into the file
        WriteSettingsFile("Search", "Stemming", CStr(bRepStem))
        '*** Writing the selection for Whole word into the file
        WriteSettingsFile("Search", "Whole word", CStr(bRepWW))
        '*** Writing the selection for Synonym MM into the file
        WriteSettingsFile("Search", "Synonym MM", CStr(bSynMM))
        '*** Writing the selection for Stmming MM into the file
        WriteSettingsFile("Search", "Stemming MM", CStr(bRepStemMM))
        '*** Writing the selection for first chapter into the file
        WriteSettingsFile("Search", "First chapter", CStr(bRepFC))

        WriteSettingsFile("Settings", "Search Remedy Count", NumericUpDown2.Value.ToString)
        nSrchRemCount = Convert.ToInt32(NumericUpDown2.Value)

        '*** Writing the selection for MM Autocombine
        WriteSettingsFile("Search", "MM Autocombine", CStr(bAutoCombine))

    End Sub

    ''' <summary>
    ''' Writes the same search flags when the form is hidden rather than closed. The remedy-count
    ''' spinner is copied into nSrchRemCount here but not written to the file.
    ''' </summary>
    Private Sub FrmSearch_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible = False Then
            lpFileName = sAppPath & "DRAVIRIO.INI"

            '*** Writing the selection for Synonym into the file
            WriteSettingsFile("Search", "Synonym", CStr(bSyn))
            '*** Writing the selection for Stmming into the file
            WriteSettingsFile("Search", "Stemming", CStr(bRepStem))
            '*** Writing the selection for Whole word into the file
            WriteSettingsFile("Search", "Whole word", CStr(bRepWW))
            '*** Writing the selection for Synonym MM into the file
            WriteSettingsFile("Search", "Synonym MM", CStr(bSynMM))
            '*** Writing the selection for Stmming MM into the file
            WriteSettingsFile("Search", "Stemming MM", CStr(bRepStemMM))
            '*** Writing the selection for first chapter into the file
            WriteSettingsFile("Search", "First chapter", CStr(bRepFC))

            nSrchRemCount = Convert.ToInt32(NumericUpDown2.Value)

            '*** Writing the selection for MM Autocombine
            WriteSettingsFile("Search", "MM Autocombine", CStr(bAutoCombine))
        End If
    End Sub


    ''' <summary>
    ''' Appends the chosen index entry to the query, with one space between it and any text already
    ''' typed. For example, "heart" plus the entry " pain " becomes "heart pain". An nIndex of -1
    ''' means nothing is chosen and the text is left alone. Text1_KeyDown also calls this method
    ''' when Enter is pressed while the list is open.
    ''' </summary>
    Private Sub LstIndex_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstIndex.DoubleClick
        Dim str As String
        Select Case TabStrip.SelectedIndex
            Case 0
                If Not nIndex = -1 Then
                    If Len(Text1.Text) > 0 Then
                        Text1.Text = Text1.Text & " "
                    End If
                    str = Text1.Text
                    Text1.Text = str & CStr(aAthIndex.Item(nIndex)).Trim
                End If

            Case 1
                If Not nIndex = -1 Then
                    If Len(Text1.Text) > 0 Then Text1.Text = Text1.Text & " "
                    str = Text1.Text
                    Text1.Text = str & CStr(aMMIndex.Item(nIndex)).Trim
                End If

        End Select
        ' The list is hidden after every double-click, even when nothing was appended.
        LstIndex.Visible = False
    End Sub

    Private Sub LstIndex_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstIndex.Leave

        LstIndex.Visible = False

    End Sub

    ''' <summary>
    ''' Double-clicking a node in a selection tree removes it; the same pattern is used for
    ''' TvRemSel, TvRxSelect and LstSelect.
    ''' </summary>
    Private Sub TvKingdoms_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TvKingdoms.DoubleClick
        TvKingdoms.Nodes.Remove(TvKingdoms.SelectedNode)
    End Sub

    ''' <summary>
    ''' Copies the double-clicked remedy into TvRemSel together with its Tag, unless FindNode
    ''' reports a node with that text already there.
    ''' </summary>
    Private Sub Tvremedy_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TvRemedy.DoubleClick
        Dim b As Boolean, t As TreeNode
        b = FindNode((TvRemSel), TvRemedy.SelectedNode.Text)
        If Not (b) Then
            t = (TvRemSel.Nodes.Add(TvRemedy.SelectedNode.Text))
            t.Tag = TvRemedy.SelectedNode.Tag
        End If
    End Sub

    ''' <summary>
    ''' Dropping the drag label back onto the source tree removes the currently selected TvRemSel
    ''' node when the check on LblDrag's name and parent passes, and then ends the drag with no
    ''' effect.
    ''' </summary>
    Private Sub TvRemedy_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TvRemedy.DragDrop
        Dim ctr As Control
        Dim nx, ny As Single
        ctr = CType(e.Data.GetData(GetType(Label)), Control)
        nx = CType(e.X, Single)
        ny = CType(e.Y, Single)
        If ctr.Name = LblDrag.Name And (LblDrag.Parent.ToString = FraRemedy.Text) Then
            If Not (IsNothing(TvRemSel.SelectedNode)) Then TvRemSel.Nodes.Remove(TvRemSel.SelectedNode)
            TvRemSel.DoDragDrop(Nothing, System.Windows.Forms.DragDropEffects.None)
        Else

        End If

    End Sub



    ''' <summary>
    ''' Selects the node under the pointer on mouse-down, so a following drag in Tvremedy_MouseMove
    ''' carries that node rather than an earlier selection.
    ''' </summary>
    Private Sub TvRemedy_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TvRemedy.MouseDown
        Dim s As TreeNode
        Dim p As Point
        p = New Point(e.X, e.Y)
        s = TvRemedy.GetNodeAt(p)
        If Not (IsNothing(s)) Then
            TvRemedy.SelectedNode = s
        End If
    End Sub
    Private Sub Tvremedy_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles TvRemedy.MouseMove

        ' Integer division by &H100000 turns MouseButtons into a small number: Left (&H100000)
        ' gives 1 and Right (&H200000) gives 2, so the test below starts a drag only with the left
        ' button.
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        If Button = 1 And Not (IsNothing(TvRemedy.SelectedNode)) Then
            ' The hidden label is moved to the pointer and loaded with the node's text and Tag,
            ' then reparented to FraRemedy. TvRemSel_DragDrop checks that parent name to accept
            ' the drop.
            LblDrag.SetBounds(CInt(TvRemedy.Left + X), CInt(TvRemedy.Top + Y), 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
            LblDrag.Text = TvRemedy.SelectedNode.Text
            LblDrag.Tag = TvRemedy.SelectedNode.Tag
            LblDrag.Parent = FraRemedy
            LblDrag.DoDragDrop(LblDrag, DragDropEffects.All)
        End If
    End Sub

    Private Sub TvRemSel_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TvRemSel.DoubleClick
        TvRemSel.Nodes.Remove(TvRemSel.SelectedNode)
    End Sub
    ''' <summary>
    ''' Adds the dragged remedy to TvRemSel only when the label was filled by a remedy tree (parent
    ''' FraRemedy) and FindNode reports no node with the same text.
    ''' </summary>
    Private Sub TvRemSel_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TvRemSel.DragDrop
        Dim t As TreeNode
        Dim b As Boolean

        If LblDrag.Parent.Name = "FraRemedy" Then
            b = FindNode((TvRemSel), LblDrag.Text)
            If Not (b) Then
                t = (TvRemSel.Nodes.Add(LblDrag.Text))
                t.Tag = LblDrag.Tag
            End If
        Else

        End If
    End Sub
    ''' <summary>
    ''' Starts a drag from the selection tree using the same label and parent as the source tree, so
    ''' a dropped node can be moved within or out of the selection.
    ''' </summary>
    Private Sub TvRemSel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles TvRemSel.MouseMove
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        If Button = 1 And Not (IsNothing(TvRemSel.SelectedNode)) Then
            LblDrag.SetBounds(CInt(TvRemSel.Left + X), CInt(TvRemSel.Top + Y), 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
            LblDrag.Text = TvRemSel.SelectedNode.Text
            LblDrag.Tag = TvRemSel.SelectedNode.Tag
            LblDrag.Parent = FraRemedy
            LblDrag.DoDragDrop(LblDrag, DragDropEffects.All)
        End If
    End Sub

    ''' <summary>
    ''' Moves a theme or connection word into the selected-themes tree, carrying its Tag (the word's
    ''' position in the source list) and skipping duplicates.
    ''' </summary>
    Private Sub TvThemes_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TvThemes.DoubleClick
        Dim b As Boolean, t As TreeNode
        b = FindNode((TvSelThemes), TvThemes.SelectedNode.Text)
        If Not (b) Then
            t = (TvSelThemes.Nodes.Add(TvThemes.SelectedNode.Text))
            t.Tag = TvThemes.SelectedNode.Tag
        End If
    End Sub

    Private Sub TvSelThemes_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TvSelThemes.DoubleClick
        ' Exceptions from the removal, for instance when no node is selected, are ignored.
        Try
            TvSelThemes.Nodes.Remove(TvSelThemes.SelectedNode)
        Catch
        End Try
    End Sub

    Private Sub TvRxSelect_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TvRxSelect.DoubleClick
        TvRxSelect.Nodes.Remove(TvRxSelect.SelectedNode)
    End Sub

    Private Sub LstSelect_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstSelect.DoubleClick
        LstSelect.Nodes.Remove(LstSelect.SelectedNode)
    End Sub


    ''' <summary>
    ''' CheckedChanged fires for both the button being checked and the one being cleared, so
    ''' eventSender.Checked keeps only the newly checked one. Connection mode turns off and locks
    ''' the remedy box, then refills the theme tree from aConnWords with each node tagged by its
    ''' list index.
    ''' </summary>
    Private Sub OptConnections_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptConnections.CheckedChanged
        If eventSender.Checked Then
            If OptConnections.Checked Then
                ChkRem.Checked = False
                ChkRem.Enabled = False
                ActivateControl(False)
                FraTheme.Visible = True
                TvThemes.Nodes.Clear()
                TvSelThemes.Nodes.Clear()
                Dim i As Short
                Dim node As TreeNode
                For i = 0 To aConnWords.Count - 1
                    node = TvThemes.Nodes.Add(CStr(aConnWords.Item(i)))
                    node.Tag = i
                Next i
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keyword mode re-enables the remedy box and the keyword controls, and hides the theme frame.
    ''' </summary>
    Private Sub OptKeywords_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptKeywords.CheckedChanged
        If eventSender.Checked Then
            If OptKeywords.Checked Then
                ChkRem.Enabled = True
                ActivateControl(True)
                FraTheme.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Theme mode works like connection mode, but its source words come from LoadThemes, which
    ''' fills the local list; the list is cleared after the tree is built.
    ''' </summary>
    Private Sub OptThemes_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptThemes.CheckedChanged
        Dim i As Short
        Dim node As TreeNode
        Dim CList As New ArrayList

        If eventSender.Checked Then
            If OptThemes.Checked Then
                ChkRem.Checked = False
                ChkRem.Enabled = False
                ActivateControl(False)
                LoadThemes(CList)
                FraTheme.Visible = True
                TvThemes.Nodes.Clear()
                TvSelThemes.Nodes.Clear()
                For i = 0 To CList.Count - 1
                    node = TvThemes.Nodes.Add(CStr(CList.Item(i)))
                    node.Tag = i
                Next
                CList.Clear()
            End If
        End If
    End Sub

    Private Sub OptWhole_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptWhole.CheckedChanged
        If eventSender.Checked Then
            bRepWW = OptWhole.Checked
        End If
    End Sub

    ''' <summary>
    ''' Shared by Option13 and RbParagraph. The Tag holds the button's index, and only index 0
    ''' enables the count spinner and selects search mode 1. Either button switches the main form to
    ''' display 5 and rebuilds it.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option13.CheckedChanged, RbParagraph.CheckedChanged
        If eventSender.Checked Then
            Dim index As Short = CShort(eventSender.Tag)

            nTabCtlIndex = 5
            fDRAVIRIO.BuildDisplay(nTabCtlIndex)
            NumericUpDown1.Enabled = (index = 0)
            If index = 0 Then
                nSearch = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Tag chooses the action: 2 stores display mode 0 and 1 stores display mode 1, and each
    ''' writes the value to "Book Display" at once. Tag 0 selects search mode 2 and locks the count
    ''' spinner.
    ''' </summary>
    Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option21.CheckedChanged, Option22.CheckedChanged, RbSection.CheckedChanged
        If eventSender.Checked Then
            Dim tempIndex As Short = CShort(eventSender.Tag)
            If tempIndex = 2 Then
                nDisplay = 0
                WriteSettingsFile("Settings", "Book Display", CStr(nDisplay))
            ElseIf tempIndex = 1 Then
                nDisplay = 1
                WriteSettingsFile("Settings", "Book Display", CStr(nDisplay))
            ElseIf tempIndex = 0 Then
                NumericUpDown1.Enabled = False
                nSearch = 2
            End If
        End If
    End Sub

    ''' <summary>
    ''' Search mode 4 uses the count spinner, so it is enabled and given focus.
    ''' </summary>
    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option4.CheckedChanged
        If eventSender.Checked Then
            NumericUpDown1.Enabled = True
            NumericUpDown1.Focus()
            nSearch = 4
        End If
    End Sub

    ''' <summary>
    ''' Shows the MM search list and its frame only when the second selection option is checked,
    ''' then refills the list box for the new choice.
    ''' </summary>
    Private Sub OptMMSelect_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptMMSelect1.CheckedChanged, OptMMSelect0.CheckedChanged

        If eventSender.Checked Then
            Dim tempIndex As Short = CShort(eventSender.Tag)
            LstMMSearch.Visible = OptMMSelect1.Checked
            Frame2.Visible = OptMMSelect1.Checked
            FillListBox()
        End If
    End Sub

    ''' <summary>
    ''' Turning stemming on clears the whole-word flag, so the two flags hold opposite values after
    ''' this handler runs.
    ''' </summary>
    Private Sub OptStemming_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptStemming.CheckedChanged
        If eventSender.Checked Then
            bRepStem = OptStemming.Checked
            bRepWW = Not bRepStem
        End If
    End Sub

    ''' <summary>
    ''' Brings the index list in front of the other controls and focuses it, so its Leave handler
    ''' hides it again when focus moves away.
    ''' </summary>
    Private Sub SscmdIndex_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SscmdIndex.Click
        With LstIndex
            .BringToFront()
            .Visible = True
            .Focus()
        End With
    End Sub

    ''' <summary>
    ''' Tabs after the second are allowed only when bFull is set; otherwise the strip falls back to
    ''' the first tab. Each case sets the query box height and scroll bars, shows or hides the main
    ''' form's MM tree, and enables or disables the keyword controls.
    ''' </summary>
    Private Sub TabStrip_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabStrip.Click
        If Not (bFull) And TabStrip.SelectedIndex > 1 Then TabStrip.SelectedIndex = 0

        Panel1.Visible = False
        Select Case TabStrip.SelectedIndex
            Case 0
                With Text1
                    .Multiline = False
                    .Height = 64
                    .ScrollBars = ScrollBars.Both
                End With
                Text2.Visible = False
                Label2.Visible = False
                fDRAVIRIO.TvwMMSearch.Visible = False
                ActivateControl(True)
                ' Sizes the index list and scroll range from the tab's own index list, using the
                ' same 385-pixel cap as FrmSearch_Load.
                If (aAthIndex.Count * LstIndex.Font.Height) > 385 Then
                    LstIndex.Height = 385
                Else
                    LstIndex.Height = aAthIndex.Count * LstIndex.Font.Height
                End If
                VScrollBar1.Maximum = aAthIndex.Count - 1

            Case 1
                With Text1
                    .Multiline = False
                    .Height = 64
                    .ScrollBars = ScrollBars.Both
                End With
                Text2.Visible = False
                Label2.Visible = False
                fDRAVIRIO.TvwMMSearch.Visible = True
                ActivateControl(True)
                ' On the second tab the saved nDisplay picks which display radio button is
                ' checked, with 0 mapping to RbSection.
                If nDisplay = 0 Then
                    RbSection.Checked = True
                ElseIf nDisplay = 1 Then
                    Option21.Checked = True
                ElseIf nDisplay = 2 Then
                    Option22.Checked = True
                End If
                If (aMMIndex.Count * LstIndex.Font.Height) > 385 Then
                    LstIndex.Height = 385
                Else
                    LstIndex.Height = aMMIndex.Count * LstIndex.Font.Height
                End If
                VScrollBar1.Maximum = aMMIndex.Count - 1

            Case 2
                With Text1
                    .Multiline = False
                    .Height = 24
                    .ScrollBars = ScrollBars.None
                End With
                Text1.Visible = True
                Text2.Visible = False
                Label2.Visible = False
                fDRAVIRIO.TvwMMSearch.Visible = False
                ActivateControl(False)

            Case 3
                With Text1
                    .Multiline = False
                    .Height = 24
                    .ScrollBars = ScrollBars.None
                End With
                Text1.Visible = True
                Text2.Visible = False
                Label2.Visible = False
                fDRAVIRIO.TvwMMSearch.Visible = True
                ActivateControl(True)
        End Select
        ' Updates srchIndex and rebuilds the main form's display 5 for whichever tab is now
        ' active.
        srchIndex = (TabStrip.SelectedIndex + 1)
        fDRAVIRIO.LblRepDragDrop.Visible = (srchIndex = 1)

        fDRAVIRIO.TreeView5.Select()
        nTabCtlIndex = 5
        fDRAVIRIO.BuildDisplay(nTabCtlIndex)

    End Sub

    ''' <summary>
    ''' KeyPreview is turned off while the query box has focus so the form does not intercept its
    ''' keys. When bRepFC is set, every control except labels and group boxes loses its tab stop
    ''' until Text1_Leave restores them. Controls that reject the change are skipped by the empty
    ''' Catch.
    ''' </summary>
    Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
        '*** Text Boxside ***
        Dim i As Short
        Me.KeyPreview = False

        If bRepFC = True Then
            For i = 0 To Me.Controls.Count - 1
                If (TypeOf Me.Controls.Item(i) Is Label) Or (TypeOf Me.Controls.Item(i) Is GroupBox) Then
                Else
                    Try
                        Me.Controls.Item(i).TabStop = False
                    Catch
                    End Try
                End If
            Next i
        End If
    End Sub

    Private Sub Text1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        ' The Shift value is not used below.
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)

        If eventArgs.KeyCode = Keys.Space Then
            Panel1.Visible = False
        End If
        ' With bRepFC set, on tab-control 1 or on display 5 of the first search tab, keys reach
        ' the box with no extra handling, so Enter starts no search here.
        If ((nTabCtlIndex = 1) Or ((nTabCtlIndex = 5) And (srchIndex = 1))) And bRepFC = True Then
            Exit Sub
        ElseIf KeyCode = 32 Then
            sEntered = Text1.Text
        ElseIf KeyCode = 13 And Not eventArgs.Control Then

            If LstIndex.Visible = True Then
                LstIndex_DoubleClick(LstIndex, New System.EventArgs())
            ElseIf Panel1.Visible = True Then
                If Not IsNothing(LstWords.SelectedItem) Then
                    eventArgs.Handled = True
                    ' Replaces the last space-separated word with the chosen suggestion. For
                    ' example, "heart pai" with "pain" selected: the last word "pai" starts at 6,
                    ' so the text becomes "heart " plus "pain". The caret is then moved to the
                    ' end.
                    Dim temp() As String = Text1.Text.Split(" ")
                    Dim start As Integer = Text1.Text.LastIndexOf(temp(temp.GetUpperBound(0)))
                    Text1.Text = Text1.Text.Substring(0, start) & LstWords.SelectedItem
                    Text1.SelectionStart = Text1.TextLength
                    Text1.SelectionLength = 0
                    Panel1.Visible = False
                Else
                    Command1_Click(Command12, New System.EventArgs())
                End If
            Else
                If Me.Visible Then
                    Command1_Click(Command12, New System.EventArgs())
                End If

            End If

            ' Marking the key handled stops the box from acting on Enter itself.
            eventArgs.Handled = True
        ElseIf Panel1.Visible = True And (eventArgs.KeyCode = Keys.Up Or eventArgs.KeyCode = Keys.Down) Then
            Me.LstWords.Select()
            If IsNothing(LstWords.SelectedItem) OrElse LstWords.SelectedIndex = LstWords.Items.Count - 1 Then
                LstWords.SetSelected(0, True)
            Else
                LstWords.SetSelected(LstWords.SelectedIndex + 1, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Without bFull, the query is cut to its first word on leaving, so "heart pain" becomes
    ''' "heart". KeyPreview is then turned back on, Extractsettings is given the box, and the tab
    ''' stops cleared in Text1_Enter are restored.
    ''' </summary>
    Private Sub Text1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Leave

        If Not (bFull) Then
            If Text1.Text.IndexOf(" ") > -1 Then
                Text1.Text = Text1.Text.Substring(0, Text1.Text.IndexOf(" ")).Trim
            End If
        End If

        '*** Sub Texttab ***
        Dim i As Short
        KeyPreview = True
        Extractsettings(CType(eventSender, System.Windows.Forms.TextBox))

        For i = 0 To Me.Controls.Count - 1
            If (TypeOf Me.Controls.Item(i) Is Label) Or (TypeOf Me.Controls.Item(i) Is GroupBox) Then
            Else
                Try
                    Me.Controls.Item(i).TabStop = True
                Catch
                End Try
            End If
        Next i
    End Sub
End Class
