Imports System.IO

Public Class fAEDNotes
	Friend lSymp As Symptom
	' ======================================================
	' Form for the Add, Edit, Delete rubric notes feature
	' 
	' Version:  2.00
	' Date: 22/11/2021
	' ======================================================
	Dim nChap As Integer
	Private Sub FAEDNotes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		SetLocalText(Me)
		If Not IsNothing(lSymp) Then
			Dim Rp As RepNotes
			Text = lSymp.strRubric
			' Chapter is the ordinal reference divided by a million, e.g. 12003456 \ 1000000 = 12,
			' which selects file SYN00012.brn.
			nChap = lSymp.lOrdRef \ 1000000
			'--- Find the notes for that rubric if present
			If aRNList.Count = 0 Then LoadRepNotes(nChap)
			For Each RB As RepNotes In aRNList
				Rp = RB
				If Rp.nRubNumber = lSymp.lOrdRef Then
					RichTextBox1.AppendText(Rp.sNotes)
					Exit For
				End If
			Next
		End If
	End Sub

	Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
		' -----------------------------------------------------------------------------
		' Save button has been pressed - write the modified data
		' Added v1.2 - amend one rubric note, save it all away
		' -----------------------------------------------------------------------------
		Dim fFound As Boolean = False
		Dim lTemp As New RepNotes

		For n As Integer = 0 To aRNList.Count - 1
			Dim m As RepNotes = aRNList(n)
			If m.nRubNumber = lSymp.lOrdRef Then
				lTemp.nRubNumber = lSymp.lOrdRef
				lTemp.sNotes = RichTextBox1.Text
				aRNList(n) = lTemp
				fFound = True
				Exit For
			End If
		Next
		If Not fFound Then
			lTemp.nRubNumber = lSymp.lOrdRef
			lTemp.sNotes = RichTextBox1.Text
			aRNList.Add(lTemp)
		End If
		'--- Write the modified buffer to the disk
		WriteRepNotes(nChap)
		Me.Close()
	End Sub

	Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
		'--- delete this rubric
		WriteRepNotes(nChap, lSymp.lOrdRef)
		Me.Close()
	End Sub

	Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
		Me.Close()
	End Sub
	Public Sub WriteRepNotes(nChap As Integer, Optional nRubricNumber As Long = -1)
		' -----------------------------------------------------------------------------------
		' Replace the Repertory notes on disk with the amended array for that chapter
		' The new array elements have already been applied in the calling function
		' -----------------------------------------------------------------------------------
		Dim RN As RepNotes
		' With an empty list nothing is written and the file on disk is left as it was.
		If aRNList.Count > 0 Then
			aRNList.Sort(New ClsCompare.RepNotesSort)
			' FileMode.Create truncates the file, so the whole chapter is rewritten.
			Dim FsRN As New FileStream(sAppPath & "Data\Notes\" & "SYN" & Format(nChap, "00000") & ".brn", FileMode.Create)
			Dim fs As New BinaryWriter(FsRN, fEncU)
			For Each RB As RepNotes In aRNList
				RN = RB
				' Records numbered nRubricNumber are left out; with the default -1 every other
				' record is written.
				If RN.nRubNumber <> nRubricNumber Then
					fs.Write(RN.nRubNumber)
					fs.Write(RN.sNotes)
				End If
			Next
			fs.Close()
			FsRN.Close()
			'--- Now reload the new arrangement into the array into the arraytable
			If nRubricNumber > -1 Then LoadRepNotes(nChap)
		End If
	End Sub
	Private Sub Menu_Paste()
		'--- Paste data from the clipboard into the Text box
		If Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then RichTextBox1.Paste()
	End Sub

	Private Sub RichTextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles RichTextBox1.KeyDown
		If (Control.ModifierKeys = Keys.Control) And e.KeyCode = Keys.V Then
		End If

	End Sub

End Class
