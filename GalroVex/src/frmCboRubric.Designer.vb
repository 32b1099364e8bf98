<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmCboRubric
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents OptCommRemedy As RadioButton
    Public WithEvents OptAllRemedy As RadioButton
    Public WithEvents FraRemedy As System.Windows.Forms.GroupBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents OptAll As RadioButton
    Public WithEvents OptRepertory As RadioButton
    Public WithEvents OptCurrent As RadioButton
    Public WithEvents FraInc As System.Windows.Forms.GroupBox
    Public WithEvents OptLow As RadioButton
    Public WithEvents OptHigh As RadioButton
    Public WithEvents OptGrade1 As RadioButton
    Public WithEvents FraGrade As System.Windows.Forms.GroupBox
    Public WithEvents TxtRubric As System.Windows.Forms.TextBox
    Public WithEvents CmdOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.FraRemedy = New System.Windows.Forms.GroupBox()
        Me.OptCommRemedy = New System.Windows.Forms.RadioButton()
        Me.OptAllRemedy = New System.Windows.Forms.RadioButton()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.FraInc = New System.Windows.Forms.GroupBox()
        Me.OptAll = New System.Windows.Forms.RadioButton()
        Me.OptRepertory = New System.Windows.Forms.RadioButton()
        Me.OptCurrent = New System.Windows.Forms.RadioButton()
        Me.FraGrade = New System.Windows.Forms.GroupBox()
        Me.OptLow = New System.Windows.Forms.RadioButton()
        Me.OptHigh = New System.Windows.Forms.RadioButton()
        Me.OptGrade1 = New System.Windows.Forms.RadioButton()
        Me.TxtRubric = New System.Windows.Forms.TextBox()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ChkGrade5 = New System.Windows.Forms.CheckBox()
        Me.ChkGrade4 = New System.Windows.Forms.CheckBox()
        Me.ChkGrade3 = New System.Windows.Forms.CheckBox()
        Me.ChkGrade2 = New System.Windows.Forms.CheckBox()
        Me.ChkGrade1 = New System.Windows.Forms.CheckBox()
        Me.FraRemedy.SuspendLayout()
        Me.FraInc.SuspendLayout()
        Me.FraGrade.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FraRemedy
        '
        Me.FraRemedy.BackColor = System.Drawing.SystemColors.Control
        Me.FraRemedy.Controls.Add(Me.OptCommRemedy)
        Me.FraRemedy.Controls.Add(Me.OptAllRemedy)
        Me.FraRemedy.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraRemedy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraRemedy.Location = New System.Drawing.Point(8, 48)
        Me.FraRemedy.Name = "fraRemedy"
        Me.FraRemedy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraRemedy.Size = New System.Drawing.Size(233, 65)
        Me.FraRemedy.TabIndex = 11
        Me.FraRemedy.TabStop = False
        Me.FraRemedy.Text = "Remedy"
        '
        'OptCommRemedy
        '
        Me.OptCommRemedy.BackColor = System.Drawing.SystemColors.Control
        Me.OptCommRemedy.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptCommRemedy.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptCommRemedy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptCommRemedy.Location = New System.Drawing.Point(8, 35)
        Me.OptCommRemedy.Name = "optCommRemedy"
        Me.OptCommRemedy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptCommRemedy.Size = New System.Drawing.Size(216, 27)
        Me.OptCommRemedy.TabIndex = 13
        Me.OptCommRemedy.TabStop = True
        Me.OptCommRemedy.Text = "Include &only remedies in all rubrics"
        '
        'OptAllRemedy
        '
        Me.OptAllRemedy.BackColor = System.Drawing.SystemColors.Control
        Me.OptAllRemedy.Checked = True
        Me.OptAllRemedy.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAllRemedy.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptAllRemedy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAllRemedy.Location = New System.Drawing.Point(8, 12)
        Me.OptAllRemedy.Name = "optAllRemedy"
        Me.OptAllRemedy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAllRemedy.Size = New System.Drawing.Size(210, 27)
        Me.OptAllRemedy.TabIndex = 12
        Me.OptAllRemedy.TabStop = True
        Me.OptAllRemedy.Text = "Include &all remedies"
        '
        'CmdCancel
        '
        Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCancel.Location = New System.Drawing.Point(248, 368)
        Me.CmdCancel.Name = "cmdCancel"
        Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCancel.Size = New System.Drawing.Size(67, 40)
        Me.CmdCancel.TabIndex = 10
        Me.CmdCancel.Text = "Cancel"
        '
        'FraInc
        '
        Me.FraInc.BackColor = System.Drawing.SystemColors.Control
        Me.FraInc.Controls.Add(Me.OptAll)
        Me.FraInc.Controls.Add(Me.OptRepertory)
        Me.FraInc.Controls.Add(Me.OptCurrent)
        Me.FraInc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraInc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraInc.Location = New System.Drawing.Point(8, 304)
        Me.FraInc.Name = "fraInc"
        Me.FraInc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraInc.Size = New System.Drawing.Size(234, 105)
        Me.FraInc.TabIndex = 6
        Me.FraInc.TabStop = False
        Me.FraInc.Text = "Including"
        '
        'OptAll
        '
        Me.OptAll.BackColor = System.Drawing.SystemColors.Control
        Me.OptAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAll.Location = New System.Drawing.Point(8, 74)
        Me.OptAll.Name = "optAll"
        Me.OptAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAll.Size = New System.Drawing.Size(216, 27)
        Me.OptAll.TabIndex = 9
        Me.OptAll.TabStop = True
        Me.OptAll.Text = "Use all remedies in all books"
        '
        'OptRepertory
        '
        Me.OptRepertory.BackColor = System.Drawing.SystemColors.Control
        Me.OptRepertory.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptRepertory.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptRepertory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptRepertory.Location = New System.Drawing.Point(8, 44)
        Me.OptRepertory.Name = "optRepertory"
        Me.OptRepertory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptRepertory.Size = New System.Drawing.Size(216, 27)
        Me.OptRepertory.TabIndex = 8
        Me.OptRepertory.TabStop = True
        Me.OptRepertory.Text = "Use remedies from the current book only"
        '
        'OptCurrent
        '
        Me.OptCurrent.BackColor = System.Drawing.SystemColors.Control
        Me.OptCurrent.Checked = True
        Me.OptCurrent.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptCurrent.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptCurrent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptCurrent.Location = New System.Drawing.Point(8, 15)
        Me.OptCurrent.Name = "optCurrent"
        Me.OptCurrent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptCurrent.Size = New System.Drawing.Size(216, 27)
        Me.OptCurrent.TabIndex = 7
        Me.OptCurrent.TabStop = True
        Me.OptCurrent.Text = "Only include currently displayed remedies"
        '
        'FraGrade
        '
        Me.FraGrade.BackColor = System.Drawing.SystemColors.Control
        Me.FraGrade.Controls.Add(Me.OptLow)
        Me.FraGrade.Controls.Add(Me.OptHigh)
        Me.FraGrade.Controls.Add(Me.OptGrade1)
        Me.FraGrade.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraGrade.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraGrade.Location = New System.Drawing.Point(8, 208)
        Me.FraGrade.Name = "fraGrade"
        Me.FraGrade.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraGrade.Size = New System.Drawing.Size(234, 89)
        Me.FraGrade.TabIndex = 2
        Me.FraGrade.TabStop = False
        Me.FraGrade.Text = "Grade"
        '
        'OptLow
        '
        Me.OptLow.BackColor = System.Drawing.SystemColors.Control
        Me.OptLow.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptLow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptLow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptLow.Location = New System.Drawing.Point(8, 60)
        Me.OptLow.Name = "optLow"
        Me.OptLow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptLow.Size = New System.Drawing.Size(216, 27)
        Me.OptLow.TabIndex = 5
        Me.OptLow.TabStop = True
        Me.OptLow.Text = "Choose lowest remedy grade"
        '
        'OptHigh
        '
        Me.OptHigh.BackColor = System.Drawing.SystemColors.Control
        Me.OptHigh.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptHigh.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptHigh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptHigh.Location = New System.Drawing.Point(8, 35)
        Me.OptHigh.Name = "optHigh"
        Me.OptHigh.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptHigh.Size = New System.Drawing.Size(216, 27)
        Me.OptHigh.TabIndex = 4
        Me.OptHigh.TabStop = True
        Me.OptHigh.Text = "Choose highest remedy grade"
        '
        'OptGrade1
        '
        Me.OptGrade1.BackColor = System.Drawing.SystemColors.Control
        Me.OptGrade1.Checked = True
        Me.OptGrade1.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptGrade1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptGrade1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptGrade1.Location = New System.Drawing.Point(8, 12)
        Me.OptGrade1.Name = "optGrade1"
        Me.OptGrade1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptGrade1.Size = New System.Drawing.Size(216, 27)
        Me.OptGrade1.TabIndex = 3
        Me.OptGrade1.TabStop = True
        Me.OptGrade1.Text = "Make all grades 1"
        '
        'TxtRubric
        '
        Me.TxtRubric.AcceptsReturn = True
        Me.TxtRubric.AutoSize = False
        Me.TxtRubric.BackColor = System.Drawing.SystemColors.Window
        Me.TxtRubric.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtRubric.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtRubric.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtRubric.Location = New System.Drawing.Point(8, 24)
        Me.TxtRubric.MaxLength = 0
        Me.TxtRubric.Name = "txtRubric"
        Me.TxtRubric.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtRubric.Size = New System.Drawing.Size(305, 19)
        Me.TxtRubric.TabIndex = 1
        Me.TxtRubric.Text = "Rubric"
        '
        'CmdOK
        '
        Me.CmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.CmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdOK.Location = New System.Drawing.Point(248, 328)
        Me.CmdOK.Name = "cmdOK"
        Me.CmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdOK.Size = New System.Drawing.Size(67, 40)
        Me.CmdOK.TabIndex = 0
        Me.CmdOK.Text = "OK"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ChkGrade5)
        Me.GroupBox1.Controls.Add(Me.ChkGrade4)
        Me.GroupBox1.Controls.Add(Me.ChkGrade3)
        Me.GroupBox1.Controls.Add(Me.ChkGrade2)
        Me.GroupBox1.Controls.Add(Me.ChkGrade1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 120)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(232, 80)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Include"
        '
        'ChkGrade5
        '
        Me.ChkGrade5.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGrade5.Checked = True
        Me.ChkGrade5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGrade5.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkGrade5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkGrade5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkGrade5.Location = New System.Drawing.Point(112, 36)
        Me.ChkGrade5.Name = "chkGrade5"
        Me.ChkGrade5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkGrade5.Size = New System.Drawing.Size(84, 17)
        Me.ChkGrade5.TabIndex = 44
        Me.ChkGrade5.Text = "Grade &5"
        '
        'ChkGrade4
        '
        Me.ChkGrade4.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGrade4.Checked = True
        Me.ChkGrade4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGrade4.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkGrade4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkGrade4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkGrade4.Location = New System.Drawing.Point(112, 16)
        Me.ChkGrade4.Name = "chkGrade4"
        Me.ChkGrade4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkGrade4.Size = New System.Drawing.Size(84, 17)
        Me.ChkGrade4.TabIndex = 43
        Me.ChkGrade4.Text = "Grade &4"
        '
        'ChkGrade3
        '
        Me.ChkGrade3.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGrade3.Checked = True
        Me.ChkGrade3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGrade3.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkGrade3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkGrade3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkGrade3.Location = New System.Drawing.Point(8, 56)
        Me.ChkGrade3.Name = "chkGrade3"
        Me.ChkGrade3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkGrade3.Size = New System.Drawing.Size(84, 17)
        Me.ChkGrade3.TabIndex = 42
        Me.ChkGrade3.Text = "Grade &3"
        '
        'ChkGrade2
        '
        Me.ChkGrade2.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGrade2.Checked = True
        Me.ChkGrade2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGrade2.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkGrade2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkGrade2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkGrade2.Location = New System.Drawing.Point(8, 36)
        Me.ChkGrade2.Name = "chkGrade2"
        Me.ChkGrade2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkGrade2.Size = New System.Drawing.Size(84, 17)
        Me.ChkGrade2.TabIndex = 41
        Me.ChkGrade2.Text = "Grade &2"
        '
        'ChkGrade1
        '
        Me.ChkGrade1.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGrade1.Checked = True
        Me.ChkGrade1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGrade1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkGrade1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkGrade1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkGrade1.Location = New System.Drawing.Point(8, 16)
        Me.ChkGrade1.Name = "chkGrade1"
        Me.ChkGrade1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkGrade1.Size = New System.Drawing.Size(84, 17)
        Me.ChkGrade1.TabIndex = 40
        Me.ChkGrade1.Text = "Grade &1"
        '
        'FrmCboRubric
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(320, 416)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.FraRemedy)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.FraInc)
        Me.Controls.Add(Me.FraGrade)
        Me.Controls.Add(Me.TxtRubric)
        Me.Controls.Add(Me.CmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(171, 100)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCboRubric"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Combination Rubric"
        Me.FraRemedy.ResumeLayout(False)
        Me.FraInc.ResumeLayout(False)
        Me.FraGrade.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Public WithEvents ChkGrade5 As CheckBox
    Public WithEvents ChkGrade4 As CheckBox
    Public WithEvents ChkGrade3 As CheckBox
    Public WithEvents ChkGrade2 As CheckBox
    Public WithEvents ChkGrade1 As CheckBox
End Class
