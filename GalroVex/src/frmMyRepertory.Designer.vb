Partial Class FrmMyRepertory
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents TxtGrade As System.Windows.Forms.TextBox
    Public WithEvents HsbGrade As System.Windows.Forms.HScrollBar
    Public WithEvents OptEntered As System.Windows.Forms.RadioButton
    Public WithEvents OptAlpha As System.Windows.Forms.RadioButton
    Public WithEvents FraOrder As System.Windows.Forms.GroupBox
    Public WithEvents CmdDelete As System.Windows.Forms.Button
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdSave As System.Windows.Forms.Button
    Public WithEvents CmdAddlst As System.Windows.Forms.Button
    Public WithEvents CmdRemlst As System.Windows.Forms.Button
    Public WithEvents LstSelRemedy As System.Windows.Forms.ListBox
    Public WithEvents LstRemedy As System.Windows.Forms.ListBox
    Public WithEvents TxtRubric As System.Windows.Forms.TextBox
    Public WithEvents LstSelGrades As System.Windows.Forms.ListBox
    Public WithEvents Button1 As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TxtGrade = New System.Windows.Forms.TextBox()
        Me.HsbGrade = New System.Windows.Forms.HScrollBar()
        Me.FraOrder = New System.Windows.Forms.GroupBox()
        Me.OptEntered = New System.Windows.Forms.RadioButton()
        Me.OptAlpha = New System.Windows.Forms.RadioButton()
        Me.CmdDelete = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdSave = New System.Windows.Forms.Button()
        Me.CmdAddlst = New System.Windows.Forms.Button()
        Me.CmdRemlst = New System.Windows.Forms.Button()
        Me.LstSelRemedy = New System.Windows.Forms.ListBox()
        Me.LstRemedy = New System.Windows.Forms.ListBox()
        Me.TxtRubric = New System.Windows.Forms.TextBox()
        Me.LstSelGrades = New System.Windows.Forms.ListBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.FraOrder.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtGrade
        '
        Me.TxtGrade.AcceptsReturn = True
        Me.TxtGrade.AutoSize = False
        Me.TxtGrade.BackColor = System.Drawing.SystemColors.Window
        Me.TxtGrade.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtGrade.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtGrade.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtGrade.Location = New System.Drawing.Point(280, 64)
        Me.TxtGrade.MaxLength = 0
        Me.TxtGrade.Name = "txtGrade"
        Me.TxtGrade.ReadOnly = True
        Me.TxtGrade.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtGrade.Size = New System.Drawing.Size(72, 20)
        Me.TxtGrade.TabIndex = 12
        Me.TxtGrade.Text = ""
        Me.TxtGrade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'hsbGrade
        '
        Me.HsbGrade.Cursor = System.Windows.Forms.Cursors.Default
        Me.HsbGrade.LargeChange = 1
        Me.HsbGrade.Location = New System.Drawing.Point(264, 64)
        Me.HsbGrade.Maximum = 5
        Me.HsbGrade.Minimum = 1
        Me.HsbGrade.Name = "hsbGrade"
        Me.HsbGrade.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HsbGrade.Size = New System.Drawing.Size(104, 20)
        Me.HsbGrade.TabIndex = 11
        Me.HsbGrade.TabStop = True
        Me.HsbGrade.Value = 1
        '
        'fraOrder
        '
        Me.FraOrder.BackColor = System.Drawing.SystemColors.Control
        Me.FraOrder.Controls.Add(Me.OptEntered)
        Me.FraOrder.Controls.Add(Me.OptAlpha)
        Me.FraOrder.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraOrder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraOrder.Location = New System.Drawing.Point(264, 88)
        Me.FraOrder.Name = "fraOrder"
        Me.FraOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraOrder.Size = New System.Drawing.Size(104, 65)
        Me.FraOrder.TabIndex = 8
        Me.FraOrder.TabStop = False
        Me.FraOrder.Text = "Order"
        '
        'optEntered
        '
        Me.OptEntered.BackColor = System.Drawing.SystemColors.Control
        Me.OptEntered.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptEntered.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptEntered.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptEntered.Location = New System.Drawing.Point(8, 40)
        Me.OptEntered.Name = "optEntered"
        Me.OptEntered.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptEntered.Size = New System.Drawing.Size(88, 18)
        Me.OptEntered.TabIndex = 10
        Me.OptEntered.TabStop = True
        Me.OptEntered.Text = "Append"
        '
        'optAlpha
        '
        Me.OptAlpha.BackColor = System.Drawing.SystemColors.Control
        Me.OptAlpha.Checked = True
        Me.OptAlpha.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAlpha.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptAlpha.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAlpha.Location = New System.Drawing.Point(8, 16)
        Me.OptAlpha.Name = "optAlpha"
        Me.OptAlpha.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAlpha.Size = New System.Drawing.Size(88, 18)
        Me.OptAlpha.TabIndex = 9
        Me.OptAlpha.TabStop = True
        Me.OptAlpha.Text = "Alphabetic"
        '
        'cmdDelete
        '
        Me.CmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.CmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdDelete.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdDelete.Location = New System.Drawing.Point(264, 212)
        Me.CmdDelete.Name = "cmdDelete"
        Me.CmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdDelete.Size = New System.Drawing.Size(104, 25)
        Me.CmdDelete.TabIndex = 7
        Me.CmdDelete.Text = "&Delete"
        '
        'cmdCancel
        '
        Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCancel.Location = New System.Drawing.Point(264, 238)
        Me.CmdCancel.Name = "cmdCancel"
        Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCancel.Size = New System.Drawing.Size(104, 25)
        Me.CmdCancel.TabIndex = 6
        Me.CmdCancel.Text = "Cancel"
        '
        'cmdSave
        '
        Me.CmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSave.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSave.Location = New System.Drawing.Point(264, 186)
        Me.CmdSave.Name = "cmdSave"
        Me.CmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSave.Size = New System.Drawing.Size(104, 25)
        Me.CmdSave.TabIndex = 5
        Me.CmdSave.Text = "&Save"
        '
        'cmdAddlst
        '
        Me.CmdAddlst.BackColor = System.Drawing.SystemColors.Control
        Me.CmdAddlst.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdAddlst.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAddlst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdAddlst.Location = New System.Drawing.Point(125, 120)
        Me.CmdAddlst.Name = "cmdAddlst"
        Me.CmdAddlst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdAddlst.Size = New System.Drawing.Size(17, 17)
        Me.CmdAddlst.TabIndex = 4
        Me.CmdAddlst.Text = ">"
        '
        'cmdRemlst
        '
        Me.CmdRemlst.BackColor = System.Drawing.SystemColors.Control
        Me.CmdRemlst.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdRemlst.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdRemlst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdRemlst.Location = New System.Drawing.Point(125, 152)
        Me.CmdRemlst.Name = "cmdRemlst"
        Me.CmdRemlst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdRemlst.Size = New System.Drawing.Size(17, 17)
        Me.CmdRemlst.TabIndex = 3
        Me.CmdRemlst.Text = "<"
        '
        'lstSelRemedy
        '
        Me.LstSelRemedy.BackColor = System.Drawing.SystemColors.Window
        Me.LstSelRemedy.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstSelRemedy.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstSelRemedy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstSelRemedy.ItemHeight = 14
        Me.LstSelRemedy.Location = New System.Drawing.Point(160, 64)
        Me.LstSelRemedy.Name = "lstSelRemedy"
        Me.LstSelRemedy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstSelRemedy.Size = New System.Drawing.Size(97, 200)
        Me.LstSelRemedy.TabIndex = 2
        '
        'lstRemedy
        '
        Me.LstRemedy.BackColor = System.Drawing.SystemColors.Window
        Me.LstRemedy.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstRemedy.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstRemedy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstRemedy.ItemHeight = 14
        Me.LstRemedy.Location = New System.Drawing.Point(8, 64)
        Me.LstRemedy.Name = "lstRemedy"
        Me.LstRemedy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstRemedy.Size = New System.Drawing.Size(113, 200)
        Me.LstRemedy.TabIndex = 1
        '
        'txtRubric
        '
        Me.TxtRubric.AcceptsReturn = True
        Me.TxtRubric.AutoSize = False
        Me.TxtRubric.BackColor = System.Drawing.SystemColors.Window
        Me.TxtRubric.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtRubric.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtRubric.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtRubric.Location = New System.Drawing.Point(8, 24)
        Me.TxtRubric.MaxLength = 0
        Me.TxtRubric.Name = "txtRubric"
        Me.TxtRubric.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtRubric.Size = New System.Drawing.Size(360, 19)
        Me.TxtRubric.TabIndex = 0
        Me.TxtRubric.Text = "Rubric"
        '
        'lstSelGrades
        '
        Me.LstSelGrades.BackColor = System.Drawing.SystemColors.Window
        Me.LstSelGrades.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstSelGrades.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstSelGrades.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstSelGrades.ItemHeight = 14
        Me.LstSelGrades.Location = New System.Drawing.Point(144, 64)
        Me.LstSelGrades.Name = "lstSelGrades"
        Me.LstSelGrades.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstSelGrades.Size = New System.Drawing.Size(41, 200)
        Me.LstSelGrades.TabIndex = 13
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Location = New System.Drawing.Point(264, 160)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(104, 25)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "&Delete Rx"
        '
        'frmMyRepertory
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(372, 270)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TxtGrade)
        Me.Controls.Add(Me.TxtRubric)
        Me.Controls.Add(Me.HsbGrade)
        Me.Controls.Add(Me.FraOrder)
        Me.Controls.Add(Me.CmdDelete)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdSave)
        Me.Controls.Add(Me.CmdAddlst)
        Me.Controls.Add(Me.CmdRemlst)
        Me.Controls.Add(Me.LstSelRemedy)
        Me.Controls.Add(Me.LstRemedy)
        Me.Controls.Add(Me.LstSelGrades)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMyRepertory"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "My Repertory"
        Me.FraOrder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
