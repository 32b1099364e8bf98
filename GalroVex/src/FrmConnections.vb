' Keeps a shared list of connection words and lets the user pick words from it for one rubric,
' then stores the pick in that rubric's acConnections record. Load fills the left list from
' aConnWords and the right list from the record whose nIndex matches, read for nConnChapter.
' Double-clicks or the add and remove buttons move words between the lists and re-enable Connect.
' Connect copies the right list into the record, then writes and rereads the connections for
' nLoadedChapter. Add, Edit and Save change aConnWords through the edit frame; Delete and Save
' rebuild the left list, persist it with SaveConnWords, then call LoadConnWords.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class FrmConnections
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Load matches this against acConnections(n).nIndex to find the rubric's record, so it must be
	''' set before the form loads.
	''' </summary>
	Friend nIndex As Integer
	''' <summary>
	''' Load reads this chapter, while Connect writes and rereads nLoadedChapter.
	''' </summary>
	Friend nConnChapter As Integer
	''' <summary>
	''' Each Connect copies this into the record's strRubric.
	''' </summary>
	Friend sRubric As String
	''' <summary>
	''' Add sets this to True and Edit sets it to False; Save uses it to choose between appending a
	''' word and overwriting aConnWords(nInd).
	''' </summary>
	Dim bAdding As Boolean
	''' <summary>
	''' Edit sets this to the edited word's position in aConnWords and Save reads it. Delete
	''' declares a local with the same name, so Delete leaves this field unchanged.
	''' </summary>
	Dim nInd As Short
	
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	
	Private Sub CmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdAdd.Click
		
		bAdding = True
		' If Save runs with the box still empty, aConnWords is unchanged and the frame is only
		' hidden.
		TxtConnection.Text = ""
		FraConn.Visible = True
		
	End Sub
	
	Private Sub CmdAddlst_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdAddlst.Click
		
		' Reuses the double-click handler, so the button applies the same limit and duplicate
		' check.
		LstConnections_DoubleClick(LstConnections, New System.EventArgs())
		
	End Sub
	
	Private Sub CmdConnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdConnect.Click
		
		Dim n As Short
		Dim i As Short
		Dim bExist As Boolean
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		For n = 0 To acConnections.GetUpperBound(0)
			' The rubric's record is the one with its nIndex, as Load finds it.
			If acConnections(n).nIndex = nIndex Then
				bExist = True
				Exit For
			End If
		Next n
		
		' When no record matches, a slot is chosen. An empty array gives 0. If the last record's
		' rubric has no Chr(0), a new slot is appended; with upper bound 3, n becomes 4. Otherwise
		' the last record is reused.
		If Not bExist Then
			If acConnections.GetUpperBound(0) < 0 Then
				n = 0
			Else
				If InStr(acConnections(acConnections.GetUpperBound(0)).strRubric, Chr(0), CompareMethod.Text) = 0 Then
					n = acConnections.GetUpperBound(0) + 1
				Else 
					n = acConnections.GetUpperBound(0)
				End If
			End If
			
			ReDim Preserve acConnections(n)
			acConnections(n).Initialize()

			acConnections(n).nIndex = nIndex
		End If
		acConnections(n).strRubric = sRubric
		
		' All eleven slots are blanked first, so words removed since the last Connect do not
		' remain.
		For i = 0 To 10
			acConnections(n).sConnection(i) = ""
		Next i
		
		' Copies at most eleven words; the loop exits when i reaches 11.
		For i = 0 To LstSelConnections.Items.Count - 1
			If i > 10 Then Exit For
			acConnections(n).sConnection(i) = LstSelConnections.Items.Item(i)
		Next i
		
		' Writing and then reading back keeps acConnections in step with the stored data.
		StreamWriteConnections(nLoadedChapter)
		StreamReadConnections(nLoadedChapter)
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
		
		' Connect stays disabled until a list change enables it again.
		CmdConnect.Enabled = False
	End Sub
	
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDelete.Click
		
		Dim nInd As Short
		
		If LstConnections.SelectedIndex > -1 Then
			If MsgBox(LocGetStr(ELocGuruStringID.Hardcode77_str) &  " " & LstConnections.Items(LstConnections.SelectedIndex) & "?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
				
				' The lookup is by value, so the first equal entry is the one removed.
				nInd = aConnWords.IndexOf(LstConnections.Items(LstConnections.SelectedIndex))
				If nInd > -1 Then
					aConnWords.RemoveAt(nInd)
					
					LstConnections.Items.Clear()
					
					For nInd = 0 To aConnWords.Count - 1
						If VB.Len(aConnWords(nInd)) > 0 Then LstConnections.Items.Add(aConnWords(nInd))
					Next nInd
				End If
				
				' SaveConnWords writes the contents of LstConnections, so the list is rebuilt
				' first. Save and reload run even when the word was not found.
				SaveConnWords()
				
				LoadConnWords()
			End If
		End If
		
	End Sub
	
	Private Sub CmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdEdit.Click
		
		Dim i As Short
		
		If LstConnections.SelectedIndex <> -1 Then
			nInd = -1
			For i = 0 To aConnWords.Count - 1
				' The comparison follows Option Compare Text, so case differences are ignored.
				If LstConnections.Items.Item(LstConnections.SelectedIndex) = aConnWords(i) Then
					nInd = i
					Exit For
				End If
			Next 
			If nInd > -1 Then
				bAdding = False
				TxtConnection.Text = aConnWords(nInd)
				FraConn.Visible = True
			End If
		End If
		
	End Sub
	
	Private Sub CmdRemlst_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdRemlst.Click
		
		LstSelConnections_DoubleClick(LstSelConnections, New System.EventArgs())
		
	End Sub
	
	Private Sub CmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSave.Click

        Dim i As Short

        If TxtConnection.Text.Length > 0 Then
            If bAdding Then
                ' A new word is sorted into place. An edited word keeps its position and is not
                ' re-sorted.
                aConnWords.Add(TxtConnection.Text)
                aConnWords.Sort()
            Else
                aConnWords(nInd) = TxtConnection.Text
            End If

            LstConnections.Items.Clear()

            For i = 0 To aConnWords.Count - 1
                If VB.Len(aConnWords(i)) > 0 Then LstConnections.Items.Add(aConnWords(i))
            Next

            SaveConnWords()
            LoadConnWords()

        End If

        ' The mode is reset and the frame hidden even when nothing was saved.
        bAdding = False
        FraConn.Visible = False

    End Sub

	
	Private Sub FrmConnections_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		
		Dim nRet As Double
		
		
		Select Case KeyCode
			Case System.Windows.Forms.Keys.F1
				' Opens the help file maximized in hh.exe; the return value is not used.
				nRet = VB.Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), AppWinStyle.MaximizedFocus)
				KeyCode = 0
		End Select
		
	End Sub
	
	Private Sub FrmConnections_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim n As Short
		Dim i As Short
		Dim ex As Boolean
		Dim strTmp As String
		
		SetLocalText(Me)
		CmdConnect.Enabled = False
		
		For n = 0 To aConnWords.Count - 1
			If VB.Len(aConnWords(n)) > 0 Then LstConnections.Items.Add(aConnWords(n))
		Next n
		
		' The record table for nConnChapter must be read before it is searched.
		StreamReadConnections(nConnChapter)
		
		For n = 0 To acConnections.GetUpperBound(0)
			If acConnections(n).nIndex = nIndex Then
				For i = 0 To 10
					' Each slot is cut at its first Chr(0), or trimmed if it has none. For
					' example, "cause" & Chr(0) & "xx" becomes "cause". Empty results and words
					' already listed are skipped.
					If InStr(acConnections(n).sConnection(i), Chr(0), CompareMethod.Text) > 0 Then
						strTmp = Mid(acConnections(n).sConnection(i), 1, InStr(acConnections(n).sConnection(i), Chr(0), CompareMethod.Text) - 1)
					Else 
						strTmp = acConnections(n).sConnection(i).Trim
					End If
					If VB.Len(strTmp) > 0 Then
						ex = False
						For j As Short = 0 To LstSelConnections.Items.Count - 1
							If LstSelConnections.Items(j) = strTmp Then
								ex = True
								Exit For
							End If
						Next 
						If Not ex Then
							If VB.Len(strTmp) > 0 Then LstSelConnections.Items.Add(strTmp)
						End If
					End If
				Next i
				
				' Exits at the first matching record, so the cursor line below runs only when no
				' record matches.
				Exit Sub
			End If
		Next n
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
		
	End Sub
	
	Private Sub FrmConnections_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
		
		Dim strTmp As String
		
		' The shared fFont is recreated on every paint; bBr is a shared brush.
		fFont = New System.Drawing.Font("Arial", 8)
		
		strTmp = LocGetStr(ELocGuruStringID.HardCode45_str)

        ' Draws the two list captions at fixed positions above the lists.
        eventArgs.Graphics.DrawString(strTmp, fFont, bBr, 10, 10)

        strTmp = LocGetStr(ELocGuruStringID.HardCode46_str)


        eventArgs.Graphics.DrawString(strTmp, fFont, bBr, 150, 10)

	End Sub
	
	Private Sub LstConnections_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstConnections.DoubleClick
		
		Dim n As Short
		Dim i As Short
		Dim bExist As Boolean
		
		' Every selected left-list word not already in the right list is added, unless the right
		' list already holds 10.
		If LstSelConnections.Items.Count >= 10 Then
			MsgBox(LocGetStr(ELocGuruStringID.HardCode47_str), MsgBoxStyle.OkOnly)
		Else
			For n = 0 To LstConnections.Items.Count - 1
				If LstConnections.GetSelected(n) Then
					bExist = False
					For i = 0 To LstSelConnections.Items.Count - 1
						If LstSelConnections.Items.Item(i) = LstConnections.Items.Item(n) Then
							bExist = True
							Exit For
						End If
					Next i
					If Not bExist Then LstSelConnections.Items.Add(LstConnections.Items.Item(n))
				End If
			Next n
		End If
		
		' Connect is enabled even when the limit message was shown.
		CmdConnect.Enabled = True
		
	End Sub
	
	Private Sub LstSelConnections_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstSelConnections.DoubleClick
		
		Dim i As Short
		
		If LstSelConnections.SelectedIndex = -1 Then Exit Sub
		
		' Deselects the word in the left list, so a later Add does not bring it straight back.
		For i = 0 To LstConnections.Items.Count - 1
			If LstConnections.Items.Item(i) = LstSelConnections.Items.Item(LstSelConnections.SelectedIndex) Then
				LstConnections.SetSelected(i, False)
			End If
		Next i
		
		LstSelConnections.Items.RemoveAt(LstSelConnections.SelectedIndex)
		
		CmdConnect.Enabled = True
		
	End Sub
	
	Private Sub SaveConnWords()
		Dim strTmp As String
		Dim i As Short
		' Deleting the file first means OpenOrCreate starts it empty.
		If System.IO.File.Exists(sAppPath & "Connections.dta") Then System.IO.File.Delete(sAppPath & "Connections.dta")
		Dim fFS As New System.IO.FileStream(sAppPath & "Connections.dta", System.IO.FileMode.OpenOrCreate)
		Dim BR As New System.IO.BinaryWriter(fFS, fEncU)
		
		For i = 0 To LstConnections.Items.Count - 1
			' Each word is padded to a fixed record of 40 characters; for example, "cause" gets 35
			' spaces.
			strTmp = LstConnections.Items(i) & Space(40 - LstConnections.Items(i).length)
			BR.Write(strTmp.ToCharArray(), 0, 40)
		Next 
		
		BR.Close()
		fFS.Close()
	End Sub
End Class
