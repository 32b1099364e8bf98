' Runs a find dialog over the rich text box held in rtb. Find collects every match position into
' lstLocations, paints each match white on royal blue and selects the first one. Next then steps
' round that list without searching the text again. The match positions, the search word in
' strSearchstring and sFindWord all live outside this form, so highlights can still be cleared
' when the form loads or before the next search. A search runs only when nTabCtlIndex is 2 or 6,
' or 5 with srchIndex 2, and every branch under those cases runs the same find whatever node is
' selected.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class FrmMMFind
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The box being searched and painted; it must be assigned before any button or the Load
	''' handler runs.
	''' </summary>
	Friend rtb As RichTextBoxEx

	''' <summary>
	''' Index into lstLocations of the match now selected. -1 means there is no match list, and each
	''' successful FindAll sets it to 0.
	''' </summary>
	Private ListMarker As Integer = -1
	Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
		' Closed, not only hidden: Mono enables the windows that ShowDialog disabled again only
		' when the dialog closes.
		ClearHighlights()
		Me.Close()


	End Sub

	''' <summary>
	''' Restores the box's default colours over each stored match, sizing each range by the length
	''' of strSearchstring, so it must run before that word is replaced. Any colouring those ranges
	''' had before the search is lost.
	''' </summary>
	Private Sub ClearHighlights()
		If Not (IsNothing(lstLocations)) Then
			For Each n As Integer In lstLocations
				rtb.Select(n, strSearchstring.Length)
				rtb.SelectionBackColor = rtb.BackColor
				rtb.SelectionColor = rtb.ForeColor
			Next
		End If
	End Sub

    Private Sub CmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
        ' Runs while strSearchstring still holds the previous word, whose length matches the
        ' stored highlights.
        ClearHighlights()
        strSearchstring = Text1.Text

        Dim nFound As Integer
        ' For any other tab value nothing is searched and no message appears. FindAll returns -1
        ' when it fails, which is reported the same as no items found.
        If nTabCtlIndex = 2 Then
            If Not IsNothing(fDRAVIRIO.TreeView2.SelectedNode) Then
                If CType(fDRAVIRIO.TreeView2.SelectedNode.Tag, MMData).ChapterNumber > -1 Then
                    nFound = FindAll(strSearchstring)
                    If nFound > 0 Then
                        rtb.ScrollToCaret()
                    Else
                        MsgBox(GetLocalString("No items found"))

                    End If
                Else
                    nFound = FindAll(strSearchstring)
                    If nFound > 0 Then
                        rtb.ScrollToCaret()
                    Else
                        MsgBox(GetLocalString("No items found"))
                    End If
                End If
            Else
                nFound = FindAll(strSearchstring)
                If nFound > 0 Then
                    rtb.ScrollToCaret()
                Else
                    MsgBox(GetLocalString("No items found"))
                End If
            End If
            fDRAVIRIO.PicDisplay.Refresh()
        ElseIf nTabCtlIndex = 5 And srchIndex = 2 Then
            If fDRAVIRIO.TvwMMSearch.SelectedNode.Tag <> "" Then
                nFound = FindAll(strSearchstring)
                If nFound > 0 Then
                    rtb.ScrollToCaret()
                Else
                    MsgBox(GetLocalString("No items found"))
                End If
            Else
                nFound = FindAll(strSearchstring)
                If nFound > 0 Then
                    rtb.ScrollToCaret()
                Else
                    MsgBox(GetLocalString("No items found"))
                End If
            End If
            fDRAVIRIO.PicDisplay.Refresh()
        ElseIf nTabCtlIndex = 6 Then
            If Not IsNothing(fDRAVIRIO.TreeView6.SelectedNode) Then
                If CType(fDRAVIRIO.TreeView6.SelectedNode.Tag, MMData).ChapterNumber > -1 Then
                    nFound = FindAll(strSearchstring)
                    If nFound > 0 Then
                        rtb.ScrollToCaret()
                    Else
                        MsgBox(GetLocalString("No items found"))

                    End If
                Else
                    nFound = FindAll(strSearchstring)
                    If nFound > 0 Then
                        rtb.ScrollToCaret()
                    Else
                        MsgBox(GetLocalString("No items found"))

                    End If
                End If
            Else
                nFound = FindAll(strSearchstring)
                If nFound > 0 Then
                    rtb.ScrollToCaret()
                Else
                    MsgBox(GetLocalString("No items found"))

                End If
            End If
        End If
        ' After a first search, pressing Enter steps to the next match instead of searching again.
        Me.AcceptButton = CmdNext
	End Sub

	Private Sub CmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNext.Click
		' A changed search word needs a new list of positions, so it runs a full Find instead.
		If Not String.Equals(Text1.Text, strSearchstring) Then
			CmdOK_Click(CmdOK, EventArgs.Empty)
			Exit Sub
		End If
		' String.Equals above compares ordinally, ignoring Option Compare Text, so a change only
		' in letter case also forces a full Find.
		strSearchstring = Text1.Text


		Dim nFound As Integer

		If nTabCtlIndex = 2 Then
			If Not IsNothing(fDRAVIRIO.TreeView2.SelectedNode) Then
				If CType(fDRAVIRIO.TreeView2.SelectedNode.Tag, MMData).ChapterNumber > -1 Then
					' FindNext returns a text position, so 0 is a valid match and only -1 means
					' there is no list.
					nFound = FindNext(strSearchstring, ListMarker)
					If nFound > -1 Then
						rtb.ScrollToCaret()
					Else
						MsgBox(GetLocalString("No items found"))
					End If

				Else
					nFound = FindNext(strSearchstring, ListMarker)
					If nFound > -1 Then
						rtb.ScrollToCaret()
					Else
						MsgBox(GetLocalString("No items found"))
					End If


				End If
			Else
				nFound = FindNext(strSearchstring, ListMarker)
				If nFound > -1 Then
					rtb.ScrollToCaret()
				Else
					MsgBox(GetLocalString("No items found"))
				End If
			End If
			fDRAVIRIO.PicDisplay.Refresh()
		ElseIf nTabCtlIndex = 5 And srchIndex = 2 Then
			If fDRAVIRIO.TvwMMSearch.SelectedNode.Tag <> "" Then
				nFound = FindNext(strSearchstring, ListMarker)
				If nFound > -1 Then
					rtb.ScrollToCaret()
				Else
					MsgBox(GetLocalString("No items found"))
				End If
			Else
				nFound = FindNext(strSearchstring, ListMarker)
				If nFound > -1 Then
					rtb.ScrollToCaret()
				Else
					MsgBox(GetLocalString("No items found"))
				End If
			End If
			fDRAVIRIO.PicDisplay.Refresh()
		ElseIf nTabCtlIndex = 6 Then
			If Not IsNothing(fDRAVIRIO.TreeView6.SelectedNode) Then
				If CType(fDRAVIRIO.TreeView6.SelectedNode.Tag, MMData).ChapterNumber > -1 Then
					nFound = FindNext(strSearchstring, ListMarker)
					If nFound > -1 Then
						rtb.ScrollToCaret()
					Else
						MsgBox(GetLocalString("No items found"))

					End If
				Else
					nFound = FindNext(strSearchstring, ListMarker)
					If nFound > -1 Then
						rtb.ScrollToCaret()
					Else
						MsgBox(GetLocalString("No items found"))

					End If
				End If
			Else
				nFound = FindNext(strSearchstring, ListMarker)
				If nFound > -1 Then
					rtb.ScrollToCaret()
				Else
					MsgBox(GetLocalString("No items found"))

				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Does the same restore as ClearHighlights but sizes ranges by sFindWord, the word of the last
	''' FindAll, and swallows any exception.
	''' </summary>
	Private Sub ClearAll()

		Try
			If Not (IsNothing(lstLocations)) AndAlso lstLocations.Count > 0 Then
				For Each n As Integer In lstLocations
					rtb.Select(n, sFindWord.Length)
					rtb.SelectionBackColor = rtb.BackColor
					rtb.SelectionColor = rtb.ForeColor
				Next
			End If


		Catch
		End Try

	End Sub

	''' <summary>
	''' Returns the number of matches, 0 when there are none, or -1 when any step throws.
	''' </summary>
	Private Function FindAll(ByVal sWord As String, Optional ByVal nStart As Integer = 0) As Integer

		Try

			ClearAll()

			sFindWord = sWord
			Dim rtbFinds As RichTextBoxFinds = RichTextBoxFinds.None
			' With neither check box set, the search ignores case and also matches inside longer
			' words.
			If Check10.Checked Then
				rtbFinds = rtbFinds Or RichTextBoxFinds.MatchCase
			End If

			If Check11.Checked Then
				rtbFinds = rtbFinds Or RichTextBoxFinds.WholeWord
			End If

			Dim nPos As Integer = rtb.Find(sWord, nStart, rtbFinds)
			lstLocations = New List(Of Integer)
			Do While nPos > -1
				lstLocations.Add(nPos)
				rtb.Select(nPos, sWord.Length)
				rtb.SelectionBackColor = Color.RoyalBlue
				rtb.SelectionColor = Color.White
				' Searching again from nPos + 1 rather than past the match lets overlapping
				' matches count: "aa" in "aaa" is found at 0 and at 1.
				nPos = rtb.Find(sWord, nPos + 1, rtbFinds)


			Loop

			' Leaves the first match selected with ListMarker at 0, so the first Next moves to the
			' second match.
			If lstLocations.Count > 0 Then
				ListMarker = 0
				rtb.Select(lstLocations(0), sWord.Length)
			Else
				ListMarker = -1
				rtb.Select(0, 0)

			End If
			rtb.ScrollToCaret()
			Return lstLocations.Count

		Catch ex As Exception
			Return -1

		End Try

	End Function

	''' <summary>
	''' Does not search rtb again; it advances ListMarker and wraps to 0 past the end, so with three
	''' matches it visits 1, 2, 0, 1. Returns the position of the selected match, or -1 when no list
	''' exists.
	''' </summary>
	Private Function FindNext(ByVal searchword As String, ByVal marker As Integer) As Integer


		If Not IsNothing(lstLocations) AndAlso lstLocations.Count > 0 Then
			ListMarker += 1
			If ListMarker >= lstLocations.Count Then
				ListMarker = 0
			End If

			rtb.Select(lstLocations(ListMarker), searchword.Length)
			rtb.ScrollToCaret()
			Return lstLocations(ListMarker)

		End If
		Return -1
	End Function

	Private Sub FrmMMFind_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		On Error Resume Next
		' Refills the box with the last search word, then selects all of it so typing replaces it;
		' On Error Resume Next skips any failure in these steps.
		If Not (IsNothing(strSearchstring)) Then
			If strSearchstring.Length > 0 Then
				Text1.Text = strSearchstring
			End If
		End If
		Text1.Focus()
		Text1.SelectionStart = 0
		Text1.SelectionLength = Len(Text1.Text)

	End Sub
	Private Sub FrmMMFind_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode


		Select Case KeyCode
			Case System.Windows.Forms.Keys.F1
				' Opens sAppHelpFile in hh.exe, wrapped in quotes so that a path containing spaces
				' stays a single argument.
				Dim dummy As Double = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
				KeyCode = 0
		End Select

	End Sub

	Private Sub FrmMMFind_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		SetLocalText(Me)
		' Removes colours still painted at any positions left in lstLocations by an earlier
		' search.
		Call ClearAll()

	End Sub
End Class
