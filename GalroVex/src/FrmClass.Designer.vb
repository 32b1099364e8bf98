<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmClass
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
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
	Public WithEvents TxtFont As System.Windows.Forms.TextBox
	Public WithEvents VsbFnt As System.Windows.Forms.VScrollBar
	Friend WithEvents Treeview1 As System.Windows.Forms.TreeView
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command0 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Command3 = New System.Windows.Forms.Button
        Me.TxtFont = New System.Windows.Forms.TextBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.Command0 = New System.Windows.Forms.Button
        Me.Command2 = New System.Windows.Forms.Button
        Me.VsbFnt = New System.Windows.Forms.VScrollBar
        Me.Treeview1 = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Location = New System.Drawing.Point(384, 224)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(72, 40)
        Me.Command3.TabIndex = 2
        Me.Command3.Tag = "3"
        Me.Command3.Text = "Select &All"
        Me.Command3.UseVisualStyleBackColor = False
        '
        'TxtFont
        '
        Me.TxtFont.AcceptsReturn = True
        Me.TxtFont.BackColor = System.Drawing.SystemColors.Window
        Me.TxtFont.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtFont.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtFont.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtFont.Location = New System.Drawing.Point(416, 16)
        Me.TxtFont.MaxLength = 0
        Me.TxtFont.Name = "TxtFont"
        Me.TxtFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtFont.Size = New System.Drawing.Size(33, 19)
        Me.TxtFont.TabIndex = 6
        Me.TxtFont.Text = "Font"
        Me.TxtFont.Visible = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(384, 304)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(72, 40)
        Me.Command1.TabIndex = 4
        Me.Command1.Tag = "1"
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Command0
        '
        Me.Command0.BackColor = System.Drawing.SystemColors.Control
        Me.Command0.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command0.Location = New System.Drawing.Point(384, 184)
        Me.Command0.Name = "Command0"
        Me.Command0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command0.Size = New System.Drawing.Size(72, 40)
        Me.Command0.TabIndex = 1
        Me.Command0.Tag = "0"
        Me.Command0.Text = "&Filter"
        Me.Command0.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(384, 264)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(72, 40)
        Me.Command2.TabIndex = 3
        Me.Command2.Tag = "2"
        Me.Command2.Text = "&Clear"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'VsbFnt
        '
        Me.VsbFnt.Cursor = System.Windows.Forms.Cursors.Default
        Me.VsbFnt.LargeChange = 1
        Me.VsbFnt.Location = New System.Drawing.Point(416, 0)
        Me.VsbFnt.Maximum = 32767
        Me.VsbFnt.Name = "VsbFnt"
        Me.VsbFnt.Size = New System.Drawing.Size(33, 49)
        Me.VsbFnt.TabIndex = 5
        Me.VsbFnt.TabStop = True
        Me.VsbFnt.Visible = False
        '
        'Treeview1
        '
        Me.Treeview1.CheckBoxes = True
        Me.Treeview1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Treeview1.Location = New System.Drawing.Point(0, 0)
        Me.Treeview1.Name = "Treeview1"
        Me.Treeview1.Size = New System.Drawing.Size(384, 344)
        Me.Treeview1.TabIndex = 7
        '
        'FrmClass
        '
        Me.AcceptButton = Me.Command0
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(456, 344)
        Me.Controls.Add(Me.Treeview1)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.TxtFont)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Command0)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.VsbFnt)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmClass"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Kingdoms"
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
