' Find dialog that takes a search term and three option checkboxes and runs a search in another
' part of the program. The options are packed into one bit-flag value, and the branch taken
' depends on the shared nTabCtlIndex (and srchIndex for tab 5). On tab 1, CmdOK passes -1 to
' FindString as the start and CmdNext passes intFirst; on tabs 2, 5 and 6 the handlers repaint
' fDRAVIRIO.PicDisplay. The term is kept in the shared strSearchstring, and Activated restores it
' when the dialog reappears. AcceptButton switches between CmdOK and CmdNext, so Enter starts a
' fresh search after an edit and continues after a first search.
Option Compare Text
Friend Class FrmFind
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Hiding keeps the form instance alive, so the search text and checkbox states are still there
	''' the next time it is shown.
	''' </summary>
	Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click

        Me.Hide()
    End Sub

	Private Sub CmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNext.Click
		
		Dim Res As Integer
		Dim iFind As Short
		Dim lSrchOptions As System.Windows.Forms.RichTextBoxFinds
		
		
		' Saved in the shared strSearchstring so FrmFind_Activated can put the term back into the
		' box later.
		strSearchstring = Text1.Text
		
		lSrchOptions = System.Windows.Forms.RichTextBoxFinds.None
		iFind = 0
		
		' Each ticked checkbox adds its own bit to iFind: Check10 adds 1, Check11 adds 2 and
		' Check12 adds 4. For example, ticking Check10 and Check12 gives 1 + 4 = 5, which
		' FindString receives as one Short.
		If Check10.CheckState Then
			iFind = iFind + 1
			lSrchOptions = System.Windows.Forms.RichTextBoxFinds.MatchCase
		End If
		If Check11.CheckState Then
			iFind = iFind + 2
			lSrchOptions = System.Windows.Forms.RichTextBoxFinds.WholeWord
		End If
		If Check12.CheckState Then
			iFind = iFind + 4
		End If
		
		' On tab 1, FindString gets intFirst as its start argument, where CmdOK passes -1. A False
		' result shows the not-found message.
		If nTabCtlIndex = 1 Then
			If Not FindString(strSearchstring, intFirst, iFind) Then
				MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
			End If
		ElseIf nTabCtlIndex = 2 Then 
			If Not (IsNothing(fDRAVIRIO.TreeView2.SelectedNode)) Then
				Dim tmpData As MMData = fDRAVIRIO.TreeView2.SelectedNode.Tag
				If (tmpData.ChapterNumber > -1) Then
					If Res = -1 Then
						MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
					Else
						
					End If
				Else
					If Res = -1 Then
						MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
					End If
				End If
			Else
				If Res = -1 Then
					MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
				End If
			End If
			
			fDRAVIRIO.PicDisplay.Refresh()
			
		ElseIf nTabCtlIndex = 5 And srchIndex = 2 Then 
			
			' This branch runs only when tab 5 is active and srchIndex is 2. AndAlso keeps the Tag
			' comparison from running when no node is selected.
			If Not IsNothing(fDRAVIRIO.TvwMMSearch.SelectedNode) AndAlso fDRAVIRIO.TvwMMSearch.SelectedNode.Tag <> "" Then
				
				If Res = -1 Then
					MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
				Else
					
					
				End If
				
			Else
				If Res = -1 Then
					MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
				End If
			End If
			
			fDRAVIRIO.PicDisplay.Refresh()
			
		ElseIf nTabCtlIndex = 6 Then 
			If Not (IsNothing(fDRAVIRIO.TreeView6.SelectedNode)) Then
				Dim tmpData As MMData = fDRAVIRIO.TreeView6.SelectedNode.Tag
				If (tmpData.ChapterNumber > -1) Then
					If Res = -1 Then
						MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
					Else
						
						
					End If
				Else
					
					If Res = -1 Then
						MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
					End If
				End If
			Else
				If Res = -1 Then
					MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
				End If
			End If
			
			fDRAVIRIO.PicDisplay.Refresh()
			
			
		End If
		
		' Focus goes back to the dialog after any message box, so later key presses reach it.
		Me.Select()

	End Sub

	Private Sub CmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
		
		Dim Res As Integer
		Dim iFind As Short
		Dim lNoOfCharacters As Integer
		Dim lSrchOptions As System.Windows.Forms.RichTextBoxFinds
		
		
		strSearchstring = Text1.Text
		
		lSrchOptions = lSrchOptions Or System.Windows.Forms.RichTextBoxFinds.None
		iFind = 0
		
		If Check10.CheckState Then
			iFind = iFind + 1
			lSrchOptions = System.Windows.Forms.RichTextBoxFinds.MatchCase
		End If
		If Check11.CheckState Then
			iFind = iFind + 2
			lSrchOptions = System.Windows.Forms.RichTextBoxFinds.WholeWord
		End If
		If Check12.CheckState Then
			iFind = iFind + 4
		End If
		
		If nTabCtlIndex = 1 Then 
			' The start value of -1 is what separates a fresh search from the one CmdNext
			' continues with intFirst.
			If Not FindString(strSearchstring, -1, iFind) Then
				MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
			End If
		ElseIf nTabCtlIndex = 2 Then 
			If Not (IsNothing(fDRAVIRIO.TreeView2.SelectedNode)) Then
				Dim tmpData As MMData = fDRAVIRIO.TreeView2.SelectedNode.Tag
				If (tmpData.ChapterNumber > -1) Then
					If Res = -1 Then
						MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
					Else
						
					End If
				Else
					If Res = -1 Then
						MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
					End If
				End If
			Else
				If Res = -1 Then
					MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
				End If
			End If
			
			fDRAVIRIO.PicDisplay.Refresh()
			
		ElseIf nTabCtlIndex = 5 And srchIndex = 2 Then 
			
			If Not IsNothing(fDRAVIRIO.TvwMMSearch.SelectedNode) AndAlso fDRAVIRIO.TvwMMSearch.SelectedNode.Tag <> "" Then
				
				If Res = -1 Then
					MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
				Else
					
				End If
			Else
				If Res = -1 Then
					MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
				End If
			End If
			
			fDRAVIRIO.PicDisplay.Refresh()
			
		ElseIf nTabCtlIndex = 6 Then 
			If Not (IsNothing(fDRAVIRIO.TreeView6.SelectedNode)) Then
				Dim tmpData As MMData = fDRAVIRIO.TreeView6.SelectedNode.Tag
				If (tmpData.ChapterNumber > -1) Then
					If Res = -1 Then
						MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
					Else
						
					End If
				Else
					
					If Res = -1 Then
						MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
					End If
				End If
			Else
				If Res = -1 Then
					MsgBox(LocGetStr(ELocGuruStringID.Hardcode102_str), MsgBoxStyle.OkOnly)
				End If
			End If
		End If
		Me.Select()
		' After the first search, Enter triggers CmdNext, so pressing Enter repeatedly keeps
		' searching with the same term. Text1_TextChanged switches Enter back to CmdOK on any
		' edit.
		Me.AcceptButton = Me.CmdNext

	End Sub

	Private Sub FrmFind_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' If any line below raises an error, it is skipped and the remaining lines still run.
		On Error Resume Next

		' Only a non-empty saved term replaces the box contents. The whole text is then selected
		' so typing overwrites it.
		If Not IsNothing(strSearchstring) And Len(strSearchstring) > 0 Then Text1.Text = strSearchstring
		Text1.Focus()
		Text1.SelectionStart = 0
		Text1.SelectionLength = Len(Text1.Text)
		' This check must come after the assignment above. Writing Text1.Text fires
		' Text1_TextChanged, which sets CmdOK, and this check then restores CmdNext when a term is
		' present.
		If Text1.Text.Length = 0 Then
			Me.AcceptButton = Me.CmdOK
		Else
			Me.AcceptButton = Me.CmdNext
        End If

	End Sub

	Private Sub FrmFind_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim retVal As Double
		
		Select Case KeyCode
			Case System.Windows.Forms.Keys.F1
				' Chr(34) quotes the help file path so a path with spaces stays one argument to
				' hh.exe. With Wait set to False, Shell returns at once with the process ID.
				retVal = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus, False, -1)
				KeyCode = 0
		End Select
		
	End Sub

	Private Sub Text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
		' Any edit makes Enter start a new search from CmdOK instead of continuing with CmdNext.
		Me.AcceptButton = Me.CmdOK

	End Sub
	
    Private Sub FrmFind_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form is passed to modMain.SetLocalText when it loads, before it is first shown.
        modMain.SetLocalText(Me)
    End Sub
End Class
