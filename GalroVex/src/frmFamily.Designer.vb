Partial Class FrmFamily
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
	Public WithEvents LstFamily As System.Windows.Forms.ListBox
	Public WithEvents Picture1 As System.Windows.Forms.Panel
	Public WithEvents MnuPURem As System.Windows.Forms.MenuItem
	Public WithEvents MnuPUMM As System.Windows.Forms.MenuItem
	Public WithEvents MnuPURep As System.Windows.Forms.MenuItem
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.LstFamily = New System.Windows.Forms.ListBox
		Me.Picture1 = New System.Windows.Forms.Panel
		Me.Label1 = New System.Windows.Forms.Label
		Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
		Me.MnuPURem = New System.Windows.Forms.MenuItem
		Me.MnuPUMM = New System.Windows.Forms.MenuItem
		Me.MnuPURep = New System.Windows.Forms.MenuItem
		Me.Picture1.SuspendLayout()
		Me.SuspendLayout()
		'
		'lstFamily
		'
		Me.LstFamily.BackColor = System.Drawing.SystemColors.Window
		Me.LstFamily.ColumnWidth = 313
		Me.LstFamily.Cursor = System.Windows.Forms.Cursors.Default
		Me.LstFamily.Dock = System.Windows.Forms.DockStyle.Fill
		Me.LstFamily.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LstFamily.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LstFamily.IntegralHeight = False
		Me.LstFamily.ItemHeight = 14
		Me.LstFamily.Location = New System.Drawing.Point(0, 0)
		Me.LstFamily.MultiColumn = True
		Me.LstFamily.Name = "lstFamily"
		Me.LstFamily.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LstFamily.Size = New System.Drawing.Size(344, 237)
		Me.LstFamily.TabIndex = 0
		'
		'Picture1
		'
		Me.Picture1.BackColor = System.Drawing.SystemColors.Control
		Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Picture1.Controls.Add(Me.Label1)
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Picture1.Location = New System.Drawing.Point(0, 0)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(345, 236)
		Me.Picture1.TabIndex = 1
		Me.Picture1.TabStop = True
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Hand
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.Blue
		Me.Label1.Location = New System.Drawing.Point(16, 40)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(97, 17)
		Me.Label1.TabIndex = 2
		Me.Label1.Tag = "0"
		Me.Label1.Text = "Label1"
		'
		'ContextMenu1
		'
		Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuPURem, Me.MnuPUMM, Me.MnuPURep})
		'
		'MnuPURem
		'
		Me.MnuPURem.Index = 0
		Me.MnuPURem.Text = "Remedy Information"
		'
		'MnuPUMM
		'
		Me.MnuPUMM.Index = 1
		Me.MnuPUMM.Text = "Materia Medica"
		'
		'MnuPURep
		'
		Me.MnuPURep.Index = 2
		Me.MnuPURep.Text = "Repertorisation"
		'
		'frmFamily
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(344, 237)
		Me.ContextMenu = Me.ContextMenu1
		Me.Controls.Add(Me.Picture1)
		Me.Controls.Add(Me.LstFamily)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmFamily"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Family"
		Me.Picture1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
