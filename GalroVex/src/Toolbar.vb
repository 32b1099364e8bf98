' Builds the editing toolbars that sit above RichTextBoxEx panes, plus a zoom bar that sits below
' one. Each ToolStrip subclass receives its text box in the constructor and creates its buttons in
' InitialiseCommandBar. Every Click is wired to a private method that acts on that box, and many
' of these end by calling UpdateCommandBarState; the box's SelectionChanged event also triggers
' it, so the toggle, Copy, Cut, colour and Save buttons follow the caret. Saving and resetting
' read shared state kept outside these classes, such as MyFile, sAppPath, nTabCtlIndex and the
' dirty1 and dirty2 flags, and several methods require the box to sit on FrmDRAVIRIOMain. Zoom
' buttons step through fixed percentage lists, GeneralToolBar also moves the slider of the form's
' mmScroll bar, and ZoomToolBar turns slider moves into a zoom factor that it stores on the form.
Option Compare Text

Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.IO

''' <summary>
''' Serves only as a container; its members are the five nested toolbar classes, and callers
''' construct each one separately with the text box it should drive.
''' </summary>
Public Class Toolbar

    ''' <summary>
    ''' Toolbar for the keynotes and relationships panes of a remedy. Unlike the other bars, it
    ''' saves to a per-remedy user file that it chooses from the selected tree node and nFileSource,
    ''' and it can reset that file by deleting the user copy.
    ''' </summary>
    Public Class RemediesToolBar
        Inherits ToolStrip

        Private btnCopy, btnCut, btnPaste, btnUndo, btnRedo, btnReset As ToolStripButton
        Private btnBold, btnItalic, btnUnderline As ToolStripButton
        Private btnColor, btnFont, btnSave As ToolStripButton
        ''' <summary>
        ''' Because the field is WithEvents, RichTextBox1_SelectionChanged is attached to whichever
        ''' box RTB currently references, and assigning another box moves the handler to that box.
        ''' </summary>
        Private WithEvents RTB As RichTextBoxEx        ' Defined formally so events can be handled.
        ''' <summary>
        ''' The owner sets this after construction. Left at its default of 0, it matches no case in
        ''' SaveRxFile or ResetFiles, so both of them only refresh the bar.
        ''' </summary>
        Friend nFileSource As Integer    ' 1 = keynotes, 2 = relationships

        '-------------------------------------------------------------------- 
        ' Constructor for this class. 
        '-------------------------------------------------------------------- 
        Friend Sub New(r As RichTextBoxEx)
            ' Most button handlers and the SelectionChanged refresh dereference RTB without a
            ' check, so callers must pass a real box for r.
            MyBase.New()

            ' Defined instead of designed because this is a customized 
            ' version of the Windows ToolBar control. Set reference to 
            ' the associated control.

            ' Initialize the keynotes and relationships sections command bar.
            RTB = r
            InitialiseCommandBar()
        End Sub

        '-------------------------------------------------------------------- 
        ' Builds a new command bar from scratch. The button images are 
        ' taken from the application resources.
        '-------------------------------------------------------------------- 
        Private Sub InitialiseCommandBar()

            ' AutoSize is turned off so that the fixed Height of 32 set below takes effect; with
            ' AutoSize on, the strip would size itself to fit its items.
            Me.AutoSize = False
            Me.Dock = DockStyle.Top
            Me.AllowItemReorder = False
            Me.Height = 32

            ' Instantiate the toolbar buttons and properties.
            btnSave = New ToolStripButton("") With {.Name = "btnSave", .TextImageRelation = TextImageRelation.ImageAboveText}
            btnSave.Image = My.Resources.icons8_save_as_80
            btnSave.CheckOnClick = False
            ' Every tooltip is passed through ModLocal.GetLocalString with the English caption as
            ' its argument, so the same captions recur across all the bars.
            btnSave.ToolTipText = ModLocal.GetLocalString("Save")
            ' The handlers are lambdas that discard sender and args, so the target methods take no
            ' parameters and cannot tell from inside which button called them.
            AddHandler btnSave.Click, Sub(s, e) SaveRxFile()
            btnCopy = New ToolStripButton("") With {.Name = "btnCopy", .TextImageRelation = TextImageRelation.ImageAboveText}
            btnCopy.Image = My.Resources.icons8_copy_80
            btnCopy.CheckOnClick = False
            btnCopy.ToolTipText = ModLocal.GetLocalString("Copy")
            AddHandler btnCopy.Click, Sub(s, e) CopyText()
            btnCut = New ToolStripButton("") With {.Name = "btnCut", .CheckOnClick = False, .TextImageRelation = TextImageRelation.ImageAboveText}
            btnCut.Image = My.Resources.icons8_cut_801
            btnCut.ToolTipText = ModLocal.GetLocalString("Cut")
            AddHandler btnCut.Click, Sub(s, e) CutText()
            btnPaste = New ToolStripButton("") With {.Name = "btnPaste", .CheckOnClick = False, .TextImageRelation = TextImageRelation.ImageAboveText}
            btnPaste.Image = My.Resources.icons8_paste_80
            btnPaste.ToolTipText = ModLocal.GetLocalString("Paste")
            AddHandler btnPaste.Click, Sub(s, e) PasteText()
            btnUndo = New ToolStripButton("") With {.Name = "btnUndo", .CheckOnClick = False, .TextImageRelation = TextImageRelation.ImageAboveText}
            btnUndo.Image = My.Resources.icons8_undo_80
            btnUndo.ToolTipText = ModLocal.GetLocalString("Undo")
            AddHandler btnUndo.Click, Sub(s, e) UndoText()
            btnRedo = New ToolStripButton("") With {.Name = "btnRedo", .CheckOnClick = False, .TextImageRelation = TextImageRelation.ImageAboveText}
            btnRedo.Image = My.Resources.icons8_redo_80
            btnRedo.ToolTipText = ModLocal.GetLocalString("Redo")
            AddHandler btnRedo.Click, Sub(s, e) RedoText()
            ' CheckOnClick makes the button flip its own Checked state when clicked. ToggleStyle
            ' then calls UpdateCommandBarState, which overwrites Checked from the actual style of
            ' the selection, so the check mark follows the text rather than the number of clicks.
            btnBold = New ToolStripButton("") With {.Name = "btnBold", .CheckOnClick = True}
            btnBold.Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)
            btnBold.Image = My.Resources.icons8_bold_80
            btnBold.ToolTipText = ModLocal.GetLocalString("Bold")
            AddHandler btnBold.Click, Sub(s, e) ToggleStyle(FontStyle.Bold)
            btnItalic = New ToolStripButton("") With {.Name = "btnItalic", .CheckOnClick = True}
            btnItalic.Font = New Font(SystemFonts.DefaultFont, FontStyle.Italic)
            btnItalic.Image = My.Resources.icons8_italic_80
            btnItalic.ToolTipText = ModLocal.GetLocalString("Italics")
            AddHandler btnItalic.Click, Sub(s, e) ToggleStyle(FontStyle.Italic)
            btnUnderline = New ToolStripButton("") With {.Name = "btnUnderline", .CheckOnClick = True}
            btnUnderline.Font = New Font(SystemFonts.DefaultFont, FontStyle.Underline)
            btnUnderline.Image = My.Resources.icons8_underline_80
            btnUnderline.ToolTipText = ModLocal.GetLocalString("Underline")
            AddHandler btnUnderline.Click, Sub(s, e) ToggleStyle(FontStyle.Underline)
            btnFont = New ToolStripButton("") With {.Name = "mnuFont", .TextImageRelation = TextImageRelation.ImageAboveText}
            btnFont.Image = My.Resources.icons8_text_80
            btnFont.ToolTipText = ModLocal.GetLocalString("Font")
            AddHandler btnFont.Click, Sub(s, e) ApplyFont()
            btnColor = New ToolStripButton("") With {.Name = "btnColor"}
            btnColor.Image = My.Resources.icons8_text_color_80
            btnColor.ToolTipText = ModLocal.GetLocalString("Colour")
            AddHandler btnColor.Click, Sub(s, e) ColourText()
            btnReset = New ToolStripButton("") With {.Name = "btnReset"}
            btnReset.Image = My.Resources.icons8_refresh_80
            btnReset.ToolTipText = ModLocal.GetLocalString("Reset")
            ' ResetFiles asks for confirmation itself, so the click goes straight into it.
            AddHandler btnReset.Click, Sub(s, e) ResetFiles()
            ' Add to the control's buttons collection.
            Me.Items.Add(btnSave)
            Me.Items.Add(btnCopy)
            Me.Items.Add(btnCut)
            Me.Items.Add(btnPaste)
            Me.Items.Add(btnUndo)
            Me.Items.Add(btnRedo)
            Me.Items.Add(btnBold)
            Me.Items.Add(btnItalic)
            Me.Items.Add(btnUnderline)
            ' Items are shown left to right in the order they are added. The two separators set
            ' the Font button apart between the style toggles and the colour and reset buttons.
            Me.Items.Add(New ToolStripSeparator)
            Me.Items.Add(btnFont)
            Me.Items.Add(New ToolStripSeparator)
            Me.Items.Add(btnColor)
            Me.Items.Add(btnReset)

        End Sub

        '-------------------------------------------------------------------- 
        ' Toggles the style of the selected text. 
        '-------------------------------------------------------------------- 
        Private Sub ToggleStyle(style As FontStyle)
            ' SelectionFont is Nothing when the selection spans more than one font, and the box's
            ' base Font then supplies the starting style. For a mixed selection, the decision to
            ' turn the style on or off is therefore made from the base style, and one font is then
            ' applied to the whole range.
            Dim currentStyle As FontStyle = If(RTB.SelectionFont, RTB.Font).Style

            ' Flags test, worked through: with Bold|Italic (1|2 = 3) and style Bold (1), 3 And 1 =
            ' 1, so Bold is removed and 3 And Not 1 = 2 leaves Italic only. With Italic alone (2),
            ' 2 And 1 = 0, so Bold is added and the result is 3.
            If (currentStyle And style) = style Then
                ' Style is set so toggle it off. Use And Not so as not to affect 
                ' other styles currently applied.
                currentStyle = currentStyle And Not style
            Else
                currentStyle = currentStyle Or style
            End If

            ' The size is read from the same source as the style, so the point size is kept and
            ' only the style flags change. The refresh that follows resets the toggle buttons'
            ' Checked states to match the new font.
            SetSelectionFontWithStyle(currentStyle, If(RTB.SelectionFont, RTB.Font).Size)
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Displays the font dialog and changes the font of selected text. 
        '-------------------------------------------------------------------- 
        Private Sub ApplyFont()
            Dim dlgFont As New FontDialog()

            ' The dialog is seeded with the selection's font and colour only when text is
            ' selected; with just a caret, it opens on its own defaults. Only Name, Size and Style
            ' are read back afterwards, so the seeded colour does not affect the result.
            If RTB IsNot Nothing AndAlso RTB.SelectionLength > 0 Then
                dlgFont.Font = If(RTB.SelectionFont, RTB.Font)
                dlgFont.Color = RTB.SelectionColor
            End If

            If dlgFont.ShowDialog() = DialogResult.OK Then
                SetSelectionFont(dlgFont.Font.Name, dlgFont.Font.Size, dlgFont.Font.Style)
                ' Modified is set here by hand so that the refresh below enables btnSave after a
                ' font change.
                RTB.Modified = True
            End If

            ' This also runs on Cancel, where it simply re-reads the unchanged state.
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Clears the content from the rich text box. 
        '-------------------------------------------------------------------- 
        Private Sub NewFile()
            ' Once the box is cleared there is no selection left, so the refresh disables Copy and
            ' Cut.
            RTB.Clear()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Displays the open dialog and opens the selected file. File type 
        ' filter is modified to support rich text and plain text files. 
        ' Throws an exception if the file cannot be opened or does not exist.
        '-------------------------------------------------------------------- 
        Private Sub OpenFile()

            Dim dlgOpen As New OpenFileDialog()
            dlgOpen.Title = ModLocal.GetLocalString("Open File")
            dlgOpen.Filter = "Rich Text Files (*.rtf)|*.rtf|" & "Plain Text Files (*.txt)|*.txt|" & "All Files (*.*)|*.*"

            If dlgOpen.ShowDialog(RTB.FindForm()) = DialogResult.OK Then
                Try
                    ' LoadFile in RichText mode throws when the content is not valid RTF, and any
                    ' exception here triggers a second attempt as plain text. An error on that
                    ' second attempt is not caught and reaches the caller.
                    RTB.LoadFile(dlgOpen.FileName, RichTextBoxStreamType.RichText)
                Catch ex As Exception
                    RTB.LoadFile(dlgOpen.FileName, RichTextBoxStreamType.PlainText)
                End Try
                UpdateCommandBarState()
            End If
        End Sub

        '-------------------------------------------------------------------- 
        ' Saves the content of the rich text box to the user's copy of the 
        ' keynotes or relationships file of the selected remedy. Falls back 
        ' to plain text if saving as rich text fails. 
        '-------------------------------------------------------------------- 
        Private Sub SaveRxFile()
            Dim tn As TreeNode = Nothing
            Dim f As FrmDRAVIRIOMain

            ' The pane has to sit on FrmDRAVIRIOMain, because the remedy trees are read from that
            ' form.
            f = RTB.FindForm
            ' nTabCtlIndex selects the tree that holds the remedy. Any value other than 3 or 5
            ' leaves tn as Nothing, so nothing is written and only the bar is refreshed.
            Select Case nTabCtlIndex
                Case 3  'remedies tabs in alphabet section
                    tn = f.TreeView3.SelectedNode
                Case 5     'search results
                    tn = f.TreeView5.SelectedNode
            End Select
            If Not IsNothing(tn) Then
                ' The node's Tag must hold a RemData. CType throws if it holds another type, and a
                ' Tag of Nothing gives rd as Nothing, which makes reading Abbrev throw.
                Dim rd As RemData = CType(tn.Tag, RemData)
                ' Abbrev is the value BuildFilename combines with the extension to name this
                ' remedy's file.
                Dim r As String = rd.Abbrev

                ' nFileSource chooses the folder and extension: 1 writes under My KeyNotes using
                ' "user." plus sKeyExt, and 2 writes under Relate using "user." plus sRelExt.
                ' Saves go to the name built with the "user." prefix, whereas ResetFiles reloads
                ' the name built with the bare extension.
                Select Case nFileSource
                    Case 1 'my notes
                        Try
                            ' sAppPath is joined to the folder by plain concatenation, so it must
                            ' end with a path separator. Any exception from the rich-text save,
                            ' not only a format error, leads to a second write as plain text to
                            ' the same path, and a failure of that second write is not caught.
                            RTB.SaveFile(sAppPath & "My KeyNotes\" & BuildFilename(r, "user." & sKeyExt), RichTextBoxStreamType.RichText)
                        Catch ex As Exception
                            'rich text failed, so save as plain text
                            RTB.SaveFile(sAppPath & "My KeyNotes\" & BuildFilename(r, "user." & sKeyExt), RichTextBoxStreamType.PlainText)
                        End Try
                        ' dirty1 and Modified are both cleared, so the refresh at the end of the
                        ' method disables btnSave.
                        dirty1 = False
                        RTB.Modified = False
                    Case 2 'relationships
                        Try
                            RTB.SaveFile(sAppPath & "Relate\" & BuildFilename(r, "user." & sRelExt), RichTextBoxStreamType.RichText)
                        Catch ex As Exception
                            RTB.SaveFile(sAppPath & "Relate\" & BuildFilename(r, "user." & sRelExt), RichTextBoxStreamType.PlainText)
                        End Try
                        dirty2 = False
                        RTB.Modified = False
                End Select

            End If
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Displays the print dialog and if a printer is selected, prints 
        ' the document. 
        '-------------------------------------------------------------------- 
        Private Sub PrintFile()

            Dim dlgPrint As New PrintDialog()
            Dim docPrint As New Printing.PrintDocument()
            dlgPrint.Document = docPrint
            ' The document is handed to RTB.PrintPages before the dialog opens. Print is called
            ' only when the dialog returns OK, so cancelling prints nothing.
            RTB.PrintPages(docPrint)

            If dlgPrint.ShowDialog(RTB.FindForm()) = DialogResult.OK Then
                docPrint.Print()
            End If
        End Sub

        '-------------------------------------------------------------------- 
        ' Copies the selected text in the rich text box to the clipboard. 
        '-------------------------------------------------------------------- 
        Private Sub CopyText()
            RTB.Copy()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Moves the selected text in the rich text box to the clipboard. 
        '-------------------------------------------------------------------- 
        Private Sub CutText()
            ' After Cut, the selection length is 0, so the refresh disables Copy and Cut until new
            ' text is selected.
            RTB.Cut()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Pastes text from the clipboard to the rich text box. 
        '-------------------------------------------------------------------- 
        Private Sub PasteText()
            ' Paste inserts whatever format the clipboard holds, images included. The InsertImage
            ' methods of the other bars rely on this.
            RTB.Paste()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Invokes the Undo method of the rich text box. 
        '-------------------------------------------------------------------- 
        Private Sub UndoText()
            ' Undo can move the selection and change the text, so the bar is refreshed afterwards;
            ' RedoText follows the same pattern.
            RTB.Undo()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Invokes the Redo method of the rich text box. 
        '-------------------------------------------------------------------- 
        Private Sub RedoText()
            RTB.Redo()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Displays the color dialog and changes the color of the selected 
        ' text to the chosen color. Then changes the fore colour of the 
        ' toolbar color button to the color chosen. 
        '-------------------------------------------------------------------- 
        Private Sub ColourText()
            ' The dialog's owner is RTB's form when there is one. If RTB is Nothing or is not on a
            ' form, the toolbar itself becomes the owner.
            Using fontColourDialog As New ColorDialog()

                If fontColourDialog.ShowDialog(If(RTB?.FindForm(), CType(Me, IWin32Window))) = DialogResult.OK Then
                    If RTB IsNot Nothing Then
                        ' With no selection, this sets the colour for text typed next at the
                        ' caret. The button colour set on the next line lasts only until the next
                        ' refresh, which resets it to black when nothing is selected and to the
                        ' selection colour otherwise.
                        RTB.SelectionColor = fontColourDialog.Color
                        btnColor.ForeColor = fontColourDialog.Color
                    End If
                End If

            End Using
        End Sub

        '-------------------------------------------------------------------- 
        ' Deletes the user's edited file of the selected remedy and reloads 
        ' the original file
        '-------------------------------------------------------------------- 
        Private Sub ResetFiles()
            Dim tn As TreeNode = Nothing
            Dim f As FrmDRAVIRIOMain

            f = RTB.FindForm
            ' This is the same tree choice as in SaveRxFile: only tabs 3 and 5 yield a node, and
            ' any other tab leaves nothing to reset.
            Select Case nTabCtlIndex
                Case 3  'remedies tabs in alphabet section
                    tn = f.TreeView3.SelectedNode
                Case 5     'search results
                    tn = f.TreeView5.SelectedNode
            End Select
            If Not IsNothing(tn) Then
                Dim rd As RemData = CType(tn.Tag, RemData)
                Dim r As String = rd.Abbrev
                Select Case nFileSource
                    Case 1 ' my notes
                        ' The remedy abbreviation heads the confirmation text. Answering No leaves
                        ' every file and the pane exactly as they were.
                        Dim response As DialogResult = MessageBox.Show(r & vbCrLf & vbCrLf & GetLocalString("Are you sure you want to reset the keynotes file for this remedy?"), "Reset File", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If response = DialogResult.Yes Then
                            ' Deleting the "user." copy is what makes the remedy fall back to the
                            ' file built with the bare extension, which is loaded next.
                            If File.Exists(sAppPath & "My KeyNotes\" & BuildFilename(r, "user." & sKeyExt)) Then
                                File.Delete(sAppPath & "My KeyNotes\" & BuildFilename(r, "user." & sKeyExt))
                            End If
                            If File.Exists(sAppPath & "My KeyNotes\" & BuildFilename(r, sKeyExt)) Then
                                ' The reload targets the form's RTBRx1 directly rather than this
                                ' bar's RTB, so the keynotes reset always appears in RTBRx1.
                                f.RTBRx1.LoadFile(sAppPath & "My KeyNotes\" & BuildFilename(r, sKeyExt), RichTextBoxStreamType.RichText)
                            Else
                                ' When no base file exists either, the pane shows a localised
                                ' placeholder instead of being left empty.
                                f.RTBRx1.Clear()
                                f.RTBRx1.Text = GetLocalString("No keynotes available")
                            End If
                            ' Both flags are cleared after loading so that the bar does not offer
                            ' Save for text the user never typed.
                            dirty1 = False
                            f.RTBRx1.Modified = False
                        End If
                    Case 2 'relationships
                        Dim response As DialogResult = MessageBox.Show(r & vbCrLf & vbCrLf & "Are you sure you want to reset the relationships file for this remedy?", "Reset File", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If response = DialogResult.Yes Then
                            If File.Exists(sAppPath & "Relate\" & BuildFilename(r, "user." & sRelExt)) Then
                                File.Delete(sAppPath & "Relate\" & BuildFilename(r, "user." & sRelExt))
                            End If
                            ' These are the same steps for the relationships pane, RTBRx2, using
                            ' the Relate folder and sRelExt.
                            If File.Exists(sAppPath & "Relate\" & BuildFilename(r, sRelExt)) Then
                                f.RTBRx2.LoadFile(sAppPath & "Relate\" & BuildFilename(r, sRelExt), RichTextBoxStreamType.RichText)
                            Else
                                f.RTBRx2.Clear()
                                f.RTBRx2.Text = GetLocalString("No relationships available")
                            End If
                            dirty2 = False
                            f.RTBRx2.Modified = False
                        End If
                End Select

            End If
            UpdateCommandBarState()
        End Sub


        '-------------------------------------------------------------------- 
        ' Sets the style of the currently selected text. 
        '-------------------------------------------------------------------- 
        Private Sub SetSelectionFontWithStyle(style As FontStyle, pointSize As Single)

            ' The family is taken from the selection or, when SelectionFont is Nothing, from the
            ' box's base font. The Font constructor throws ArgumentException when the family lacks
            ' the requested style or the size is not positive. The catch then substitutes the
            ' system default family with the same size and style, and an exception there is not
            ' caught.
            Try
                Dim textFont As Font = If(RTB.SelectionFont, RTB.Font)
                Dim newFont As New Font(textFont.FontFamily, pointSize, style)
                ' newFont acts as a trial construction, so a family that rejects the style fails
                ' before SelectionFont is touched. The assigned font is built again from newFont's
                ' Size and Style with the same family.
                RTB.SelectionFont = New Font(textFont.FontFamily, newFont.Size, newFont.Style)
            Catch ex As ArgumentException
                ' Might not occur. 
                RTB.SelectionFont = New Font(SystemFonts.DefaultFont.FontFamily, pointSize, style)
            End Try
        End Sub

        '-------------------------------------------------------------------- 
        ' Sets the font of the currently selected text. 
        '-------------------------------------------------------------------- 
        Private Sub SetSelectionFont(fontName As String, pointSize As Single, style As FontStyle)

            Try
                Dim textFont As Font = If(RTB.SelectionFont, RTB.Font)
                ' This uses the same trial-then-assign pattern, but the family comes from the name
                ' chosen in the dialog, so the selection takes on the chosen face.
                Dim newFont As New Font(fontName, pointSize, style)
                RTB.SelectionFont = New Font(fontName, newFont.Size, newFont.Style)
            Catch ex As ArgumentException
                ' Might not occur. 
                RTB.SelectionFont = New Font(SystemFonts.DefaultFont.FontFamily, pointSize, style)
            End Try
        End Sub

        '-------------------------------------------------------------------- 
        ' SelectionChanged event handler for the rich text box. Sets the 
        ' state of the shared command bar. 
        '-------------------------------------------------------------------- 
        Private Sub RichTextBox1_SelectionChanged(sender As Object, e As EventArgs) _
         Handles RTB.SelectionChanged
            ' Moving the caret or changing the selection re-syncs the toggles, Copy, Cut, the
            ' colour button and Save with the text under the caret.
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Sets the state of the command bar based on the attributes of the 
        ' currently selected text. 
        '-------------------------------------------------------------------- 
        Private Sub UpdateCommandBarState()
            ' nb. When SelectionStart = Length (i.e. last char in control) 
            '     SelectionFont returns Nothing. 

            Dim selectionFont As Font = RTB.SelectionFont
            Dim currentFont As Font = RTB.Font
            Dim familyName As String = selectionFont?.Name
            ' When SelectionFont is Nothing, which includes a selection that mixes fonts, the
            ' toggles show the base font's style. For example, a range that is half bold over a
            ' regular base font shows Bold unchecked.
            Dim styleOfText As FontStyle = If(Not selectionFont Is Nothing, selectionFont.Style, currentFont.Style)
            Dim fontSize As Single = If(Not selectionFont Is Nothing, selectionFont.Size, currentFont.Size)

            ' Flags test per button: the style Bold|Underline (1|4 = 5) gives 5 And 1 = 1, so Bold
            ' is checked; 5 And 2 = 0, so Italic is unchecked; and 5 And 4 = 4, so Underline is
            ' checked.
            btnBold.Checked = (styleOfText And FontStyle.Bold) = FontStyle.Bold
            btnItalic.Checked = (styleOfText And FontStyle.Italic) = FontStyle.Italic
            btnUnderline.Checked = (styleOfText And FontStyle.Underline) = FontStyle.Underline

            ' Disable Copy and Cut when no text is selected.
            btnCopy.Enabled = RTB.SelectionLength > 0
            btnCut.Enabled = RTB.SelectionLength > 0

            ' Set colour and colour state.

            If RTB.SelectionLength > 0 Then
                ' With a selection, the colour button takes the selection colour. Otherwise it is
                ' forced back to black, which overrides any colour ColourText gave it.
                btnColor.ForeColor = RTB.SelectionColor
            Else
                btnColor.ForeColor = Color.Black
            End If
            ' Save tracks RTB.Modified, so it becomes enabled after edits and after ApplyFont,
            ' which sets Modified itself, and disabled once SaveRxFile clears the flag.
            btnSave.Enabled = RTB.Modified
        End Sub
    End Class
    ''' <summary>
    ''' Toolbar for a main text box with two layouts chosen by bMyNotes. The My Notes layout adds
    ''' book, chapter, image, import, delete, save, print, editing, style, font and colour buttons,
    ''' while the other layout keeps only Copy, Find, zoom and alignment. Every button is created in
    ''' both layouts, so UpdateCommandBarState can safely set buttons that are not on the strip.
    ''' </summary>
    Public Class GeneralToolBar
        Inherits ToolStrip

        ' Define buttons with event handlers.

        Private btnNew, btnNewChap, btnSave, btnPrint As ToolStripButton
        ''' <summary>
        ''' These are declared as ToolStripItem although they are created as ToolStripButton. They
        ''' are only wired and added to Items, which needs no more than the base type.
        ''' </summary>
        Private btnInsert, btnImport, btnDeleteBook As ToolStripItem
        Private btnCopy, btnCut, btnPaste, btnUndo, btnRedo, btnBold, btnItalic, btnUnderline, btnColour As ToolStripButton
        Private btnFont, btnJustLeft, btnJustCentre, btnJustRight As ToolStripButton
        Private btnFind, btnZoomIn, btnZoomOut As ToolStripItem
        Private WithEvents RTB As RichTextBoxEx        ' Defined formally so events can be handled.
        ''' <summary>
        ''' This value decides the layout inside InitialiseCommandBar, so changing it after
        ''' construction does not rebuild the strip.
        ''' </summary>
        Friend bMyNotes As Boolean = True 'Does this belong to My Notes or the general tab

        '-------------------------------------------------------------------- 
        ' Constructor for this class. 
        '-------------------------------------------------------------------- 
        Friend Sub New(r As RichTextBoxEx, b As Boolean)
            MyBase.New()

            ' Defined instead of designed because this is a customized 
            ' version of the Windows ToolBar control. Set reference to 
            ' the associated control.

            ' Initialize the My Notes command bar.
            RTB = r
            ' This must be set before InitialiseCommandBar runs, because that method reads it to
            ' choose which buttons go onto the strip.
            bMyNotes = b
            InitialiseCommandBar()
        End Sub

        '-------------------------------------------------------------------- 
        ' Builds a new command bar from scratch. The button images are 
        ' taken from the application resources.
        '-------------------------------------------------------------------- 
        Private Sub InitialiseCommandBar()

            Me.AutoSize = False
            ' BackColor comes from the first entry of the shared fntPane array, the same source
            ' VisitsToolBar uses; the Remedies and Consultation bars keep the default ToolStrip
            ' colour.
            Me.BackColor = fntPane(0)
            Me.Dock = DockStyle.Top
            Me.AllowItemReorder = False
            Me.Height = 32

            ' Instantiate the toolbar buttons and properties.
            btnNew = New ToolStripButton("") With {.Name = "btnNew", .TextImageRelation = TextImageRelation.ImageAboveText}
            btnNew.Image = My.Resources.icons8_new_book_801
            btnNew.CheckOnClick = False
            btnNew.ToolTipText = ModLocal.GetLocalString("New book")
            ' The call is qualified as MyNotesFunctions.NewBook because an unqualified NewBook
            ' here would bind to this class's private NewBook, which only clears RTB.
            AddHandler btnNew.Click, Sub(s, e) MyNotesFunctions.NewBook()
            btnNewChap = New ToolStripButton("") With {.Name = "btnNewChap", .TextImageRelation = TextImageRelation.ImageAboveText}
            btnNewChap.Image = My.Resources.icons8_new_chapter_801
            btnNewChap.CheckOnClick = False
            btnNewChap.ToolTipText = ModLocal.GetLocalString("New chapter")
            AddHandler btnNewChap.Click, Sub(s, e) NewChapter()
            btnInsert = New ToolStripButton("") With {.Name = "btnInsert", .TextImageRelation = TextImageRelation.ImageAboveText, .CheckOnClick = False}
            btnInsert.Image = My.Resources.icons8_picture_50
            btnInsert.ToolTipText = ModLocal.GetLocalString("Insert image")
            AddHandler btnInsert.Click, Sub(s, e) InsertImage()
            btnImport = New ToolStripButton("") With {.Name = "btnImport", .TextImageRelation = TextImageRelation.ImageAboveText, .CheckOnClick = False}
            btnImport.Image = My.Resources.icons8_import_801
            btnImport.ToolTipText = ModLocal.GetLocalString("Import")
            ' RTB is read when the button is clicked, not when the lambda is created, so
            ' ImportMyNotes receives whichever box RTB references at that moment.
            AddHandler btnImport.Click, Sub(s, e) ImportMyNotes(RTB)
            ' The item's Name is btnDelete although the field is btnDeleteBook, so any lookup in
            ' Items by name must use btnDelete.
            btnDeleteBook = New ToolStripButton("") With {.Name = "btnDelete", .TextImageRelation = TextImageRelation.ImageAboveText, .CheckOnClick = False}
            btnDeleteBook.Image = My.Resources.icons8_delete_document_80
            btnDeleteBook.ToolTipText = ModLocal.GetLocalString("Delete book")
            AddHandler btnDeleteBook.Click, Sub(s, e) Deletefile()
            btnSave = New ToolStripButton("") With {.Name = "btnSave", .TextImageRelation = TextImageRelation.ImageAboveText}
            btnSave.Image = My.Resources.icons8_save_as_80
            btnSave.CheckOnClick = False
            btnSave.ToolTipText = ModLocal.GetLocalString("Save")
            ' SaveRTFFile writes to the shared MyFile path rather than asking the user for a file
            ' name.
            AddHandler btnSave.Click, Sub(s, e) SaveRTFFile()
            btnPrint = New ToolStripButton("") With {.Name = "btnPrint", .TextImageRelation = TextImageRelation.ImageAboveText}
            btnPrint.Image = My.Resources.icons8_print_80
            btnPrint.CheckOnClick = False
            btnPrint.ToolTipText = ModLocal.GetLocalString("Print")
            AddHandler btnPrint.Click, Sub(s, e) PrintFile()
            btnCopy = New ToolStripButton("") With {.Name = "btnCopy", .TextImageRelation = TextImageRelation.ImageAboveText}
            btnCopy.Image = My.Resources.icons8_copy_80
            btnCopy.CheckOnClick = False
            btnCopy.ToolTipText = ModLocal.GetLocalString("Copy")
            AddHandler btnCopy.Click, Sub(s, e) CopyText()
            btnCut = New ToolStripButton("") With {.Name = "btnCut", .CheckOnClick = False, .TextImageRelation = TextImageRelation.ImageAboveText}
            btnCut.Image = My.Resources.icons8_cut_801
            btnCut.ToolTipText = ModLocal.GetLocalString("Cut")
            AddHandler btnCut.Click, Sub(s, e) CutText()
            btnPaste = New ToolStripButton("") With {.Name = "btnPaste", .CheckOnClick = False, .TextImageRelation = TextImageRelation.ImageAboveText}
            btnPaste.Image = My.Resources.icons8_paste_80
            btnPaste.ToolTipText = ModLocal.GetLocalString("Paste")
            AddHandler btnPaste.Click, Sub(s, e) PasteText()
            btnUndo = New ToolStripButton("") With {.Name = "btnUndo", .CheckOnClick = False, .TextImageRelation = TextImageRelation.ImageAboveText}
            btnUndo.Image = My.Resources.icons8_undo_80
            btnUndo.ToolTipText = ModLocal.GetLocalString("Undo")
            AddHandler btnUndo.Click, Sub(s, e) UndoText()
            btnRedo = New ToolStripButton("") With {.Name = "btnRedo", .CheckOnClick = False, .TextImageRelation = TextImageRelation.ImageAboveText}
            btnRedo.Image = My.Resources.icons8_redo_80
            btnRedo.ToolTipText = ModLocal.GetLocalString("Redo")
            AddHandler btnRedo.Click, Sub(s, e) RedoText()
            btnBold = New ToolStripButton("") With {.Name = "btnBold", .CheckOnClick = True}
            btnBold.Image = My.Resources.icons8_bold_80
            btnBold.Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)
            btnBold.ToolTipText = ModLocal.GetLocalString("Bold")
            AddHandler btnBold.Click, Sub(s, e) ToggleStyle(FontStyle.Bold)
            btnItalic = New ToolStripButton("") With {.Name = "btnItalic", .CheckOnClick = True}
            btnItalic.Image = My.Resources.icons8_italic_80
            btnItalic.Font = New Font(SystemFonts.DefaultFont, FontStyle.Italic)
            btnItalic.ToolTipText = ModLocal.GetLocalString("Italics")
            AddHandler btnItalic.Click, Sub(s, e) ToggleStyle(FontStyle.Italic)
            ' Underline does not flip its own Checked state on click; UpdateCommandBarState sets
            ' it after ToggleStyle has applied the change.
            btnUnderline = New ToolStripButton("") With {.Name = "btnUnderline", .CheckOnClick = False}
            btnUnderline.Image = My.Resources.icons8_underline_80
            btnUnderline.Font = New Font(SystemFonts.DefaultFont, FontStyle.Underline)
            btnUnderline.ToolTipText = ModLocal.GetLocalString("Underline")
            AddHandler btnUnderline.Click, Sub(s, e) ToggleStyle(FontStyle.Underline)
            btnFont = New ToolStripButton With {.Name = "mnuFont", .TextImageRelation = TextImageRelation.ImageAboveText}
            btnFont.Image = My.Resources.icons8_text_80
            btnFont.ToolTipText = ModLocal.GetLocalString("Font")
            AddHandler btnFont.Click, Sub(s, e) ApplyFont()
            btnFind = New ToolStripButton("") With {.Name = "btnFind"}
            btnFind.Image = My.Resources.icons8_search_80
            btnFind.ToolTipText = ModLocal.GetLocalString("Find")
            AddHandler btnFind.Click, Sub(s, e) FindText()
            btnZoomIn = New ToolStripButton("") With {.Name = "btnZoomIn"}
            btnZoomIn.Image = My.Resources.icons8_zoom_in_80
            btnZoomIn.ToolTipText = ModLocal.GetLocalString("Zoom in")
            AddHandler btnZoomIn.Click, Sub(s, e) ZoomIn()
            btnZoomOut = New ToolStripButton("") With {.Name = "btnZoomOut"}
            btnZoomOut.Image = My.Resources.icons8_zoom_out_80
            btnZoomOut.ToolTipText = ModLocal.GetLocalString("Zoom out")
            AddHandler btnZoomOut.Click, Sub(s, e) ZoomOut()
            btnColour = New ToolStripButton("") With {.Name = "btnColour"}
            btnColour.Image = My.Resources.icons8_text_color_80
            btnColour.ToolTipText = ModLocal.GetLocalString("Text colour")
            AddHandler btnColour.Click, Sub(s, e) ColourText()
            btnJustLeft = New ToolStripButton("") With {.Name = "btnJustLeft"}
            btnJustLeft.Image = My.Resources.icons8_align_left_80
            btnJustLeft.ToolTipText = ModLocal.GetLocalString("Align left")
            AddHandler btnJustLeft.Click, Sub(s, e) LeftJustifyText()
            btnJustCentre = New ToolStripButton("") With {.Name = "btnJustCentre"}
            btnJustCentre.Image = My.Resources.icons8_align_center_80
            btnJustCentre.ToolTipText = ModLocal.GetLocalString("Align centre")
            AddHandler btnJustCentre.Click, Sub(s, e) CentreJustifyText()
            btnJustRight = New ToolStripButton("") With {.Name = "btnJustRight"}
            btnJustRight.Image = My.Resources.icons8_align_right_80
            btnJustRight.ToolTipText = ModLocal.GetLocalString("Align right")
            AddHandler btnJustRight.Click, Sub(s, e) RightJustifyText()

            '' Add the appropriate toolbar strip.
            If bMyNotes Then
                Me.Items.Add(btnNew)
                Me.Items.Add(btnNewChap)
                Me.Items.Add(btnInsert)
                Me.Items.Add(btnImport)
                Me.Items.Add(btnDeleteBook)
                Me.Items.Add(btnSave)
                Me.Items.Add(btnPrint)
            End If
            ' Copy is added in both layouts. The If bMyNotes blocks around it interleave the My
            ' Notes-only buttons, so the shared buttons keep the same relative order in either
            ' layout.
            Me.Items.Add(btnCopy)
            If bMyNotes Then
                Me.Items.Add(btnCut)
                Me.Items.Add(btnPaste)
                Me.Items.Add(btnUndo)
                Me.Items.Add(btnRedo)
                Me.Items.Add(btnBold)
                Me.Items.Add(btnItalic)
                Me.Items.Add(btnUnderline)
                Me.Items.Add(New ToolStripSeparator)
                Me.Items.Add(btnFont)
                Me.Items.Add(New ToolStripSeparator)
            End If
            Me.Items.Add(btnFind)
            ' Zoom out is placed before zoom in on this bar, the reverse of the order in
            ' ConsultationToolBar.
            Me.Items.Add(btnZoomOut)
            Me.Items.Add(btnZoomIn)
            If bMyNotes Then
                Me.Items.Add(New ToolStripSeparator)
                Me.Items.Add(btnColour)
            End If
            Me.Items.Add(btnJustLeft)
            Me.Items.Add(btnJustCentre)
            Me.Items.Add(btnJustRight)

        End Sub

        '-------------------------------------------------------------------- 
        ' Toggles the style of the selected text. 
        '-------------------------------------------------------------------- 
        Private Sub ToggleStyle(style As FontStyle)
            ' Same toggle logic as RemediesToolBar.ToggleStyle: it adds or removes one flag while
            ' leaving the other flags and the point size as they are.
            Dim currentStyle As FontStyle = If(RTB.SelectionFont, RTB.Font).Style

            If (currentStyle And style) = style Then
                ' Style is set so toggle it off. Use And Not so as not to affect 
                ' other styles currently applied.
                currentStyle = currentStyle And Not style
            Else
                currentStyle = currentStyle Or style
            End If

            SetSelectionFontWithStyle(currentStyle, If(RTB.SelectionFont, RTB.Font).Size)
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Clears the content from the rich text box. 
        '-------------------------------------------------------------------- 
        Private Sub NewBook()
            ' Clears RTB in place, and the refresh then disables Copy and Cut because nothing is
            ' selected.
            RTB.Clear()
            UpdateCommandBarState()
        End Sub

        Private Sub InsertImage()
            '-------------------------------------------------------------------- 
            ' Inserts image into the current My Notes book
            '-------------------------------------------------------------------- 
            Dim fileOpen As New OpenFileDialog()
            fileOpen.Title = ModLocal.GetLocalString("Insert image")
            ' With Multiselect on, every chosen file is pasted in turn. Paste leaves the caret
            ' after what it inserts, so each image follows the one before it.
            fileOpen.Multiselect = True
            fileOpen.Filter = ""
            Dim supportedExtensions As String = String.Empty
            ' The filter is built from the GDI+ encoders installed on the machine.
            ' supportedExtensions starts empty and becomes the | separator after the first entry,
            ' so no entry gets a leading separator. With two encoders A and B, the result is "A
            ' (extA)|extA|B (extB)|extB|All Files (*.*)|*.*"; with no encoders, it is just the All
            ' Files pair.
            For Each e As ImageCodecInfo In ImageCodecInfo.GetImageEncoders()
                ' The caption is formed by dropping the first eight characters of CodecName and
                ' replacing Codec with Files.
                Dim codecName As String = e.CodecName.Substring(8).Replace("Codec", "Files").Trim()
                ' FilenameExtension is used twice: once as the visible text in brackets and once
                ' as the actual pattern after the |.
                fileOpen.Filter = $"{fileOpen.Filter}{supportedExtensions}{codecName} ({e.FilenameExtension})|{e.FilenameExtension}"
                supportedExtensions = "|"
            Next
            fileOpen.Filter = $"{fileOpen.Filter}{supportedExtensions}All Files (*.*)|*.*"
            fileOpen.DefaultExt = ".png"
            ' The clipboard's current contents are kept so they can be restored at the end,
            ' because images are inserted by passing through the clipboard, which would otherwise
            ' lose what the user had copied.
            Dim myData = Clipboard.GetDataObject()
            If fileOpen.ShowDialog(RTB.FindForm) = DialogResult.OK Then
                For Each f As String In fileOpen.FileNames
                    Dim newImage As Image = Image.FromFile(f)
                    ' Each image is placed on the clipboard and then pasted, since Paste is how
                    ' the box receives images here.
                    Clipboard.SetImage(newImage)
                    RTB.Paste()
                Next
                UpdateCommandBarState()
            End If
            ' Restores the saved clipboard contents whether or not the dialog was confirmed.
            Clipboard.SetDataObject(myData)
        End Sub

        '-------------------------------------------------------------------- 
        ' Saves the content of the rich text box to the current file if it 
        ' has been modified. Falls back to plain text if saving as rich text 
        ' fails. 
        '-------------------------------------------------------------------- 
        Private Sub SaveRTFFile()

            ' Nothing happens when MyFile is Nothing or empty, or when RTB has no unsaved changes.
            If Not IsNothing(MyFile) Then
                If MyFile.Length > 0 And RTB.Modified Then
                    Try
                        RTB.SaveFile(MyFile, RichTextBoxStreamType.RichText)
                    Catch ex As Exception
                        RTB.SaveFile(MyFile, RichTextBoxStreamType.PlainText)
                    End Try
                    ' Clearing Modified disables btnSave only at the next refresh. No refresh is
                    ' called here, so btnSave keeps its current state until the selection next
                    ' changes.
                    RTB.Modified = False
                End If
            End If
        End Sub

        '-------------------------------------------------------------------- 
        ' Displays the print dialog and if a printer is selected, prints 
        ' the document. 
        '-------------------------------------------------------------------- 
        Private Sub PrintFile()

            Dim dlgPrint As New PrintDialog()
            Dim docPrint As New Printing.PrintDocument()
            dlgPrint.Document = docPrint
            ' The document is handed to RTB.PrintPages before the dialog, as in RemediesToolBar,
            ' and nothing prints unless the dialog returns OK.
            RTB.PrintPages(docPrint)

            If dlgPrint.ShowDialog(RTB.FindForm()) = DialogResult.OK Then
                docPrint.Print()
            End If
        End Sub

        '-------------------------------------------------------------------- 
        ' Displays the font dialog and changes the font of selected text. 
        '-------------------------------------------------------------------- 
        Private Sub ApplyFont()
            Dim dlgFont As New FontDialog()

            ' Unlike RemediesToolBar, only the font is seeded into the dialog, not the colour.
            If RTB IsNot Nothing AndAlso RTB.SelectionLength > 0 Then
                dlgFont.Font = If(RTB.SelectionFont, RTB.Font)
            End If

            If dlgFont.ShowDialog() = DialogResult.OK Then
                SetSelectionFont(dlgFont.Font.Name, dlgFont.Font.Size, dlgFont.Font.Style)
                RTB.Modified = True
            End If

            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Copies the selected text in the rich text box to the clipboard. 
        '-------------------------------------------------------------------- 
        Private Sub CopyText()
            RTB.Copy()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Moves the selected text in the rich text box to the clipboard. 
        '-------------------------------------------------------------------- 
        Private Sub CutText()
            RTB.Cut()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Pastes text from the clipboard to the rich text box. 
        '-------------------------------------------------------------------- 
        Private Sub PasteText()
            RTB.Paste()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Invokes the Undo method of the rich text box. 
        '-------------------------------------------------------------------- 
        Private Sub UndoText()
            RTB.Undo()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Invokes the Redo method of the rich text box. 
        '-------------------------------------------------------------------- 
        Private Sub RedoText()
            RTB.Redo()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Opens the find dialog for the visible main text box. 
        '-------------------------------------------------------------------- 

        Private Sub FindText()
            ' A new FrmMMFind is created on each click, so it keeps no search state from earlier
            ' clicks.
            Dim f As New FrmMMFind
            ' The find dialog searches whichever of fDRAVIRIO.RtbMM1 and RtbMM2 is visible, not this
            ' toolbar's RTB.
            If fDRAVIRIO.RtbMM1.Visible Then
                ' RtbMM1 is preferred when it is visible; otherwise RtbMM2 is searched even if it
                ' is hidden as well.
                f.rtb = fDRAVIRIO.RtbMM1
            Else
                f.rtb = fDRAVIRIO.RtbMM2
            End If
            ' The dialog is modal, so the toolbar waits until it closes. Disposed then: under Mono a
            ' message box it owned would fail in the finalizer.
            f.ShowDialog()
            f.Dispose()


        End Sub

        Private Sub ZoomIn()
            Dim scaleFactors As New List(Of Single)()
            ' The steps run from 50 to 400 in increments of 25, fifteen values in all, which
            ' matches the zSlide range set in ZoomToolBar. Storing them as Single lets IndexOf
            ' compare them directly with ZoomFactor * 100.
            For Each scaleFactor As Single In {50, 75, 100, 125, 150, 175, 200, 225, 250, 275, 300, 325, 350, 375, 400}
                scaleFactors.Add(scaleFactor)
            Next

            ' An exact match such as ZoomFactor 1.0 gives 100 at index 2, and the next step makes
            ' it 125. A factor between steps, such as 1.1 (about 110), is not found, so the loop
            ' finds 100 < 110 < 125 and sets nPos to 2, the step below, and zooming in lands on
            ' 125.
            Dim nPos As Integer = scaleFactors.IndexOf(RTB.ZoomFactor * 100)
            If nPos = -1 Then
                For n As Integer = 0 To scaleFactors.Count - 2
                    If RTB.ZoomFactor * 100 > scaleFactors(n) AndAlso RTB.ZoomFactor * 100 < scaleFactors(n + 1) Then
                        nPos = n
                        Exit For
                    End If
                Next

            End If
            ' A factor below 50 or above 400 leaves nPos at -1, so nothing happens; at 400, which
            ' is index 14, there is no higher step.
            If nPos < 0 Then Exit Sub
            If nPos = scaleFactors.Count - 1 Then Exit Sub

            ' The zoom factor is the percentage divided by 100, so 125 becomes 1.25.
            RTB.ZoomFactor = scaleFactors(nPos + 1) / 100
            ' The text box has to sit on FrmDRAVIRIOMain. Another form type makes CType throw
            ' InvalidCastException, and no form at all leaves m as Nothing.
            Dim m As FrmDRAVIRIOMain = CType(RTB.FindForm, FrmDRAVIRIOMain)
            ' The slider of the form's mmScroll bar is set to the same percentage so that it
            ' matches the box.
            m.mmScroll.zSlide.Value = scaleFactors(nPos + 1)

        End Sub

        Private Sub ZoomOut()
            Dim scaleFactors As New List(Of Single)()
            For Each scaleFactor As Single In {50, 75, 100, 125, 150, 175, 200, 225, 250, 275, 300, 325, 350, 375, 400}
                scaleFactors.Add(scaleFactor)
            Next
            ' An exact match such as 100 (index 2) steps down to 75. For about 110, the loop sets
            ' nPos to n + 1 = 3, the step above, so nPos - 1 picks 100, the nearest lower step,
            ' rather than skipping past it.
            Dim nPos As Integer = scaleFactors.IndexOf(RTB.ZoomFactor * 100)
            If nPos = -1 Then
                For n As Integer = 0 To scaleFactors.Count - 2
                    If RTB.ZoomFactor * 100 > scaleFactors(n) AndAlso RTB.ZoomFactor * 100 < scaleFactors(n + 1) Then
                        nPos = n + 1
                        Exit For
                    End If
                Next

            End If
            ' nPos 0, which means exactly 50, has no lower step, and -1 covers factors outside the
            ' range 50 to 400.
            If nPos < 1 Then Exit Sub

            RTB.ZoomFactor = scaleFactors(nPos - 1) / 100
            Dim m As FrmDRAVIRIOMain = CType(RTB.FindForm, FrmDRAVIRIOMain)
            ' The slider is kept in step as in ZoomIn, and the same FrmDRAVIRIOMain cast applies.
            m.mmScroll.zSlide.Value = scaleFactors(nPos - 1)

        End Sub

        '-------------------------------------------------------------------- 
        ' Displays the color dialog and changes the color of the selected 
        ' text to the chosen color. Then changes the fore colour of the 
        ' toolbar color button to the color chosen. 
        '-------------------------------------------------------------------- 
        Private Sub ColourText()
            Using fontColourDialog As New ColorDialog()

                ' Same owner choice and button colour handling as RemediesToolBar.ColourText.
                If fontColourDialog.ShowDialog(If(RTB?.FindForm(), CType(Me, IWin32Window))) = DialogResult.OK Then
                    If RTB IsNot Nothing Then
                        RTB.SelectionColor = fontColourDialog.Color
                        btnColour.ForeColor = fontColourDialog.Color
                    End If
                End If

            End Using
        End Sub

        '-------------------------------------------------------------------- 
        ' Applies left justification to keynote text 
        '-------------------------------------------------------------------- 
        Private Sub LeftJustifyText()
            ' If there is no selection, ensure whole text is selected

            If RTB.SelectionLength = 0 Then
                ' nMMAlignment records the choice only when the whole text is aligned. The values
                ' 0, 2 and 1 used by the three alignment methods equal the HorizontalAlignment
                ' values Left, Center and Right.
                nMMAlignment = 0
                ' SelectAll leaves the whole text selected afterwards, so the next typed character
                ' replaces all of it.
                RTB.SelectAll()

            End If
            ' With a selection, only the paragraphs it touches change, and nMMAlignment keeps its
            ' previous value.
            RTB.SelectionAlignment = HorizontalAlignment.Left
        End Sub

        '-------------------------------------------------------------------- 
        ' Applies center justification to keynote text 
        '-------------------------------------------------------------------- 
        Private Sub CentreJustifyText()
            ' If there is no selection, ensure whole text is selected

            If RTB.SelectionLength = 0 Then
                ' 2 is the numeric value of HorizontalAlignment.Center.
                nMMAlignment = 2
                RTB.SelectAll()

            End If
            RTB.SelectionAlignment = HorizontalAlignment.Center
        End Sub

        '-------------------------------------------------------------------- 
        ' Applies right justification to keynote text 
        '-------------------------------------------------------------------- 
        Private Sub RightJustifyText()
            ' If there is no selection, ensure whole text is selected

            If RTB.SelectionLength = 0 Then
                ' 1 is the numeric value of HorizontalAlignment.Right.
                nMMAlignment = 1
                RTB.SelectAll()

            End If
            RTB.SelectionAlignment = HorizontalAlignment.Right
        End Sub

        '-------------------------------------------------------------------- 
        ' Sets the style of the currently selected text. 
        '-------------------------------------------------------------------- 
        Private Sub SetSelectionFontWithStyle(style As FontStyle, pointSize As Single)

            ' Same trial construction and fallback to the system default family as in
            ' RemediesToolBar.
            Try
                Dim textFont As Font = If(RTB.SelectionFont, RTB.Font)
                Dim newFont As New Font(textFont.FontFamily, pointSize, style)
                RTB.SelectionFont = New Font(textFont.FontFamily, newFont.Size, newFont.Style)
            Catch ex As ArgumentException
                ' Might not occur. 
                RTB.SelectionFont = New Font(SystemFonts.DefaultFont.FontFamily, pointSize, style)
            End Try
        End Sub

        '-------------------------------------------------------------------- 
        ' Sets the font of the currently selected text. 
        '-------------------------------------------------------------------- 
        Private Sub SetSelectionFont(fontName As String, pointSize As Single, style As FontStyle)

            ' Same pattern, with the family taken from the font name chosen in the dialog.
            Try
                Dim textFont As Font = If(RTB.SelectionFont, RTB.Font)
                Dim newFont As New Font(fontName, pointSize, style)
                RTB.SelectionFont = New Font(fontName, newFont.Size, newFont.Style)
            Catch ex As ArgumentException
                ' Might not occur. 
                RTB.SelectionFont = New Font(SystemFonts.DefaultFont.FontFamily, pointSize, style)
            End Try
        End Sub

        '-------------------------------------------------------------------- 
        ' SelectionChanged event handler for the rich text box. Sets the 
        ' state of the shared command bar. 
        '-------------------------------------------------------------------- 
        Private Sub RichTextBox1_SelectionChanged(sender As Object, e As EventArgs) _
         Handles RTB.SelectionChanged
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Sets the state of the command bar based on the attributes of the 
        ' currently selected text. 
        '-------------------------------------------------------------------- 
        Private Sub UpdateCommandBarState()
            ' nb. When SelectionStart = Length (i.e. last char in control) 
            '     SelectionFont returns Nothing. 

            Dim selectionFont As Font = RTB.SelectionFont
            Dim currentFont As Font = RTB.Font
            Dim familyName As String = If(Not selectionFont Is Nothing, selectionFont.Name, [String].Empty)
            Dim styleOfText As FontStyle = If(Not selectionFont Is Nothing, selectionFont.Style, currentFont.Style)
            Dim fontSize As Single = If(Not selectionFont Is Nothing, selectionFont.Size, currentFont.Size)

            btnBold.Checked = (styleOfText And FontStyle.Bold) = FontStyle.Bold
            btnItalic.Checked = (styleOfText And FontStyle.Italic) = FontStyle.Italic
            btnUnderline.Checked = (styleOfText And FontStyle.Underline) = FontStyle.Underline

            ' Disable Copy and Cut when no text is selected.
            btnCopy.Enabled = RTB.SelectionLength > 0
            btnCut.Enabled = RTB.SelectionLength > 0

            ' Set colour and colour state.

            If RTB.SelectionLength > 0 Then
                btnColour.ForeColor = RTB.SelectionColor
            Else
                btnColour.ForeColor = Color.Black
            End If
            btnSave.Enabled = RTB.Modified
        End Sub
    End Class
    ''' <summary>
    ''' Toolbar for the consultation text box. It offers the full editing set plus image insert,
    ''' save to MyFile, print and zoom, and adds colour and alignment only when the shared bFull
    ''' flag is set at construction.
    ''' </summary>
    Public Class ConsultationToolBar
        Inherits ToolStrip

        ' Define buttons with event handlers.

        Private btnSave, btnPrint, btnInsert As ToolStripItem
        Private btnCopy, btnCut, btnPaste, btnUndo, btnRedo, btnBold, btnItalic, btnUnderline, btnColour As ToolStripButton
        Private btnFont, btnJustLeft, btnJustCentre, btnJustRight As ToolStripButton
        Private btnZoomIn, btnZoomOut As ToolStripItem
        Private WithEvents RTB As RichTextBoxEx        ' Defined formally so events can be handled.

        '-------------------------------------------------------------------- 
        ' Constructor for this class. 
        '-------------------------------------------------------------------- 
        Friend Sub New(r As RichTextBoxEx)
            ' RTB is needed by every handler, as in the other bars, so a real box must be passed
            ' in.
            MyBase.New()

            ' Defined instead of designed because this is a customized 
            ' version of the Windows ToolBar control. Set reference to 
            ' the associated control.

            ' Initialize the consultation command bar.
            RTB = r
            InitialiseCommandBar()
        End Sub

        '-------------------------------------------------------------------- 
        ' Builds a new command bar from scratch. The button images are 
        ' taken from the application resources.
        '-------------------------------------------------------------------- 
        Private Sub InitialiseCommandBar()

            Me.AutoSize = False
            Me.Dock = DockStyle.Top
            Me.AllowItemReorder = False
            Me.Height = 32

            ' Instantiate the toolbar buttons and properties.
            btnInsert = New ToolStripButton("") With {.Name = "btnInsert", .TextImageRelation = TextImageRelation.ImageAboveText, .CheckOnClick = False}
            btnInsert.Image = My.Resources.icons8_picture_50
            btnInsert.ToolTipText = ModLocal.GetLocalString("Insert image")
            AddHandler btnInsert.Click, Sub(s, e) InsertImage()
            btnSave = New ToolStripButton("") With {.Name = "btnSave", .TextImageRelation = TextImageRelation.ImageAboveText, .CheckOnClick = False}
            btnSave.Image = My.Resources.icons8_save_as_80
            btnSave.ToolTipText = ModLocal.GetLocalString("Save")
            AddHandler btnSave.Click, Sub(s, e) SaveRTFFile()
            btnPrint = New ToolStripButton("") With {.Name = "btnPrint", .TextImageRelation = TextImageRelation.ImageAboveText, .CheckOnClick = False}
            btnPrint.Image = My.Resources.icons8_print_80
            btnPrint.ToolTipText = ModLocal.GetLocalString("Print")
            AddHandler btnPrint.Click, Sub(s, e) PrintFile()
            btnCopy = New ToolStripButton("") With {.Name = "btnCopy", .TextImageRelation = TextImageRelation.ImageAboveText}
            btnCopy.Image = My.Resources.icons8_copy_80
            btnCopy.CheckOnClick = False
            btnCopy.ToolTipText = ModLocal.GetLocalString("Copy")
            AddHandler btnCopy.Click, Sub(s, e) CopyText()
            btnCut = New ToolStripButton("") With {.Name = "btnCut", .CheckOnClick = False, .TextImageRelation = TextImageRelation.ImageAboveText}
            btnCut.Image = My.Resources.icons8_cut_801
            btnCut.ToolTipText = ModLocal.GetLocalString("Cut")
            AddHandler btnCut.Click, Sub(s, e) CutText()
            btnPaste = New ToolStripButton("") With {.Name = "btnPaste", .CheckOnClick = False, .TextImageRelation = TextImageRelation.ImageAboveText}
            btnPaste.Image = My.Resources.icons8_paste_80
            btnPaste.ToolTipText = ModLocal.GetLocalString("Paste")
            AddHandler btnPaste.Click, Sub(s, e) PasteText()
            btnUndo = New ToolStripButton("") With {.Name = "btnUndo", .CheckOnClick = False, .TextImageRelation = TextImageRelation.ImageAboveText}
            btnUndo.Image = My.Resources.icons8_undo_80
            btnUndo.ToolTipText = ModLocal.GetLocalString("Undo")
            AddHandler btnUndo.Click, Sub(s, e) UndoText()
            btnRedo = New ToolStripButton("") With {.Name = "btnRedo", .CheckOnClick = False, .TextImageRelation = TextImageRelation.ImageAboveText}
            btnRedo.Image = My.Resources.icons8_redo_80
            btnRedo.ToolTipText = ModLocal.GetLocalString("Redo")
            AddHandler btnRedo.Click, Sub(s, e) RedoText()
            btnBold = New ToolStripButton("") With {.Name = "btnBold", .CheckOnClick = True}
            btnBold.Image = My.Resources.icons8_bold_80
            btnBold.Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)
            btnBold.ToolTipText = ModLocal.GetLocalString("Bold")
            AddHandler btnBold.Click, Sub(s, e) ToggleStyle(FontStyle.Bold)
            btnItalic = New ToolStripButton("") With {.Name = "btnItalic", .CheckOnClick = True}
            btnItalic.Image = My.Resources.icons8_italic_80
            btnItalic.Font = New Font(SystemFonts.DefaultFont, FontStyle.Italic)
            btnItalic.ToolTipText = ModLocal.GetLocalString("Italics")
            AddHandler btnItalic.Click, Sub(s, e) ToggleStyle(FontStyle.Italic)
            btnUnderline = New ToolStripButton("") With {.Name = "btnUnderline", .CheckOnClick = False}
            btnUnderline.Image = My.Resources.icons8_underline_80
            btnUnderline.Font = New Font(SystemFonts.DefaultFont, FontStyle.Underline)
            btnUnderline.ToolTipText = ModLocal.GetLocalString("Underline")
            AddHandler btnUnderline.Click, Sub(s, e) ToggleStyle(FontStyle.Underline)
            btnFont = New ToolStripButton With {.Name = "mnuFont", .TextImageRelation = TextImageRelation.ImageAboveText}
            btnFont.Image = My.Resources.icons8_text_80
            btnFont.ToolTipText = ModLocal.GetLocalString("Font")
            AddHandler btnFont.Click, Sub(s, e) ApplyFont()
            btnZoomIn = New ToolStripButton("") With {.Name = "btnZoomIn"}
            btnZoomIn.Image = My.Resources.icons8_zoom_in_80
            btnZoomIn.ToolTipText = ModLocal.GetLocalString("Zoom in")
            AddHandler btnZoomIn.Click, Sub(s, e) ZoomIn()
            btnZoomOut = New ToolStripButton("") With {.Name = "btnZoomOut"}
            btnZoomOut.Image = My.Resources.icons8_zoom_out_80
            btnZoomOut.ToolTipText = ModLocal.GetLocalString("Zoom out")
            AddHandler btnZoomOut.Click, Sub(s, e) ZoomOut()

            btnColour = New ToolStripButton("") With {.Name = "btnColour"}
            btnColour.Image = My.Resources.icons8_text_color_80
            btnColour.ToolTipText = ModLocal.GetLocalString("Text colour")
            AddHandler btnColour.Click, Sub(s, e) ColourText()
            btnJustLeft = New ToolStripButton("") With {.Name = "btnJustLeft"}
            btnJustLeft.Image = My.Resources.icons8_align_left_80
            btnJustLeft.ToolTipText = ModLocal.GetLocalString("Align left")
            AddHandler btnJustLeft.Click, Sub(s, e) LeftJustifyText()

            btnJustCentre = New ToolStripButton("") With {.Name = "btnJustCentre"}
            btnJustCentre.Image = My.Resources.icons8_align_center_80
            btnJustCentre.ToolTipText = ModLocal.GetLocalString("Align centre")
            AddHandler btnJustCentre.Click, Sub(s, e) CentreJustifyText()
            btnJustRight = New ToolStripButton("") With {.Name = "btnJustRight"}
            btnJustRight.Image = My.Resources.icons8_align_right_80
            btnJustRight.ToolTipText = ModLocal.GetLocalString("Align right")
            AddHandler btnJustRight.Click, Sub(s, e) RightJustifyText()

            '' Add the appropriate toolbar strip.

            Me.Items.Add(btnInsert)
            Me.Items.Add(btnSave)
            Me.Items.Add(btnPrint)
            Me.Items.Add(btnCopy)
            Me.Items.Add(btnCut)
            Me.Items.Add(btnPaste)
            Me.Items.Add(btnUndo)
            Me.Items.Add(btnRedo)
            Me.Items.Add(btnBold)
            Me.Items.Add(btnItalic)
            Me.Items.Add(btnUnderline)
            Me.Items.Add(New ToolStripSeparator)
            Me.Items.Add(btnFont)
            Me.Items.Add(New ToolStripSeparator)
            Me.Items.Add(btnZoomIn)
            Me.Items.Add(btnZoomOut)
            ' bFull is read only here, so changing it later neither adds nor removes the colour
            ' and alignment buttons. btnColour exists in both cases, which lets
            ' UpdateCommandBarState set its colour.
            If bFull Then
                Me.Items.Add(New ToolStripSeparator)
                Me.Items.Add(btnColour)
                Me.Items.Add(btnJustLeft)
                Me.Items.Add(btnJustCentre)
                Me.Items.Add(btnJustRight)
            End If

        End Sub

        '-------------------------------------------------------------------- 
        ' Toggles the style of the selected text. 
        '-------------------------------------------------------------------- 
        Private Sub ToggleStyle(style As FontStyle)
            ' Same toggle logic as the other bars; only the one flag passed in is added or
            ' removed.
            Dim currentStyle As FontStyle = If(RTB.SelectionFont, RTB.Font).Style

            If (currentStyle And style) = style Then
                ' Style is set so toggle it off. Use And Not so as not to affect 
                ' other styles currently applied.
                currentStyle = currentStyle And Not style
            Else
                currentStyle = currentStyle Or style
            End If

            SetSelectionFontWithStyle(currentStyle, If(RTB.SelectionFont, RTB.Font).Size)
            UpdateCommandBarState()
        End Sub

        ''' <summary>
        ''' Same filter building and clipboard round trip as GeneralToolBar.InsertImage.
        ''' </summary>
        Private Sub InsertImage()
            '-------------------------------------------------------------------- 
            ' Inserts image into the current window
            '-------------------------------------------------------------------- 
            Dim fileOpen As New OpenFileDialog()
            fileOpen.Title = ModLocal.GetLocalString("Insert image")
            fileOpen.Multiselect = True

            fileOpen.Filter = ""

            Dim supportedExtensions As String = String.Empty

            For Each e As ImageCodecInfo In ImageCodecInfo.GetImageEncoders()

                Dim codecName As String = e.CodecName.Substring(8).Replace("Codec", "Files").Trim()
                fileOpen.Filter = $"{fileOpen.Filter}{supportedExtensions}{codecName} ({e.FilenameExtension})|{e.FilenameExtension}"
                supportedExtensions = "|"
            Next
            fileOpen.Filter = $"{fileOpen.Filter}{supportedExtensions}All Files (*.*)|*.*"
            fileOpen.DefaultExt = ".png"
            Dim myData = Clipboard.GetDataObject()
            If fileOpen.ShowDialog(RTB.FindForm) = DialogResult.OK Then
                For Each f As String In fileOpen.FileNames
                    Dim newImage As Image = Image.FromFile(f)
                    Clipboard.SetImage(newImage)
                    RTB.Paste()
                Next

                UpdateCommandBarState()
            End If
            Clipboard.SetDataObject(myData)
        End Sub

        '-------------------------------------------------------------------- 
        ' Saves the content of the rich text box to the current file if it 
        ' has been modified. Falls back to plain text if saving as rich text 
        ' fails. 
        '-------------------------------------------------------------------- 
        Private Sub SaveRTFFile()

            If Not IsNothing(MyFile) Then
                ' Nothing happens when MyFile is Nothing or empty, or when RTB has no unsaved
                ' changes.
                If MyFile.Length > 0 And RTB.Modified Then
                    Try
                        RTB.SaveFile(MyFile, RichTextBoxStreamType.RichText)
                    Catch ex As Exception
                        RTB.SaveFile(MyFile, RichTextBoxStreamType.PlainText)
                    End Try
                    RTB.Modified = False
                End If
            End If
        End Sub

        '-------------------------------------------------------------------- 
        ' Displays the print dialog and if a printer is selected, prints 
        ' the document. 
        '-------------------------------------------------------------------- 
        Private Sub PrintFile()

            Dim dlgPrint As New PrintDialog()
            Dim docPrint As New Printing.PrintDocument()
            dlgPrint.Document = docPrint
            RTB.PrintPages(docPrint)

            If dlgPrint.ShowDialog(RTB.FindForm()) = DialogResult.OK Then
                docPrint.Print()
            End If
        End Sub

        '-------------------------------------------------------------------- 
        ' Displays the font dialog and changes the font of selected text. 
        '-------------------------------------------------------------------- 
        Private Sub ApplyFont()
            Dim dlgFont As New FontDialog()

            ' Only the font is seeded, so the dialog opens on its own default font when nothing is
            ' selected.
            If RTB IsNot Nothing AndAlso RTB.SelectionLength > 0 Then
                dlgFont.Font = If(RTB.SelectionFont, RTB.Font)
            End If

            If dlgFont.ShowDialog() = DialogResult.OK Then
                SetSelectionFont(dlgFont.Font.Name, dlgFont.Font.Size, dlgFont.Font.Style)
                RTB.Modified = True
            End If

            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Copies the selected text in the rich text box to the clipboard. 
        '-------------------------------------------------------------------- 
        Private Sub CopyText()
            RTB.Copy()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Moves the selected text in the rich text box to the clipboard. 
        '-------------------------------------------------------------------- 
        Private Sub CutText()
            RTB.Cut()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Pastes text from the clipboard to the rich text box. 
        '-------------------------------------------------------------------- 
        Private Sub PasteText()
            RTB.Paste()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Invokes the Undo method of the rich text box. 
        '-------------------------------------------------------------------- 
        Private Sub UndoText()
            RTB.Undo()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Invokes the Redo method of the rich text box. 
        '-------------------------------------------------------------------- 
        Private Sub RedoText()
            RTB.Redo()
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Increases text magnification on consultation tab 
        '-------------------------------------------------------------------- 
        Private Sub ZoomIn()
            Dim scaleFactors As New List(Of Single)()
            ' This list starts at 25 and has sixteen steps, and unlike GeneralToolBar there is no
            ' slider to keep in step.
            For Each scaleFactor As Single In {25, 50, 75, 100, 125, 150, 175, 200, 225, 250, 275, 300, 325, 350, 375, 400}
                scaleFactors.Add(scaleFactor)
            Next
            ' Only an exact step is recognised: 1.0 gives index 3 and steps to 125, while a factor
            ' between steps, such as 1.1, leaves nPos at -1 and the zoom unchanged. At 400, which
            ' is index 15, there is no higher step.
            Dim nPos As Integer = scaleFactors.IndexOf(RTB.ZoomFactor * 100)
            If nPos < 0 Then Exit Sub
            If nPos = scaleFactors.Count - 1 Then Exit Sub

            RTB.ZoomFactor = scaleFactors(nPos + 1) / 100

        End Sub

        '-------------------------------------------------------------------- 
        ' Decreases text magnification on consultation tab 
        '-------------------------------------------------------------------- 
        Private Sub ZoomOut()
            Dim scaleFactors As New List(Of Single)()
            For Each scaleFactor As Single In {25, 50, 75, 100, 125, 150, 175, 200, 225, 250, 275, 300, 325, 350, 375, 400}
                scaleFactors.Add(scaleFactor)
            Next
            Dim nPos As Integer = scaleFactors.IndexOf(RTB.ZoomFactor * 100)
            ' At 25 (index 0), or at any factor that is not on the list, the zoom stays as it is;
            ' 1.0 steps down to 75.
            If nPos < 1 Then Exit Sub

            RTB.ZoomFactor = scaleFactors(nPos - 1) / 100

        End Sub

        '-------------------------------------------------------------------- 
        ' Displays the color dialog and changes the color of the selected 
        ' text to the chosen color. Then changes the fore colour of the 
        ' toolbar color button to the color chosen. 
        '-------------------------------------------------------------------- 
        Private Sub ColourText()
            Using fontColourDialog As New ColorDialog()

                ' Same owner choice and button colour handling as in the other bars.
                If fontColourDialog.ShowDialog(If(RTB?.FindForm(), CType(Me, IWin32Window))) = DialogResult.OK Then
                    If RTB IsNot Nothing Then
                        RTB.SelectionColor = fontColourDialog.Color
                        btnColour.ForeColor = fontColourDialog.Color
                    End If
                End If

            End Using
        End Sub

        '-------------------------------------------------------------------- 
        ' Applies left justification to keynote text 
        '-------------------------------------------------------------------- 
        Private Sub LeftJustifyText()
            ' If there is no selection, ensure whole text is selected

            If RTB.SelectionLength = 0 Then
                ' 0, 2 and 1 in the three alignment methods equal the numeric values of
                ' HorizontalAlignment Left, Center and Right.
                nMMAlignment = 0
                RTB.SelectAll()

            End If
            RTB.SelectionAlignment = HorizontalAlignment.Left
        End Sub

        '-------------------------------------------------------------------- 
        ' Applies center justification to keynote text 
        '-------------------------------------------------------------------- 
        Private Sub CentreJustifyText()
            ' If there is no selection, ensure whole text is selected

            If RTB.SelectionLength = 0 Then
                nMMAlignment = 2
                RTB.SelectAll()

            End If
            RTB.SelectionAlignment = HorizontalAlignment.Center
        End Sub

        '-------------------------------------------------------------------- 
        ' Applies right justification to keynote text 
        '-------------------------------------------------------------------- 
        Private Sub RightJustifyText()
            ' If there is no selection, ensure whole text is selected

            If RTB.SelectionLength = 0 Then
                nMMAlignment = 1
                RTB.SelectAll()

            End If
            RTB.SelectionAlignment = HorizontalAlignment.Right
        End Sub


        '-------------------------------------------------------------------- 
        ' Sets the style of the currently selected text. 
        '-------------------------------------------------------------------- 
        Private Sub SetSelectionFontWithStyle(style As FontStyle, pointSize As Single)

            Try
                Dim textFont As Font = If(RTB.SelectionFont, RTB.Font)
                Dim newFont As New Font(textFont.FontFamily, pointSize, style)
                RTB.SelectionFont = New Font(textFont.FontFamily, newFont.Size, newFont.Style)
            Catch ex As ArgumentException
                ' Might not occur. 
                RTB.SelectionFont = New Font(SystemFonts.DefaultFont.FontFamily, pointSize, style)
            End Try
        End Sub

        '-------------------------------------------------------------------- 
        ' Sets the font of the currently selected text. 
        '-------------------------------------------------------------------- 
        Private Sub SetSelectionFont(fontName As String, pointSize As Single, style As FontStyle)

            Try
                Dim textFont As Font = If(RTB.SelectionFont, RTB.Font)
                Dim newFont As New Font(fontName, pointSize, style)
                RTB.SelectionFont = New Font(fontName, newFont.Size, newFont.Style)
            Catch ex As ArgumentException
                ' Might not occur. 
                RTB.SelectionFont = New Font(SystemFonts.DefaultFont.FontFamily, pointSize, style)
            End Try
        End Sub

        '-------------------------------------------------------------------- 
        ' SelectionChanged event handler for the rich text box. Sets the 
        ' state of the shared command bar. 
        '-------------------------------------------------------------------- 
        Private Sub RichTextBox1_SelectionChanged(sender As Object, e As EventArgs) _
         Handles RTB.SelectionChanged
            UpdateCommandBarState()
        End Sub

        '-------------------------------------------------------------------- 
        ' Sets the state of the command bar based on the attributes of the 
        ' currently selected text. 
        '-------------------------------------------------------------------- 
        Private Sub UpdateCommandBarState()
            ' nb. When SelectionStart = Length (i.e. last char in control) 
            '     SelectionFont returns Nothing. 

            Dim selectionFont As Font = RTB.SelectionFont
            Dim currentFont As Font = RTB.Font
            Dim familyName As String = If(Not selectionFont Is Nothing, selectionFont.Name, [String].Empty)
            Dim styleOfText As FontStyle = If(Not selectionFont Is Nothing, selectionFont.Style, currentFont.Style)
            Dim fontSize As Single = If(Not selectionFont Is Nothing, selectionFont.Size, currentFont.Size)

            btnBold.Checked = (styleOfText And FontStyle.Bold) = FontStyle.Bold
            btnItalic.Checked = (styleOfText And FontStyle.Italic) = FontStyle.Italic
            btnUnderline.Checked = (styleOfText And FontStyle.Underline) = FontStyle.Underline

            ' Disable Copy and Cut when no text is selected.
            btnCopy.Enabled = RTB.SelectionLength > 0
            btnCut.Enabled = RTB.SelectionLength > 0

            ' Set colour and colour state.

            If RTB.SelectionLength > 0 Then
                btnColour.ForeColor = RTB.SelectionColor
            Else
                btnColour.ForeColor = Color.Black
            End If
            btnSave.Enabled = RTB.Modified
        End Sub
    End Class
    ''' <summary>
    ''' A two-button bar with Save and Print. Save writes RTB to a file the user picks, while Print
    ''' prints the PrintDocument1 of the FrmTxtView held in PrintForm rather than RTB.
    ''' </summary>
    Public Class VisitsToolBar
        Inherits ToolStrip

        Private btnPrint, btnSave As ToolStripButton
        ''' <summary>
        ''' This field is not WithEvents, so the bar has no selection handler and nothing changes
        ''' the Enabled state of its two buttons.
        ''' </summary>
        Friend RTB As RichTextBoxEx

        '-------------------------------------------------------------------- 
        ' Constructor for this class. 
        '-------------------------------------------------------------------- 
        Friend Sub New(r As RichTextBoxEx)
            MyBase.New()

            ' Defined instead of designed because this is a customized 
            ' version of the Windows ToolBar control. Set reference to 
            ' the associated control.

            ' Initialize Query Visits section command bar.
            RTB = r
            InitialiseCommandBar()
        End Sub

        '-------------------------------------------------------------------- 
        ' Builds a new command bar from scratch. 
        '-------------------------------------------------------------------- 
        Private Sub InitialiseCommandBar()

            Me.AutoSize = False
            Me.BackColor = fntPane(0)
            Me.Dock = DockStyle.Top
            Me.AllowItemReorder = False
            Me.Height = 32

            ' Instantiate the toolbar buttons and properties.
            btnSave = New ToolStripButton("") With {.Name = "btnSave", .TextImageRelation = TextImageRelation.ImageAboveText}
            btnSave.Image = My.Resources.icons8_save_as_80
            btnSave.CheckOnClick = False
            btnSave.ToolTipText = ModLocal.GetLocalString("Save")
            AddHandler btnSave.Click, Sub(s, e) SaveRxFile()
            btnPrint = New ToolStripButton("") With {.Name = "btnPrint", .TextImageRelation = TextImageRelation.ImageAboveText}
            btnPrint.Image = My.Resources.icons8_print_80
            btnPrint.CheckOnClick = False
            btnPrint.ToolTipText = ModLocal.GetLocalString("Print")
            AddHandler btnPrint.Click, Sub(s, e) PrintFile()
            Me.Items.Add(btnSave)
            Me.Items.Add(btnPrint)

        End Sub

        ''' <summary>
        ''' The owner must set this before Print is clicked, because PrintFile dereferences it
        ''' without a check.
        ''' </summary>
        Friend PrintForm As FrmTxtView

        '-------------------------------------------------------------------- 
        ' Displays the save dialog and saves the content of the rich 
        ' text box. Files with a .txt extension are saved as plain text, 
        ' all others as rich text. 
        '-------------------------------------------------------------------- 
        Private Sub SaveRxFile()
            Dim dlgSave As New SaveFileDialog()
            dlgSave.Title = ModLocal.GetLocalString("Save File As")
            dlgSave.Filter = "Rich Text Files (*.rtf)|*.rtf|" & "Plain Text Files (*.txt)|*.txt|" & "All Files (*.*)|*.*"
            If dlgSave.ShowDialog(RTB.FindForm()) = DialogResult.OK Then
                ' Only a .txt extension selects plain text, compared case-insensitively; .rtf or
                ' any other extension is written as RTF.
                If Path.GetExtension(dlgSave.FileName).ToLower = ".txt" Then
                    RTB.SaveFile(dlgSave.FileName, RichTextBoxStreamType.PlainText)
                Else
                    RTB.SaveFile(dlgSave.FileName, RichTextBoxStreamType.RichText)
                End If
            End If
        End Sub

        '-------------------------------------------------------------------- 
        ' Displays the print dialog and if a printer is selected, prints 
        ' the print document of the print form. 
        '-------------------------------------------------------------------- 
        Private Sub PrintFile()

            Dim f As FrmTxtView = PrintForm

            Dim dlgPrint As New PrintDialog()
            ' The page content comes from the FrmTxtView's document; RTB is used here only to find
            ' the owner form for the dialog.
            Dim docPrint As Printing.PrintDocument = f.PrintDocument1
            dlgPrint.Document = docPrint

            If dlgPrint.ShowDialog(RTB.FindForm()) = DialogResult.OK Then
                docPrint.Print()
            End If
        End Sub

    End Class
    ''' <summary>
    ''' A Panel docked at the bottom of its parent, holding a percentage label and a ZoomSlider.
    ''' Moving the slider sets RTB's zoom, updates the label and stores the factor on the main form
    ''' in the field chosen by nSource.
    ''' </summary>
    Public Class ZoomToolBar
        Inherits Panel
        Private lblZoom As Label
        Friend RTB As RichTextBoxEx
        Friend zSlide As ZoomSlider
        ''' <summary>
        ''' 0 stores into f.nMMZoom, 1 into f.nRxKZoom and 2 into f.nRxRZoom; any other value
        ''' changes the zoom and label but stores nothing.
        ''' </summary>
        Friend nSource As Integer
        Friend f As FrmDRAVIRIOMain

        ''' <summary>
        ''' f must be supplied because SliderCh writes the zoom factor back to it.
        ''' </summary>
        Friend Sub New(fm As FrmDRAVIRIOMain, r As RichTextBoxEx, n As Integer)

            f = fm
            RTB = r
            nSource = n 'which tab is this one on?
            InitialiseCommandBar()
        End Sub


        '-------------------------------------------------------------------- 
        ' Builds the zoom bar with its percentage label and slider.
        '-------------------------------------------------------------------- 
        Private Sub InitialiseCommandBar()
            Me.Dock = DockStyle.Bottom
            Me.Height = 25
            ' The label starts at 100%, padded with four spaces on each side, the same way
            ' SliderCh formats it.
            lblZoom = New Label With {.Text = "    100%    ", .AutoSize = True, .TextAlign = ContentAlignment.BottomCenter, .Font = New Font(SystemFonts.DefaultFont.FontFamily, 10, FontStyle.Regular), .ForeColor = Color.Black,
                                      .BackColor = Color.Transparent, .Height = 25, .Dock = DockStyle.Right}
            ' Min 50, Max 400 and the starting value of 100 match the step list GeneralToolBar
            ' uses when it moves this slider.
            zSlide = New ZoomSlider With {.Height = 25, .Min = 50, .Max = 400, .Value = 100, .Width = 150, .Dock = DockStyle.Right}
            ' The handler ignores its arguments and reads zSlide.Value itself.
            AddHandler zSlide.ValueChanged, Sub(s, e) SliderCh()
            Me.Controls.Add(zSlide)
            ' Both controls dock to the right, so the order in which they are added decides which
            ' one sits nearer the panel edge.
            Me.Controls.Add(lblZoom)

        End Sub

        Private Sub SliderCh()
            ' The range check uses the slider's own Min and Max, so a value outside them leaves
            ' the zoom, the label and the stored factor untouched.
            If zSlide.Value >= zSlide.Min And zSlide.Value <= zSlide.Max Then
                ' For example, a value of 150 gives ZoomFactor 1.5 and the label "    150%    ";
                ' Int drops any fractional part from the label text only.
                RTB.ZoomFactor = zSlide.Value / 100
                lblZoom.Text = "    " & Int(zSlide.Value) & "%    "
                ' Any exception while storing the factor is discarded, so the zoom and label
                ' already applied stay in place.
                Try

                    Select Case nSource
                        Case 0
                            f.nMMZoom = zSlide.Value / 100
                        Case 1
                            f.nRxKZoom = zSlide.Value / 100
                        Case 2
                            f.nRxRZoom = zSlide.Value / 100
                    End Select

                Catch ex As Exception

                End Try

            End If
        End Sub


    End Class
End Class
