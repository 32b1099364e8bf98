<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmStrSrch
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Public WithEvents TxtChapt As System.Windows.Forms.TextBox
    Public WithEvents CboChapter As System.Windows.Forms.ComboBox
    Public WithEvents CmdClear As System.Windows.Forms.Button
    Public WithEvents CmdKey1 As System.Windows.Forms.Button
    Public WithEvents CmdKey0 As System.Windows.Forms.Button
    Public WithEvents Text4 As System.Windows.Forms.TextBox
    Public WithEvents Text3 As System.Windows.Forms.TextBox
    Public WithEvents Text2 As System.Windows.Forms.TextBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Text0 As System.Windows.Forms.TextBox
    Public WithEvents FraJump As System.Windows.Forms.GroupBox
    Public WithEvents OptPositional As System.Windows.Forms.RadioButton
    Public WithEvents OptFindFirst As System.Windows.Forms.RadioButton
    Public WithEvents FraOption As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TxtChapt = New System.Windows.Forms.TextBox
        Me.CboChapter = New System.Windows.Forms.ComboBox
        Me.CmdClear = New System.Windows.Forms.Button
        Me.CmdKey1 = New System.Windows.Forms.Button
        Me.CmdKey0 = New System.Windows.Forms.Button
        Me.FraJump = New System.Windows.Forms.GroupBox
        Me.Text4 = New System.Windows.Forms.TextBox
        Me.Text3 = New System.Windows.Forms.TextBox
        Me.Text2 = New System.Windows.Forms.TextBox
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.Text0 = New System.Windows.Forms.TextBox
        Me.FraOption = New System.Windows.Forms.GroupBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.OptPositional = New System.Windows.Forms.RadioButton
        Me.OptFindFirst = New System.Windows.Forms.RadioButton
        Me.FraJump.SuspendLayout()
        Me.FraOption.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtChapt
        '
        Me.TxtChapt.AcceptsReturn = True
        Me.TxtChapt.BackColor = System.Drawing.SystemColors.Window
        Me.TxtChapt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtChapt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtChapt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtChapt.Location = New System.Drawing.Point(48, 8)
        Me.TxtChapt.MaxLength = 0
        Me.TxtChapt.Name = "txtChapt"
        Me.TxtChapt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtChapt.Size = New System.Drawing.Size(81, 20)
        Me.TxtChapt.TabIndex = 13
        Me.TxtChapt.Visible = False
        '
        'CboChapter
        '
        Me.CboChapter.BackColor = System.Drawing.SystemColors.Window
        Me.CboChapter.Cursor = System.Windows.Forms.Cursors.Default
        Me.CboChapter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboChapter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboChapter.Location = New System.Drawing.Point(3, 2)
        Me.CboChapter.Name = "cboChapter"
        Me.CboChapter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CboChapter.Size = New System.Drawing.Size(226, 22)
        Me.CboChapter.Sorted = True
        Me.CboChapter.TabIndex = 12
        Me.CboChapter.Text = "Chapter"
        '
        'CmdClear
        '
        Me.CmdClear.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClear.Location = New System.Drawing.Point(80, 260)
        Me.CmdClear.Name = "cmdClear"
        Me.CmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClear.Size = New System.Drawing.Size(70, 20)
        Me.CmdClear.TabIndex = 11
        Me.CmdClear.Text = "Clear"
        Me.CmdClear.UseVisualStyleBackColor = False
        '
        'CmdKey1
        '
        Me.CmdKey1.BackColor = System.Drawing.SystemColors.Control
        Me.CmdKey1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdKey1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdKey1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdKey1.Location = New System.Drawing.Point(159, 260)
        Me.CmdKey1.Name = "cmdKey1"
        Me.CmdKey1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdKey1.Size = New System.Drawing.Size(70, 20)
        Me.CmdKey1.TabIndex = 10
        Me.CmdKey1.Tag = "+1"
        Me.CmdKey1.Text = ">&>"
        Me.CmdKey1.UseVisualStyleBackColor = False
        '
        'CmdKey0
        '
        Me.CmdKey0.BackColor = System.Drawing.SystemColors.Control
        Me.CmdKey0.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdKey0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdKey0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdKey0.Location = New System.Drawing.Point(1, 260)
        Me.CmdKey0.Name = "cmdKey0"
        Me.CmdKey0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdKey0.Size = New System.Drawing.Size(70, 20)
        Me.CmdKey0.TabIndex = 9
        Me.CmdKey0.Tag = "-1"
        Me.CmdKey0.Text = "&<<"
        Me.CmdKey0.UseVisualStyleBackColor = False
        '
        'FraJump
        '
        Me.FraJump.BackColor = System.Drawing.SystemColors.Control
        Me.FraJump.Controls.Add(Me.Text4)
        Me.FraJump.Controls.Add(Me.Text3)
        Me.FraJump.Controls.Add(Me.Text2)
        Me.FraJump.Controls.Add(Me.Text1)
        Me.FraJump.Controls.Add(Me.Text0)
        Me.FraJump.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraJump.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraJump.Location = New System.Drawing.Point(2, 24)
        Me.FraJump.Name = "fraJump"
        Me.FraJump.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraJump.Size = New System.Drawing.Size(227, 143)
        Me.FraJump.TabIndex = 0
        Me.FraJump.TabStop = False
        '
        'Text4
        '
        Me.Text4.AcceptsReturn = True
        Me.Text4.BackColor = System.Drawing.SystemColors.Window
        Me.Text4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text4.Location = New System.Drawing.Point(4, 112)
        Me.Text4.MaxLength = 0
        Me.Text4.Name = "Text4"
        Me.Text4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text4.Size = New System.Drawing.Size(217, 20)
        Me.Text4.TabIndex = 5
        Me.Text4.Tag = "4"
        '
        'Text3
        '
        Me.Text3.AcceptsReturn = True
        Me.Text3.BackColor = System.Drawing.SystemColors.Window
        Me.Text3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text3.Location = New System.Drawing.Point(4, 88)
        Me.Text3.MaxLength = 0
        Me.Text3.Name = "Text3"
        Me.Text3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text3.Size = New System.Drawing.Size(217, 20)
        Me.Text3.TabIndex = 4
        Me.Text3.Tag = "3"
        '
        'Text2
        '
        Me.Text2.AcceptsReturn = True
        Me.Text2.BackColor = System.Drawing.SystemColors.Window
        Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text2.Location = New System.Drawing.Point(4, 64)
        Me.Text2.MaxLength = 0
        Me.Text2.Name = "Text2"
        Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text2.Size = New System.Drawing.Size(217, 20)
        Me.Text2.TabIndex = 3
        Me.Text2.Tag = "2"
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(4, 40)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(217, 20)
        Me.Text1.TabIndex = 2
        Me.Text1.Tag = "1"
        '
        'Text0
        '
        Me.Text0.AcceptsReturn = True
        Me.Text0.BackColor = System.Drawing.SystemColors.Window
        Me.Text0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text0.Location = New System.Drawing.Point(4, 16)
        Me.Text0.MaxLength = 0
        Me.Text0.Name = "Text0"
        Me.Text0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text0.Size = New System.Drawing.Size(217, 20)
        Me.Text0.TabIndex = 1
        Me.Text0.Tag = "0"
        '
        'FraOption
        '
        Me.FraOption.BackColor = System.Drawing.SystemColors.Control
        Me.FraOption.Controls.Add(Me.CheckBox1)
        Me.FraOption.Controls.Add(Me.OptPositional)
        Me.FraOption.Controls.Add(Me.OptFindFirst)
        Me.FraOption.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraOption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraOption.Location = New System.Drawing.Point(2, 159)
        Me.FraOption.Name = "fraOption"
        Me.FraOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraOption.Size = New System.Drawing.Size(227, 95)
        Me.FraOption.TabIndex = 6
        Me.FraOption.TabStop = False
        '
        'CheckBox1
        '
        Me.CheckBox1.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox1.Location = New System.Drawing.Point(4, 58)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(217, 36)
        Me.CheckBox1.TabIndex = 9
        Me.CheckBox1.Text = "Ignore rubrics with no remedies unless they have crossreferences"
        Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'OptPositional
        '
        Me.OptPositional.BackColor = System.Drawing.SystemColors.Control
        Me.OptPositional.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptPositional.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptPositional.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptPositional.Location = New System.Drawing.Point(4, 36)
        Me.OptPositional.Name = "optPositional"
        Me.OptPositional.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptPositional.Size = New System.Drawing.Size(217, 24)
        Me.OptPositional.TabIndex = 8
        Me.OptPositional.TabStop = True
        Me.OptPositional.Text = "Positional find"
        Me.OptPositional.UseVisualStyleBackColor = False
        '
        'OptFindFirst
        '
        Me.OptFindFirst.BackColor = System.Drawing.SystemColors.Control
        Me.OptFindFirst.Checked = True
        Me.OptFindFirst.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptFindFirst.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptFindFirst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptFindFirst.Location = New System.Drawing.Point(4, 14)
        Me.OptFindFirst.Name = "optFindFirst"
        Me.OptFindFirst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFindFirst.Size = New System.Drawing.Size(217, 24)
        Me.OptFindFirst.TabIndex = 7
        Me.OptFindFirst.TabStop = True
        Me.OptFindFirst.Text = "Find first word and any others"
        Me.OptFindFirst.UseVisualStyleBackColor = False
        '
        'frmStrSrch
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(232, 291)
        Me.Controls.Add(Me.TxtChapt)
        Me.Controls.Add(Me.CboChapter)
        Me.Controls.Add(Me.CmdClear)
        Me.Controls.Add(Me.CmdKey1)
        Me.Controls.Add(Me.CmdKey0)
        Me.Controls.Add(Me.FraJump)
        Me.Controls.Add(Me.FraOption)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 19)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(200, 267)
        Me.Name = "frmStrSrch"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Search"
        Me.FraJump.ResumeLayout(False)
        Me.FraJump.PerformLayout()
        Me.FraOption.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
#End Region 
End Class
