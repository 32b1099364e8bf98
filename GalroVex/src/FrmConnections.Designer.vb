Partial Class FrmConnections
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Public WithEvents CmdRemlst As System.Windows.Forms.Button
    Public WithEvents CmdAddlst As System.Windows.Forms.Button
    Public WithEvents LstSelConnections As System.Windows.Forms.ListBox
    Public WithEvents CmdSave As System.Windows.Forms.Button
    Public WithEvents TxtConnection As System.Windows.Forms.TextBox
    Public WithEvents FraConn As System.Windows.Forms.GroupBox
    Public WithEvents CmdConnect As System.Windows.Forms.Button
    Public WithEvents CmdDelete As System.Windows.Forms.Button
    Public WithEvents CmdEdit As System.Windows.Forms.Button
    Public WithEvents CmdAdd As System.Windows.Forms.Button
    Public WithEvents LstConnections As System.Windows.Forms.ListBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CmdRemlst = New System.Windows.Forms.Button()
        Me.CmdAddlst = New System.Windows.Forms.Button()
        Me.LstSelConnections = New System.Windows.Forms.ListBox()
        Me.FraConn = New System.Windows.Forms.GroupBox()
        Me.CmdSave = New System.Windows.Forms.Button()
        Me.TxtConnection = New System.Windows.Forms.TextBox()
        Me.CmdConnect = New System.Windows.Forms.Button()
        Me.CmdDelete = New System.Windows.Forms.Button()
        Me.CmdEdit = New System.Windows.Forms.Button()
        Me.CmdAdd = New System.Windows.Forms.Button()
        Me.LstConnections = New System.Windows.Forms.ListBox()
        Me.FraConn.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdRemlst
        '
        Me.CmdRemlst.BackColor = System.Drawing.SystemColors.Control
        Me.CmdRemlst.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdRemlst.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdRemlst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdRemlst.Location = New System.Drawing.Point(125, 104)
        Me.CmdRemlst.Name = "cmdRemlst"
        Me.CmdRemlst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdRemlst.Size = New System.Drawing.Size(17, 17)
        Me.CmdRemlst.TabIndex = 10
        Me.CmdRemlst.Text = "<"
        '
        'CmdAddlst
        '
        Me.CmdAddlst.BackColor = System.Drawing.SystemColors.Control
        Me.CmdAddlst.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdAddlst.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAddlst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdAddlst.Location = New System.Drawing.Point(125, 72)
        Me.CmdAddlst.Name = "cmdAddlst"
        Me.CmdAddlst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdAddlst.Size = New System.Drawing.Size(17, 17)
        Me.CmdAddlst.TabIndex = 9
        Me.CmdAddlst.Text = ">"
        '
        'LstSelConnections
        '
        Me.LstSelConnections.BackColor = System.Drawing.SystemColors.Window
        Me.LstSelConnections.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstSelConnections.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstSelConnections.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstSelConnections.ItemHeight = 14
        Me.LstSelConnections.Location = New System.Drawing.Point(144, 24)
        Me.LstSelConnections.Name = "lstSelConnections"
        Me.LstSelConnections.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstSelConnections.Size = New System.Drawing.Size(113, 130)
        Me.LstSelConnections.Sorted = True
        Me.LstSelConnections.TabIndex = 5
        '
        'FraConn
        '
        Me.FraConn.BackColor = System.Drawing.SystemColors.Control
        Me.FraConn.Controls.Add(CmdSave)
        Me.FraConn.Controls.Add(TxtConnection)
        Me.FraConn.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraConn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraConn.Location = New System.Drawing.Point(136, 152)
        Me.FraConn.Name = "fraConn"
        Me.FraConn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraConn.Size = New System.Drawing.Size(129, 54)
        Me.FraConn.TabIndex = 6
        Me.FraConn.TabStop = False
        Me.FraConn.Visible = False
        '
        'CmdSave
        '
        Me.CmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSave.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSave.Location = New System.Drawing.Point(8, 32)
        Me.CmdSave.Name = "cmdSave"
        Me.CmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSave.Size = New System.Drawing.Size(113, 20)
        Me.CmdSave.TabIndex = 8
        Me.CmdSave.Text = "Save"
        '
        'TxtConnection
        '
        Me.TxtConnection.AcceptsReturn = True
        Me.TxtConnection.AutoSize = False
        Me.TxtConnection.BackColor = System.Drawing.SystemColors.Window
        Me.TxtConnection.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtConnection.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtConnection.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtConnection.Location = New System.Drawing.Point(8, 12)
        Me.TxtConnection.MaxLength = 0
        Me.TxtConnection.Name = "txtConnection"
        Me.TxtConnection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtConnection.Size = New System.Drawing.Size(113, 19)
        Me.TxtConnection.TabIndex = 7
        Me.TxtConnection.Text = ""
        '
        'CmdConnect
        '
        Me.CmdConnect.BackColor = System.Drawing.SystemColors.Control
        Me.CmdConnect.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdConnect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdConnect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdConnect.Location = New System.Drawing.Point(144, 208)
        Me.CmdConnect.Name = "cmdConnect"
        Me.CmdConnect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdConnect.Size = New System.Drawing.Size(113, 20)
        Me.CmdConnect.TabIndex = 4
        Me.CmdConnect.Text = "Update"
        '
        'CmdDelete
        '
        Me.CmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.CmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdDelete.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdDelete.Location = New System.Drawing.Point(8, 208)
        Me.CmdDelete.Name = "cmdDelete"
        Me.CmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdDelete.Size = New System.Drawing.Size(113, 20)
        Me.CmdDelete.TabIndex = 3
        Me.CmdDelete.Text = "Delete word"
        '
        'CmdEdit
        '
        Me.CmdEdit.BackColor = System.Drawing.SystemColors.Control
        Me.CmdEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdEdit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdEdit.Location = New System.Drawing.Point(8, 184)
        Me.CmdEdit.Name = "cmdEdit"
        Me.CmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdEdit.Size = New System.Drawing.Size(113, 20)
        Me.CmdEdit.TabIndex = 2
        Me.CmdEdit.Text = "Edit word"
        '
        'CmdAdd
        '
        Me.CmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.CmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdAdd.Location = New System.Drawing.Point(8, 160)
        Me.CmdAdd.Name = "cmdAdd"
        Me.CmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdAdd.Size = New System.Drawing.Size(113, 20)
        Me.CmdAdd.TabIndex = 1
        Me.CmdAdd.Text = "Add new word"
        '
        'LstConnections
        '
        Me.LstConnections.BackColor = System.Drawing.SystemColors.Window
        Me.LstConnections.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstConnections.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstConnections.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstConnections.ItemHeight = 14
        Me.LstConnections.Location = New System.Drawing.Point(8, 24)
        Me.LstConnections.Name = "lstConnections"
        Me.LstConnections.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstConnections.Size = New System.Drawing.Size(113, 130)
        Me.LstConnections.Sorted = True
        Me.LstConnections.TabIndex = 0
        '
        'frmConnections
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(264, 229)
        Me.Controls.Add(CmdRemlst)
        Me.Controls.Add(CmdAddlst)
        Me.Controls.Add(LstSelConnections)
        Me.Controls.Add(FraConn)
        Me.Controls.Add(CmdConnect)
        Me.Controls.Add(CmdDelete)
        Me.Controls.Add(CmdEdit)
        Me.Controls.Add(CmdAdd)
        Me.Controls.Add(LstConnections)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConnections"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "My Connections"
        Me.FraConn.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
