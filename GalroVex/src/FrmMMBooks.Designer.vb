Partial Class FrmMMBooks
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
    Public WithEvents ChkSynonym As System.Windows.Forms.CheckBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents List2 As System.Windows.Forms.CheckedListBox
    Public WithEvents List1 As System.Windows.Forms.CheckedListBox
    Public WithEvents Option2 As System.Windows.Forms.RadioButton
    Public WithEvents Option1 As System.Windows.Forms.RadioButton
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command0 As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ChkSynonym = New System.Windows.Forms.CheckBox()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.List2 = New System.Windows.Forms.CheckedListBox()
        Me.List1 = New System.Windows.Forms.CheckedListBox()
        Me.Option2 = New System.Windows.Forms.RadioButton()
        Me.Option1 = New System.Windows.Forms.RadioButton()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command0 = New System.Windows.Forms.Button()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChkSynonym
        '
        Me.ChkSynonym.BackColor = System.Drawing.SystemColors.Control
        Me.ChkSynonym.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkSynonym.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ChkSynonym.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkSynonym.Location = New System.Drawing.Point(16, 240)
        Me.ChkSynonym.Name = "ChkSynonym"
        Me.ChkSynonym.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkSynonym.Size = New System.Drawing.Size(233, 24)
        Me.ChkSynonym.TabIndex = 8
        Me.ChkSynonym.Text = "Apply synonyms"
        Me.ChkSynonym.UseVisualStyleBackColor = False
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(392, 41)
        Me.Picture1.TabIndex = 7
        Me.Picture1.TabStop = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.List2)
        Me.Frame1.Controls.Add(Me.List1)
        Me.Frame1.Controls.Add(Me.Option2)
        Me.Frame1.Controls.Add(Me.Option1)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 40)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(377, 193)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'List2
        '
        Me.List2.BackColor = System.Drawing.SystemColors.Window
        Me.List2.CheckOnClick = True
        Me.List2.ColumnWidth = 121
        Me.List2.Cursor = System.Windows.Forms.Cursors.Default
        Me.List2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.List2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List2.Location = New System.Drawing.Point(8, 120)
        Me.List2.MultiColumn = True
        Me.List2.Name = "List2"
        Me.List2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List2.Size = New System.Drawing.Size(361, 55)
        Me.List2.Sorted = True
        Me.List2.TabIndex = 6
        '
        'List1
        '
        Me.List1.BackColor = System.Drawing.SystemColors.Window
        Me.List1.CheckOnClick = True
        Me.List1.ColumnWidth = 121
        Me.List1.Cursor = System.Windows.Forms.Cursors.Default
        Me.List1.Enabled = False
        Me.List1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.List1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List1.Location = New System.Drawing.Point(8, 48)
        Me.List1.MultiColumn = True
        Me.List1.Name = "List1"
        Me.List1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List1.Size = New System.Drawing.Size(361, 55)
        Me.List1.Sorted = True
        Me.List1.TabIndex = 3
        '
        'Option2
        '
        Me.Option2.BackColor = System.Drawing.SystemColors.Control
        Me.Option2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Option2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.Location = New System.Drawing.Point(184, 14)
        Me.Option2.Name = "Option2"
        Me.Option2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option2.Size = New System.Drawing.Size(185, 27)
        Me.Option2.TabIndex = 2
        Me.Option2.Text = "Use Selected MM Books"
        Me.Option2.UseVisualStyleBackColor = False
        '
        'Option1
        '
        Me.Option1.BackColor = System.Drawing.SystemColors.Control
        Me.Option1.Checked = True
        Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Option1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1.Location = New System.Drawing.Point(8, 14)
        Me.Option1.Name = "Option1"
        Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option1.Size = New System.Drawing.Size(167, 27)
        Me.Option1.TabIndex = 1
        Me.Option1.TabStop = True
        Me.Option1.Text = "Use All MM Books"
        Me.Option1.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Command1.Location = New System.Drawing.Point(320, 240)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(67, 25)
        Me.Command1.TabIndex = 5
        Me.Command1.Tag = "1"
        Me.Command1.Text = "Cancel"
        '
        'Command0
        '
        Me.Command0.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Command0.Location = New System.Drawing.Point(254, 240)
        Me.Command0.Name = "Command0"
        Me.Command0.Size = New System.Drawing.Size(67, 25)
        Me.Command0.TabIndex = 4
        Me.Command0.Tag = "0"
        Me.Command0.Text = "OK"
        '
        'FrmMMBooks
        '
        Me.AcceptButton = Me.Command0
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 15)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(392, 269)
        Me.ControlBox = False
        Me.Controls.Add(Me.ChkSynonym)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Command0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMMBooks"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Searching MM Books"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
