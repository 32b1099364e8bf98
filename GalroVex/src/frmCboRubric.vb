Option Compare Text
Option Strict Off
Option Explicit On
Partial Friend Class FrmCboRubric
	Inherits System.Windows.Forms.Form
	
	' frmcborubric.frm
	' rubric combination is the mechanism that DRAVIRIO Vision uses to combine
	' rubrics to form results.
	' assumptions:
	' when a form is loaded, it uses globally defined variables from the global menu
	' to set the defaults on this form. starting assumptions are:
	' gbooks = 0    ' determines book handling
	'                 '   0 = only ::current remedies::
	'                 '   1 = current book only
	'                 '   2 = allbooks
	' gRemedies = 0 ' determines includes for remedies
	'                 '  0 = all remedies, 1=current rubric only
	' tempdegrees = 0 ' determine degrees for rubric, 0=1,1=high,2=low
	Friend strRubric As String 'the rubric to calculate with
	Friend nGrade As Short 'degrees are high, low, or 1
	
	
	Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
		strRubric = ""
		DialogResult = DialogResult.Cancel
		Me.Hide()
	End Sub
	
	Private Sub CmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
		strRubric = TxtRubric.Text
		
		If OptGrade1.Checked Then
			nGrade = 0
		ElseIf OptHigh.Checked Then 
			nGrade = 1
		Else
			nGrade = 2
		End If
		
		'let's write directly to the INI file.
		
		SaveSettings()
		
		' Ends ShowDialog as Windows does: under Mono a dialog that only hides leaves the other windows disabled.
		DialogResult = DialogResult.OK
		Me.Hide()
	End Sub
	
	Private Sub FrmCboRubric_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim r As Double
		
		' 112 is the F1 key. Window style 3 opens the help maximized and focused.
		If KeyCode = 112 Then
			r = Shell("hh.exe " & Chr(34) & sAppHelpFile & Chr(34), 3)
			KeyCode = 0
		End If
	End Sub
	
	Private Sub FrmCboRubric_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		SetLocalText(Me)
		
		lpReturnstring = GetStringValue("Combining", "Remedies", "0")
		
		' Any stored value that does not match "0" selects common remedies only.
		If Mid(lpReturnstring, 1, valid) = "0" Then
			OptAllRemedy.Checked = True
		Else
			OptCommRemedy.Checked = True
		End If
		
		lpReturnstring = GetStringValue("Combining", "Grades", "0")
		
		' Anything other than "0" or "1", such as an empty value, falls to lowest grade.
		If Mid(lpReturnstring, 1, valid) = "0" Then
			OptGrade1.Checked = True
		ElseIf Mid(lpReturnstring, 1, valid) = "1" Then 
			OptHigh.Checked = True
		Else
			OptLow.Checked = True
		End If
		
		lpReturnstring = GetStringValue("Combining", "Books", "0")
		
		If Mid(lpReturnstring, 1, valid) = "0" Then
			OptCurrent.Checked = True
		ElseIf Mid(lpReturnstring, 1, valid) = "1" Then 
			OptRepertory.Checked = True
		Else
			OptAll.Checked = True
		End If
		
		' Centres on the primary screen. For example, a 1920-wide screen and a 330-wide form give
		' X = 795.
		Me.SetBounds((Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2, (Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
		
	End Sub
	
	Private Sub FrmCboRubric_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
		Using fnt As New System.Drawing.Font("Tahoma", 10), brs As New SolidBrush(Color.Black)
			eventArgs.Graphics.DrawString(LocGetStr(ELocGuruStringID.HardCode37_str), fnt, brs, 3, 1)
		End Using
	End Sub
	
	''' <summary>
	''' Settings are saved again on close, so option changes are kept even after Cancel. Hide does
	''' not raise this event, so this runs only when the form itself is closed.
	''' </summary>
	Private Sub FrmCboRubric_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		SaveSettings()
	End Sub
	
	''' <summary>
	''' These codes must match the ones Load reads: Remedies 0 = all, 1 = common only. Grades 0 =
	''' all 1, 1 = highest, 2 = lowest. Books 0 = displayed, 1 = current book, 2 = all books.
	''' </summary>
	Private Sub SaveSettings()
		If OptAllRemedy.Checked Then
			WriteSettingsFile("Combining", "Remedies", "0")
		Else
			WriteSettingsFile("Combining", "Remedies", "1")
		End If
		
		If OptGrade1.Checked Then
			WriteSettingsFile("Combining", "Grades", "0")
		ElseIf OptHigh.Checked Then 
			WriteSettingsFile("Combining", "Grades", "1")
		Else
			WriteSettingsFile("Combining", "Grades", "2")
		End If
		
		If OptCurrent.Checked Then
			WriteSettingsFile("Combining", "Books", "0")
		ElseIf OptRepertory.Checked Then 
			WriteSettingsFile("Combining", "Books", "1")
		Else
			WriteSettingsFile("Combining", "Books", "2")
		End If
	End Sub
End Class
