Partial Class FrmPT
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents PicPT As System.Windows.Forms.PictureBox
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command0 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPT))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.PicPT = New System.Windows.Forms.PictureBox()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command0 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		CType(Me.PicPT, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.PicPT.BackColor = System.Drawing.SystemColors.Control
		Me.PicPT.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.PicPT.Cursor = System.Windows.Forms.Cursors.Default
		Me.PicPT.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PicPT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PicPT.Image = CType(resources.GetObject("PicPT.Image"), System.Drawing.Image)
		Me.PicPT.Location = New System.Drawing.Point(0, 0)
		Me.PicPT.Name = "PicPT"
		Me.PicPT.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PicPT.Size = New System.Drawing.Size(1000, 540)
		Me.PicPT.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.PicPT.TabIndex = 4
		Me.PicPT.TabStop = False
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.Font = New System.Drawing.Font("Verdana", 9.0!)
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Location = New System.Drawing.Point(1022, 24)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(100, 32)
		Me.Command3.TabIndex = 3
		Me.Command3.Tag = "3"
		Me.Command3.Text = "&Info"
		Me.Command3.UseVisualStyleBackColor = False
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Command1.Font = New System.Drawing.Font("Verdana", 9.0!)
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(1022, 284)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(100, 32)
		Me.Command1.TabIndex = 2
		Me.Command1.Tag = "1"
		Me.Command1.Text = "Cancel"
		Me.Command1.UseVisualStyleBackColor = False
		Me.Command0.BackColor = System.Drawing.SystemColors.Control
		Me.Command0.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command0.Font = New System.Drawing.Font("Verdana", 9.0!)
		Me.Command0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command0.Location = New System.Drawing.Point(1022, 204)
		Me.Command0.Name = "Command0"
		Me.Command0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command0.Size = New System.Drawing.Size(100, 32)
		Me.Command0.TabIndex = 0
		Me.Command0.Tag = "0"
		Me.Command0.Text = "&Filter"
		Me.Command0.UseVisualStyleBackColor = False
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.Font = New System.Drawing.Font("Verdana", 9.0!)
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(1022, 244)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(100, 32)
		Me.Command2.TabIndex = 1
		Me.Command2.Tag = "2"
		Me.Command2.Text = "&Clear"
		Me.Command2.UseVisualStyleBackColor = False
		Me.AcceptButton = Me.Command0
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(1134, 541)
		Me.Controls.Add(PicPT)
		Me.Controls.Add(Command3)
		Me.Controls.Add(Command1)
		Me.Controls.Add(Command0)
		Me.Controls.Add(Command2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmPT"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		CType(Me.PicPT, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
